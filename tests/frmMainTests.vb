Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>frmMain with no AML on any comm port.</summary>
Public Class frmMainTests
    <Fact>
    Public Sub StartWritesMissingSettingsAndWarnsWhenNoAMLIsFound()
        ' Without Settings.config, frmMain_Load must write a new one; with no AML linked, the
        ' search then ends in "No AML Was Found".
        File.Delete(SettingsFile())
        Dim lstCaptions = RunFrmMain()
        Assert.True(File.Exists(SettingsFile()))
        Assert.Equal({"Connect AML", "No AML Was Found"}, lstCaptions)
    End Sub

    ''' <summary>A listed comm port that cannot be opened, as one held by another program, is passed over (here a plain file: root opens a held port).</summary>
    <Fact>
    Public Sub SearchGoesOnPastACommPortThatCannotBeOpened()
        ' The plain file sits where a comm port is listed, so the search must pass over it.
        ' Finally removes it even when the assertion fails, so later tests do not meet it.
        File.WriteAllText("/dev/ttyUSB9", "")
        Try
            Assert.Equal({"Connect AML", "No AML Was Found"}, RunFrmMain())
        Finally
            File.Delete("/dev/ttyUSB9")
        End Try
    End Sub

    <Fact>
    Public Sub ChosenHEXFileIsSavedAndShownAtTheNextStart()
        Dim strMenuFile As String = Path.Combine(Path.GetTempPath(), "menu-choice.hex")
        Dim strBrowseFile As String = Path.Combine(Path.GetTempPath(), "browse-choice.hex")
        ' The chosen files exist, empty, so the Open dialog accepts them.
        File.WriteAllText(strMenuFile, "")
        File.WriteAllText(strBrowseFile, "")
        Dim strFilter As String = ""
        Dim strChoice As String = strMenuFile
        ' Acts only on the "Open" dialog. It records the filter, types strChoice into the editable
        ' file name box and clicks Open.
        Dim actChoose As Action(Of Form, frmMain) =
            Sub(frmBox, frm)
                If frmBox.Text <> "Open" Then Exit Sub
                Dim cboBoxes = frmBox.Controls.OfType(Of ComboBox)()
                strFilter = cboBoxes.First(Function(cbo) cbo.Text.StartsWith("(")).Text
                cboBoxes.First(Function(cbo) cbo.DropDownStyle = ComboBoxStyle.DropDown).Text = strChoice 'The file name box
                frmBox.Controls.OfType(Of Button)().First(Function(btn) btn.Text = "Open").PerformClick()
            End Sub
        RunFrmMain(Sub(frm)
                       frm.OpenToolStripMenuItem.PerformClick()
                       Assert.Equal(strMenuFile, frm.txtHEXFile2Download.Text)
                       Assert.Equal(strMenuFile, File.ReadAllLines(SettingsFile())(0))
                       strChoice = strBrowseFile
                       frm.btnFileBrowse.PerformClick()
                   End Sub, actChoose)
        Assert.Equal("(HEX Files)", strFilter)
        Dim strShown As String = Nothing
        ' A second start reads Settings.config again, so the box must show the file last chosen by
        ' Browse.
        RunFrmMain(Sub(frm) strShown = frm.txtHEXFile2Download.Text)
        Assert.Equal(strBrowseFile, strShown)
    End Sub

    <Fact>
    Public Sub DownloadOfMissingFileEndsInFileNotFound()
        Dim lstCaptions = RunFrmMain(Sub(frm)
                                         ' A file under a directory that does not exist must end
                                         ' in "File Not Found", after the two start-up boxes.
                                         frm.txtHEXFile2Download.Text = "/nonexistent/firmware.hex"
                                         frm.btnDownload.PerformClick()
                                     End Sub)
        Assert.Equal({"Connect AML", "No AML Was Found", "File Not Found"}, lstCaptions)
    End Sub
End Class
