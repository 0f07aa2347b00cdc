Imports ArcGIS.Desktop.Core
Imports ArcGIS.Desktop.Framework
Imports ArcGIS.Desktop.Framework.Contracts
Imports ArcGIS.Desktop.Mapping

Friend Class RunFenlaNiaForPro
    Inherits Button

    Protected Overrides Sub OnClick()

        Dim ArcProj As Project = ArcGIS.Desktop.Core.Project.Current

        Try


            ' Any exception while reading the layers is caught and shown to the user.
            Dim TestLyrs As System.Collections.Generic.List(Of Layer) = ESFunc.ET_GetAllLayersInProject()


        Catch ex As Exception
            MsgBox(Err.Description)
        Finally

        End Try
    End Sub


End Class
