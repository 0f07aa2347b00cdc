Imports ArcGIS.Desktop.Framework.Contracts
Imports ArcGIS.Desktop.Core
Imports ArcGIS.Desktop.Framework

Friend Class RunFenlaNiaForPro
  Inherits Button

  Protected Overrides Sub OnClick()

    Dim slProject As Project = Project.Current

    ' Any error from the layer scan is caught here and shown to the user.
    Try
      Call ESFunc.ET_GetAllLayersInProject()
    Catch ex As Exception
      MsgBox(Err.Description)
    Finally
    End Try

  End Sub


End Class
