' Queries the focus map of the ArcMap document reached through the shared ETHelperFunctions.m_App,
' either listing the names of layers that pass a filter or finding one layer, or its kind, by
' exact name. Each routine fetches the document and map, enumerates layers recursively through
' IMap.Layers with one of two UID filters (one in the scans that cast results to IFeatureLayer,
' the other in the raster and TIN scans), tests each layer in turn, and hands the document, the
' map and sometimes the enumerator to ET_ReleaseObject in a Finally block. Name lists come back as
' a 1-based VB Collection, with Nothing returned on any exception and, in most list routines, for
' an empty map. The surface-layer routine builds on ETG_IsValidRasterCS, the ETG_ReadWriteRasters
' helpers and ETS_GetETTINLayers, and ET_SurfaceLayerType repeats the field test that
' ETS_GetETTINLayers uses to recognise ETTIN layers. m_App must be set before any routine here is
' called.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports NorlaTro.Localization
Imports ETSCommonApp

''' <summary>
''' The module keeps no state of its own: every routine rereads the document and focus map from
''' ETHelperFunctions.m_App on each call, so each result reflects the map as it is at call time and
''' nothing is cached between calls.
''' </summary>
Module ETLayers

    ' Routine to get the Vector data layer names
    Public Function ET_GetFeatureLayers(ByRef pTyp As String, Optional ByVal bVis As Boolean = False) As Collection
        ' Returns the names of valid feature layers whose feature class matches the geometry
        ' filter named by pTyp, optionally only the visible ones. Names are added without a key,
        ' so two layers with the same name give two equal entries, in the order the map enumerates
        ' them. A pTyp value not listed in the Select matches no case and yields an empty
        ' collection rather than Nothing. pTyp is ByRef but is only read.
        Dim pUID As ESRI.ArcGIS.esriSystem.IUID = Nothing
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim pE3DFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim pGeomDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim aColl As Collection

        '**************************************************
        pMxApp = ETHelperFunctions.m_App
        ' The document and map are read before the Try, so if m_App is Nothing the exception
        ' reaches the caller instead of being turned into a Nothing result.
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap
        pFeatureLayer = CType(Nothing, ESRI.ArcGIS.Carto.IFeatureLayer)
        pE3DFeatureLayer = CType(Nothing, ESRI.ArcGIS.Carto.IFeatureLayer)
        aColl = New Collection
        pEnumLayer = CType(Nothing, IEnumLayer)

        Try
            ' An empty map returns Nothing, not an empty collection, so callers must test for
            ' Nothing before reading Count. Because this Exit Function sits inside the Try, the
            ' Finally block still runs.
            If (pMap.LayerCount = 0) Then
                ET_GetFeatureLayers = Nothing
                Exit Function
            End If

            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            ' The second argument True makes the enumeration recursive, so layers nested inside
            ' group layers are visited too. The same UID string is used by every scan in this
            ' module that casts its results to IFeatureLayer.
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Do While Not pFeatureLayer Is Nothing
                ' A layer whose data source cannot be opened reports Valid = False and is skipped
                ' before its FeatureClass is read.
                If pFeatureLayer.Valid = True Then
                    Select Case pTyp
                        Case "Polygon"
                            ' VB And does not short-circuit, so both ShapeType and FeatureType are
                            ' read for every valid layer; an annotation class is left out even
                            ' when its shape type is polygon.
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                ' With bVis True only layers whose Visible flag is set are kept;
                                ' with bVis False visibility is ignored. The same nested test is
                                ' repeated in every case below.
                                If bVis Then
                                    If pFeatureLayer.Visible Then
                                        aColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    aColl.Add(pFeatureLayer.Name)
                                End If

                            End If
                        Case "Polyline"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If bVis Then
                                    If pFeatureLayer.Visible Then
                                        aColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "PgPl"
                            ' And binds tighter than Or in VB, so the parentheses are what make
                            ' the annotation exclusion apply to both the polyline and the polygon
                            ' test; without them an annotation class with polyline shape would
                            ' pass.
                            If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If bVis Then
                                    If pFeatureLayer.Visible Then
                                        aColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "PgPlMp"
                            ' Multipoint is added to the PgPl set; point classes are still
                            ' excluded.
                            If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If bVis Then
                                    If pFeatureLayer.Visible Then
                                        aColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Point"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If bVis Then
                                    If pFeatureLayer.Visible Then
                                        aColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Multipoint"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If bVis Then
                                    If pFeatureLayer.Visible Then
                                        aColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "All"
                            ' "All" only leaves out multipoint classes and has no annotation test,
                            ' so an annotation class with polygon shape is listed under "All"
                            ' though not under "Polygon".
                            If Not pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                If bVis Then
                                    If pFeatureLayer.Visible Then
                                        aColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "AllMp"
                            ' "AllMp" keeps every valid feature layer, of any geometry and
                            ' including annotation, subject only to bVis.
                            If bVis Then
                                If pFeatureLayer.Visible Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            Else
                                aColl.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If
                pFeatureLayer = CType(pEnumLayer.Next(), IFeatureLayer)
            Loop
            ET_GetFeatureLayers = aColl
            Exit Function
        Catch ex As Exception
            ' Any exception during the scan, for example from a layer whose feature class fails to
            ' load, discards the names gathered so far and returns Nothing.
            ET_GetFeatureLayers = Nothing
        Finally
            ' Only the document and map are passed to ET_ReleaseObject; pMxApp, which holds the
            ' shared m_App reference, is not.
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try

    End Function
	''' <summary>
	''' Returns the names of valid feature layers whose shape field geometry definition has M
	''' values, filtered by pTyp ("Polygon", "Polyline", "Point" or "All"). There is no visibility
	''' option and no empty-map early return, and any other pTyp, including "Multipoint", gives an
	''' empty collection.
	''' </summary>
	public function ET_GetMFeatureLayers(pTyp As String) as Collection

        Dim pWS As IFeatureWorkspace
        Dim pFClass As IFeatureClass
        Dim pFields As IFields
        Dim pField As IField
        Dim pGeomDef As IGeometryDef
        Dim lFieldPos As Integer
        Dim sName As String

        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pE3DFeatureLayer As IFeatureLayer = Nothing
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim aColl As Collection
        Dim pUID As IUID


        '**************************************************

        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap

        pFeatureLayer = Nothing
        pE3DFeatureLayer = Nothing
        pGeomDef = Nothing
        pFClass = Nothing
        aColl = New Collection
        pFields = Nothing
        pField = Nothing
        pEnumLayer = Nothing

        Try
            pUID = New UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Do While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid = True Then
                    ' The geometry definition is reached through the shape field: ShapeFieldName
                    ' gives its name, FindField its index and Field(index).GeometryDef the HasZ
                    ' and HasM flags. This lookup runs for every valid layer before pTyp is
                    ' examined, so an error reading any one layer's fields ends the whole scan
                    ' with Nothing.
                    pFClass = pFeatureLayer.FeatureClass
                    sName = pFClass.ShapeFieldName
                    pFields = pFClass.Fields
                    lFieldPos = pFields.FindField(sName)
                    pField = pFields.Field(lFieldPos)
                    pGeomDef = pField.GeometryDef


                    Select Case pTyp
                        Case "Polygon"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeomDef.HasM Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Polyline"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeomDef.HasM Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Point"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeomDef.HasM Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If

                        Case "All"
                            ' "All" here needs M and leaves out multipoint, but has no annotation
                            ' test.
                            If pGeomDef.HasM Then
                                If Not pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                    End Select
                End If
                pFeatureLayer = CType(pEnumLayer.Next(), IFeatureLayer)
            Loop

            ' A map with layers but no matching M-aware class gives an empty collection, distinct
            ' from the Nothing returned on error.
            ET_GetMFeatureLayers = aColl
            Exit Function
        Catch ex As Exception
            ET_GetMFeatureLayers = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)

        End Try

    End Function
    ' Routine to get a Vector data layer by name
    Public Function ET_getLayer(ByRef etLayName As String) As ESRI.ArcGIS.Carto.IFeatureLayer


        '**************************************************
        Dim pUID As ESRI.ArcGIS.esriSystem.IUID = Nothing
        ' Returns the first feature layer, in enumeration order, whose Name equals etLayName
        ' exactly, or Nothing when no layer matches or an error occurs. Valid is not checked, so a
        ' layer with a broken data source and a matching name is still returned. etLayName is
        ' ByRef but is only read.
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer

        '**************************************************

        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap

        pFeatureLayer = CType(Nothing, ESRI.ArcGIS.Carto.IFeatureLayer)
        pFLayer = Nothing
        pEnumLayer = Nothing

        Try
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Do While Not pFeatureLayer Is Nothing

                If TypeOf pFeatureLayer Is IFeatureLayer Then
                    If pFeatureLayer.Name = etLayName Then
                        pFLayer = pFeatureLayer

                        Return pFLayer
                    End If
                End If
                pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Loop

            ' pFLayer is still Nothing at this point, because a match returns from inside the
            ' loop.
            Return pFLayer
        Catch ex As Exception
            Return Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)

        End Try
    End Function

    ' Routine to add a Feature Class layer to the map
    Public Sub ET_AddLayerToMap(ByVal pFeatureClass As IFeatureClass, ByVal pMap As IMap)
        ' Wraps the given feature class in a new FeatureLayer, adds it to pMap and refreshes the
        ' view. Errors are written through ET_WriteLogEntry with the version string appended and
        ' are not rethrown, so the caller cannot tell from the call whether the layer was added.
        Try

            Dim pActiveView As IActiveView = CType(pMap, IActiveView)
            Dim pFeatureLayer As IFeatureLayer = New FeatureLayer

            pFeatureLayer.FeatureClass = pFeatureClass
            ' The layer takes the class alias as its name, so later lookups by name such as
            ' ET_getLayer must use the alias rather than the table name.
            pFeatureLayer.Name = pFeatureLayer.FeatureClass.AliasName
            pMap.AddLayer(pFeatureLayer)
            ' The refresh goes through the map's IActiveView and redraws the whole view, not just
            ' the area of the new layer.
            pActiveView.Refresh()
        Catch ex As Exception
            Dim sErrorString As String = Err.Description & ET_GetVerString()
            ET_WriteLogEntry(sErrorString, "ET_AddLayerToMap")
        End Try
    End Sub


	''' <summary>
	''' Returns the names of valid feature layers whose shape field has Z, M or both. Example: a
	''' polyline class with Z but no M passes "Polyline", since HasZ Or HasM is True; a plain
	''' two-dimensional polyline class does not. Any other pTyp gives an empty collection.
	''' </summary>
	public function ET_GetZMFeatureLayers(pTyp As String) as Collection
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pE3DFeatureLayer As IFeatureLayer = Nothing
        Dim pGeomDef As IGeometryDef
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim aColl As Collection
        Dim pUID As UID

        Dim pWS As IFeatureWorkspace
        Dim pFClass As IFeatureClass
        Dim pFields As IFields
        Dim pField As IField
        Dim lFieldPos As Integer
        Dim sName As String


        '**************************************************

        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap
        aColl = New Collection
        pEnumLayer = Nothing

        Try
            ' As in ET_GetFeatureLayers, an empty map gives Nothing and the Finally block still
            ' runs.
            If (pMap.LayerCount = 0) Then
                ET_GetZMFeatureLayers = Nothing
                Exit Function
            End If

            pUID = New UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Do While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid = True Then
                    pFClass = pFeatureLayer.FeatureClass
                    sName = pFClass.ShapeFieldName
                    pFields = pFClass.Fields
                    lFieldPos = pFields.FindField(sName)
                    pField = pFields.Field(lFieldPos)
                    ' The geometry definition is read for every valid layer before pTyp is tested,
                    ' so one layer with unreadable fields makes the whole call return Nothing.
                    pGeomDef = pField.GeometryDef

                    Select Case pTyp
                        Case "Polygon"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeomDef.HasZ Or pGeomDef.HasM Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Polyline"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeomDef.HasZ Or pGeomDef.HasM Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Point"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeomDef.HasZ Or pGeomDef.HasM Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "All"
                            ' "All" here takes any geometry with Z or M, multipoint and annotation
                            ' classes included, unlike "All" in ET_GetMFeatureLayers and
                            ' ET_GetNoZMFeatureLayers, which leave out multipoint.
                            If pGeomDef.HasZ Or pGeomDef.HasM Then
                                aColl.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If
                pFeatureLayer = CType(pEnumLayer.Next(), IFeatureLayer)
            Loop

            ET_GetZMFeatureLayers = aColl
            Exit Function
        Catch ex As Exception
            ET_GetZMFeatureLayers = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try

    End Function
	''' <summary>
	''' Returns the names of valid feature layers whose shape field has Z; M is not looked at, so a
	''' class with M but no Z is left out and one with both is kept. Any other pTyp gives an empty
	''' collection, and an empty map gives Nothing.
	''' </summary>
	public function ET_GetZFeatureLayers(pTyp As String, Optional bSilent As Boolean = false) as Collection
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pGeomDef As IGeometryDef
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim aColl As Collection

        Dim pWS As IFeatureWorkspace
        Dim pFClass As IFeatureClass
        Dim pFields As IFields
        Dim pField As IField
        Dim lFieldPos As Integer
        Dim sName As String


        '**************************************************

        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap
        aColl = New Collection
        pEnumLayer = Nothing

        Try
            If (pMap.LayerCount = 0) Then
                ET_GetZFeatureLayers = Nothing
                Exit Function
            End If
            Dim pUID As ESRI.ArcGIS.esriSystem.IUID
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Do While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid = True Then
                    pFClass = pFeatureLayer.FeatureClass
                    sName = pFClass.ShapeFieldName
                    pFields = pFClass.Fields
                    lFieldPos = pFields.FindField(sName)
                    pField = pFields.Field(lFieldPos)
                    pGeomDef = pField.GeometryDef

                    Select Case pTyp
                        Case "Polygon"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeomDef.HasZ Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Polyline"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeomDef.HasZ Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Point"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeomDef.HasZ Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "All"
                            ' "All" keeps every geometry type with Z, including multipoint and
                            ' annotation classes.
                            If pGeomDef.HasZ Then
                                aColl.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If
                pFeatureLayer = CType(pEnumLayer.Next(), IFeatureLayer)
            Loop

            ET_GetZFeatureLayers = aColl
            Exit Function
        Catch ex As Exception
            ET_GetZFeatureLayers = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
            ' This routine also passes the enumerator to ET_ReleaseObject; on the empty-map path
            ' it is still Nothing, since it was cleared before the Try.
            ET_ReleaseObject(pEnumLayer)
        End Try

    End Function
	''' <summary>
	''' Returns the names of valid feature layers whose shape field has neither Z nor M, the
	''' complement of ET_GetZMFeatureLayers for the same pTyp. There is no empty-map early return
	''' and no visibility option.
	''' </summary>
	public function ET_GetNoZMFeatureLayers(pTyp As String) as Collection

        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pE3DFeatureLayer As IFeatureLayer = Nothing
        Dim pGeomDef As IGeometryDef
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim aColl As Collection

        Dim pWS As IFeatureWorkspace
        Dim pFClass As IFeatureClass
        Dim pFields As IFields
        Dim pField As IField
        Dim lFieldPos As Integer
        Dim sName As String


        '**************************************************

        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap
        pFeatureLayer = Nothing
        pE3DFeatureLayer = Nothing
        pGeomDef = Nothing
        pFClass = Nothing
        aColl = New Collection
        pFields = Nothing
        pField = Nothing
        pEnumLayer = Nothing

        Try
            Dim pUID As ESRI.ArcGIS.esriSystem.IUID
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Do While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid = True Then
                    pFClass = pFeatureLayer.FeatureClass
                    sName = pFClass.ShapeFieldName
                    pFields = pFClass.Fields
                    lFieldPos = pFields.FindField(sName)
                    pField = pFields.Field(lFieldPos)
                    pGeomDef = pField.GeometryDef

                    Select Case pTyp
                        Case "Polygon"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                ' Not binds tighter than And, so this reads (Not HasZ) And (Not
                                ' HasM). Example: HasZ False and HasM True gives True And False,
                                ' so the layer is not listed; only a class with both flags False
                                ' passes.
                                If Not pGeomDef.HasZ And Not pGeomDef.HasM Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Polyline"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If Not pGeomDef.HasZ And Not pGeomDef.HasM Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Point"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If Not pGeomDef.HasZ And Not pGeomDef.HasM Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "All"
                            ' "All" here leaves out multipoint classes but has no annotation test.
                            If Not pGeomDef.HasZ And Not pGeomDef.HasM Then
                                If Not pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                    End Select
                End If
                pFeatureLayer = CType(pEnumLayer.Next(), IFeatureLayer)
            Loop

            ET_GetNoZMFeatureLayers = aColl
            Exit Function
        Catch ex As Exception
            ET_GetNoZMFeatureLayers = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
            ET_ReleaseObject(pEnumLayer)
        End Try
    End Function

    ' Routine to get surface datalayer names. Silently ignores layers which aren't valid CS.
    Public Function ET_GfenlaNiaLayers(ByVal pTyp As String, Optional bVis As Boolean = False,
                                         Optional ByRef lInvalidCount As Integer = 0) As Collection
        ' Returns the names of surface layers, rasters and TINs, that pass a coordinate-system
        ' test and, for rasters, a known pixel type and a single band, optionally only visible
        ' ones; for the ETT variants of pTyp it also merges the names from ETS_GetETTINLayers.
        ' lInvalidCount is ByRef and counts layers that were considered but rejected; layers
        ' hidden while bVis is True are never counted. Names are added with themselves as key
        ' after a Contains test, so each appears once.
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer = Nothing
        Dim aColl As Collection
        Dim aColl2 As Collection
        Dim pUID As ESRI.ArcGIS.esriSystem.IUID
        Dim bVisible As Boolean
        Dim bValid As Boolean
        Dim pRaster As IRaster
        Dim pRLayer As IRasterLayer
        Dim sType As String
        Dim lType As Short

        '**************************************************

        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap
        aColl = New Collection
        aColl2 = New Collection
        pEnumLayer = Nothing

        Try
            If (pMap.LayerCount = 0) Then
                ET_GfenlaNiaLayers = Nothing
                Exit Function
            End If

            pUID = New ESRI.ArcGIS.esriSystem.UID
            ' The same UID string is used by ET_SurfaceLayerType, ET_GetTinLayer,
            ' ETG_GetRasterLayers, ET_GetRasterLayer and the first scan of ET_GetLayerType; the
            ' loop below tells rasters from TINs with TypeOf.
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            ' Layers is called twice with the same arguments, once to test for Nothing and once to
            ' keep the enumerator.
            If pMap.Layers(pUID, True) Is Nothing Then
                ET_GfenlaNiaLayers = Nothing
                Exit Function
            End If
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pLayer = pEnumLayer.Next
            ' The counter is reset only after the early returns, so for an empty map the caller's
            ' variable keeps whatever value it held before the call.
            lInvalidCount = 0
            Do While Not pLayer Is Nothing
                If bVis Then
                    If pLayer.Visible Then
                        bVisible = True
                    Else
                        bVisible = False
                    End If
                Else
                    bVisible = True
                End If
                ' ETG_IsValidRasterCS is applied to every visible surface layer, TINs as well as
                ' rasters, and it returns False for an invalid layer, so a layer with a broken
                ' data source is counted in lInvalidCount here.
                If bVisible Then
                    ' Only process datasets with valid coordinate systems
                    If ETG_IsValidRasterCS(pLayer) Then
                        If TypeOf pLayer Is IRasterLayer Then
                            pRLayer = CType(pLayer, IRasterLayer)
                            ' For rasters the dataset is opened and its pixel type read through
                            ' the ETG_ReadWriteRasters helpers; a pixel type of "Unknown" or more
                            ' than one band rejects the layer. Example: a three-band image with a
                            ' known pixel type reaches the Else branch and adds 1 to
                            ' lInvalidCount.
                            pRaster = ETG_ReadWriteRasters.ETG_OpenRasterFromLayer(pRLayer)
                            sType = ETG_ReadWriteRasters.ETG_GetPixelType(pRaster, lType)
                            If sType = "Unknown" Then
                                lInvalidCount += 1
                                bValid = False
                            ElseIf CType(pRaster, ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection).Count = 1 Then
                                bValid = True
                            Else
                                lInvalidCount += 1
                                bValid = False
                            End If
                        Else
                            ' Non-raster surface layers, which the cases below accept only as
                            ' TINs, need only pass the coordinate-system test.
                            bValid = True
                        End If
                    Else
                        lInvalidCount += 1
                        bValid = False
                    End If
                Else
                    bValid = False
                End If
                If bValid Then
                    ' "ETT" and any unlisted pTyp match no case here, so for "ETT" the result
                    ' holds only the ETTIN names merged after the loop.
                    Select Case pTyp
                        Case "RASTER"
                            If TypeOf pLayer Is IRasterLayer Then
                                ' Collection.Add with a key throws when that key already exists,
                                ' and the Catch would then return Nothing for the whole call; the
                                ' Contains test keeps two surface layers with the same name from
                                ' causing this.
                                If Not aColl.Contains(pLayer.Name.ToString()) Then
                                    aColl.Add(pLayer.Name.ToString(), pLayer.Name.ToString())
                                End If
                            End If
                        Case "TIN"
                            If TypeOf pLayer Is ESRI.ArcGIS.Carto.ITinLayer Then
                                If Not aColl.Contains(pLayer.Name.ToString()) Then
                                    aColl.Add(pLayer.Name.ToString(), pLayer.Name.ToString())
                                End If
                            End If
                        Case "TINETT"
                            ' "TINETT" gathers TIN layers here and then adds the ETTIN feature
                            ' layers after the loop; "RTETT" below does the same for rasters plus
                            ' TINs.
                            If TypeOf pLayer Is ESRI.ArcGIS.Carto.ITinLayer Then
                                If Not aColl.Contains(pLayer.Name.ToString()) Then
                                    aColl.Add(pLayer.Name.ToString(), pLayer.Name.ToString())
                                End If
                            End If
                        Case "RT"
                            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IRasterLayer Or TypeOf pLayer Is ITinLayer Then
                                If Not aColl.Contains(pLayer.Name.ToString()) Then
                                    aColl.Add(pLayer.Name.ToString(), pLayer.Name.ToString())
                                End If
                            End If
                        Case "RTETT"
                            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IRasterLayer Or TypeOf pLayer Is ITinLayer Then
                                If Not aColl.Contains(pLayer.Name.ToString()) Then
                                    aColl.Add(pLayer.Name.ToString(), pLayer.Name.ToString())
                                End If
                            End If
                    End Select
                End If
                pLayer = pEnumLayer.Next
            Loop
            ' The merge runs after the surface scan, so when a surface layer and an ETTIN layer
            ' share a name, the name is kept once.
            If pTyp = "RTETT" Or pTyp = "ETT" Or pTyp = "TINETT" Then
                ' The ETTIN scan uses the same bVis. Its count argument is passed by value, so
                ' layers it rejects are not added to this routine's lInvalidCount.
                aColl2 = ETS_GetETTINLayers(bVis, 0)
                If aColl2 IsNot Nothing Then
                    If aColl2.Count > 0 Then
                        ' Collections are indexed from 1. Example: surface names {"Site"} merged
                        ' with ETTIN names {"Site", "Slope"} give {"Site", "Slope"}, since "Site"
                        ' is skipped as a key already present.
                        For i As Integer = 1 To aColl2.Count
                            If Not aColl.Contains(aColl2(i).ToString) Then
                                aColl.Add(aColl2(i).ToString, aColl2(i).ToString)
                            End If
                        Next
                    End If
                End If
            End If
            ET_GfenlaNiaLayers = aColl
            Exit Function
        Catch ex As Exception
            ET_GfenlaNiaLayers = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
            ET_ReleaseObject(pEnumLayer)
        End Try
    End Function
    ' Routine to get the type of the input Tin/DEM/Terrain layer
    Public Function ET_SurfaceLayerType(ByVal sName As String) As String

        ' Classifies a layer name as "RASTER", "TIN", "ETTIN" or "None" by two scans, surface
        ' layers first and then feature layers, so a name shared by a raster and a feature layer
        ' gives "RASTER". An error returns Nothing rather than "None". The first scan does not
        ' check Valid.
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer = Nothing
        Dim pGeomDef As IGeometryDef
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pFLayer As IFeatureLayer = Nothing
        Dim pUID As UID
        Dim pWS As IFeatureWorkspace
        Dim pFClass As IFeatureClass
        Dim pFields As IFields
        Dim pField As IField
        Dim lFieldPos As Integer
        Dim sFieldName As String
        Dim dFields As Integer = 0

        '**************************************************
        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document
        pMap = pMxDoc.FocusMap
        pLayer = Nothing
        pEnumLayer = Nothing

        Try

            pUID = New UID
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pLayer = pEnumLayer.Next
            While Not (pLayer Is Nothing)
                ' A surface layer with a matching name that is neither a raster nor a TIN falls
                ' through and the scan goes on.
                If pLayer.Name = sName Then
                    If TypeOf pLayer Is ESRI.ArcGIS.Carto.IRasterLayer Then
                        Return "RASTER"
                    ElseIf TypeOf pLayer Is ESRI.ArcGIS.Carto.ITinLayer Then
                        Return "TIN"
                    End If
                End If
                pLayer = pEnumLayer.Next
            End While
            ' The second scan reuses pUID and pEnumLayer with the feature-layer UID string and
            ' runs only when the first scan returned nothing.
            pUID = New UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid = True Then
                    If TypeOf pFeatureLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                        pFClass = pFeatureLayer.FeatureClass
                        ' A layer counts as ETTIN when its class is polygon, not annotation, has Z
                        ' in its shape field, and has ET_Slope_D plus at least one of ET_ElMin and
                        ' ET_ElMax. This is the same test as in ETS_GetETTINLayers, but here
                        ' without the visibility or coordinate-system checks.
                        If pFClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                            If pFeatureLayer.Name = sName Then
                                sFieldName = pFClass.ShapeFieldName
                                pFields = pFClass.Fields
                                lFieldPos = pFields.FindField(sFieldName)
                                pField = pFields.Field(lFieldPos)
                                pGeomDef = pField.GeometryDef
                                If pGeomDef.HasZ Then
                                    ' Check for the required fields
                                    Dim iElMin As Integer
                                    Dim iElMax As Integer
                                    Dim iSlope As Integer

                                    iElMin = pFClass.FindField("ET_ElMin")
                                    iElMax = pFClass.FindField("ET_ElMax")
                                    iSlope = pFClass.FindField("ET_Slope_D")
                                    ' FindField returns -1 for a missing field. Example: ET_ElMin
                                    ' at index 3, ET_ElMax missing (-1) and ET_Slope_D at 5 give
                                    ' (3 > -1 Or -1 > -1) And 5 > -1, which is True, so "ETTIN";
                                    ' with ET_Slope_D missing the layer gives "None".
                                    If (iElMin > -1 Or iElMax > -1) And iSlope > -1 Then
                                        Return "ETTIN"
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            End While
            ' "None" also covers a polygon Z layer with the right name that lacks the required
            ' fields, and a matching feature layer of any other geometry.
            Return "None"
        Catch ex As Exception
            Return Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
            ET_ReleaseObject(pEnumLayer)
        End Try
    End Function
    ''' <summary>
    ''' Applies the same pTyp geometry filters as ET_GetFeatureLayers, without the visibility
    ''' option, and keeps only layers whose DataSourceType text equals "Route Event Source". An
    ''' empty map or any error gives Nothing.
    ''' </summary>
    Public Function ET_GetEventLayers(ByVal pTyp As String) As Collection
        Dim pUID As ESRI.ArcGIS.esriSystem.IUID = Nothing
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim pE3DFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim pGeomDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim aColl As Collection

        '**************************************************
        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap
        pFeatureLayer = CType(Nothing, ESRI.ArcGIS.Carto.IFeatureLayer)
        pE3DFeatureLayer = CType(Nothing, ESRI.ArcGIS.Carto.IFeatureLayer)
        aColl = New Collection
        pEnumLayer = CType(Nothing, IEnumLayer)

        Try
            If (pMap.LayerCount = 0) Then
                ET_GetEventLayers = Nothing
                Exit Function
            End If

            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFeatureLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Do While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid = True Then
                    Select Case pTyp
                        Case "Polygon"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                ' The whole DataSourceType text must match, so a source type
                                ' reported with different wording is left out.
                                If pFeatureLayer.DataSourceType = "Route Event Source" Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Polyline"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pFeatureLayer.DataSourceType = "Route Event Source" Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "PgPl"
                            If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pFeatureLayer.DataSourceType = "Route Event Source" Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "PgPlMp"
                            If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pFeatureLayer.DataSourceType = "Route Event Source" Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Point"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pFeatureLayer.DataSourceType = "Route Event Source" Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "Multipoint"
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint And pFeatureLayer.FeatureClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pFeatureLayer.DataSourceType = "Route Event Source" Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "All"
                            ' "All" leaves out multipoint and has no annotation test; "AllMp"
                            ' below keeps any geometry whose source type matches.
                            If Not pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                If pFeatureLayer.DataSourceType = "Route Event Source" Then
                                    aColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "AllMp"
                            If pFeatureLayer.DataSourceType = "Route Event Source" Then
                                aColl.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If
                pFeatureLayer = CType(pEnumLayer.Next(), IFeatureLayer)
            Loop
            ET_GetEventLayers = aColl
            Exit Function
        Catch ex As Exception
            ET_GetEventLayers = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try

    End Function

    ' Function to return the Tin Layer in the map of a specified name
    Public Function ET_GetTinLayer(sTLName As String) As ESRI.ArcGIS.Carto.ITinLayer
        ' Returns the first TIN layer, in enumeration order, whose name equals sTLName exactly, or
        ' Nothing when none matches or any error occurs. Valid is not checked. Here the document
        ' and map are read inside the Try, so a missing m_App also gives Nothing.
        Dim pMxApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = Nothing
        Dim pMap As ESRI.ArcGIS.Carto.IMap = Nothing
        Dim pEnumLayer As ESRI.ArcGIS.Carto.IEnumLayer
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Dim pTLayer As ESRI.ArcGIS.Carto.ITinLayer = Nothing

        Try
            pMxApp = ETHelperFunctions.m_App
            pMxDoc = pMxApp.Document
            pMap = pMxDoc.FocusMap

            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            While Not pLayer Is Nothing
                If TypeOf pLayer Is ESRI.ArcGIS.Carto.ITinLayer Then
                    If pLayer.Name = sTLName Then
                        ' The ILayer is assigned to an ITinLayer by implicit conversion; the
                        ' TypeOf test above ensures the object supports that interface.
                        pTLayer = pLayer
                        Return pTLayer
                    End If
                End If
                pLayer = pEnumLayer.Next
            End While
            Return Nothing
        Catch
            Return Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Function

    ' Test raster layer uses a valid coordinate system
    Public Function ETG_IsValidRasterCS(pLayer As ILayer) As Boolean
        ' Returns True for a valid layer whose dataset has no spatial reference, an unknown
        ' coordinate system, a geographic one or a projected one, and False for an invalid layer,
        ' any other spatial reference type or an error. It is called on raster, TIN and feature
        ' layers alike.
        Dim pGeoDS As IGeoDataset
        Dim pSR As ISpatialReference
        Dim w As Long
        Dim bValid As Boolean

        Try
            bValid = True
            If Not pLayer.Valid Then
                ETG_IsValidRasterCS = False
                Exit Function
            End If

            ' The ILayer is converted implicitly to IGeoDataset; a layer that does not support it
            ' throws, and the Catch logs the error and returns False.
            pGeoDS = pLayer
            pSR = pGeoDS.SpatialReference
            If (pSR Is Nothing) Then
                ' Fake it
                ETG_IsValidRasterCS = True
                Exit Function
            End If

            ' w records the last step reached; the Catch writes it into the log context, so a log
            ' entry with w =41 means the failure came after the null test.
            w = 41
            If TypeOf pSR Is IUnknownCoordinateSystem Then
                ETG_IsValidRasterCS = True
                Exit Function
            End If
            w = 51
            If TypeOf pSR Is IGeographicCoordinateSystem Then
                ETG_IsValidRasterCS = True
                Exit Function
            ElseIf TypeOf pSR Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
                ETG_IsValidRasterCS = True
                Exit Function
            End If
            ' Reaching here leaves the function's return value at the Boolean default, False.
            Exit Function
        Catch ex As Exception
            Dim sErrString As String = Err.Description & ET_GetVerString()
            ET_WriteLogEntry(sErrString, "ETG_IsValidRasterCS w =" & CStr(w))
            ETG_IsValidRasterCS = False
        Finally
            ' The locals are only cleared here, not passed to ET_ReleaseObject.
            pGeoDS = Nothing
            pSR = Nothing
        End Try
    End Function
    ' Routine to get the ETTIN Layers
    Public Function ETS_GetETTINLayers(Optional bVis As Boolean = False,
                                       Optional lInvalidCount As Integer = 0) As Collection
        ' Returns the names of valid, optionally visible feature layers that pass
        ' ETG_IsValidRasterCS and whose class is polygon, not annotation, with Z in the shape
        ' field and the ET_ fields checked below. lInvalidCount is passed by value, so its count
        ' of rejected layers stays inside this routine and never reaches the caller.
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim pFLayer As IFeatureLayer = Nothing
        Dim pFClass As IFeatureClass
        Dim aColl As Collection
        Dim aColl2 As Collection
        Dim bVisible As Boolean
        Dim bValid As Boolean

        '**************************************************

        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap
        aColl = New Collection
        aColl2 = New Collection
        pEnumLayer = Nothing

        Dim pUID As ESRI.ArcGIS.esriSystem.IUID
        Try
            ' An empty map or any error gives Nothing rather than an empty collection.
            ' ET_GfenlaNiaLayers tests for Nothing before merging the result.
            If (pMap.LayerCount = 0) Then
                ETS_GetETTINLayers = Nothing
                Exit Function
            End If

            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            ' Layers is called twice with the same arguments, once to test for Nothing and once to
            ' keep the enumerator.
            If pMap.Layers(pUID, True) Is Nothing Then
                ETS_GetETTINLayers = Nothing
                Exit Function
            End If
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFLayer = pEnumLayer.Next
            lInvalidCount = 0

            Do While Not pFLayer Is Nothing
                If pFLayer.Valid = True Then
                    If TypeOf pFLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                        If bVis Then
                            If pFLayer.Visible Then
                                bVisible = True
                            Else
                                bVisible = False
                            End If
                        Else
                            bVisible = True
                        End If
                        If bVisible Then
                            ' Only process datasets with valid coordinate systems
                            If ETG_IsValidRasterCS(pFLayer) Then
                                ' The geometry and field tests below run only for layers that
                                ' passed visibility and the coordinate-system test; hidden layers
                                ' are skipped without being counted.
                                bValid = True
                            Else
                                lInvalidCount += 1
                                bValid = False
                            End If
                        Else
                            bValid = False
                        End If
                        If bValid Then
                            pFClass = pFLayer.FeatureClass
                            If pFClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                Dim sName As String
                                Dim pFields As IFields
                                Dim pField As IField
                                Dim lFieldPos As Integer
                                Dim pGeomDef As IGeometryDef

                                sName = pFClass.ShapeFieldName
                                pFields = pFClass.Fields
                                lFieldPos = pFields.FindField(sName)
                                pField = pFields.Field(lFieldPos)
                                ' The geometry definition is read through the shape field, as in
                                ' the feature-layer scans above; an error here ends the whole scan
                                ' with Nothing.
                                pGeomDef = pField.GeometryDef
                                If pGeomDef.HasZ Then
                                    ' Check for the required fields
                                    Dim iElMin As Integer
                                    Dim iElMax As Integer
                                    Dim iSlope As Integer

                                    iElMin = pFClass.FindField("ET_ElMin")
                                    iElMax = pFClass.FindField("ET_ElMax")
                                    iSlope = pFClass.FindField("ET_Slope_D")
                                    ' This must stay the same expression as in
                                    ' ET_SurfaceLayerType; otherwise a layer listed here could be
                                    ' classified there as "None".
                                    If (iElMin > -1 Or iElMax > -1) And iSlope > -1 Then
                                        ' Names are added without a key, so duplicate names can
                                        ' appear; ET_GfenlaNiaLayers drops them when it merges
                                        ' this list.
                                        aColl.Add(pFLayer.Name)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                pFLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Loop
            ETS_GetETTINLayers = aColl
            Exit Function
        Catch ex As Exception
            ETS_GetETTINLayers = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
            ET_ReleaseObject(pEnumLayer)
        End Try
    End Function

    ' Get the Raster layers in a collection
    Public Function ETG_GetRasterLayers(Optional ByVal bSingle As Boolean = False, Optional ByRef lInvalidCount As Integer = 0,
          Optional sType As String = "All") As Collection
        ' Returns the names of valid raster layers that pass ETG_IsValidRasterCS and have a known
        ' pixel type code of at least 4, optionally only single-band ones, and selects by pixel
        ' type with sType "All", "INT" or "FL"; any other sType adds nothing. lInvalidCount is
        ' ByRef, reset to 0, and counts coordinate-system failures and "Unknown" pixel types; TIN
        ' layers are skipped without being counted.
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer = Nothing
        Dim aColl As Collection
        Dim aColl2 As Collection
        Dim pRaster As IRaster
        Dim pDs As IRasterBandCollection
        Dim pRLayer As IRasterLayer
        Dim pgeoDS As IGeoDataset
        Dim pSR As ISpatialReference
        Dim lType As Short
        Dim l As Long
        Dim pUID As ESRI.ArcGIS.esriSystem.IUID


        '**************************************************

        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap
        aColl = New Collection
        aColl2 = New Collection
        pEnumLayer = Nothing

        Try
            If (pMap.LayerCount = 0) Then
                ETG_GetRasterLayers = Nothing
                Exit Function
            End If

            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            If pMap.Layers(pUID, True) Is Nothing Then
                ETG_GetRasterLayers = Nothing
                Exit Function
            End If
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pLayer = pEnumLayer.Next
            lInvalidCount = 0
            Do While Not pLayer Is Nothing
                If pLayer.Valid Then
                    If TypeOf pLayer Is IRasterLayer Then
                        If ETG_IsValidRasterCS(pLayer) Then
                            pRLayer = pLayer
                            pRaster = ETG_ReadWriteRasters.ETG_OpenRasterFromLayer(pRLayer)
                            Dim sType2 As String
                            sType2 = ETG_ReadWriteRasters.ETG_GetPixelType(pRaster, lType)
                            ' A known pixel type below 4 is skipped without being counted as
                            ' invalid.
                            If sType2 = "Unknown" Then
                                lInvalidCount += 1
                            ElseIf lType >= 4 Then
                                ' Only coded to handle Float and Int
                                If bSingle Then
                                    ' The band count is read through the raster's
                                    ' IRasterBandCollection interface; a multi-band raster adds
                                    ' nothing and is not counted as invalid.
                                    pDs = pRaster
                                    If pDs.Count = 1 Then
                                        If sType = "All" Then
                                            aColl.Add(pLayer.Name)
                                        ElseIf sType = "INT" Then
                                            ' On the single-band path, "INT" accepts codes 4 to 9
                                            ' and "FL" codes 10 and 11.
                                            If lType <= 9 Then
                                                aColl.Add(pLayer.Name)
                                            End If
                                        ElseIf sType = "FL" Then
                                            If lType > 9 And lType <= 11 Then
                                                aColl.Add(pLayer.Name)
                                            End If
                                        End If
                                    End If
                                Else
                                    ' On the path without the band test, "INT" accepts codes 4 to
                                    ' 8 and "FL" codes 9 to 11. Example: a single-band raster with
                                    ' code 9 is listed under "INT" when bSingle is True and under
                                    ' "FL" when bSingle is False.
                                    If sType = "All" Then
                                        aColl.Add(pLayer.Name)
                                    ElseIf sType = "INT" Then
                                        If lType < 9 Then
                                            aColl.Add(pLayer.Name)
                                        End If
                                    ElseIf sType = "FL" Then
                                        If lType >= 9 And lType <= 11 Then
                                            aColl.Add(pLayer.Name)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            lInvalidCount += 1
                        End If
                    End If
                End If
                pLayer = pEnumLayer.Next
            Loop
            ' l stays 0 throughout the loop and becomes 5 only after it, so a log entry with w=0
            ' means the failure happened during the layer scan.
            l = 5
            ETG_GetRasterLayers = aColl
            Exit Function
        Catch ex As Exception
            Dim sErrString As String = Err.Description & ET_GetVerString()
            ET_WriteLogEntry(sErrString, "ETG_GetRasterLayers w=" & CStr(l))
            ETG_GetRasterLayers = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
            ET_ReleaseObject(pEnumLayer)
        End Try
    End Function
    ' Function to return a raster layer from a name in the map table of contents
    Public Function ET_GetRasterLayer(ByVal sRLName As String) As IRasterLayer
        ' Returns the first raster layer, in enumeration order, whose name equals sRLName exactly,
        ' or Nothing when none matches. Valid is not checked. Errors inside the Try are logged
        ' with the version string and also give Nothing.
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer = Nothing
        Dim aRLayer As IRasterLayer = Nothing

        pMxApp = ETHelperFunctions.m_App
        ' The document and map are read before the Try, so a failure here reaches the caller
        ' instead of being logged.
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap
        Try
            Dim pUID As ESRI.ArcGIS.esriSystem.IUID
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pLayer = pEnumLayer.Next
            Do While Not pLayer Is Nothing
                If TypeOf pLayer Is IRasterLayer Then
                    If pLayer.Name = sRLName Then
                        aRLayer = pLayer
                        ET_GetRasterLayer = aRLayer
                        Exit Function
                    End If
                End If
                pLayer = pEnumLayer.Next
            Loop
            ET_GetRasterLayer = aRLayer
            Exit Function
        Catch ex As Exception
            Dim sErrorString As String = Err.Description & ET_GetVerString()
            ET_WriteLogEntry(sErrorString, "ET_GetRasterLayer")
            ET_GetRasterLayer = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Function

    ' Routine to get the type of a layer from the name
    Public Function ET_GetLayerType(ByVal sName As String) As String
        ' Classifies a layer name as "RASTER", "TIN", "FEATURE" or "None" by scanning surface
        ' layers first and then feature layers, so a name shared by a raster and a feature layer
        ' gives "RASTER". Both scans skip invalid layers, so a layer with a broken data source
        ' gives "None". Unlike ET_SurfaceLayerType, errors also give "None" rather than Nothing.
        Dim pMxApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer = Nothing
        Dim pRLayer As IRasterLayer = Nothing
        Dim pTLayer As ITinLayer = Nothing
        Dim pFLayer As IFeatureLayer = Nothing

        '**************************************************

        pMxApp = ETHelperFunctions.m_App
        pMxDoc = pMxApp.Document

        pMap = pMxDoc.FocusMap

        Dim pUID As ESRI.ArcGIS.esriSystem.IUID
        Try
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pLayer = pEnumLayer.Next
            Do While Not pLayer Is Nothing
                If pLayer.Valid Then
                    If pLayer.Name = sName Then
                        If TypeOf pLayer Is IRasterLayer Then
                            Return "RASTER"
                        ElseIf TypeOf pLayer Is ITinLayer Then
                            Return "TIN"
                        End If
                    End If
                End If
                pLayer = pEnumLayer.Next
            Loop
            ' The feature-layer scan runs only when no valid raster or TIN matched; a valid
            ' surface layer with the name that is neither a raster nor a TIN also falls through to
            ' here.
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pFLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Do While Not pFLayer Is Nothing
                If pFLayer.Valid Then
                    If TypeOf pFLayer Is IFeatureLayer Then
                        If pFLayer.Name = sName Then
                            Return "FEATURE"
                        End If
                    End If
                End If
                pFLayer = CType(pEnumLayer.Next, IFeatureLayer)
            Loop
            Return "None"
        Catch
            ' On an error the locals are cleared before Finally runs, so pMap reaches
            ' ET_ReleaseObject as Nothing on this path, and the caller gets "None", the same as
            ' for a name with no match.
            pMap = Nothing : pLayer = Nothing : pEnumLayer = Nothing
            pUID = Nothing
            Return "None"
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Function


End Module
