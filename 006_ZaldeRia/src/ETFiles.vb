Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Security.Permissions
Imports ESRI.ArcGIS.Framework


Module ETFiles

#Region " API Declarations "
    Private Const MAX_PATH As Short = 260
    Private Declare Function GetTempPath Lib "kernel32" _
        Alias "GetTempPathA" (ByVal nBufferLength As Integer, _
        ByVal lpBuffer As String) As Integer
#End Region

#Region " Read functions for file paths "
    ''' <summary>Read the temp path from the settings file, and if not found, set a good value from the system files, as best we can. </summary>
    Friend Function ET_GetTempPath() As String
        Dim sOutput As String = String.Empty
        Dim stat As Boolean
        Dim di As IO.DirectoryInfo
        Try
            'get the temp path from our app settings
            sOutput = ET_ReadSetting("TempPath")
            If sOutput = String.Empty Then
                stat = ET_SetWinTempPath()
                'get the value
                sOutput = ET_ReadSetting("TempPath")
            Else
                'check if that directory exists, if not reset folder names
                di = My.Computer.FileSystem.GetDirectoryInfo(sOutput)
                ' A path that cannot be parsed throws instead and lands in the Catch, which
                ' returns an empty string.
                If di.Exists = False Then
                    stat = ET_SetWinTempPath()
                    'get the value
                    sOutput = ET_ReadSetting("TempPath")
                End If
            End If

            ' If ET_SetWinTempPath failed, the reread gives the old missing folder or an empty
            ' string, so callers must handle both.
            Return sOutput
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>Set the temp path setting to the system temp folder.</summary>
    Friend Function ET_SetWinTempPath() As Boolean
        Dim sPath As String
        Dim d As IO.DirectoryInfo

        Try
            sPath = My.Computer.FileSystem.SpecialDirectories.Temp
            d = My.Computer.FileSystem.GetDirectoryInfo(sPath)
            'not doing a lot of error checking, but make the user aware it may be a problem
            If (d.Attributes And IO.FileAttributes.ReadOnly) > 0 Then
                MsgBox("Could not set temp folder!!! Please use the Settings menu item to set it to a writable location")
                Return False
            End If

            ET_WriteSetting("TempPath", sPath)
            Return True
        Catch
            Return False
        End Try
    End Function

#End Region
#Region " Read functions for ET settings file "

    Public Function ET_GetWinTempPath() As String
        Dim pPath As String = New String(Chr(0), MAX_PATH)
        Dim Ret As Long
        Dim sOutput As String

        Try
            Ret = GetTempPath(MAX_PATH, pPath)
            ' Zero is the API's failure result; Nothing is returned then, not an empty string.
            If Ret <> 0 Then
                ' The API fills the buffer from the start, so the path is everything before the
                ' first null left from the initial padding.
                sOutput = Left(pPath, InStr(pPath, Chr(0)) - 1)
                Return sOutput
            Else
                Return Nothing
            End If

        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>Return the current value of the specified setting....we will be writing settings to a text file in local app data</summary>
    Friend Function ET_ReadSetting(ByVal sName As String) As String
        Dim sOutput As String = String.Empty
        Dim sSplit() As String
        Dim pInfo As IO.FileInfo

        Try
            'set path, verify it exists
            Dim CFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            ' This path must match the one in ET_WriteSetting, or settings written there would
            ' never be found here.
            Dim sPath As String = CFolder + "\MiviLin\FenlaNia\ETS_data.cfg"
            pInfo = New IO.FileInfo(sPath)
            If pInfo.Exists Then

                'open file to beginning
                Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(sPath)
                    MyReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                    MyReader.SetDelimiters("=")
                    'Loop thru til find name, val is the next one
                    While Not MyReader.EndOfData
                        sSplit = MyReader.ReadFields()
                        ' No Exit is taken, so if a name appears twice the last line wins. A line
                        ' with no "=" yields one field, and sSplit(1) then throws, so the whole
                        ' read returns an empty string.
                        If sSplit(0) = sName Then
                            sOutput = sSplit(1)
                        End If
                    End While
                End Using
            End If

            'return
            Return sOutput
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>Write specified string to settings file</summary>
    Friend Function ET_WriteSetting(ByVal sName As String, ByVal sValue As String) As Boolean
        Dim pInfo As IO.FileInfo
        Dim pDictionary As Dictionary(Of String, String)
        Dim bFound As Boolean
        'key for current item in enumeration
        Dim pKey As String

        Try
            Dim CFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim sPath As String = CFolder + "\MiviLin\FenlaNia\ETS_data.cfg"
            'set flag for existence
            pInfo = New IO.FileInfo(sPath)
            'create class
            pDictionary = New Dictionary(Of String, String)()
            bFound = False

            'if file exist....read values from the file into the dictionary so we can update 
            'the value and then write the file back out.
            If pInfo.Exists Then
                'open file to beginning
                Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(sPath)
                    MyReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                    MyReader.SetDelimiters("=")
                    Dim pSplit As String()
                    'read file and add each entry to dictionary
                    While Not (MyReader.EndOfData)
                        pSplit = MyReader.ReadFields
                        ' A duplicate name or a line without "=" throws here, so the call returns
                        ' False and the file is left as it was. Only the text up to a second "="
                        ' is kept, so the rest of such a value is lost on rewrite.
                        pDictionary.Add(pSplit(0), pSplit(1))
                    End While

                End Using

                'check if the key already exist, if it does, then update it
                For Each pKey In pDictionary.Keys
                    ' Exit For must follow the assignment: on .NET Framework 4.0, changing a value
                    ' bumps the dictionary's version, so continuing the enumeration would throw.
                    If pKey = sName Then
                        pDictionary.Item(pKey) = sValue
                        bFound = True
                        Exit For
                    End If
                Next pKey

                'if we never found the key, then add it
                If bFound = False Then
                    pDictionary.Add(sName, sValue)
                End If

                'kill the file, otherwise, we'll keep adding and adding
                My.Computer.FileSystem.DeleteFile(sPath)


                'now create a new file so we remove compy controls that may be on the file
                Using pStreamWriter As StreamWriter = System.IO.File.CreateText(sPath)
                    For Each pKey In pDictionary.Keys
                        pStreamWriter.WriteLine(pKey & "=" & pDictionary.Item(pKey))
                    Next
                End Using

            Else
                'just create the directory, then write out the file
                Dim pDirInfo As DirectoryInfo = New DirectoryInfo(CFolder)
                ' Creates both folder levels in one call, and does nothing harmful if they already
                ' exist.
                pDirInfo.CreateSubdirectory("MiviLin\FenlaNia")

                Using pStreamWriter As StreamWriter = System.IO.File.CreateText(sPath)
                    pStreamWriter.WriteLine(sName & "=" & sValue)
                End Using
            End If

            Return True
        Catch
            Return False
        End Try
    End Function
#End Region

#Region " Read and Write functions to my .cfg (already exists for install) "

    Friend Function ETS_WriteCfg(ByVal sNom As String, ByVal sName As String, ByVal sComp As String) As Boolean
        Dim pInfo As IO.FileInfo
        Dim di As IO.DirectoryInfo

        Try
            Dim sTemp As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Dim sPath As String = sTemp + "\MiviLin\FenlaNia\Install\FenlaNia.cfg"
            pInfo = New IO.FileInfo(sPath)

            'if file exist....delete it, we always want the latest settings
            If pInfo.Exists Then
                ' The record is rewritten in full on every call, so only the latest three values
                ' are kept.
                pInfo.Delete()
            End If

            'check directories exist
            sPath = sTemp + "\MiviLin"
            di = New IO.DirectoryInfo(sPath)
            If di.Exists = False Then
                di.CreateSubdirectory("MiviLin")
            End If
            di = New IO.DirectoryInfo(sPath)
            sPath = sPath & "\FenlaNia"
            If di.Exists = False Then
                di.CreateSubdirectory("FenlaNia")
            End If
            di = New IO.DirectoryInfo(sPath)
            sPath = sPath & "\Install"
            If di.Exists = False Then
                di.CreateSubdirectory("Install")
            End If

            'create the file
            sPath = sPath & "\FenlaNia.cfg"
            Using sWriter As StreamWriter = System.IO.File.CreateText(sPath)
                ' Line order is the contract with ETS_ReadCfg: first line is returned, second
                ' fills sName, third fills sComp.
                sWriter.WriteLine(sNom)
                sWriter.WriteLine(sName)
                sWriter.WriteLine(sComp)
            End Using

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>Reads the install .cfg file; returns its first line, or "xxx" if it is missing, empty or incomplete</summary>
    Friend Function ETS_ReadCfg(ByRef sName As String, ByRef sComp As String) As String
        Dim lLineCounter As Long
        Dim sNom As String = "xxx"
        Dim pInfo As IO.FileInfo

        Try
            Dim cFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Dim sPath As String = cFolder + "\MiviLin\FenlaNia\Install\FenlaNia.cfg"
            pInfo = New IO.FileInfo(sPath)

            If pInfo.Exists Then
                'open descriptive file to beginning
                Dim oReader As StreamReader = pInfo.OpenText()

                'go thru until we reach end of file
                lLineCounter = 0
                ' sName and sComp are ByRef and only assigned when their lines exist, so a short
                ' file leaves the caller's values unchanged.
                Do While oReader.Peek >= 0
                    If lLineCounter = 0 Then
                        sNom = oReader.ReadLine
                    ElseIf lLineCounter = 1 Then
                        sName = oReader.ReadLine
                    ElseIf lLineCounter = 2 Then
                        sComp = oReader.ReadLine
                    End If

                    lLineCounter = lLineCounter + 1
                Loop
                oReader.Close()

                ' Exactly three lines are required; fewer gives "xxx" even if the first line holds
                ' a value.
                If lLineCounter = 3 Then
                    ' A first line of only spaces counts as empty.
                    If Len(Trim(sNom)) = 0 Then
                        'this fileName is empty or not supposed to be sent
                        Return ("xxx")
                    Else
                        Return (sNom)
                    End If
                Else
                    Return ("xxx")
                End If

            End If
            Return ("xxx")
        Catch
            Return ("xxx")
        End Try
    End Function
#End Region

End Module
