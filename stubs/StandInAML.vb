' Stand-in for the AML instrument, for runs and tests without the device. It answers frmMain's side of the
' exchange on a comm port at 115200 baud, 8 data bits, no parity, one stop bit:
'  - in operate mode it sends a status line ("#BA") followed by the "OK>" prompt twice a second;
'  - a line (CR LF) is answered with "OK>"; "39" re-initializes, "02" is the final confirmation of an upgrade;
'  - "40 " & Chr(16) starts the routine that receives HEX lines: ACK, then ACK for each well formed Intel HEX
'    record with a right checksum, NAK (and the routine ends, nothing stored) for any other;
'  - once the end-of-file record is acknowledged, it stores the records in the image file, powers off for a
'    few seconds and comes back in operate mode.
' Usage: mono StandInAML.exe PORT IMAGEFILE (stubs/aml-link.sh starts it on a virtual comm port).
Module modStandInAML
    Const ACK As Byte = &H6
    Const NAK As Byte = &H15
    Const POWER_OFF_TIME As Integer = 3000          'Milliseconds of silence while the AML powers off and back on

    Dim SerialPort As System.IO.Ports.SerialPort
    Dim strImageFile As String
    Dim blnOperateMode As Boolean = True            'Status lines are sent only in operate mode
    Dim objWriteLock As New Object                  'Keeps status lines and answers from interleaving

    Sub Main(ByVal strArgs() As String)
        Dim strCommand As String
        strImageFile = strArgs(1)
        SerialPort = New System.IO.Ports.SerialPort(strArgs(0), 115200, System.IO.Ports.Parity.None, 8, System.IO.Ports.StopBits.One)
        SerialPort.Open()
        Dim thrStatus As New System.Threading.Thread(AddressOf SendStatusLines)
        thrStatus.IsBackground = True
        thrStatus.Start()
        Console.WriteLine("Stand-in AML ready on " & strArgs(0))
        Do
            strCommand = ReadUntil(Chr(10), Chr(16))    'A command line ends in CR LF, command 40 in Chr(16)
            If strCommand.EndsWith(Chr(16)) Then
                If strCommand.Trim(Chr(16), " "c) = "40" Then
                    Call ReceiveHEXFile()
                End If
            Else
                If strCommand.Trim() = "02" Then
                    Console.WriteLine("The firmware upgrade was confirmed (command 02)")
                End If
                Call WriteAnswer("OK>")                 'Every command line, "39" (re-initialize) included, ends at the prompt
            End If
        Loop
    End Sub

    Private Sub SendStatusLines()
        Do
            SyncLock objWriteLock
                If blnOperateMode Then
                    SerialPort.Write("#BA" & vbCrLf & "OK>")
                End If
            End SyncLock
            System.Threading.Thread.Sleep(500)
        Loop
    End Sub

    Private Sub WriteAnswer(ByVal strAnswer As String)
        SyncLock objWriteLock
            SerialPort.Write(strAnswer)
        End SyncLock
    End Sub

    Private Function ReadUntil(ByVal ParamArray chrEnds() As Char) As String
        Dim strRead As New System.Text.StringBuilder
        Dim chrOne As Char
        Do
            chrOne = Chr(SerialPort.ReadByte())
            strRead.Append(chrOne)
        Loop Until Array.IndexOf(chrEnds, chrOne) >= 0
        Return strRead.ToString()
    End Function

    Private Sub ReceiveHEXFile()
        Dim lstRecords As New List(Of String)
        Dim strRecord As String
        SyncLock objWriteLock
            blnOperateMode = False                      'No status lines while the routine runs
            SerialPort.BaseStream.WriteByte(ACK)
        End SyncLock
        Console.WriteLine("Command 40: receiving HEX lines")
        Do
            strRecord = ReadUntil(Chr(10)).TrimEnd(Chr(13), Chr(10))
            If Not RecordIsValid(strRecord) Then
                SerialPort.BaseStream.WriteByte(NAK)
                Console.WriteLine("Record " & (lstRecords.Count + 1) & " refused (" & strRecord & "); nothing stored")
                blnOperateMode = True
                Exit Sub
            End If
            lstRecords.Add(strRecord)
            SerialPort.BaseStream.WriteByte(ACK)
        Loop Until strRecord.Substring(7, 2) = "01"   'Record type 01 is the end of the file
        System.IO.File.WriteAllLines(strImageFile, lstRecords)
        Console.WriteLine("Image of " & lstRecords.Count & " records stored in " & strImageFile & "; powering off")
        System.Threading.Thread.Sleep(POWER_OFF_TIME)
        SerialPort.DiscardInBuffer()                    'What came while powered off is lost
        blnOperateMode = True
        Console.WriteLine("Powered on in operate mode")
    End Sub

    ''' <summary>
    ''' An Intel HEX record: ":" then hex digit pairs of byte count, address (2 bytes), record type, the data
    ''' and a checksum that brings the sum of all these bytes to zero.
    ''' </summary>
    Private Function RecordIsValid(ByVal strRecord As String) As Boolean
        Dim intSum As Integer = 0
        Dim i As Integer
        If strRecord.Length < 11 OrElse Not strRecord.StartsWith(":") OrElse Not strRecord.Substring(1).All(AddressOf Uri.IsHexDigit) Then
            Return False
        End If
        If Convert.ToInt32(strRecord.Substring(1, 2), 16) * 2 + 11 <> strRecord.Length Then
            Return False                                'The byte count does not match the data
        End If
        For i = 1 To strRecord.Length - 2 Step 2
            intSum = intSum + Convert.ToInt32(strRecord.Substring(i, 2), 16)
        Next
        Return (intSum And &HFF) = 0
    End Function
End Module
