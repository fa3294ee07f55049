Imports System.IO
Imports Xunit

''' <summary>The stand-in AML on /dev/ttyUSB0, joined by stubs/aml-link.sh for the tests of this class.</summary>
Public Class StandInAMLLink
    Implements IDisposable
    ''' <summary>
    ''' The same image path is handed to the link in AML_IMAGE and read by the tests. The
    ''' constructor below deletes it before each test, so a test sees only what its own download
    ''' stored.
    ''' </summary>
    Public ReadOnly strImageFile As String = Path.Combine(Path.GetTempPath(), "aml-image-tests.hex")
    Private ReadOnly prcLink As Process

    Public Sub New()
        ' The script is found by climbing four directories from the test build output to the
        ' repository's stubs folder.
        Dim psiLink As New ProcessStartInfo("bash", Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/aml-link.sh")))
        psiLink.UseShellExecute = False
        psiLink.RedirectStandardInput = True           'The link stays up until its standard input ends
        psiLink.RedirectStandardOutput = True
        psiLink.EnvironmentVariables("AML_IMAGE") = strImageFile
        prcLink = Process.Start(psiLink)
        ' ReadLine blocks until the link prints its first line, so no test starts before the ready
        ' message arrives.
        Assert.StartsWith("Stand-in AML ready", prcLink.StandardOutput.ReadLine())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing standard input ends the link; WaitForExit returns only once that process has
        ' exited.
        prcLink.StandardInput.Close()
        prcLink.WaitForExit()
    End Sub
End Class

Public Class StandInAMLTests
    Implements IClassFixture(Of StandInAMLLink)
    Private ReadOnly lnkAML As StandInAMLLink
    ''' <summary>
    ''' Three 16-byte data records at 0100, 0110 and 0120, then the end-of-file record. Its
    ''' checksum: 00+00+00+01+FF = 100 hex, whose low byte is 0.
    ''' </summary>
    Private Shared ReadOnly strRecords() As String = {
        ":10010000214601360121470136007EFE09D2190140",
        ":100110002146017E17C20001FF5F16002148011928",
        ":10012000194E79234623965778239EDA3F01B2CAA7",
        ":00000001FF"}

    Public Sub New(ByVal lnkFixture As StandInAMLLink)
        lnkAML = lnkFixture
        File.Delete(lnkAML.strImageFile)
    End Sub

    <Fact>
    Public Sub StartFindsTheAMLAndTheTitleNamesItsPort()
        Dim strTitle As String = Nothing
        Dim lstCaptions = RunFrmMain(Sub(frm) strTitle = frm.Text)
        Assert.Equal({"Connect AML", "AML Found"}, lstCaptions)
        Assert.Contains("Comm Port: /dev/ttyUSB0", strTitle)
    End Sub

    <Fact>
    Public Sub SearchForAMLFindsItAgain()
        Dim lstCaptions = RunFrmMain(Sub(frm) frm.SearchForAMLToolStripMenuItem.PerformClick())
        Assert.Equal({"Connect AML", "AML Found", "AML Found"}, lstCaptions)
    End Sub

    ''' <summary>File > Exit is clicked while the download holds the comm port open: it must do nothing.</summary>
    <Fact>
    Public Sub DownloadStoresTheRecordsInTheAMLAndExitWaitsForThePort()
        ' When the warning box appears, mid-download, Exit is clicked. The test then needs the
        ' download to finish and every record to be stored.
        Dim lstCaptions = Download(strRecords, Sub(frmBox, frm)
                                                   If frmBox.Text = "NO NOT DISRUPT THIS PROCESS!" Then frm.ExitToolStripMenuItem.PerformClick()
                                               End Sub)
        Assert.Equal("Download Complete!", lstCaptions.Last())
        Assert.Equal(strRecords, File.ReadAllLines(lnkAML.strImageFile))
    End Sub

    <Fact>
    Public Sub RecordWithBadChecksumEndsInProcessingErrorAndNothingIsStored()
        Dim strSpoiled() As String = CType(strRecords.Clone(), String())
        strSpoiled(1) = strSpoiled(1).Substring(0, strSpoiled(1).Length - 2) & "29"
        Dim lstCaptions = Download(strSpoiled)
        Assert.Equal("Processing Error", lstCaptions.Last())
        ' The file was deleted before this test, so its absence shows that no record was stored.
        Assert.False(File.Exists(lnkAML.strImageFile))
    End Sub

    Private Function Download(ByVal strHEXLines() As String, Optional ByVal actAnswer As Action(Of Form, frmMain) = Nothing) As List(Of String)
        Dim strHEXFile As String = Path.Combine(Path.GetTempPath(), "firmware-test.hex")
        File.WriteAllLines(strHEXFile, strHEXLines)
        Return RunFrmMain(Sub(frm)
                              frm.txtHEXFile2Download.Text = strHEXFile
                              frm.btnDownload.PerformClick()
                          End Sub, actAnswer)
    End Function
End Class
