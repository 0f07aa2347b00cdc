Imports System.IO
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
Imports System.Text.RegularExpressions

Imports System.Reflection

Imports Microsoft.Win32

Imports ETSCommonApp.ETCommon
Imports ETSCommonApp.ETG_ReadWriteRasters
Imports ETSCommonApp.ETG_RasterFiles
Imports ETSCommonApp.ETLayers
Imports ETSCommonApp.ETG_General


''' <summary>
''' Scans the focus map of the running ArcMap document and turns its layers into pipe-delimited
''' description strings for other tools to choose from. ET_GetAllSurfaceLayers appends single-band
''' rasters stored as TIFF or IMAGINE Image, and TIN layers, to a list the caller owns.
''' ET_GetAllFeatureLayers returns a new list of point, multipoint, polyline and polygon layers,
''' leaving out annotation. Both walk a layer enumerator filtered by a layer-type UID, replace each
''' non-word character of the layer name with an underscore, and use the enumeration position as the
''' layer index. ET_GetDatasetPath builds the path field for feature layers.
''' </summary>
Friend Module ETS_LayersOut

    ''' <summary>
    ''' pLayList is appended to, never cleared, and an identical entry already present is not added
    ''' twice. Returns False for an empty map, a missing data-layer enumerator or an exception, and
    ''' True otherwise, even when nothing was added.
    ''' </summary>
    Public Function ET_GetAllSurfaceLayers(ByRef pLayList As List(Of String)) As Boolean
        'Get from the ArcMap project all surface layers
        'Outside format = LayerName|LayerIndex|DatasetType|LayerType|Dataset
        Dim iNo As Integer
        Dim pUID As UID
        Dim pRasterLayer As IRasterLayer
        Dim pTinLayer As ITinLayer
        Dim pRasterDataset As IRasterDataset2
        Dim pTin As ITin
        Dim pDataset As IDataset
        Dim vsTinLayer As New Collection

        Dim sDataSet As String = Nothing
        Dim sDataSetType As String = Nothing
        Dim sLayerType As String = ""
        Dim sLayName As String = ""

        Dim bIsSurface As Boolean
        Dim bDemCompatible As Boolean

        Dim pApp As IApplication
        ' The application comes from ETHelperFunctions.m_App here, while ET_GetAllFeatureLayers
        ' uses My.ArcMap.Application.
        pApp = ETHelperFunctions.m_App
        Dim m_Document As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pGrids As IEnumLayer = Nothing
        Dim pMap As IMap
        pMap = m_Document.FocusMap
        Try
            If pMap.LayerCount = 0 Then
                ET_GetAllSurfaceLayers = False
                Exit Function
            End If
            'For Loop to work through layers
            Dim pLayer As ILayer
            Dim sMyLayName As String

            pUID = New UID
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}" 'get only data layers

            ' Layers is called once to test for Nothing and again for the enumerator that is used.
            If pMap.Layers(pUID, True) Is Nothing Then
                ET_GetAllSurfaceLayers = False
                Exit Function
            End If
            pGrids = pMap.Layers(pUID, True)
            pGrids.Reset()
            pLayer = pGrids.Next

            iNo = 0
            While Not pLayer Is Nothing

                ' \w keeps letters, digits and underscore, so "Elev Model-2" becomes
                ' "Elev_Model_2"; this keeps the pipe separator out of the name field.
                sMyLayName = Regex.Replace(pLayer.Name, "[^\w]", "_")

                bDemCompatible = False
                ' Raster layers count as compatible only with a known pixel type and exactly one
                ' band. Other layers that pass the coordinate-system check, such as TIN layers,
                ' are accepted as they are.
                If ETG_IsValidRasterCS(pLayer) Then
                    Dim pRaster As IRaster

                    If TypeOf pLayer Is IRasterLayer Then
                        pRasterLayer = pLayer
                        pRaster = ETG_OpenRasterFromLayer(pRasterLayer)
                        Dim sPixelType As String
                        Dim pPixel As Short
                        sPixelType = ETG_GetPixelType(pRaster, pPixel)
                        If sPixelType = "Unknown" Then
                            bDemCompatible = False
                        Else
                            Dim pRasterBandCol As IRasterBandCollection
                            pRasterBandCol = pRaster
                            If pRasterBandCol.Count = 1 Then
                                bDemCompatible = True
                            Else
                                bDemCompatible = False
                            End If
                        End If
                    Else
                        bDemCompatible = True
                    End If
                Else
                    bDemCompatible = False
                End If
                'do NOT add layer information into list if layer is not compatible with dem import
                If bDemCompatible = False Then
                    GoTo NextLayer
                End If
                ' The format found by ETG_IsValidRasterName decides inclusion: GRID is typed
                ' EsriRaster but not marked as a surface, so only TIFF and IMAGINE Image rasters
                ' are recorded.
                If TypeOf pLayer Is IRasterLayer Then
                    sLayerType = "Raster"
                    pRasterLayer = pLayer
                    pRasterDataset = ETG_RasterDatasetFromLayer(pRasterLayer)
                    sDataSet = pRasterDataset.CompleteName 'record complete name of dataset in variable
                    Dim pLongRasterName As String = ""
                    Dim pShortRasterName As String = ""
                    Dim sExt As String = ""
                    Dim bSurfaceNameOK As Boolean
                    Dim bFullCheck As Boolean
                    Dim sValidName As String

                    bSurfaceNameOK = True
                    bFullCheck = True

                    sValidName = ETG_IsValidRasterName(sDataSet, pLongRasterName, pShortRasterName, sExt, bSurfaceNameOK, bFullCheck)
                    If sExt = "GRID" Then
                        sDataSetType = "EsriRaster"
                        bIsSurface = False
                    ElseIf sExt = "TIFF" Or sExt = "IMAGINE Image" Then
                        sDataSetType = "Raster"
                        bIsSurface = True
                    Else
                        bIsSurface = False
                    End If

                    If bIsSurface = True Then
                        ' For example, a TIFF layer "DEM 10m" at position 3 gives
                        ' "DEM_10m|3|Raster|Raster|" followed by the dataset's complete name.
                        sLayName = sMyLayName & "|" & iNo.ToString & "|" & sDataSetType & "|" & sLayerType & "|" & sDataSet
                        If pLayList.Contains(sLayName) = False Then
                            pLayList.Add(sLayName)
                        End If
                    End If
                End If
                ' TIN layers skip the format test and record the dataset's BrowseName rather than
                ' a full path.
                If TypeOf pLayer Is ITinLayer Then
                    sLayerType = "Surface"
                    sDataSetType = "EsriTin"
                    pTinLayer = pLayer
                    pTin = pTinLayer.Dataset

                    pDataset = pTin
                    sDataSet = pDataset.BrowseName
                    sLayName = sMyLayName & "|" & iNo.ToString & "|" & sDataSetType & "|" & sLayerType & "|" & sDataSet
                    If pLayList.Contains(sLayName) = False Then
                        pLayList.Add(sLayName)
                    End If
                End If

' Skipped layers jump here, so iNo still advances and each index stays equal to the layer's
' enumeration position.
NextLayer:

                pLayer = pGrids.Next
                iNo = iNo + 1
            End While
            ET_GetAllSurfaceLayers = True
        Catch ex As Exception
            'get error message from unsuccessful layer name
            'trying to retrieve
            'possible errors: no layers in focus map
            MsgBox(ex.Message)
            ' After the message box the caller keeps whatever entries were added before the
            ' exception.
            ET_GetAllSurfaceLayers = False
        Finally
            ET_ReleaseObject(m_Document)
            ET_ReleaseObject(pMap)
            ET_ReleaseObject(pGrids)
        End Try

    End Function


    ''' <summary>
    ''' Returns Nothing, not an empty list, when the map has no layers or an exception occurs. It
    ''' returns an empty list when layers exist but none qualify.
    ''' </summary>
    Friend Function ET_GetAllFeatureLayers() As List(Of String)
        'Get from the ArcMap project all feature layers
        'Outside format = LayerName|LayerIndex|DatasetType|ShapeType|DatasetPath
        Dim pApp As IApplication
        Dim pFeatureClass As IFeatureClass
        Dim sShapeTypeName As String
        Dim sDatasetPath As String
        Dim sDataType As String
        Dim sNameNoSpaces As String
        Dim iLayerNo As Integer
        Dim pUID As UID
        Dim pFeatureLayer As IFeatureLayer

        pApp = My.ArcMap.Application
        Dim m_Document As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap
        pMap = m_Document.FocusMap
        pFeatureLayer = Nothing
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim bIsFeatureLayer As Boolean
        Dim aFeatureList As New List(Of String)
        Try
            If pMap.LayerCount = 0 Then
                ET_GetAllFeatureLayers = Nothing
                Exit Function
            End If
            pUID = New UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}" 'get only feature layers
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            iLayerNo = 0
            While Not (pFeatureLayer Is Nothing)
                ' Invalid layers are skipped but still counted, so iLayerNo stays aligned with the
                ' enumeration position.
                If pFeatureLayer.Valid Then
                    If TypeOf pFeatureLayer Is IFeatureLayer Then
                        pFeatureClass = pFeatureLayer.FeatureClass
                        sDataType = ET_GetFCDatasourceType(pFeatureClass)
                        sDatasetPath = ET_GetDatasetPath(pFeatureClass)
                        sNameNoSpaces = Regex.Replace(pFeatureLayer.Name, "[^\w]", "_")
                        ' Geometry types other than the four named ones are marked Unknown and not
                        ' added.
                        If Not (pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation) Then 'don't pick up annotation
                            bIsFeatureLayer = True
                            If pFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                sShapeTypeName = "Polyline"
                            ElseIf pFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                sShapeTypeName = "Polygon"
                            ElseIf pFeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                sShapeTypeName = "Multipoint"
                            ElseIf pFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                                sShapeTypeName = "Point"
                            Else
                                bIsFeatureLayer = False
                                sShapeTypeName = "Unknown"
                            End If
                            If bIsFeatureLayer = True Then
                                ' For example, a shapefile layer "Roads A" at position 0 gives
                                ' "Roads_A|0|" followed by the source type, "|Polyline|" and the
                                ' .shp path.
                                aFeatureList.Add(sNameNoSpaces & "|" & iLayerNo.ToString & "|" & sDataType & "|" & sShapeTypeName & "|" & sDatasetPath)
                            End If
                        End If
                    End If
                End If

                pFeatureLayer = pEnumLayer.Next
                iLayerNo = iLayerNo + 1
            End While
            ET_GetAllFeatureLayers = aFeatureList
        Catch ex As Exception
            'get error message from unsuccessful layer name
            'trying to retrieve
            'possible errors: no layers in focus map
            MsgBox(ex.Message)
            ET_GetAllFeatureLayers = Nothing
        Finally
            ET_ReleaseObject(m_Document)
            ET_ReleaseObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' A directory workspace holds shapefiles, so ".shp" is appended to give the file path. Any
    ''' other workspace gives the workspace path joined to the feature class name. Any failure, such
    ''' as a class with no workspace, yields an empty string.
    ''' </summary>
    Friend Function ET_GetDatasetPath(ByVal pFeatureClass As IFeatureClass) As String

        Try

            Dim pDataset As IDataset
            pDataset = pFeatureClass
            Dim pWorkspace As IWorkspace

            pWorkspace = pDataset.Workspace

            If pWorkspace.IsDirectory Then 'if feature class is a shapefile
                ET_GetDatasetPath = pWorkspace.PathName & "\" & pDataset.BrowseName & ".shp" 'full path to shapefile
            Else
                ET_GetDatasetPath = pWorkspace.PathName & "\" & pDataset.BrowseName 'full path to feature class
            End If
        Catch
            ET_GetDatasetPath = ""
        End Try
    End Function

End Module
