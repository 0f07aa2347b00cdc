' Button click handler that builds the path to FenlaNia.chm from ESFunc.ET_GetInstallPath and, if
' the file exists, starts a process on it.
Imports System.IO

Friend Class ETS_UG
    Inherits ArcGIS.Desktop.Framework.Contracts.Button

    Protected Overrides Sub OnClick()

        Try
            Dim sCHMPath As String = ESFunc.ET_GetInstallPath() + "\FenlaNia.chm"
            If File.Exists(sCHMPath) = False Then
                MsgBox("ET Surface User Guide not found.")
                Exit Sub
            End If

            Dim psi As ProcessStartInfo
            psi = New ProcessStartInfo
            psi.FileName = sCHMPath
            Dim p As Process = New Process
            p.StartInfo = psi

            p.Start()
            Dim processId As Integer = p.Id

        Catch ex As Exception
            ' Any exception from the path lookup or from starting the process ends here, and the
            ' user sees only this fixed message.
            MsgBox("Error opening ET Surface User Guide!")
        End Try

    End Sub

End Class
