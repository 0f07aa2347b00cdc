' An ArcMap add-in button that opens the FenlaNia.chm help file from the install folder, warning
' if the file is missing. After the process starts, it clears the current ArcMap tool.
Imports System.IO
Public Class ETS_UG
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button
    Public Sub New()
    End Sub

    Protected Overrides Sub OnClick()
        Dim UserGuidePath As String
        Try
            Dim ET_InstallPath As String = ET_GetInstallPath()
            UserGuidePath = ET_InstallPath & "\FenlaNia.chm"
            If Not File.Exists(UserGuidePath) Then
                MsgBox("ET Surface User Guide not found.")
                Exit Sub
            End If
            Dim p As New System.Diagnostics.Process()
            ' The .chm path is given as the file to start, so the viewer associated with that file
            ' type opens it.
            p.StartInfo.FileName = UserGuidePath
            p.Start()
            Dim processID As Integer = p.Id
            My.ArcMap.Application.CurrentTool = Nothing
        Catch ex As Exception
            MsgBox("Error opening ET Surface User Guide!")
        End Try
    End Sub

    Protected Overrides Sub OnUpdate()
    End Sub
End Class
