Imports ArcGIS.Desktop.Framework.Contracts
Imports ArcGIS.Desktop.Core
Imports ArcGIS.Desktop.Framework

Friend Class RunFenlaNiaForPro
  Inherits Button

  Protected Overrides Sub OnClick()

    Dim slProject As Project = Project.Current

    ' Any error from the layer scan is caught here, so the click shows nothing.
    Try
      Call ESFunc.ET_GetAllLayersInProject()
    Catch ex As Exception
    Finally
    End Try

  End Sub


End Class
