Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32
Imports ETSCommonApp

''' <summary>
''' Finds an external ETSRun.exe through an install path stored in the registry and runs it as a
''' hidden child process, either to check the license or to run a requested function. Success means
''' the child exits with code 0. Both runners call ETS_GetETS70RunEXE first, and an empty result
''' means nothing is started and False is returned. Errors are written to the log instead of being
''' raised.
''' </summary>
Friend Module ETS_Run
    Friend Function ETS_GetETS70RunEXE() As String
        Try

            Dim sbasefolder As String = ""
            Dim skeyname As String = "SOFTWARE\MiviLin\FenlaNia"
            Dim sValueName As String = "InstallPath"
            ' Both hives are read through the 64-bit registry view, and the current-user key is
            ' consulted only when the machine key or its InstallPath value is missing.
            Dim key As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
            Dim key1 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry64)

            key = key.OpenSubKey(skeyname)
            If Not key Is Nothing AndAlso Not key.GetValue(sValueName) Is Nothing Then
                sbasefolder = key.GetValue(sValueName).ToString
            Else
                key1 = key1.OpenSubKey(skeyname)
                If Not key1 Is Nothing AndAlso Not key1.GetValue(sValueName) Is Nothing Then
                    sbasefolder = key1.GetValue(sValueName).ToString
                End If
            End If
            ' With no registry value the base folder is empty and the path becomes "\ETSRun.exe",
            ' which the File.Exists check still governs.
            Dim srunEXE As String = sbasefolder & "\" & "ETSRun.exe"

            If File.Exists(srunEXE) = False Then
                ETLogs.ET_WriteLogEntry("ET Surface not installed or not correctly configured!", ETCommon.ET_GetVerString(), False)
                ETS_GetETS70RunEXE = ""
                Exit Function
            End If
            ETS_GetETS70RunEXE = srunEXE
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message + ETCommon.ET_GetVerString(), "GetETS70RunEXE", False)
            ETS_GetETS70RunEXE = ""
        End Try
    End Function
    ''' <summary>
    ''' Runs the executable with the single argument "IsLicensed" and treats exit code 0 as
    ''' licensed. When the executable is not found, no assignment happens and the function returns
    ''' its default, False.
    ''' </summary>
    Friend Function ETS_IsLicensed() As Boolean

        Try
            Dim longprocId As System.Int32
            Dim prExitCode As Integer
            Dim sExeName As String = ETS_GetETS70RunEXE()

            If Not sExeName = "" Then
                Dim fileToCopy As String = sExeName
                Dim fileTarget As String = "IsLicensed"
                Dim p As Process = New Process()
                p.StartInfo.FileName = fileToCopy
                p.StartInfo.Arguments = fileTarget
                p.StartInfo.UseShellExecute = False
                p.StartInfo.CreateNoWindow = True
                p.Start()
                longprocId = p.Id
                ' WaitForExit has no timeout, so the calling thread blocks until the child ends,
                ' which makes the HasExited test below true.
                p.WaitForExit()

                If p.HasExited Then
                    prExitCode = p.ExitCode

                    If prExitCode = 0 Then
                        ETS_IsLicensed = True
                    Else
                        ETS_IsLicensed = False
                    End If
                End If
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message + ETCommon.ET_GetVerString(), "IsLicensed", False)
            ETS_IsLicensed = False
        End Try
    End Function
    ''' <summary>
    ''' procParam is passed unchanged as the whole command line, so the caller must quote any
    ''' arguments that contain spaces.
    ''' </summary>
    Friend Function ETS_RunFunction(ByVal procParam As String) As Boolean

        Try
            Dim longprocId As System.Int32
            Dim prExitCode As Integer
            Dim sExeName As String = ETS_GetETS70RunEXE()

            If Not sExeName = "" Then
                Dim fileToCopy As String = sExeName
                Dim p As Process = New Process()
                p.StartInfo.FileName = fileToCopy
                p.StartInfo.Arguments = procParam
                p.StartInfo.UseShellExecute = False
                p.StartInfo.CreateNoWindow = True
                p.Start()
                longprocId = p.Id
                p.WaitForExit()

                If p.HasExited Then
                    prExitCode = p.ExitCode

                    If prExitCode = 0 Then
                        ETS_RunFunction = True
                    Else
                        ETS_RunFunction = False
                    End If
                End If
            Else
                ETS_RunFunction = False
            End If
        Catch ex As Exception
            ' An exception from starting or waiting on the process is logged and reported as
            ' False, the same as a non-zero exit code.
            ETLogs.ET_WriteLogEntry(ex.Message + ETCommon.ET_GetVerString(), "RunFunction", False)
            ETS_RunFunction = False
        End Try
    End Function

End Module
