' Keeps a plain-text log named ETS_Log.txt in the folder returned by ETS_AppFolder: one function
' appends an entry, one resets the file, one reads it all back. The writer and the reset each
' create the file with the same header (a title with the current date and time, then a blank line)
' when it is missing, so the calls can come in any order. All three return False instead of
' throwing; the writer and the reset show a message box on failure, while the reader fails
' silently.
Imports FenlaNia
Imports System.IO

Namespace Global.App
Module LogFile

#Region "UDFs"
    Function ET_WriteLogEntry(ByRef sMessage As String, ByRef sFunction As String, ByRef bDate As Boolean) As Boolean
        'Purpose:   Write to the current Log file.

        'Inputs:    sMessage: Message to be written to the log
        '           sFunction: Function or DLL name where the code is executed
        '           bDate: Controls whether a date stamp is written to the log

        'Outputs:   True or False

        Try
            ' The folder string is joined straight to the file name, so it must already end in a
            ' path separator for the log to land inside that folder.
            Dim sLogPath As String = ETS_AppFolder()
            Dim sLogFile As String = sLogPath & "ETS_Log.txt"
            Dim oDir As New DirectoryInfo(sLogPath)
            ' Goes on only when the path names a directory; otherwise the user is told and nothing
            ' is written.
            If Not ((oDir.Attributes And FileAttributes.Directory) = FileAttributes.Directory) Then
                Dim iRes As MsgBoxResult
                iRes = MsgBox("Access denied to folder: " & vbCrLf & sLogPath, MsgBoxStyle.OkOnly)
                Return False
            End If

            Dim oFile As New FileInfo(sLogFile)
            If oFile.Exists = False Then
                Using sw As StreamWriter = File.CreateText(sLogFile)
                    sw.WriteLine("ET GeoWizards Log File: " & CStr(Today) & " " & CStr(TimeOfDay))
                    sw.WriteLine("")
                    sw.Close()
                End Using
            End If

            ' A new FileInfo is taken because the earlier one cached its state before the file may
            ' have been created just above.
            oFile = New FileInfo(sLogFile)
            If oFile.IsReadOnly Then
                MsgBox("The log file is read only: " & vbCrLf & sLogFile, vbInformation)
                Return False
            End If

            ' Each entry is one line; with bDate set, message "Start" and function "Clip" give
            ' "Start: Clip" followed by today's date and the time of day.
            Using sw As StreamWriter = File.AppendText(sLogFile)
                If bDate Then
                    sw.WriteLine(sMessage & ": " & sFunction & " " & CStr(Today) & " " & CStr(TimeOfDay))
                Else
                    sw.WriteLine(sMessage & ": " & sFunction)
                End If
                sw.Close()
            End Using

            Return True
        Catch
            Dim iRes As MsgBoxResult
            iRes = MsgBox("An error occured writing to the log file:" & vbCrLf & vbCrLf & " Please report this error to ET Geowizards Technical Support.", vbInformation)
            Return False
        End Try
    End Function

    Function ET_ClearLog() As Boolean
        'Purpose:   Delete the existing log file.

        'Outputs:   Delete the old log file in the application folder.

        Try
            Dim oFile As FileInfo
            Dim sLogPath As String = ETS_AppFolder()
            Dim sLogFile As String = ETS_AppFolder() & "ETS_Log.txt"
            oFile = New FileInfo(sLogFile)

            Dim oDir As New DirectoryInfo(sLogPath)
            ' An existing writable file is not deleted but truncated by File.CreateText and given
            ' a fresh header.
            If oFile.Exists Then
                If Not oFile.IsReadOnly Then
                    Using sw As StreamWriter = File.CreateText(sLogFile)
                        sw.WriteLine("ET GeoWizards Log File: " & CStr(Today) & " " & CStr(TimeOfDay))
                        sw.WriteLine("")
                        sw.Close()
                    End Using
                Else
                    Dim iRes As MsgBoxResult
                    iRes = MsgBox("The log file is read only.", MsgBoxStyle.OkOnly)
                    Return False
                End If
            Else
                ' With no file yet, the folder's read-only flag is checked before one is created;
                ' True comes back whether the file was reset or newly made.
                If (oDir.Attributes And FileAttributes.ReadOnly) > 0 Then
                    MsgBox("Access denied to folder.", MsgBoxStyle.OkOnly)
                    Return False
                End If
                Using sw As StreamWriter = File.CreateText(sLogFile)
                    sw.WriteLine("ET GeoWizards Log File: " & CStr(Today) & " " & CStr(TimeOfDay))
                    sw.WriteLine("")
                    sw.Close()
                End Using
            End If
            Return True
        Catch
            Dim iRes As MsgBoxResult
            iRes = MsgBox("An error occured clearing the log file:" & vbCrLf & vbCrLf & " Please report this error to ET Geowizards Technical Support.", MsgBoxStyle.OkOnly)
            Return False
        End Try
    End Function

    Function ET_ReadLog(ByRef strLog As String) As Boolean
        'Purpose:   Read the Log File

        'Inputs:    None

        'Outputs:   Log file contents

        Dim strTotalLog As String
        strTotalLog = String.Empty

        Try

            Dim sLogPath As String = ETS_AppFolder()
            Dim sLogFile As String = ETS_AppFolder() & "ETS_Log.txt"

            Dim oFile As FileInfo
            oFile = New FileInfo(sLogFile)

            If oFile.Exists Then

                Dim sr As StreamReader = oFile.OpenText()

                While sr.Peek() >= 0
                    ' A carriage return goes before every line, so two lines A and B give CR A CR
                    ' B, with a leading CR and no line feeds.
                    strTotalLog = strTotalLog & Chr(13) & sr.ReadLine
                End While

                sr.Close()
                ' strLog is set only here; when the file is missing or reading fails it keeps what
                ' the caller passed in.
                strLog = strTotalLog
                Return True

            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

End Module
End Namespace
