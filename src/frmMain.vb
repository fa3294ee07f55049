Option Explicit On
Public Class frmMain

    Dim blnAMLFoundInOperateMode As Boolean = False  'Flag used when only looking for the AML in "Operate" (not "Initialize") mode.
    Dim blnAMLSearchKeyTimeout As Boolean            'Flag used when searching to see if the AML has been found in response to a key press
    Dim blnNoCommPortsFound As Boolean               'Flag used to indicate to the program that there are no comm. ports on the computer.
    Dim strPorts() As String = System.IO.Ports.SerialPort.GetPortNames  'Get the available comm ports to the AML
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strExecutablePath = Application.StartupPath
        If Not System.IO.File.Exists(strExecutablePath & strSettingsFileName) Then   'Create the settings file if it is missing
            strStartupPathFile = ""
            Call WriteSettings()
        End If
        Call ReadSettings()   'Read the settings file (for HEX file startup path).
    End Sub
    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        MessageBox.Show("Make sure the AML is powered on and connected to a working comm port on this PC.", "Connect AML", MessageBoxButtons.OK, MessageBoxIcon.Information)
        If strPorts.Length = 0 Then                                        'Make sure comm ports are found
            Me.Text = "FG AML Firmware Loader - Comm Port: None Found     Version 1.0"
            blnNoCommPortsFound = True
            Call ShowNoCommPortsWarning()
        ElseIf AMLFound() = True Then                        'Make sure an AML is found
            Me.Text = "FG AML Firmware Loader - Comm Port: " & strActiveCommPort & "     Version 1.5"
            MessageBox.Show("An AML was found on Comm Port: " & strActiveCommPort, "AML Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Call ShowNoAMLWarning()
        End If
        txtHEXFile2Download.Text = strStartupPathFile    'Get the file path to populate the top of the dialog box
    End Sub
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog.Filter = "(HEX Files)|*.hex|(All files)|*.*"
        OpenFileDialog.InitialDirectory = strStartupPathFile
        If OpenFileDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            txtHEXFile2Download.Text = OpenFileDialog.FileName
            strStartupPathFile = OpenFileDialog.FileName      'Save the change to the global variable (keep as start up path)
            Call WriteSettings()                              'Write to the settings file in case it changed
        End If
    End Sub
    Private Sub btnFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileBrowse.Click
        OpenToolStripMenuItem_Click(sender, e)
    End Sub
    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        Dim i As Integer
        Dim k As Integer
        Dim intFileLines As Integer
        Dim strPath2Filename As String = txtHEXFile2Download.Text  'Create a local variable to hold the file path + name to download for error handling
        Dim strReadAfterCmd As String
        Dim strFullStringFromPC2AML As String
        Dim objFileReaderObj As System.IO.StreamReader = Nothing
        Dim strResponseBackFromPC2AML As String
        If Not System.IO.File.Exists(strPath2Filename) Then
            MessageBox.Show("The file specified for download to the AML was not found.", "File Not Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf blnNoCommPortsFound = True Then
            Call ShowNoCommPortsWarning()
        ElseIf strActiveCommPort = "" Then
            Call ShowNoAMLWarning()
        Else
            Try                                                     'Open the comm port to the AML
                SerialPort.Open()
            Catch ex As Exception
                MessageBox.Show("Unable to open Comm Port: " & SerialPort.PortName, "Comm Port Open Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            Try
                Call EnableScreenobjects(False)                     'Disable some screen components to disallow them to be clicked
                intFileLines = System.IO.File.ReadAllLines(strPath2Filename).Length 'Get the total number of lines in the file.
                ProgressBar.Maximum = intFileLines                  'Set the progress bar parameters
                ProgressBar.Minimum = 0
                i = 0                                               'Set the counter to track the line number in the file
                objFileReaderObj = My.Computer.FileSystem.OpenTextFileReader(strPath2Filename) 'Open the file for reading
                SerialPort.DiscardInBuffer()                        'BEGIN THE SEARCH FOR THE AML
                SerialPort.Write("")
                System.Threading.Thread.Sleep(2000)
                strResponseBackFromPC2AML = SerialPort.ReadExisting()
                If Not strResponseBackFromPC2AML.Contains("OK>") Then
                    SerialPort.Write(vbCrLf)                        'Send a CR for the AML to respond with the initial return "OK>"
                    System.Threading.Thread.Sleep(1500)
                    strResponseBackFromPC2AML = SerialPort.ReadExisting()
                    If Not strResponseBackFromPC2AML.Contains("OK>") Then
                        SerialPort.Close()
                        MessageBox.Show("The program was unable to receive confirmation from the AML that the unit is ready to receive data.", "Download Mode Not Detected", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Try
                    End If
                Else
                    blnAMLFoundInOperateMode = True  'AML was in OPERATIONAL Mode when known to be in INITIALIZE Mode (to download firmware)
                End If                                              'END THE SEARCH FOR THE AML
                strFullStringFromPC2AML = "40 " & Chr(16)           'COMMAND 40 STARTS THE EXTERNAL ROUTINE TO RECEIVE HEX FILE LINES PER AML COMMANDS PROTOCOL
                SerialPort.Write(strFullStringFromPC2AML)
                If Not GetAMLCommand40Return() Then
                    MessageBox.Show("An acknowledgement was not returned from the AML in response to the download command.", "Comm Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Try
                End If
                MessageBox.Show("W A R N I N G: It is extremely important that the AML is NOT interrupted during the program download.", "NO NOT DISRUPT THIS PROCESS!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Do                                                  'Read in each line from the HEX file, send it to the AML, and update the progress bar
                    strReadAfterCmd = objFileReaderObj.ReadLine() & vbCrLf    'Get one line from the file stream and add the CR + LF for the AML
                    SerialPort.Write(strReadAfterCmd)               'Send one HEX file line (+ CR + LF) to the AML.
                    If Not GetAMLReturn() Then                      'The AML sends back an acknowledgement for each line successfully processed.
                        MessageBox.Show("There has been an error processing data to send to the AML.", "Processing Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Try
                    Else
                        i = i + 1                                   'Increment the counter to update the progress bar.
                        ProgressBar.Value = i
                        ProgressBar.Refresh()
                        Application.DoEvents()
                    End If
                Loop Until objFileReaderObj.EndOfStream = True      'The loop ends when the last line of the file was sent to the AML and acknowledged
                For k = 0 To 11
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                Next
                strFullStringFromPC2AML = "The file has been successfully stored to the AML's memory. The AML will now power itself off." & vbCrLf _
                & "WARNING: The AML needs to be powered on before ending this program!" & vbCrLf _
                & "Turn the AML back on and after the AML has returned to the operating screen, click the <OK> button below " 'Alert the user to power the AML back on
                MessageBox.Show(strFullStringFromPC2AML, "File Transmission Successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Cursor = Cursors.WaitCursor  'Change the pointer to the "Waiting" pointer
                System.Threading.Thread.Sleep(8000)  'AML needs to be powered on again at this point in the program.
                SerialPort.DiscardInBuffer()
                SerialPort.Write("")
                System.Threading.Thread.Sleep(2000)
                strResponseBackFromPC2AML = SerialPort.ReadExisting()
                Cursor = Cursors.Default  'Change the pointer back to the "default" pointer
                If Not strResponseBackFromPC2AML.Contains("OK>") Then
                    MessageBox.Show("There has been an error in attempting to initialize the AML after a program download.  Please contact Fabrikam Gauges for assistance.", "Processing Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Try
                End If
                SerialPort.DiscardInBuffer()
                SerialPort.Write("39" & vbCrLf)                  'Re-initialize the AML
                System.Threading.Thread.Sleep(4000)
                strResponseBackFromPC2AML = SerialPort.ReadExisting()
                If Not strResponseBackFromPC2AML.Contains("OK>") Then
                    MessageBox.Show("A confirmation to the AML initialize request was not received.  Please contact Fabrikam Gauges for assistance.", "Processing Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Try
                End If
                SerialPort.Write("02" & vbCrLf)                  'Send the final confirmation the firmware upgrade was successful
                MessageBox.Show("The AML firmware upgrade has been successfully completed.  The AML will re-start using the new firmware.", "Download Complete!", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("There has been an error processing data to send to the AML. Error message: " & ex.Message, "Processing Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If objFileReaderObj IsNot Nothing Then
                    objFileReaderObj.Close()
                End If
                EnableScreenobjects(True)
                If SerialPort.IsOpen = True Then
                    SerialPort.Close()
                End If
            End Try
        End If
    End Sub
    Private Function GetAMLCommand40Return() As Boolean
        Dim strReturnFromAML(0) As Char
        SerialPort.ReadTimeout = 5000
        Try
            SerialPort.Read(strReturnFromAML, 0, 1)        'Get response from AML after command 40 is sent
            Do Until Asc(strReturnFromAML(0)) = ACK 'Loop until an ACK is returned
                SerialPort.Read(strReturnFromAML, 0, 1)
                Application.DoEvents()
            Loop
            Return True
        Catch ex As Exception
            Exit Function
        End Try
    End Function
    Private Function GetAMLReturn() As Boolean
        Dim strOneByteFromComPort(0) As Char
        Try
            SerialPort.ReadTimeout = 7000                       'Wait 7 seconds for a response from the AML
            SerialPort.Read(strOneByteFromComPort, 0, 1)
            SerialPort.DiscardInBuffer()                        'Don't care about any other data the AML may send back after the return from this HEX file line
            If Asc(strOneByteFromComPort(0)) = ACK Then
                Return True
            End If
            Return False                                        'Return a FAIL, the AML didn't respond with an ACK character
        Catch ex As Exception
            Exit Function
        End Try
    End Function
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SerialPort.Close()
    End Sub
    Private Sub EnableScreenobjects(ByVal blnEnabled As Boolean)
        ProgressBar.Value = 0
        btnDownload.Enabled = blnEnabled
        btnFileBrowse.Enabled = blnEnabled
        MenuStrip1.Enabled = blnEnabled
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        If SerialPort.IsOpen = False Then   'Only exit when the Comm Port is not in use
            Environment.Exit(0)
        End If
    End Sub
    Private Function AMLInOperateMode() As Boolean
        Dim strLineFromAML As String  'Found that the new (1.2) AMLs include a string of characters after a "12" is sent.
        Dim blnReturnFromAMLinOperateMode As Boolean = False
        SerialPort.DiscardInBuffer()
        SerialPort.ReadTimeout = 5000                       'Wait 5 seconds for a response from the AML
        tmrAMLSearchKeyTimer.Interval = 4000
        tmrAMLSearchKeyTimer.Enabled = True
        Try
            Do
                strLineFromAML = SerialPort.ReadLine()
                If strLineFromAML.Contains("#BA") Then
                    blnReturnFromAMLinOperateMode = True
                    Exit Do
                End If
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            Loop Until blnAMLSearchKeyTimeout = True
        Catch ex As Exception
            tmrAMLSearchKeyTimer.Enabled = False
            blnAMLSearchKeyTimeout = False                  'Leave no timeout behind for the next comm port
            Return False
        End Try
        tmrAMLSearchKeyTimer.Enabled = False
        SerialPort.DiscardInBuffer()
        blnAMLSearchKeyTimeout = False
        If blnReturnFromAMLinOperateMode = True Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function AMLFound() As Boolean
        SerialPort.BaudRate = 115200                          'Make sure port settings are AML friendly comm settings
        SerialPort.DataBits = 8
        SerialPort.StopBits = IO.Ports.StopBits.One
        SerialPort.Parity = IO.Ports.Parity.None
        strActiveCommPort = ""
        lblAMLSearch.Visible = True
        For Each strCommPort As String In strPorts            'Search all comm ports until an AML is found
            SerialPort.PortName = strCommPort                 'Set the comm port to the ith iteration
            Try
                SerialPort.Open()                             'Open the comm port
            Catch ex As Exception
                Continue For                                  'The comm port is in use or can't be opened, continue searching on the next one
            End Try
            lblAMLSearch.Text = "Searching for AML on " & strCommPort
            If AMLInOperateMode() = True Then         'Search for an AML
                SerialPort.Close()
                strActiveCommPort = strCommPort
                Exit For                                      'We found the AML, end the search
            End If
            SerialPort.Close()                                'Didn't find the AML, continue searching for it
            Do Until SerialPort.IsOpen = False
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            Loop
        Next
        lblAMLSearch.Visible = False
        If strActiveCommPort = "" Then
            Return False                                      'AML was not found
        Else
            Return True                                       'AML WAS FOUND
        End If
    End Function
    Private Sub tmrAMLSearchKeyTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAMLSearchKeyTimer.Tick
        tmrAMLSearchKeyTimer.Enabled = False
        blnAMLSearchKeyTimeout = True    'Quit looking for an AML and go onto the next comm port
    End Sub
    Private Sub ShowNoCommPortsWarning()
        MessageBox.Show("No comm ports were found on this computer.  Downloading to the AML is not possible.", "No Comm Ports Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    Private Sub ShowNoAMLWarning()
        MessageBox.Show("An AML was not detected on this computer.  Make sure you have the AML connected to a valid comm port and powered on.", "No AML Was Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    Private Sub SearchForAMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchForAMLToolStripMenuItem.Click
        If AMLFound() = True Then                        'Make sure an AML is found
            Me.Text = "FG AML Firmware Loader - Comm Port: " & strActiveCommPort & "     Version 1.2"
            MessageBox.Show("An AML was found on Comm Port: " & strActiveCommPort, "AML Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Call ShowNoAMLWarning()
        End If
    End Sub
End Class
