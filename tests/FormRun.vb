Imports System.Threading

''' <summary>
''' Runs frmMain as the program does (Load, then Shown with its AML search) on a thread of its own with its own
''' message loop, then the test's step on that thread, and closes the form. Each MessageBox or dialog that frmMain
''' shows is answered by a timer: its caption is recorded, the test's answer (if any) is called, and it is closed
''' if still open. Returns the captions in the order shown.
''' </summary>
Friend Module modFormRun
    Friend Function RunFrmMain(Optional ByVal actStep As Action(Of frmMain) = Nothing, Optional ByVal actAnswer As Action(Of Form, frmMain) = Nothing) As List(Of String)
        Dim lstCaptions As New List(Of String)
        Dim excFailure As Exception = Nothing
        Dim thrUI As New Thread(
            Sub()
                Dim frm As New frmMain
                Dim lstAnswered As New List(Of Form)
                Dim tmrAnswer As New System.Windows.Forms.Timer With {.Interval = 250}
                AddHandler tmrAnswer.Tick,
                    Sub()
                        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToArray()
                            If frmOpen IsNot frm AndAlso frmOpen.Visible AndAlso Not lstAnswered.Contains(frmOpen) Then
                                lstAnswered.Add(frmOpen)
                                AddHandler frmOpen.VisibleChanged, Sub() lstAnswered.Remove(frmOpen) 'A dialog may be shown again
                                lstCaptions.Add(frmOpen.Text)
                                Try
                                    If actAnswer IsNot Nothing Then actAnswer(frmOpen, frm)
                                Catch ex As Exception
                                    excFailure = ex
                                End Try
                                If frmOpen.Visible Then frmOpen.Close()
                            End If
                        Next
                    End Sub
                AddHandler frm.Shown,
                    Sub() frm.BeginInvoke(
                        Sub()
                            Try
                                If actStep IsNot Nothing Then actStep(frm)
                            Catch ex As Exception
                                excFailure = ex
                            End Try
                            frm.Close()
                        End Sub)
                tmrAnswer.Start()
                Application.Run(frm)
                tmrAnswer.Dispose()
            End Sub)
        thrUI.IsBackground = True
        thrUI.SetApartmentState(ApartmentState.STA)
        thrUI.Start()
        If Not thrUI.Join(TimeSpan.FromMinutes(2)) Then
            Throw New TimeoutException("frmMain did not close; boxes seen: " & String.Join(", ", lstCaptions))
        End If
        If excFailure IsNot Nothing Then Throw excFailure
        Return lstCaptions
    End Function

    ''' <summary>Settings.config beside the program, where frmMain_Load looks for it.</summary>
    Friend Function SettingsFile() As String
        Return IO.Path.Combine(Application.StartupPath, "Settings.config")
    End Function
End Module
