' Toolbar button whose click opens the graphics selection dialog through
' ETSGraphics.ETS_PopulateGraphicsDialog. A failure is shown to the user and logged with the
' version string, and OnUpdate leaves the button's state as it is.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ETSCommonApp


Public Class ETS_SelectGraphics
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()

    End Sub

    Protected Overrides Sub OnClick()

        Try
            ETSGraphics.ETS_PopulateGraphicsDialog()
        Catch ex As Exception
            MsgBox(ex.Message & "  ETS_SelectGraphic:OnClick")
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_SelectGraphic:OnClick")
        End Try
    End Sub

    Protected Overrides Sub OnUpdate()
       
    End Sub
End Class
