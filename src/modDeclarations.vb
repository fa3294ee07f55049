' Holds shared port and startup-path settings, storing the startup path as the one line of a
' settings file beside the executable.
Imports System
Imports System.IO

Module modDeclarations
    ''' <summary>
    ''' Appended directly to strExecutablePath, which must be set before either settings routine
    ''' runs.
    ''' </summary>
    Public strSettingsFileName As String = "\Settings.config"

    Public strActiveCommPort As String
    Public strStartupPathFile As String
    Public strExecutablePath As String
    Public strCommPort As String

    ''' <summary>
    ''' ASCII acknowledge and negative-acknowledge control codes.
    ''' </summary>
    Public Const ACK As Int32 = &H6
    Public Const NAK As Int32 = &H15

    Public Sub WriteSettings()
        Dim strWriteLine As String
        strWriteLine = strStartupPathFile & vbCrLf
        ' False overwrites any existing file.
        Using fileOut As StreamWriter = New StreamWriter(strExecutablePath & strSettingsFileName, False)
            fileOut.Write(strWriteLine)
            fileOut.Close()
        End Using
    End Sub

    Public Sub ReadSettings()

        Try
            Using objReader As StreamReader = New StreamReader(strExecutablePath & strSettingsFileName, False)
                strStartupPathFile = objReader.ReadLine()
                objReader.Close()
            End Using
        Catch ex As Exception
            ' Any read failure, such as a missing file, blanks the path and writes a fresh file.
            strStartupPathFile = ""
            WriteSettings()
        End Try
    End Sub

End Module
