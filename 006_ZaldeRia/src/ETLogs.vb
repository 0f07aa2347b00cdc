' Keeps a plain-text log file in the folder returned by ET_GetTempPath, under a fixed file name.
' Writing appends one line, first creating the file with a two-line header if it is absent.
' Clearing recreates the file with only that header, and reading returns a bounded number of lines
' joined into one string. Each function builds the path on its own and shares no state, so they
' can be called in any order. Write and clear report problems with a message box and return False
' instead of raising.
Option Strict Off
Option Explicit On

Imports ETSCommonApp.ETMessages
Imports ETSCommonApp.ETGlobal
Imports System.IO

Module ETLogs
    '------------------------------------------------------------------------------------
    'Purpose:   Function to write a string in the log file.
    '
    'Inputs:    sMessage. Text to write.
    '           sFunction. Name of the function calling ET_WriteLogEntry.
    '
    'Outputs:   Returns True if successful.
    '------------------------------------------------------------------------------------
    Public Function ET_WriteLogEntry(ByRef sMessage As String, ByRef sFunction As String, Optional ByVal bDate As Boolean = False) As Boolean

        Try
            Dim sTempFolder As String = ET_GetTempPath()
            Dim sLogFilePath As String = sTempFolder & "\FenlaNia.log"
            Dim fileLogFile As FileInfo
            Dim dirLogDirectory As New DirectoryInfo(sTempFolder)

            ' Only the directory's ReadOnly attribute flag is tested here; other causes of a
            ' failed write, such as missing permissions, surface as exceptions in the Catch below.
            If (dirLogDirectory.Attributes And FileAttributes.ReadOnly) > 0 Then
                MsgBox("The temp path folder is read-only!!!")
                ET_WriteLogEntry = False
                Exit Function
            End If

            fileLogFile = New FileInfo(sLogFilePath)

            If Not fileLogFile.Exists Then
                Using sw As StreamWriter = File.CreateText(sLogFilePath)
                    ' Under Option Strict Off, Today and TimeOfDay are converted to text
                    ' implicitly using the current culture's date and time formats.
                    sw.WriteLine("Begin log  Date: " & Today & "  Time: " & TimeOfDay)
                    sw.WriteLine("======================================================")
                    sw.Close()
                End Using
                ' A fresh FileInfo is needed because the earlier instance has already cached that
                ' the file did not exist, so its IsReadOnly would not describe the new file.
                fileLogFile = New FileInfo(sLogFilePath)
            End If

            If fileLogFile.IsReadOnly Then
                MsgBox("Log file is read only!!!")
                ET_WriteLogEntry = False
                Exit Function
            Else
                Using sw As StreamWriter = File.AppendText(sLogFilePath)
                    If bDate Then
                        ' Message and function name are separated by two spaces, so sMessage
                        ' "Saved" with sFunction "Save" produces "Saved  Save", followed by the
                        ' timestamp when bDate is True.
                        sw.WriteLine(sMessage & "  " & sFunction & "  Date: " & Today & "  Time: " & TimeOfDay)
                    Else
                        sw.WriteLine(sMessage & "  " & sFunction)
                    End If

                    sw.Close()
                End Using
            End If

            ET_WriteLogEntry = True
        Catch
            MsgBox("Error trying to write to log file!!!")
            ET_WriteLogEntry = False
        End Try

    End Function

    '------------------------------------------------------------------------------------
    'Purpose:   Function to clear the log file.
    '
    'Inputs:    None
    '
    'Outputs:   Returns True if successful.
    '------------------------------------------------------------------------------------
    Public Function ET_ClearLog() As Boolean

        Try
            Dim sTempFolder As String = ET_GetTempPath()
            Dim sLogFilePath As String = ET_GetTempPath() & "\FenlaNia.log"
            Dim fileLogFile As New FileInfo(sLogFilePath)
            Dim dirLogDirectory As New DirectoryInfo(sTempFolder)

            If fileLogFile.Exists Then
                If fileLogFile.IsReadOnly Then
                    MsgBox("Log file is read only!!!")
                    ET_ClearLog = False
                    Exit Function
                Else
                    ' File.CreateText overwrites an existing file, so this truncates the log to
                    ' just the header.
                    Using sw As StreamWriter = File.CreateText(sLogFilePath)
                        sw.WriteLine("Begin log  Date: " & Today & "  Time: " & TimeOfDay)
                        sw.WriteLine("======================================================")
                        sw.Close()
                    End Using
                End If
            Else
                ' The folder attribute matters only when the file must be newly created; an
                ' existing writable file is rewritten without this check.
                If (dirLogDirectory.Attributes And FileAttributes.ReadOnly) > 0 Then
                    MsgBox("The temp path folder is read-only!!!")
                    ET_ClearLog = False
                    Exit Function
                Else
                    Using sw As StreamWriter = File.CreateText(sLogFilePath)
                        sw.WriteLine("Begin log  Date: " & Today & "  Time: " & TimeOfDay)
                        sw.WriteLine("======================================================")
                        sw.Close()
                    End Using
                End If
            End If

            ET_ClearLog = True
        Catch
            MsgBox("Error trying to clear the log file!!!")
            ET_ClearLog = False
        End Try

    End Function

    '------------------------------------------------------------------------------------
    'Purpose:   Function to read the log file.
    '
    'Inputs:    strLog. Receives the text of the log file.
    '
    'Outputs:   Returns True if successful.
    '------------------------------------------------------------------------------------
    Public Function ET_ReadLog(ByRef strLog As String) As Boolean
        ET_ReadLog = False

        Dim sLine As String = String.Empty
        Dim intCounter As Integer = 0

        Try
            Dim sTempFolder As String = ET_GetTempPath()
            Dim sLogFilePath As String = ET_GetTempPath() & "\FenlaNia.log"
            Dim fileLogFile As New FileInfo(sLogFilePath)

            If fileLogFile.Exists Then
                Using sr As StreamReader = fileLogFile.OpenText()
                    While sr.Peek >= 0
                        ' A newline is prepended to every line, so the returned text starts with
                        ' an empty line.
                        sLine &= vbNewLine & sr.ReadLine()
                        If intCounter > 500 Then
                            strLog = sLine & vbNewLine & "Log file overloaded!" & vbNewLine & "Clean the log file now please!"
                            sr.Close()
                            ET_ReadLog = True
                            Exit Function
                        Else
                            intCounter += 1
                        End If
                    End While
                    sr.Close()
                End Using
                strLog = sLine
                ET_ReadLog = True
                Exit Function
            Else
                ' A missing file returns False and leaves strLog unchanged.
                ET_ReadLog = False
            End If
        Catch ex As Exception
            ' Read errors are swallowed silently, unlike in the write and clear functions, which
            ' show a message box.
            ET_ReadLog = False
        End Try
    End Function

End Module
