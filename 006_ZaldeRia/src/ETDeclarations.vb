Imports System.Runtime.InteropServices
Imports System.ComponentModel

Imports ESRI.ArcGIS                     '1 DEFINES ArcGIS BASIC APPLICATION OBJECTS
Imports ESRI.ArcGIS.ArcMapUI            'DEFINES IMxDocument FOR ACCESS TO MapDocument
Imports ESRI.ArcGIS.Carto               'DEFINES IMap
Imports ESRI.ArcGIS.Catalog             '2 - DEFINES GxDialog
Imports ESRI.ArcGIS.CatalogUI           '2 - DEFINES GxDialog
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display             'DEFINES RgbColorClass, SimpleMarkerSymbolClass
Imports ESRI.ArcGIS.Editor              'DEFINES IEditor, INewLineFeedback, INewPolygonFeedback, INewEnvelopeFeedback
Imports ESRI.ArcGIS.Framework           'DEFINES IApplication
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase         '4 - DEFINES IFeatureClass...IWorkspaceFactory
Imports ESRI.ArcGIS.esriSystem          '6 - DEFINES UID, IArray, IWorkspaceFactoryProxy, PropertySetClass
Imports System.Reflection

Module ETDeclarations

    Public Const cET_Product As String = "ET Surface"   'This string defines the Product for which the License is valid. This string does not appear in the interface.
    Public Const cET_Version As String = "7.0"   'This string defines the version of the product for which the License is valid. This string appears in the product user interface.
    Public Const cET_Built As String = "18 March 2019"  'Interface build

    '*****************************************************

    'Global Variable for loading licensing for all tools
    Public etGlo As ETSCommonApp.ETGuse

    Public Const cETLM_Msg0 As String = "1. License Server: - The name of the network computer that runs ET LicenseManager" & vbCrLf & _
        "2. TCP Port - the port on which the License Server accepts incoming connections"

    Public Const cETLM_Msg2 As String = "Could not find a license server. Possible causes:" & vbCrLf & vbCrLf & "1. Network problem." & vbCrLf & vbCrLf & "2. Check Server name and TCP Port" & vbCrLf & vbCrLf & "3. ET LicenseManager is not running" & vbCrLf & vbCrLf & "Please contact your system administrator!"
    Public Const cETLM_Msg7 As String = "Could not obtain a license. Possible causes:" & vbCrLf & vbCrLf & "1. There is no license available." & vbCrLf & "2. All licenses are checked out" & vbCrLf & "3. The server is not licensed for this application or version." & vbCrLf & vbCrLf & "Please contact your system administrator!"
    Public Const cETLM_Msg3 As String = "Could not find a license server." & vbCrLf & vbCrLf & "Please contact your system administrator!"

    Public Const ET_M As String = "The selected layer has more than 100 features!!!" & vbCrLf & _
                                        "With the unregistered software, this function has a restriction of 100 features in the layer to be processed." & vbCrLf & _
                                        "The registered product does not have any restrictions. Select Help ==> About for registration information"
    Public Const ET_M1000 As String = "The selected layer has more than 1000 features!!!" & vbCrLf & _
                                        "With the unregistered software, this function has a restriction of 1000 features in the layer to be processed." & vbCrLf & _
                                        "The registered product does not have any restrictions. Select Help ==> About for registration information"
    Public Const ET_M1 As String = "One or more selected layers have more than 100 features!!!" & vbCrLf & _
                                        "With the unregistered software this function has a restriction of 100 features in the layer to be processed." & vbCrLf & _
                                        "The registered product does not have any restrictions. Select Help ==> About for registration information"
    Public Const ET_M2 As String = "The selected layer has more than 300 features!!!" & vbCrLf & _
                                        "With the unregistered software this function has a restriction of 300 features in the layer to be processed." & vbCrLf & _
                                        "The registered product does not have any restrictions. Select Help ==> About for registration information"
    Public Const ET_M3 As String = "Not Licensed - Limited output!!!"

    Public Const ET_M4 As String = "The input layer exceeds the size allowed for the unregistered software!!!"
    Public Const ET_M5 As String = "The input data exceeds the size allowed for the unregistered software!!! To check the capabilities of the function send sample data to support@surface-tools.example "

    Public bFloating As Boolean = False

End Module
