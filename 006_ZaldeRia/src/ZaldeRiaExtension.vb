Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ETSCommonApp
Imports ESRI.ArcGIS.Desktop.AddIns

Partial Public Class ZaldeRiaExtension
    Inherits ESRI.ArcGIS.Desktop.AddIns.Extension

    ''' <summary>
    ''' True only when the extension is found by name and its state is esriESEnabled. A failed
    ''' lookup or missing extension gives False.
    ''' </summary>
    Shared Function IsExtensionEnabled() As Boolean
        IsExtensionEnabled = False
        Dim ETSextension As IExtension
        Try
            ETSextension = ETHelperFunctions.FindExtensionByName("ZALDERIA")
        Catch ex As Exception

        End Try

        If ETSextension Is Nothing Then
            Exit Function
        End If
        IsExtensionEnabled = ETSextension.State = esriExtensionState.esriESEnabled
    End Function
End Class
