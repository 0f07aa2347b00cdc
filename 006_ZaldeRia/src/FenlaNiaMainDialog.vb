Imports ESRI.ArcGIS.Framework
Public Class FenlaNiaMainDialog
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Launches FenlaNiaWin.exe from the install path with one argument: the feature-layer names
    ''' plus whatever ET_GetAllSurfaceLayers adds to the same list, joined by "*" and wrapped in
    ''' quotes so names with spaces stay one argument. Example: "Roads" and "Dem 1" give "Roads*Dem
    ''' 1". With no layers the argument is an empty quoted string.
    ''' </summary>
    Protected Overrides Sub OnClick()
        Try
            Dim bResult As Boolean
            Dim sInstallString As String
            Dim sTables As String = String.Empty
            Dim plColTableNames As List(Of String)
            Dim lModelessThread As Integer
            plColTableNames = ETS_LayersOut.ET_GetAllFeatureLayers
            If plColTableNames Is Nothing Then
                plColTableNames = New List(Of String)
            End If
            bResult = ETS_LayersOut.ET_GetAllSurfaceLayers(plColTableNames)

            If Not (plColTableNames Is Nothing) Then
                If plColTableNames.Count > 0 Then
                    For Each t As String In plColTableNames
                        If sTables = String.Empty Then
                            sTables += t
                        Else
                            sTables = sTables + "*" + t
                        End If
                    Next
                End If
            End If

            sTables = """" + sTables + """"

            sInstallString = ETCommon.ET_GetInstallPath()
            Dim sFenlaNiaWin As String = sInstallString + "\FenlaNiaWin.exe"
            ' The existence check gives a settings hint instead of a Process exception; this path
            ' exits before the tool reset at the end.
            If Not System.IO.File.Exists(sFenlaNiaWin) Then
                MsgBox("ET Surface not installed or not correctly configured!" + vbNewLine + "Open ET Surface dialog from Windows ==> Settings to correct.")
                Exit Sub
            Else
                Dim appProcess As New Process
                Dim sArglist As String
                sArglist = sTables
                appProcess.StartInfo.FileName = sFenlaNiaWin
                appProcess.StartInfo.Arguments = sArglist
                appProcess.Start()
                lModelessThread = appProcess.Id
                My.ArcMap.Application.CurrentTool = Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message + " ET Surface")
        End Try
        ' Runs after a start or after an error, clearing the current tool either way.
        My.ArcMap.Application.CurrentTool = Nothing
    End Sub

    Protected Overrides Sub OnUpdate()
        Me.Enabled = Not My.ArcMap.Application Is Nothing
    End Sub
End Class
