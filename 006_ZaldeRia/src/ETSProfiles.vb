Imports System.Windows.Forms
Imports System.Drawing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster

Module ETSProfiles

    ''' <summary>
    ''' Returns a Collection of Profile objects, one for each surface name reported by
    ''' ET_GfenlaNiaLayers that yields a profile, keyed by the profile's Name. The result is
    ''' Nothing, never an empty collection, when there are no surfaces, when no surface produces a
    ''' profile, or when anything throws. Callers must therefore test for Nothing. If two profiles
    ''' share a Name, Collection.Add throws, and the Catch discards every profile built up to that
    ''' point.
    ''' </summary>
    Friend Function ETS_GzalsaZos(ByVal pPl As IPolyline) As Collection
        Dim cSurfs As New Collection
        Dim cProfiles As New Collection

        Try
            ' The three arguments go to ET_GfenlaNiaLayers unchanged. The result is used as a
            ' 1-based VB Collection whose items give a surface layer name through ToString, and
            ' that name is the only thing passed on to ETS_GzalsaZo.
            cSurfs = ET_GfenlaNiaLayers("RTETT", True, 0)
            If cSurfs Is Nothing Then
                ETS_GzalsaZos = Nothing
                Exit Function
            Else
                ' Both a Nothing result and an empty collection end the function with Nothing, so
                ' the loop below runs only when there is at least one surface name.
                If cSurfs.Count = 0 Then
                    ETS_GzalsaZos = Nothing
                    Exit Function
                End If
            End If

            Dim aProfile As ZaldeRia.ZalsaZo.Profile
            Dim j As Integer
            For j = 1 To cSurfs.Count
                ' Every surface is profiled from the same caller polyline. ETS_GzalsaZo projects a
                ' clone rather than pPl itself, so one surface's coordinate system cannot leak
                ' into the next iteration. A surface that fails, or is skipped as geographic,
                ' simply contributes nothing.
                aProfile = ETS_GzalsaZo(cSurfs.Item(j).ToString, pPl)
                If Not aProfile Is Nothing Then
                    ' The profile's Name becomes the collection key, so a caller can fetch a given
                    ' surface's profile by name as well as by position.
                    cProfiles.Add(aProfile, aProfile.Name)
                End If
            Next j

            ' A loop in which every surface returned Nothing ends here. The caller sees Nothing,
            ' the same as if no surfaces existed.
            If cProfiles.Count = 0 Then
                ETS_GzalsaZos = Nothing
            Else
                ETS_GzalsaZos = cProfiles
            End If

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_GzalsaZos", False)
            ETS_GzalsaZos = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Builds one Profile for the named surface. It classifies the layer type, clones the line and
    ''' projects the clone into the surface's coordinate system, and rejects geographic systems with
    ''' a message box. It then calls the matching sampler and sorts the samples by station, dropping
    ''' duplicates for the triangle-feature case. Each station is scaled by the ratio of the
    ''' original to the projected line length, and the first minimum and first maximum are flagged.
    ''' The result is Nothing for an unknown type, a missing layer, a geographic system or any
    ''' exception.
    ''' </summary>
    Friend Function ETS_GzalsaZo(ByVal sSurfName As String, ByVal pPl As IPolyline) As ZaldeRia.ZalsaZo.Profile
        Dim sSourceFile As String = String.Empty 'source's file path
        Dim pDataset As IDataset
        Dim pPLtmp As IPolyline
        Dim pSurfaceRR As IRasterLayer
        Dim pSurfaceTL As ITinLayer
        Dim pSurfaceTin As ITin
        Dim pRaster As IRaster2
        Dim aProfileArr As Array = Nothing
        Dim pLayer As ILayer
        Dim sSurfType As String
        Dim pProfList As New List(Of ZalsaZo.profPoint)

        ' These sentinels are passed ByRef to the sampler, which lowers the minimum and raises the
        ' maximum as it reads heights. If no valid height is found they stay at these extreme
        ' values, and they end up as the profile's MinHeight and MaxHeight.
        Dim dYMin1 As Double = 999999999
        Dim dYMax1 As Double = -999999999
        Dim pProfPt As ZaldeRia.ZalsaZo.profPoint
        Dim app As IApplication = m_app
        ' bDone starts True and is only ever cleared by a sampler. The output loop below reads it
        ' to decide whether to cut the point list short.
        Dim bDone As Boolean = True
        Dim pProf As ZaldeRia.ZalsaZo.Profile = Nothing
        ' resAvg is the spacing for the sampled variants. The samplers work on the projected
        ' clone, so the spacing is read in the surface's projected coordinate units, not in the
        ' caller's units.
        Dim resAvg As Double = My.Settings.SampleDistance

        Try
            sSurfType = ETLayers.ET_SurfaceLayerType(sSurfName)

            ' The clone is what gets projected, so the caller's polyline keeps its spatial
            ' reference. dPLlen is measured on the unprojected original, and the stations reported
            ' to the caller are scaled to that length.
            pPLtmp = CType(CType(pPl, IClone).Clone, IPolyline)
            ' dPLlen and dPLlenPrj give the factor that maps projected stations back to the
            ' caller's units. Example: an original length of 1000 and a projected length of 1000.5
            ' turn a projected station of 500.25 into 500.25 * 1000 / 1000.5 = 500.
            Dim dPLlen As Double = pPl.Length
            Dim dPLlenPrj As Double = 0
            Dim bMaxFound As Boolean = False
            Dim bMinFound As Boolean = False

            If sSurfType = "TIN" Then
                pLayer = ET_GetTinLayer(sSurfName)
                If pLayer Is Nothing Then
                    ETS_GzalsaZo = Nothing
                    Exit Function
                End If

                Dim pGeoDS As IGeoDataset
                Dim pSR As ISpatialReference
                pGeoDS = pLayer
                pSR = pGeoDS.SpatialReference
                ' test the projection for meters
                If TypeOf pSR Is IGeographicCoordinateSystem Then
                    MsgBox("Surface " & sSurfName & " is not in a projected coordinate system. Surface skipped.")
                    Return Nothing
                End If
                ' Projection happens only after the geographic test, so dPLlenPrj and every
                ' sampler station are in linear projected units. The three surface branches repeat
                ' this same sequence.
                pPLtmp.Project(pSR)
                dPLlenPrj = pPLtmp.Length
                pSurfaceTL = pLayer
                pSurfaceTin = pSurfaceTL.Dataset
                pDataset = pSurfaceTin
                Dim pWS As IWorkspace = pDataset.Workspace
                ' The source path is the workspace path and the dataset name joined with a
                ' backslash. It is stored in Profile.Source and is not used for any lookup here.
                sSourceFile = pWS.PathName + "\" + pDataset.Name
                ' My.Settings.TinUseSample chooses between fixed-interval sampling at resAvg and
                ' the sampler that uses the line's vertices plus its crossings with TIN edges.
                If My.Settings.TinUseSample Then
                    aProfileArr = ETS_GzalsaZo_EsriTIN_Sample(pPLtmp, pSurfaceTin, resAvg, dYMin1, dYMax1, app, bDone)
                Else
                    aProfileArr = ETS_GzalsaZo_EsriTIN(pPLtmp, pSurfaceTin, dYMin1, dYMax1, app, bDone)
                End If
                ' The samplers write the line's vertices first and append crossings or samples
                ' after them, so the array is not in station order. The station keys are copied
                ' into a parallel array so the sort below can reorder the structures.
                Dim nNodes As Integer = aProfileArr.Length
                Dim sArray(nNodes - 1) As Double

                Dim profI As Integer = 0
                For Each PROFS As profileStruct In aProfileArr
                    sArray(profI) = PROFS.station
                    profI += 1
                Next

                ' Array.Sort(keys, items) reorders aProfileArr in place to follow the ascending
                ' station keys. Example: stations 0, 100, 37.5 come out as 0, 37.5, 100. The sort
                ' is not stable, so equal stations may come out in either order.
                Array.Sort(sArray, aProfileArr)
            ElseIf sSurfType = "RASTER" Then
                pLayer = ET_GetRasterLayer(sSurfName)
                If pLayer Is Nothing Then
                    ETS_GzalsaZo = Nothing
                    Exit Function
                End If

                Dim pGeoDS As IGeoDataset
                Dim pSR As ISpatialReference
                pGeoDS = pLayer
                pSR = pGeoDS.SpatialReference
                ' test the projection for meters
                If TypeOf pSR Is IGeographicCoordinateSystem Then
                    MsgBox("Surface " & sSurfName & " is not in a projected coordinate system. Surface skipped.")
                    Return Nothing
                End If
                pPLtmp.Project(pSR)
                dPLlenPrj = pPLtmp.Length
                pSurfaceRR = pLayer
                pRaster = pSurfaceRR.Raster
                sSourceFile = pSurfaceRR.FilePath
                ' Rasters have only the sampled extractor, so TinUseSample does not apply here.
                ' The source is the raster layer's FilePath rather than a workspace-plus-name
                ' path.
                aProfileArr = ETS_GzalsaZo_Raster(pPLtmp, pRaster, resAvg, dYMin1, dYMax1, app, bDone)
                Dim nNodes As Integer = aProfileArr.Length
                Dim sArray(nNodes - 1) As Double

                Dim profI As Integer = 0
                For Each PROFS As profileStruct In aProfileArr
                    sArray(profI) = PROFS.station
                    profI += 1
                Next

                Array.Sort(sArray, aProfileArr)
            ElseIf sSurfType = "ETTIN" Then
                pLayer = ET_getLayer(sSurfName)
                If pLayer Is Nothing Then
                    ETS_GzalsaZo = Nothing
                    Exit Function
                End If

                Dim pGeoDS As IGeoDataset
                Dim pSR As ISpatialReference
                pGeoDS = pLayer
                pSR = pGeoDS.SpatialReference
                ' test the projection for meters
                If TypeOf pSR Is IGeographicCoordinateSystem Then
                    MsgBox("Surface " & sSurfName & " is not in a projected coordinate system. Surface skipped.")
                    Return Nothing
                End If
                pPLtmp.Project(pSR)
                dPLlenPrj = pPLtmp.Length
                Dim pFeatCl As ESRI.ArcGIS.Geodatabase.IFeatureClass
                Dim pFeatLayer As IFeatureLayer
                pFeatLayer = pLayer
                pFeatCl = pFeatLayer.FeatureClass
                pDataset = pFeatCl
                Dim pWS As IWorkspace = pDataset.Workspace
                ' For the triangle feature class the source path is built the same way as for a
                ' TIN, from the workspace path and the dataset name.
                sSourceFile = pWS.PathName + "\" + pDataset.Name
                If My.Settings.TinUseSample Then
                    aProfileArr = ETS_GzalsaZo_ETTIN_Sample(pPLtmp, pFeatCl, resAvg, dYMin1, dYMax1, app, bDone)
                Else
                    aProfileArr = ETS_GzalsaZo_ETTIN(pPLtmp, pFeatCl, dYMin1, dYMax1, app, bDone)
                End If
                Dim nNodes As Integer = aProfileArr.Length
                Dim sArray(nNodes - 1) As Double
                Dim profI As Integer = 0

                For Each PROFS As profileStruct In aProfileArr
                    sArray(profI) = PROFS.station
                    profI += 1
                Next

                Array.Sort(sArray, aProfileArr)
                'remove duplicates from the profile
                Dim aProfile As New List(Of profileStruct)
                ' Stations along the line are never negative, so -1 cannot match the first point.
                ' After the sort, equal stations sit next to each other, so comparing with the
                ' previous kept station drops every repeat. Example: 0, 12.5, 12.5, 30 becomes 0,
                ' 12.5, 30. Repeats happen here because ETS_GzalsaZo_ETTIN adds the crossings of
                ' every triangle the line intersects, and neighbouring triangles can report the
                ' same point.
                Dim stationPrev As Double = -1
                For Each prof As profileStruct In aProfileArr
                    Dim station As Double = prof.station
                    If station <> stationPrev Then
                        aProfile.Add(prof)
                        stationPrev = prof.station
                    End If
                Next
                aProfileArr = aProfile.ToArray()

            Else
                ETS_GzalsaZo = Nothing
                Exit Function
            End If

            ' This loop converts the sorted samples into profPoint values. pProfPt is a structure
            ' that is reused on every pass; each pass overwrites Station, Height and Type before
            ' List.Add stores a copy.
            bMaxFound = False
            bMinFound = False
            Dim i As Integer = 0
            For Each PROFS As profileStruct In aProfileArr
                ' This rescales the station from projected units to the caller's units, using the
                ' ratio worked out after projection.
                pProfPt.Station = PROFS.station * dPLlen / dPLlenPrj
                pProfPt.Height = PROFS.height
                pProfPt.Type = PROFS.typ
                ' Only the first point in sorted order whose height equals the minimum gets bit 2
                ' ORed into its type. The maximum gets bit 4 the same way. The exact equality test
                ' works because dYMin1 and dYMax1 were copied from these same height values.
                If PROFS.height = dYMin1 And bMinFound = False Then
                    pProfPt.Type = PROFS.typ Or 2
                    bMinFound = True
                End If
                If PROFS.height = dYMax1 And bMaxFound = False Then
                    pProfPt.Type = PROFS.typ Or 4
                    bMaxFound = True
                End If
                ' The test comes before the Add. When bDone is False, indices 0 to 50 are added
                ' and the loop exits on index 51, so the profile keeps its first stations only.
                If bDone = False And i > 50 Then
                    'get out; too slow.
                    Exit For
                End If
                pProfList.Add(pProfPt)
                i += 1
            Next

            ' MaxStationing is the unprojected length, which matches the rescaled stations.
            ' MinHeight and MaxHeight are the ByRef values the sampler finished with.
            pProf = New ZaldeRia.ZalsaZo.Profile(sSurfName)
            pProf.Type = sSurfType
            pProf.Source = sSourceFile
            pProf.MinStationing = 0.0#
            pProf.MaxStationing = dPLlen
            pProf.MinHeight = dYMin1
            pProf.MaxHeight = dYMax1
            pProf.pointList = pProfList

            ETS_GzalsaZo = pProf

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_GzalsaZo", False)
            ETS_GzalsaZo = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a profile from the polyline's own vertex Z values, with no surface involved. The
    ''' first vertex is given station 0 and the last the full length; interior vertices get their
    ''' distance along the line. Vertices that are not Z-aware get dNoData and are left out of the
    ''' height range. Any exception is logged and returns Nothing.
    ''' </summary>
    Friend Function ETS_GetPolylineZProfile(ByRef pPolyline As IPolyline) As ZaldeRia.ZalsaZo.Profile
        Dim pPC As IPointCollection = pPolyline
        Dim station As Double
        Dim dZ As Double
        Dim ptSTmp As IPoint
        Dim bFirst As Boolean
        Dim pProfList As New List(Of ZaldeRia.ZalsaZo.profPoint)
        Dim pPoint As IPoint = Nothing
        ptSTmp = Nothing
        Dim pProfPt As ZaldeRia.ZalsaZo.profPoint
        Dim dMinHeight As Double = 999999999.99
        Dim dMaxHeight As Double = -999999999.99

        Try
            For j = 0 To pPC.PointCount - 1
                pPoint = pPC.Point(j)
                If j = 0 Then
                    station = 0.0#
                ElseIf j = pPC.PointCount - 1 Then
                    station = pPolyline.Length
                Else
                    ' asRatio False makes station a distance from the start of the line rather
                    ' than a fraction of its length. The end vertices are set directly above, so
                    ' they land exactly on 0 and Length.
                    pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPoint, False, ptSTmp, station, dZ, bFirst)
                End If
                ' Station and height are narrowed with CSng before they are stored, so profile
                ' values carry single precision.
                pProfPt.Station = CSng(station)
                ' check for the z values and if not present return a height of -1E+09
                Dim pZAw As IZAware
                pZAw = pPoint
                If pZAw.ZAware = True Then
                    pProfPt.Height = CSng(pPoint.Z)
                Else
                    pProfPt.Height = dNoData
                End If
                pProfPt.Type = ZaldeRia.ZalsaZo.profPointType.ptVertice
                pProfList.Add(pProfPt)
                ' Only real heights update the range. If every vertex lacks Z, MinHeight and
                ' MaxHeight keep the starting ±999999999.99 sentinels.
                If pProfPt.Height <> dNoData Then
                    If pProfPt.Height < dMinHeight Then
                        dMinHeight = pProfPt.Height
                    End If
                    If pProfPt.Height > dMaxHeight Then
                        dMaxHeight = pProfPt.Height
                    End If
                End If
            Next j

            Dim pProf As New ZaldeRia.ZalsaZo.Profile("PolylineZ")
            pProf.Type = "PolylineZ"
            ' Source is taken from the shared sVisibilitySurface value, not from the polyline,
            ' because this profile has no surface of its own.
            pProf.Source = sVisibilitySurface
            pProf.MinStationing = 0.0#
            pProf.MaxStationing = pPolyline.Length
            pProf.MinHeight = dMinHeight
            pProf.MaxHeight = dMaxHeight
            pProf.pointList = pProfList
            ETS_GetPolylineZProfile = pProf
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ETS_GetPolylineZProfile", False)
            ETS_GetPolylineZProfile = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Collects where the profile line meets the features of a line or polygon layer. Each result
    ''' carries the sField value as its Description, a color and category from the layer's renderer,
    ''' and stations along the line: one record per crossing point for line layers, and one
    ''' start/end record per piece of line inside a polygon. The result is Nothing when the layer,
    ''' sField or the renderer field is missing, or on an exception. It is an empty list when
    ''' nothing meets the line.
    ''' </summary>
    Friend Function ETS_GetInterLayer(ByVal pPolyline As IPolyline, ByVal sLayer As String, ByVal sField As String) As List(Of ZaldeRia.ZalsaZo.sInter)
        'extract from an input area all the polygons or lines in this layer and extract  the value for field
        Dim pInterList As New List(Of ZaldeRia.ZalsaZo.sInter)
        Dim station As Double
        Dim dDist As Double
        Dim bRight As Boolean
        Dim sysColor As System.Drawing.Color

        Try
            Dim pL As ILayer = ET_getLayer(sLayer)
            Dim pCategoryDict As New Dictionary(Of String, IColor)
            Dim pCategoryValueDict As New Dictionary(Of String, String)

            If pL Is Nothing Then
                ETS_GetInterLayer = Nothing
                Exit Function
            End If
            Dim pGeoDS As IGeoDataset = pL
            Dim pSRef As ISpatialReference = pGeoDS.SpatialReference
            ' The caller's polyline is projected in place. From here on it is in the layer's
            ' coordinate system, so every station in the result is in that system's units, and the
            ' caller's object is changed too.
            pPolyline.Project(pSRef)
            Dim pFLay As IFeatureLayer = pL
            Dim pFeatClass As IFeatureClass = pFLay.FeatureClass
            Dim pFields As IFields = pFeatClass.Fields
            Dim iFld As Integer = pFields.FindField(sField)
            If iFld = -1 Then
                ETS_GetInterLayer = Nothing
                Exit Function
            End If
            ' esriSpatialRelIndexIntersects only compares against the spatial index, so some
            ' candidate features may not actually touch the line. For those the Intersect calls
            ' below give empty results and nothing is added.
            Dim pSFilter As ISpatialFilter = New SpatialFilter
            pSFilter.Geometry = pPolyline
            pSFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIndexIntersects
            pSFilter.GeometryField = pFeatClass.ShapeFieldName
            Dim pFeatureCursor As IFeatureCursor
            Dim pTopoOp As ITopologicalOperator
            Dim iPos As Integer
            Dim sValue As String

            Dim pFRend As IFeatureRenderer
            Dim pGFL As IGeoFeatureLayer = pL
            pFRend = pGFL.Renderer
            Dim sStoreField As String = String.Empty
            Dim sCatKey As String
            Dim pSym As ISymbol
            Dim pUVR As IUniqueValueRenderer
            Dim pColor As IColor = Nothing
            Dim pClaBreRend As IClassBreaksRenderer
            Dim dBreak As Double
            Dim pSimpleRend As ISimpleRenderer

            Dim sNormField As String = String.Empty ' normalization field

            ' 9/10/2013: break main into methods by Rendrer class

            If TypeOf pFRend Is IUniqueValueRenderer Then
                ' Before the feature loop, pCategoryDict is filled with a color for each category
                ' the renderer defines, so each feature only needs a lookup. A unique-value
                ' renderer on one field gets an "All other values" default plus one entry per
                ' value; on several fields it gets only the default. A class-breaks renderer is
                ' keyed by break value. A simple renderer gets one "Default" entry.
                pUVR = pFRend
                If pUVR.FieldCount = 1 Then
                    sStoreField = pUVR.Field(0)
                    sCatKey = "All other values"
                    pSym = pUVR.DefaultSymbol
                    ' The color is read through the marker, line or fill symbol interface that
                    ' matches the feature class's shape type. Each renderer branch below repeats
                    ' this three-way choice.
                    If pFeatClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                        Dim pMSym As IMarkerSymbol = pSym
                        pColor = CType(pMSym.Color, IRgbColor)
                    ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        Dim pLSym As ILineSymbol = pSym
                        pColor = pLSym.Color
                    ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        Dim pFSym As IFillSymbol = pSym
                        pColor = pFSym.Color
                    End If
                    ' The default color goes in first. During the feature loop, a value with no
                    ' entry of its own falls back to this key.
                    pCategoryDict.Add(sCatKey, pColor)
                    For i = 0 To pUVR.ValueCount - 1
                        sCatKey = pUVR.Value(i)
                        pSym = pUVR.Symbol(sCatKey)
                        If pFeatClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                            Dim pMSym As IMarkerSymbol = pSym
                            pColor = pMSym.Color
                        ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                            Dim pLSym As ILineSymbol = pSym
                            pColor = pLSym.Color
                        ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                            Dim pFSym As IFillSymbol = pSym
                            pColor = pFSym.Color
                        End If
                        pCategoryDict.Add(sCatKey, pColor)
                    Next i
                Else
                    sCatKey = "All other values"
                    pSym = pUVR.DefaultSymbol
                    If pFeatClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                        Dim pMSym As IMarkerSymbol = pSym
                        pColor = CType(pMSym.Color, IRgbColor)
                    ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        Dim pLSym As ILineSymbol = pSym
                        pColor = pLSym.Color
                    ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        Dim pFSym As IFillSymbol = pSym
                        pColor = pFSym.Color
                    End If
                    pCategoryDict.Add(sCatKey, pColor)
                End If
            ElseIf TypeOf pFRend Is IClassBreaksRenderer Then
                pClaBreRend = pFRend
                sNormField = pClaBreRend.NormField
                ' An empty normalization field is replaced with the "ET_NONE" marker. The feature
                ' loop tests for that marker to decide whether to divide the attribute by a
                ' normalization field.
                If Len(Trim(sNormField)) = 0 Then
                    sNormField = "ET_NONE"
                End If
                sStoreField = pClaBreRend.Field
                ' Break(i) is the upper limit of class i. The breaks are added in order, and the
                ' feature loop relies on reading the keys back in the order they were added, to
                ' pick the first break at or above a feature's value.
                For i = 0 To pClaBreRend.BreakCount - 1
                    dBreak = pClaBreRend.Break(i)
                    pSym = pClaBreRend.Symbol(i)
                    If pFeatClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                        Dim pMSym As IMarkerSymbol = pSym
                        pColor = pMSym.Color
                    ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        Dim pLSym As ILineSymbol = pSym
                        pColor = pLSym.Color
                    ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        Dim pFSym As IFillSymbol = pSym
                        pColor = pFSym.Color
                    End If
                    ' The key is the break value as text. The feature loop compares numbers to it
                    ' through VB's implicit conversion. Example: breaks 10, 20, 30 give keys "10",
                    ' "20", "30". A value of 15 passes "10", stops at "20", and takes the second
                    ' class's color and label.
                    pCategoryDict.Add(dBreak.ToString, pColor)
                    ' replace category value by string to handle thresholds
                    pCategoryValueDict.Add(dBreak.ToString, pClaBreRend.Label(i))
                Next i
            ElseIf TypeOf pFRend Is ISimpleRenderer Then
                pSimpleRend = pFRend
                sCatKey = "Default"
                pSym = pSimpleRend.Symbol
                If pFeatClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                    Dim pMSym As IMarkerSymbol = pSym
                    pColor = pMSym.Color
                ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                    Dim pLSym As ILineSymbol = pSym
                    pColor = pLSym.Color
                ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                    Dim pFSym As IFillSymbol = pSym
                    pColor = pFSym.Color
                End If
                pCategoryDict.Add(sCatKey, pColor)
            End If

            ' 9/10/2013: end for renderer class loop

            Dim pPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
            pFeatureCursor = pFeatClass.Search(pSFilter, False)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            ' The projected profile line acts as the topological operator for every intersection
            ' below.
            pTopoOp = pPolyline
            Dim pPtC As IPointCollection
            Dim pGC As IGeometryCollection
            Dim pPolygon As IPolygon2
            Dim pPL As IPolyline
            Dim pGCol As IGeometryCollection
            Dim sDesc As String
            Dim sCategory As String = String.Empty
            Dim pInter As ZaldeRia.ZalsaZo.sInter
            Dim pRgb As IRgbColor
            While Not pFeature Is Nothing
                ' Resetting the structure clears every field left from the previous feature.
                ' Within one feature the same pInter is reused for each added record, and its
                ' station fields are overwritten before each Add.
                pInter = Nothing
                ' A null attribute gives an empty description instead of failing on ToString.
                If IsDBNull(pFeature.Value(iFld)) Then
                    sDesc = String.Empty
                Else
                    sDesc = pFeature.Value(iFld).ToString
                End If
                pInter.Description = sDesc
                If TypeOf pFRend Is ISimpleRenderer Then
                    pColor = pCategoryDict.Item("Default")
                    sCategory = "Default"
                    pRgb = New ESRI.ArcGIS.Display.RgbColor
                    pRgb.RGB = pColor.RGB
                    sysColor = System.Drawing.Color.FromArgb(pRgb.Red, pRgb.Green, pRgb.Blue)
                ElseIf TypeOf pFRend Is IUniqueValueRenderer Then
                    pUVR = pFRend
                    ' The renderer's field is looked up per feature, and its value is compared as
                    ' text. A value with no entry of its own, including a null that becomes an
                    ' empty string, falls back to "All other values".
                    If pUVR.FieldCount = 1 Then
                        iPos = pFields.FindField(sStoreField)
                        If iPos = -1 Then
                            ETS_GetInterLayer = Nothing
                            Exit Function
                        End If
                        sValue = pFeature.Value(iPos).ToString
                        If pCategoryDict.ContainsKey(sValue) Then
                            pColor = pCategoryDict.Item(sValue)
                            sCategory = sValue
                        Else
                            pColor = pCategoryDict.Item("All other values")
                            sCategory = "All other values"
                        End If
                        pRgb = New ESRI.ArcGIS.Display.RgbColor
                        pRgb.RGB = pColor.RGB
                        sysColor = System.Drawing.Color.FromArgb(pRgb.Red, pRgb.Green, pRgb.Blue)
                    Else
                        pColor = pCategoryDict.Item("All other values")
                        sCategory = "All other values"
                        pRgb = New ESRI.ArcGIS.Display.RgbColor
                        pRgb.RGB = pColor.RGB
                        sysColor = System.Drawing.Color.FromArgb(pRgb.Red, pRgb.Green, pRgb.Blue)
                    End If
                ElseIf TypeOf pFRend Is IClassBreaksRenderer Then
                    Dim dZ As Double
                    Dim dAttr As Double
                    iPos = pFields.FindField(sStoreField)
                    If iPos = -1 Then
                        ETS_GetInterLayer = Nothing
                        Exit Function
                    End If
                    ' The attribute is converted implicitly to Double. When a normalization field
                    ' is set, the value is divided by that field's value before the break
                    ' comparison.
                    dZ = pFeature.Value(iPos)
                    If sNormField <> "ET_NONE" Then
                        Dim iNormPos As Integer = pFields.FindField(sNormField)
                        dAttr = pFeature.Value(iNormPos)
                        dZ = dZ / dAttr
                    End If
                    ' The first key whose break is not below dZ decides the category. A value
                    ' above the last break matches no key, so pColor and sCategory keep whatever
                    ' they held before this loop.
                    For Each sKey As String In pCategoryDict.Keys
                        If dZ > sKey Then
                            Continue For
                        Else
                            pColor = pCategoryDict.Item(sKey)
                            ' replace category value by string to handle thresholds
                            sCategory = pCategoryValueDict.Item(sKey)
                            Exit For
                        End If
                    Next
                    pRgb = New ESRI.ArcGIS.Display.RgbColor
                    pRgb.RGB = pColor.RGB
                    sysColor = System.Drawing.Color.FromArgb(pRgb.Red, pRgb.Green, pRgb.Blue)
                End If
                ' Color.FromArgb with three arguments gives a fully opaque color. The value is
                ' stored as a packed ARGB integer.
                pInter.Color = sysColor.ToArgb
                pInter.Category = sCategory
                If pFeatClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                    If Not pFeature.Shape.IsEmpty Then
                        ' A 0-dimension intersection gives the points where the feature crosses
                        ' the line. Each point becomes its own record, with only startStation set;
                        ' endStation keeps its cleared value.
                        pPtC = pTopoOp.Intersect(pFeature.Shape, esriGeometryDimension.esriGeometry0Dimension)
                        If pPtC.PointCount > 0 Then
                            For j = 0 To pPtC.PointCount - 1
                                Dim pPt As IPoint = pPtC.Point(j)
                                If Not pPt.IsEmpty Then
                                    ' With asRatio False, station is the distance from the start
                                    ' of the projected profile line to the crossing point.
                                    pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPt, False, pPoint, station, dDist, bRight)
                                    pInter.startStation = CSng(station)
                                    pInterList.Add(pInter)
                                End If
                            Next j
                        End If
                    End If
                ElseIf pFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                    If Not pFeature.Shape.IsEmpty Then
                        Dim pGeom As IGeometry
                        Dim pTopoOp3 As ITopologicalOperator3
                        pGeom = pFeature.Shape
                        ' protect for a direct shapefile edit
                        pTopoOp3 = pGeom
                        ' Clearing IsKnownSimple makes Simplify actually rebuild the rings.
                        ' Without this, a shape stored without simplification could give wrong
                        ' intersections.
                        pTopoOp3.IsKnownSimple = False
                        pTopoOp3.Simplify()
                        ' protect for weird situation
                        If Not pGeom.IsEmpty Then
                            pPolygon = pGeom
                            pGC = pPolygon
                            ' Length of a polygon is its perimeter, so a polygon that collapsed to
                            ' nothing during simplification is skipped.
                            If pPolygon.Length > 0 Then
                                If pGC.GeometryCount = 1 Then
                                    ' A 1-dimension intersection returns the parts of the profile
                                    ' line that lie inside the polygon. Each part becomes one
                                    ' record whose start and end stations come from that part's
                                    ' end points. Example: a line from 0 to 100 that passes
                                    ' through a square between 20 and 45 gives start 20 and end
                                    ' 45.
                                    pGCol = pTopoOp.Intersect(pPolygon, esriGeometryDimension.esriGeometry1Dimension)
                                    For k = 0 To pGCol.GeometryCount - 1
                                        pPtC = pGCol.Geometry(k)
                                        ' Each part is wrapped in a new polyline of its own so
                                        ' that FromPoint and ToPoint refer to that part alone, not
                                        ' to the whole intersection result.
                                        Dim pGColG As IGeometryCollection = New Polyline
                                        pGColG.AddGeometry(pGCol.Geometry(k))
                                        pPL = pGColG
                                        Dim pPnt1 As IPoint = pPL.FromPoint
                                        Dim pPnt2 As IPoint = pPL.ToPoint
                                        pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPnt1, False, pPoint, station, dDist, bRight)
                                        pInter.startStation = CSng(station)
                                        pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPnt2, False, pPoint, station, dDist, bRight)
                                        pInter.endStation = CSng(station)
                                        pInterList.Add(pInter)
                                    Next k
                                Else
                                    ' intersecting entire multipart polygons will not work when the
                                    ' line crosses the boundary twice; convert to singlepart first
                                    pGCol = ETS_ExplodeSingle(pPolygon)
                                    ' Each single-part polygon from ETS_ExplodeSingle is
                                    ' intersected on its own, and its pieces are turned into
                                    ' records exactly as in the single-ring case.
                                    For n = 0 To pGCol.GeometryCount - 1
                                        Dim pGeomm As IGeometry = pGCol.Geometry(n)
                                        pGC = pTopoOp.Intersect(pGeomm, esriGeometryDimension.esriGeometry1Dimension)
                                        For k = 0 To pGC.GeometryCount - 1
                                            pPtC = pGC.Geometry(k)
                                            Dim pGColG As IGeometryCollection = New Polyline
                                            pGColG.AddGeometry(pGC.Geometry(k))
                                            pPL = pGColG
                                            Dim pPnt1 As IPoint = pPL.FromPoint
                                            Dim pPnt2 As IPoint = pPL.ToPoint
                                            pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPnt1, False, pPoint, station, dDist, bRight)
                                            pInter.startStation = CSng(station)
                                            pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPnt2, False, pPoint, station, dDist, bRight)
                                            pInter.endStation = CSng(station)
                                            pInterList.Add(pInter)
                                        Next k
                                    Next n
                                End If
                            End If
                        End If
                    End If
                End If
                pFeature = pFeatureCursor.NextFeature
            End While
            ETS_GetInterLayer = pInterList
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ETS_GetInterLayer", False)
            ETS_GetInterLayer = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Places point features near the profile line onto the profile. Only points that the buffer
    ''' polygon contains, and whose projection falls between station 0 and the line length, are
    ''' used. For each one, the surface height at the point and one value per graphDefinition are
    ''' turned into sPoint records, either as stacked bands or as one record per definition.
    ''' sRecordType reads the values as elevations, depths below the surface, or thicknesses going
    ''' down. A point with no surface value gets a single NoData record.
    ''' </summary>
    Friend Function ETS_GetPointLayer(ByVal pPolyline As IPolyline, ByVal sLayer As String, ByVal sSurface As String, ByVal sField As String, ByVal dBuffer As Double, ByVal sDisplayType As String, ByVal sRecordType As String, ByVal bStacked As Boolean, ByRef pDefList As List(Of ZaldeRia.ZalsaZo.graphDefinition)) As List(Of ZaldeRia.ZalsaZo.sPoint)

        ' 9/10/3013: Added sRecordType and bStacked (and pDefList) parameters to support enhanced "record mode" input.
        Dim bFromLeft As Boolean
        Dim dFromCurve As Double
        Dim pLengths As Double

        Try
            Dim pL As ILayer = ET_getLayer(sLayer)
            Dim pDictCategory As New Dictionary(Of String, IColor)

            If pL Is Nothing Then
                ETS_GetPointLayer = Nothing
                Exit Function
            End If

            Dim pLinePoint As IPoint
            Dim pGeoDS As IGeoDataset = pL
            Dim pSRef As ISpatialReference = pGeoDS.SpatialReference
            ' The caller's polyline is projected in place into the point layer's coordinate
            ' system. Its length is taken after that, in the same units as the point stations.
            pPolyline.Project(pSRef)
            Dim dLen As Double = pPolyline.Length
            Dim pTopoOp As ITopologicalOperator = pPolyline
            ' The buffer distance is in the layer's units because the line was just projected into
            ' them. The filter below keeps only the points that this polygon contains.
            Dim pBuffPoly As IPolygon = pTopoOp.Buffer(dBuffer)
            Dim pFLay As IFeatureLayer = pL
            Dim pFeatClass As IFeatureClass = pFLay.FeatureClass
            Dim pSFilter As ISpatialFilter = New SpatialFilter
            pSFilter.Geometry = pBuffPoly
            pSFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelContains
            pSFilter.GeometryField = pFeatClass.ShapeFieldName
            Dim pFields As IFields = pFeatClass.Fields
            Dim iFld As Integer = pFields.FindField(sField)
            Dim pFeatureCursor As IFeatureCursor = pFeatClass.Search(pSFilter, False)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            Dim pGeom As IGeometry

            Dim pPoint As IPoint
            Dim pProfPt As ZaldeRia.ZalsaZo.sPoint
            Dim pElevPt As ZaldeRia.ZalsaZo.elevPoint
            Dim pProfList As New List(Of ZaldeRia.ZalsaZo.sPoint)
            Dim pElevList As New List(Of ZaldeRia.ZalsaZo.elevPoint)
            Dim dZn As Double
            Dim dZprev As Double

            pLinePoint = New ESRI.ArcGIS.Geometry.Point
            pPoint = Nothing
            While Not pFeature Is Nothing
                pGeom = pFeature.Shape
                pPoint = pGeom
                ' make sure the point actually projects onto the polyline
                pPolyline.QueryPointAndDistance(esriSegmentExtension.esriExtendEmbedded, pPoint, False, pLinePoint, pLengths, dFromCurve, bFromLeft)
                If pLengths >= 0 And pLengths <= dLen Then
                    'keep processing
                Else
                    GoTo NextPoint
                End If

                ' The surface height is read at the point's own location, not at its projected
                ' position on the line. ETS_GetPointZValue projects a clone of the point into the
                ' surface's system.
                dZn = ETS_GetPointZValue(sSurface, pPoint)

                '9/13/2013 This code was just too damn complicated; it just needed to be cleaned up here
                ' We are concerned with three Fields: the one given by sField, and three names for the
                ' interval Z values. We should just develop a generalized approach combining multiple
                ' fields to support a generalized approach for this, rather than multiple hard-coded 
                ' fields like ET_SWL_BASE etc.

                If Not dZn = dNoData Then
                    'pPoint has Z value
                    dZprev = dZn

                    ' loop on intervals and create a point for each one
                    pElevList.Clear()

                    ' One elevPoint is built per graphDefinition, and its category is the
                    ' definition's field name. "Surface_Value" uses the surface height. Any other
                    ' field is read from the feature and converted by sRecordType: Elevation uses
                    ' it as is, Depth subtracts it from the surface, and Thickness subtracts it
                    ' from the previous level. Example: surface 100 with thicknesses 2 then 3
                    ' gives 98, then 95.
                    For Each pDef As ZaldeRia.ZalsaZo.graphDefinition In pDefList
                        pElevPt = Nothing
                        If IsDBNull(pFeature.Value(iFld)) Then
                            pElevPt.pDescription = String.Empty
                        Else
                            pElevPt.pDescription = pFeature.Value(iFld).ToString
                        End If
                        pElevPt.pCategory = pDef.pField
                        Select Case pDef.pField ' this loop may be conditional or not
                            Case "Surface_Value"
                                ' 9/12/2013: Use surface value instead of values in table records
                                pElevPt.pHeight = dZn
                            Case Else
                                ' 9/11/2013: get the field associated with this pDef
                                Dim nIntervalPos As Integer = pFields.FindField(pDef.pField)
                                Dim dZz As Double = pFeature.Value(nIntervalPos)

                                ' 9/11/2013: depending on sRecordType, determine elevation value to assign to pHeight
                                If sRecordType = "Elevation" Then
                                    pElevPt.pHeight = dZz
                                ElseIf sRecordType = "Depth" Then 'Depth
                                    pElevPt.pHeight = dZn - dZz
                                ElseIf sRecordType = "Thickness" Then 'Thickness
                                    pElevPt.pHeight = dZprev - dZz
                                    dZprev = pElevPt.pHeight
                                End If
                        End Select
                        pElevList.Add(pElevPt)
                    Next


                    ' Stacked mode adds the surface itself as a point, sorts every point by height
                    ' from highest to lowest, and then emits one band for each pair of
                    ' neighbouring points. n points give n-1 bands, each with pHeight as its top
                    ' and bHeight as its bottom.
                    If bStacked Then

                        ' special case for displaying stacked records
                        ' 9/12/2013: highest to lowest

                        Dim pPntHigh As New ZaldeRia.ZalsaZo.elevPoint

                        pPntHigh.pDescription = pFeature.Value(iFld).ToString
                        pPntHigh.pCategory = "ET_Surface_Value"
                        pPntHigh.pHeight = dZn

                        pElevList.Add(pPntHigh)

                        ' now sort this list by pHeight for the second pass

                        Dim aPnts() As ZaldeRia.ZalsaZo.elevPoint

                        aPnts = pElevList.ToArray()
                        Dim aHt(pElevList.Count - 1) As Double

                        For nCnt As Integer = 0 To pElevList.Count - 1
                            Dim pntDum As ZaldeRia.ZalsaZo.elevPoint = pElevList(nCnt)
                            aHt(nCnt) = pntDum.pHeight
                        Next

                        ' Array.Sort orders the elevPoints by their parallel heights in ascending
                        ' order, and the Reverse makes the order descending.
                        Array.Sort(aHt, aPnts) ' sort by aHt

                        Array.Reverse(aPnts) ' reverse the array now

                        ' second pass now uses sorted array
                        Dim pPnt1 As ZaldeRia.ZalsaZo.elevPoint
                        Dim pPnt2 As ZaldeRia.ZalsaZo.elevPoint
                        For ndx = 0 To aPnts.Length - 2
                            pPnt1 = aPnts(ndx)
                            pPnt2 = aPnts(ndx + 1)
                            pProfPt = Nothing

                            ' A band whose top is above the surface is labelled from its top
                            ' point; otherwise it is labelled from its bottom point. Example:
                            ' heights 103, 100 (surface), 98 give a 103–100 band labelled from
                            ' 103, and a 100–98 band labelled from 98.
                            If pPnt1.pHeight > dZn Then ' upper point is fully above surface elevation (dZn)
                                pProfPt.Station = CSng(pLengths)
                                pProfPt.Description = pPnt1.pDescription
                                pProfPt.pCategory = pPnt1.pCategory
                                pProfPt.pHeight = CSng(pPnt1.pHeight)
                                pProfPt.bHeight = CSng(pPnt2.pHeight)
                            Else ' lower point is fully below surface elevation
                                pProfPt.Station = CSng(pLengths)
                                pProfPt.Description = pPnt2.pDescription
                                pProfPt.pCategory = pPnt2.pCategory
                                pProfPt.pHeight = CSng(pPnt1.pHeight)
                                pProfPt.bHeight = CSng(pPnt2.pHeight)
                            End If

                            pProfList.Add(pProfPt)
                        Next


                    Else

                        ' loop over the records and create new point when points cross dZn 
                        dZprev = dZn
                        Dim pPnts() As ZaldeRia.ZalsaZo.elevPoint = pElevList.ToArray()

                        For Each pntDum As ZaldeRia.ZalsaZo.elevPoint In pPnts
                            Dim pPntNew As New ZaldeRia.ZalsaZo.sPoint

                            pPntNew.Station = CSng(pLengths)
                            pPntNew.Description = pntDum.pDescription
                            pPntNew.pCategory = pntDum.pCategory

                            If sDisplayType = "Point" Then
                                pPntNew.pHeight = CSng(pntDum.pHeight)
                                pPntNew.bHeight = CSng(pntDum.pHeight)
                            ElseIf sRecordType = "Elevation" Then
                                pPntNew.pHeight = CSng(Math.Max(dZn, pntDum.pHeight))
                                pPntNew.bHeight = CSng(Math.Min(dZn, pntDum.pHeight))
                            ElseIf sRecordType = "Depth" Then
                                pPntNew.pHeight = CSng(Math.Max(dZn, pntDum.pHeight))
                                pPntNew.bHeight = CSng(Math.Min(dZn, pntDum.pHeight))
                            ElseIf sRecordType = "Thickness" Then
                                pPntNew.pHeight = CSng(Math.Max(dZprev, pntDum.pHeight))
                                pPntNew.bHeight = CSng(Math.Min(dZprev, pntDum.pHeight))
                            End If

                            pProfList.Add(pPntNew)
                            ' The next Thickness band starts where this one ended.
                            dZprev = pntDum.pHeight
                        Next
                    End If


                Else

                    ' no value for surface, just add at Z=-10^9 for no data
                    Dim pProfPt1 As New ZaldeRia.ZalsaZo.sPoint
                    ' A point without a surface value still appears at its station. The NoData
                    ' category and dNoData heights tell the chart there is nothing to draw
                    ' vertically.
                    pProfPt1.Station = CSng(pLengths)
                    pProfPt1.Description = pFeature.Value(iFld).ToString
                    pProfPt1.pCategory = "NoData"
                    pProfPt1.pHeight = dNoData
                    pProfPt1.bHeight = dNoData
                    pProfList.Add(pProfPt1)

                End If

' Points rejected by the station test jump here, so the cursor still moves to the next feature.
NextPoint:
                pFeature = pFeatureCursor.NextFeature
            End While

            ETS_GetPointLayer = pProfList
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ETS_GetPointLayer", False)
            ETS_GetPointLayer = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads one surface height at a point. It works out the surface type, clones the point and
    ''' projects the clone into the surface's system, then passes it to the raster, TIN or
    ''' triangle-feature reader. The caller's point is never projected. An unrecognised type leaves
    ''' dVal at its default of 0, and an exception returns 0.0 rather than dNoData.
    ''' </summary>
    Friend Function ETS_GetPointZValue(ByVal sLay As String, ByVal pPoint As IPoint) As Double
        Dim dVal As Double
        Try
            Dim sSurfType As String = ETLayers.ET_SurfaceLayerType(sLay)
            Dim pClone As ESRI.ArcGIS.esriSystem.IClone = pPoint
            Dim pPLCP As IPoint = pClone.Clone
            Dim pLayer As ILayer
            Dim pGeoDS As IGeoDataset
            Dim pRaster As IRaster2
            Dim pSRef As ISpatialReference
            Dim pSourRR As IRasterLayer

            If sSurfType = "RASTER" Then
                pLayer = ET_GetRasterLayer(sLay)
                pGeoDS = pLayer
                pSRef = pGeoDS.SpatialReference
                pPLCP.Project(pSRef)
                pSourRR = pLayer
                pRaster = pSourRR.Raster
                dVal = ETS_GetRasterPointValue(pRaster, pPLCP)
            ElseIf sSurfType = "TIN" Then
                Dim pTinL As ITinLayer
                Dim pTin As ITin
                pLayer = ET_GetTinLayer(sLay)
                pGeoDS = pLayer
                pSRef = pGeoDS.SpatialReference
                pPLCP.Project(pSRef)
                pTinL = pLayer
                pTin = pTinL.Dataset
                dVal = ETS_GetTinPointValue(pTin, pPLCP)
            ElseIf sSurfType = "ETTIN" Then
                Dim pFeatCl As ESRI.ArcGIS.Geodatabase.IFeatureClass
                Dim pFeatLayer As IFeatureLayer
                pLayer = ET_getLayer(sLay)
                pGeoDS = pLayer
                pSRef = pGeoDS.SpatialReference
                pPLCP.Project(pSRef)
                pFeatLayer = pLayer
                pFeatCl = pFeatLayer.FeatureClass
                dVal = ETS_GetETTinPointValue(pFeatCl, pPLCP)
            End If
            ETS_GetPointZValue = dVal
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_GetPointZValue", False)
            ETS_GetPointZValue = 0.0#
        End Try
    End Function

    ''' <summary>
    ''' Attaches a GraphicsPath in (station, height) space to each intersection record, following
    ''' baseProfile. "Point" records get a single-point path and "Polyline" records get a path along
    ''' the profile between their two stations. Other types are left unchanged.
    ''' </summary>
    Friend Sub ETS_calculateInterPaths(ByRef prInter As ZaldeRia.ZalsaZo.pInter, ByRef baseProfile As ZaldeRia.ZalsaZo.Profile)
        Dim pg As System.Drawing.Drawing2D.GraphicsPath
        Dim iRec As ZaldeRia.ZalsaZo.sInter
        Try
            If prInter.Type = "Point" Then
                ' individual points
                For i = 0 To prInter.pointList.Count - 1
                    iRec = prInter.pointList.Item(i)
                    pg = ETS_GetPointCoords(iRec, baseProfile)
                    iRec.grPath = pg
                    ' sInter is a structure, so Item(i) returns a copy. The updated copy has to be
                    ' written back, or the new path would be lost.
                    prInter.pointList.Item(i) = iRec
                Next i
            ElseIf prInter.Type = "Polyline" Then
                ' polygon (rectangle) for segment along profile
                For i = 0 To prInter.pointList.Count - 1
                    iRec = prInter.pointList.Item(i)
                    pg = ETS_GetLineCoords(iRec, baseProfile)
                    iRec.grPath = pg
                    prInter.pointList.Item(i) = iRec
                Next i
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_calculateInterPaths", False)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the profile height at the record's startStation, with pointList expected in ascending
    ''' station order as ETS_GzalsaZo produces it. An exact station match uses that point's height.
    ''' Otherwise the height is interpolated linearly between the two points on either side, and it
    ''' is dNoData if either of them is dNoData. Example: (10, 50) and (20, 70) at station 14 give a
    ''' slope of 2 and a height of 2*4 + 50 = 58.
    ''' </summary>
    Private Function ETS_GetPointCoords(ByRef interRecord As ZaldeRia.ZalsaZo.sInter, ByRef iProfile As ZaldeRia.ZalsaZo.Profile) As System.Drawing.Drawing2D.GraphicsPath
        Try

            Dim currP, prevP As ZaldeRia.ZalsaZo.profPoint
            Dim dY As Single
            Dim station As Single
            station = interRecord.startStation
            Dim gPts As New List(Of PointF)
            Dim pPt As PointF
            Dim pg As New Drawing2D.GraphicsPath
            For Each pPoint As ZaldeRia.ZalsaZo.profPoint In iProfile.pointList
                If station > pPoint.Station Then
                    prevP = pPoint
                ElseIf station = pPoint.Station Then
                    dY = pPoint.Height
                    Exit For
                Else
                    currP = pPoint
                    With currP
                        If Not ((.Height = dNoData) Or (prevP.Height = dNoData)) Then
                            ' interpolate
                            Dim dZ As Double = ((.Height - prevP.Height) / (.Station - prevP.Station))
                            dY = CSng(dZ * (station - prevP.Station) + prevP.Height)
                            Exit For
                        Else
                            dY = dNoData
                            Exit For
                        End If
                    End With
                End If
            Next
            ' The path holds one point whose X is the station and whose Y is the height, in
            ' profile units. Any mapping to screen coordinates happens outside this function.
            pPt = New PointF(station, dY)
            gPts.Add(pPt)
            pg.AddLines(gPts.ToArray)
            ETS_GetPointCoords = pg
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_GetPointCoords", False)
            ETS_GetPointCoords = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the path of a span record across the profile. Each end gets the same
    ''' exact-match-or-interpolate height as in ETS_GetPointCoords, and every profile point strictly
    ''' between the two stations is inserted in order. Example: profile stations 0, 10, 20, 30 and a
    ''' span from 5 to 25 give points at 5, 10, 20 and 25, with the end heights interpolated.
    ''' </summary>
    Private Function ETS_GetLineCoords(ByRef interRecord As ZaldeRia.ZalsaZo.sInter, ByRef iProfile As ZaldeRia.ZalsaZo.Profile) As System.Drawing.Drawing2D.GraphicsPath
        Try
            Dim currP, prevP As ZaldeRia.ZalsaZo.profPoint
            Dim startY As Single
            Dim endY As Single
            Dim startStation As Single
            Dim endStation As Single
            Dim bEndFound As Boolean
            startStation = interRecord.startStation
            endStation = interRecord.endStation
            Dim bDuplicate As Boolean = False 'not important for our purposes

            Dim gPts As New List(Of PointF)

            Dim pPt As PointF

            Dim pg As New Drawing2D.GraphicsPath
            ' you need to catch the point at which the profile passes from start to end

            For Each pPoint As ZaldeRia.ZalsaZo.profPoint In iProfile.pointList
                If startStation > pPoint.Station Then
                    prevP = pPoint
                ElseIf startStation = pPoint.Station Then
                    startY = pPoint.Height
                    Exit For
                Else
                    currP = pPoint
                    With currP
                        If Not ((.Height = dNoData) Or (prevP.Height = dNoData)) Then
                            ' interpolate
                            Dim dZ As Double = ((.Height - prevP.Height) / (.Station - prevP.Station))
                            startY = CSng(dZ * (startStation - prevP.Station) + prevP.Height)
                            Exit For
                        Else
                            startY = dNoData
                            Exit For
                        End If
                    End With
                End If
            Next

            bEndFound = False
            ' The end search walks the list again from the start. prevP is overwritten as soon as
            ' a point below endStation is passed, so the value left from the start search does not
            ' affect the interpolation.
            For Each pPoint As ZaldeRia.ZalsaZo.profPoint In iProfile.pointList
                If endStation > pPoint.Station Then
                    prevP = pPoint
                ElseIf (endStation = pPoint.Station) Then
                    endY = pPoint.Height
                    bEndFound = True
                    Exit For
                Else
                    currP = pPoint
                    With currP
                        If Not ((.Height = dNoData) Or (prevP.Height = dNoData)) Then
                            Dim dZ As Double = ((.Height - prevP.Height) / (.Station - prevP.Station))
                            endY = CSng(dZ * (endStation - prevP.Station) + prevP.Height)
                            bEndFound = True
                            Exit For
                        Else
                            endY = dNoData
                            bEndFound = True
                            Exit For
                        End If
                    End With
                End If
            Next

            ' If endStation is beyond the last profile point, no bracket is found. prevP then
            ' holds the last point, and its height is used for the end.
            If Not bEndFound Then
                endY = prevP.Height
            End If
            pPt = New PointF(startStation, startY)
            gPts.Add(pPt)

            For Each pPoint As ZaldeRia.ZalsaZo.profPoint In iProfile.pointList
                ' Strict comparisons leave out points at exactly the start or end station; the
                ' interpolated end points already cover those stations.
                If (startStation < pPoint.Station) And (endStation > pPoint.Station) Then
                    pPt.X = pPoint.Station
                    pPt.Y = pPoint.Height
                    gPts.Add(pPt)
                End If
            Next
            pPt.X = endStation
            pPt.Y = endY
            gPts.Add(pPt)
            pg.AddLines(gPts.ToArray)
            ETS_GetLineCoords = pg
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_GetLineCoords", False)
            ETS_GetLineCoords = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Keeps one shared chartForm. It creates and shows a form when there is none or the old one
    ''' has been disposed. Otherwise it reuses the open form: "Visibility" loads a visibility
    ''' profile, and anything else turns animation off and loads a surface profile, after which the
    ''' form is brought to the front. A newly created form gets displayType through its constructor.
    ''' </summary>
    Friend Sub ETS_DisplayProfile(ByRef pPolyline As IPolyline, ByVal displayType As String)
        ' displayType can be "Profile" or "Visibility"

        Try
            If chartForm Is Nothing Then
                chartForm = New frmETS_Profile(pPolyline, displayType)
                If Not chartForm Is Nothing Then
                    If Not chartForm.IsDisposed Then
                        Dim app As IApplication = m_app
                        chartForm.Show()
                    End If
                End If
            Else
                If Not chartForm.IsDisposed Then
                    If displayType = "Visibility" Then
                        chartForm.newVisibilityProfile(pPolyline)
                    Else
                        chartForm.bAnimation = False
                        chartForm.newProfile(pPolyline)
                    End If
                    chartForm.Activate()
                Else
                    chartForm = New frmETS_Profile(pPolyline, displayType)
                    If Not chartForm Is Nothing Then
                        If Not chartForm.IsDisposed Then
                            chartForm.Show()
                        End If
                    End If
                End If
            End If
            Exit Sub
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_DisplayProfile", False)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Draws the cross section at the current route position. It finds the point at routePosition
    ''' on the shared routePolyline and the first vertex lying past that position, and uses the
    ''' segment between them as the direction of travel. It then builds the perpendicular with
    ''' ETS_GetCrossSection, redraws the tagged graphics and loads the cross section into chartForm.
    ''' routePosition is read here, not changed.
    ''' </summary>
    Friend Sub ETS_MoveCrossSection()
        Try
            Dim pPC As IPointCollection
            pPC = routePolyline
            Dim pFromPnt, pToPnt, pNewPnt As IPoint
            pFromPnt = New ESRI.ArcGIS.Geometry.Point
            pToPnt = New ESRI.ArcGIS.Geometry.Point
            pNewPnt = New ESRI.ArcGIS.Geometry.Point
            Dim bDone As Boolean = False
            Dim station As Double
            Dim xp As Double
            Dim bSide As Boolean

            'find where we are now.
            routePolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, routePosition, False, pFromPnt)
            For i = 0 To pPC.PointCount - 1
                ' Each vertex's station is measured along the route. The first vertex past
                ' routePosition sets the direction, so the cross section is perpendicular to the
                ' segment in which the current position lies.
                routePolyline.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPC.Point(i), False, pNewPnt, station, xp, bSide)
                If station > routePosition Then
                    pToPnt = pPC.Point(i)
                    bDone = True
                    Exit For
                End If
            Next i

            ' When the current position is past the last vertex, a point is taken beyond the end
            ' of the route with esriExtendAtTo. The direction then continues along the final
            ' segment.
            If bDone = False Then
                'create a point "crossSecStep" further along
                routePolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriExtendAtTo, routePolyline.Length + routeCrossSecStep, False, pToPnt)

            End If

            Dim pLine As ILine
            pLine = New ESRI.ArcGIS.Geometry.Line
            pLine.PutCoords(pFromPnt, pToPnt)

            'get the new cross section
            Dim pCSPoly As IPolyline
            pCSPoly = ETS_GetCrossSection(pLine)
            'set up the new graphics and draw the line and its end points.
            ETS_DeleteGraphicElements("ETSCrossSectionLineGraphic", True, False)
            ETS_DrawPolyline(pCSPoly, True, "ETSCrossSectionLineGraphic", 16711680, 1, 0)
            ETS_DrawPoint(pCSPoly.FromPoint, True, "ETSCrossSectionLineGraphic", 2, 65280, 0)
            ETS_DrawPoint(pCSPoly.ToPoint, True, "ETSCrossSectionLineGraphic", 2, 16711680, 0)

            'draw a new cross-section profile.
            chartForm.newProfile(pCSPoly)

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ETS_MoveCrossSection", False)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns a polyline of total length routeCrossSecLength, centred on pLine's start point and
    ''' perpendicular to pLine. QueryNormal gives a normal of half that length ending at point P.
    ''' The opposite end is P mirrored through the start point, 2*From - P. Example: start (5,5) and
    ''' normal end (5,15) give the other end (5,-5). On an exception it logs and returns Nothing.
    ''' </summary>
    Friend Function ETS_GetCrossSection(ByRef pLine As ILine) As IPolyline
        'pLine = input toolpath segment
        'given a toolpath ILine, return the perpendicular cross section
        Dim pPerp As ILine
        Dim pMyPoint As IPoint
        Dim retPoly As IPolyline
        pPerp = New ESRI.ArcGIS.Geometry.Line

        Try
            'get the normal to the line from the start point
            Dim pTemp1 As IPoint
            pLine.QueryNormal(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, 0, False, routeCrossSecLength / 2, pPerp)

            pTemp1 = pPerp.ToPoint
            pMyPoint = New ESRI.ArcGIS.Geometry.Point
            'find opposite point
            Dim longX As Double
            Dim longY As Double

            longX = pTemp1.X - pLine.FromPoint.X
            longY = pTemp1.Y - pLine.FromPoint.Y
            pMyPoint.X = pLine.FromPoint.X - longX
            pMyPoint.Y = pLine.FromPoint.Y - longY
            'create line from mypoint to temp1

            retPoly = New ESRI.ArcGIS.Geometry.Polyline
            retPoly.FromPoint = pMyPoint
            retPoly.ToPoint = pTemp1
            Return retPoly

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_GetCrossSection", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a one-sided normal of length pDist at the start or the end of the segment from pnt1
    ''' to pnt2. Unlike ETS_GetCrossSection it is not mirrored, so the segment's point sits at one
    ''' end of the result. Errors are logged under the name "ETS_GetPerpendicular".
    ''' </summary>
    Friend Function ETS_GetPerpendicularOld(ByVal pnt1 As IPoint, ByVal pnt2 As IPoint, ByVal pDist As Double, ByVal bStart As Boolean) As IPolyline
        Dim pPerp As ILine = New ESRI.ArcGIS.Geometry.Line
        Dim pmiPerp As ILine
        Dim pRetPoly As ESRI.ArcGIS.Geometry.IPolyline
        pmiPerp = New ESRI.ArcGIS.Geometry.Line
        Try
            If bStart Then
                'get the normal to the line from the start point
                pPerp.PutCoords(pnt1, pnt2)

                pPerp.QueryNormal(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, 0, False, pDist, pmiPerp)
            Else
                'get the normal to the line from the end point
                pPerp.PutCoords(pnt1, pnt2)
                pPerp.QueryNormal(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPerp.Length, False, pDist, pmiPerp)
            End If
            'create line from the normal
            pRetPoly = New ESRI.ArcGIS.Geometry.Polyline
            pRetPoly.FromPoint = pmiPerp.FromPoint
            pRetPoly.ToPoint = pmiPerp.ToPoint
            Return pRetPoly
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), "ETS_GetPerpendicular", False)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns the editor's current layer when an edit session is active, its shape type is in
    ''' pList, and every requested Z or M capability is present in the shape field's geometry
    ''' definition. The layer is returned only when at least one of bZ or bM is True; with both
    ''' False the result is Nothing even for a matching shape type. Exceptions return Nothing
    ''' without logging.
    ''' </summary>
    Friend Function ETS_IsSuitableAll_1(ByVal pList As List(Of esriGeometryType), ByVal bZ As Boolean, ByVal bM As Boolean) As ESRI.ArcGIS.Carto.IFeatureLayer
        'Checks to see if the current edit layer is suitable for Toolpath.

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = m_app
        Dim pEditor As ESRI.ArcGIS.Editor.IEditor
        Dim pEditLayer As ESRI.ArcGIS.Editor.IEditLayers
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bIsSuitable As Boolean
        Dim pUID As ESRI.ArcGIS.esriSystem.UID
        pUID = New ESRI.ArcGIS.esriSystem.UID
        Try
            ' The Editor extension is found by this ProgID. If no edit session is active, the
            ' function stops before looking at any layer.
            pUID.Value = "esriEditor.Editor"
            pEditor = pApp.FindExtensionByCLSID(pUID)
            If pEditor.EditState <> ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
                ETS_IsSuitableAll_1 = Nothing
                Exit Function
            End If
            pEditLayer = pEditor
            pFLayer = pEditLayer.CurrentLayer
            If pFLayer Is Nothing Then
                ETS_IsSuitableAll_1 = Nothing
                Exit Function
            End If
            pFClass = pFLayer.FeatureClass
            If pFClass Is Nothing Then
                ETS_IsSuitableAll_1 = Nothing
                Exit Function
            End If
            If pList.Contains(pFClass.ShapeType) Then
                If bZ Or bM Then
                    Dim pFld As ESRI.ArcGIS.Geodatabase.IField
                    Dim shapeFieldName As String = pFClass.ShapeFieldName
                    Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = pFClass.Fields
                    Dim fieldIndex As Integer = pFields.FindField(shapeFieldName)
                    pFld = pFields.Field(fieldIndex)
                    Dim pGemm As ESRI.ArcGIS.Geodatabase.IGeometryDef = pFld.GeometryDef
                    If bZ Then
                        If pGemm.HasZ = True Then
                            bIsSuitable = True
                        Else
                            ETS_IsSuitableAll_1 = Nothing
                            Exit Function
                        End If
                    End If
                    If bM Then
                        If pGemm.HasM = True Then
                            bIsSuitable = True
                        Else
                            ETS_IsSuitableAll_1 = Nothing
                            Exit Function
                        End If
                    End If
                End If
            End If
            If bIsSuitable Then
                ETS_IsSuitableAll_1 = pFLayer
            Else
                ETS_IsSuitableAll_1 = Nothing
            End If

            Exit Function
        Catch ex As Exception
            ETS_IsSuitableAll_1 = Nothing
        Finally
            ' The Finally block also runs on each early Exit Function, so these references are
            ' cleared on every path out of the Try.
            pEditor = Nothing
            pFLayer = Nothing
            pFClass = Nothing
            pEditLayer = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns how many meters one coordinate unit of the named surface represents, for example 1
    ''' for a meter-based projection. Zero is the single failure value: for a missing layer, an
    ''' unknown surface type, a missing or unknown spatial reference, a geographic system, or an
    ''' exception. Callers can treat 0 as "no conversion possible". Only the unknown-reference case
    ''' gets its own log message.
    ''' </summary>
    Friend Function ETS_MetersPerCoordUnit(ByVal surfaceName As String) As Double
        Dim dUnit As Double
        Dim pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing
        Dim pProjCoord As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem
        Dim pLU As ESRI.ArcGIS.Geometry.ILinearUnit

        Try

            Select Case ETLayers.ET_SurfaceLayerType(surfaceName)
                Case "RASTER"
                    Dim pLayer As ILayer
                    Dim pGeoDS As IGeoDataset

                    pLayer = ET_GetRasterLayer(surfaceName)
                    If pLayer Is Nothing Then
                        Return 0.0#
                    Else
                        pGeoDS = pLayer
                        pSpatRef = pGeoDS.SpatialReference
                    End If

                Case "TIN"
                    ' straightforward as for the RASTER case
                    Dim pLayer As ILayer
                    Dim pGeoDS As IGeoDataset

                    pLayer = ET_GetTinLayer(surfaceName)
                    If pLayer Is Nothing Then
                        Return 0.0#
                    Else
                        pGeoDS = pLayer
                        pSpatRef = pGeoDS.SpatialReference
                    End If

                Case "ETTIN"
                    ' straightforward as for the RASTER case
                    Dim pFeatLay As IFeatureLayer
                    Dim pGeoDS As IGeoDataset

                    pFeatLay = ET_getLayer(surfaceName)
                    If pFeatLay Is Nothing Then
                        Return 0.0#
                    Else
                        pGeoDS = pFeatLay
                        pSpatRef = pGeoDS.SpatialReference
                    End If
                Case Else
                    Return 0.0#
            End Select

            If pSpatRef Is Nothing Then
                Return 0.0#
            End If

            ' we have a spatial reference "pSpatRef"

            Dim sNotification As String
            Dim sProc As String

            ' Unknown coordinate systems are logged as blocking the Earth curvature corrections,
            ' and the function returns 0.
            If TypeOf (pSpatRef) Is IUnknownCoordinateSystem Then
                sProc = "Unknown spatial reference!!! Cannot apply Earth curvature corrections."
                sNotification = "ET_MetersPerCoordUnit"
                Call ET_WriteLogEntry(sProc, sNotification, False)
                Return 0.0#
            End If

            ' in the projected coordinate system case
            If TypeOf pSpatRef Is IProjectedCoordinateSystem Then
                pProjCoord = pSpatRef
                pLU = pProjCoord.CoordinateUnit
                dUnit = pLU.MetersPerUnit
            Else
                dUnit = 0.0#
            End If

            Return dUnit

        Catch ex As Exception
            Dim sMsg As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sMsg, "ETS_MetersPerCoordUnit", False)
            Return 0.0#
        Finally
            pProjCoord = Nothing
            pLU = Nothing
        End Try


    End Function
    ''' <summary>
    ''' Rebuilds the combo's items from the surface layers, then from the polyline and polygon
    ''' feature layers. Each name is added only once. The text the box showed before is restored
    ''' only if some listed layer still has that name. It returns False on any exception, which
    ''' leaves the list as far as it got.
    ''' </summary>
    Public Function ETS_PopulateSurfaceLayersCombo(ByVal frmSLCombo As frmETS_LayerCombo) As Boolean
        Dim cSurfs As New Collection
        Dim cbox As ComboBox = frmSLCombo.cmbLayer
        Dim lLayers As New List(Of String)

        Try
            Dim sTemp As String = Trim(cbox.Text)
            Dim i As Integer
            cbox.Items.Clear()

            'Get All surface Layers
            cSurfs = ET_GfenlaNiaLayers("RTETT", True, 0)
            Dim bFoundNow As Boolean = False
            If Not cSurfs Is Nothing Then
                ' rlCount receives the size of the surface query result before duplicate names are
                ' removed, which is how many leading entries were offered as surfaces.
                rlCount = cSurfs.Count
                If cSurfs.Count > 0 Then
                    For i = 1 To cSurfs.Count
                        If cSurfs.Item(i).ToString = sTemp Then
                            bFoundNow = True
                        End If
                        If Not lLayers.Contains(cSurfs.Item(i).ToString) Then
                            cbox.Items.Add(cSurfs.Item(i))
                            lLayers.Add(cSurfs.Item(i).ToString)
                        End If
                    Next i
                End If
            Else
                rlCount = 0
            End If

            'Get Polyline and Polygon Feature Classes

            cSurfs = ET_GetFeatureLayers("PgPl", True)
            If Not cSurfs Is Nothing Then
                If cSurfs.Count > 0 Then
                    For i = 1 To cSurfs.Count
                        If cSurfs.Item(i).ToString = sTemp Then
                            bFoundNow = True
                        End If
                        If Not lLayers.Contains(cSurfs.Item(i).ToString) Then
                            cbox.Items.Add(cSurfs.Item(i))
                            lLayers.Add(cSurfs.Item(i).ToString)
                        End If
                    Next i
                End If
            End If

            ' An empty previous text is left alone. A non-empty one is kept only if it still names
            ' a listed layer, and is cleared otherwise, so the box never shows a layer that is
            ' gone.
            If Len(sTemp) <> 0 Then
                If bFoundNow Then
                    cbox.Text = sTemp
                Else
                    cbox.Text = String.Empty
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        Finally
            cSurfs = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps each top-level layer name in the focus map to its data source path: the FilePath for
    ''' rasters, and workspace path plus dataset name for TIN and feature layers. Layers of other
    ''' kinds are skipped. The first layer with a given name wins. The result is Nothing for an
    ''' empty map or on an exception. The document and map references are passed to ET_ReleaseObject
    ''' on every exit from the Try.
    ''' </summary>
    Public Function ETS_GetMapLayers() As Dictionary(Of String, String)
        Dim pDict As New Dictionary(Of String, String)
        Dim pApp As IApplication = m_app
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Try
            Dim iLayer As Integer
            Dim sKey As String
            Dim pLayer As ILayer
            Dim sPath As String
            Dim pTin2 As ITinLayer2
            Dim pGeoDS As IDataset
            Dim pWS As IWorkspace
            Dim pFCl As IFeatureClass
            Dim pFLay As IFeatureLayer
            Dim pRLay As IRasterLayer
            If pMap.LayerCount = 0 Then
                ETS_GetMapLayers = Nothing
                Exit Function
            End If

            For iLayer = 0 To pMap.LayerCount - 1
                pLayer = pMap.Layer(iLayer)
                sKey = pLayer.Name
                sPath = String.Empty
                If TypeOf pLayer Is IRasterLayer Then
                    pRLay = pLayer
                    sPath = pRLay.FilePath
                    If Not pDict.ContainsKey(sKey) Then pDict.Add(sKey, sPath)
                ElseIf TypeOf pLayer Is ITinLayer Then
                    pTin2 = pLayer
                    pGeoDS = pTin2.Dataset
                    pWS = pGeoDS.Workspace
                    sPath = pWS.PathName & "\" & pGeoDS.Name
                    If Not pDict.ContainsKey(sKey) Then pDict.Add(sKey, sPath)
                ElseIf TypeOf pLayer Is IFeatureLayer Then
                    pFLay = pLayer
                    pFCl = pFLay.FeatureClass
                    pGeoDS = pFCl
                    pWS = pGeoDS.Workspace
                    sPath = pWS.PathName & "\" & pGeoDS.Name
                    If Not pDict.ContainsKey(sKey) Then pDict.Add(sKey, sPath)
                End If
            Next

            ETS_GetMapLayers = pDict
        Catch ex As Exception
            ETS_GetMapLayers = Nothing
        Finally
            ET_ReleaseObject(pMxDoc)
            ET_ReleaseObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' Creates a feature class with the focus map's spatial reference. Its Z domain is widened by
    ''' one unit on each side of the given height range, so the extreme heights lie strictly inside
    ''' it. Example: heights 120 to 340 give a domain of 119 to 341. Point classes also get a double
    ''' ET_Station field for the profile station.
    ''' </summary>
    Public Function ETS_CreateExportFClass(ByVal sOutFName As String, ByVal sShapeType As String, ByVal dZMin As Double, ByVal dZMax As Double) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim app As IApplication = m_app
        Dim fc As IFeatureClass
        Dim pMx As IMxDocument = app.Document
        Dim pMap As IMap = pMx.FocusMap
        Try
            Dim sFeatType As String = ET_DatasourceType(sOutFName)

            Dim pSRef As ISpatialReference = pMap.SpatialReference
            pSRef.SetZDomain(dZMin - 1, dZMax + 1)
            fc = ET_CreateFCFromPath(sOutFName, "Shape", sShapeType, pSRef, "Perm", True, False)

            'add table fields
            If sShapeType = "Point" Then
                ETS_Utils.ET_AddField(fc, "ET_Station", "dbl", 12, 3, "t", 0)
            End If
            Return fc

        Catch ex As Exception
            Dim sMsg As String = ex.Message & ET_GetVerString()
            Call ET_WriteLogEntry(sMsg, "PE_CreateExportFClass", False)
            Return Nothing
        Finally
            ET_ReleaseObject(pMx)
            ET_ReleaseObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' Creates a profile output feature class in the focus map's spatial reference and adds a
    ''' 30-character text field, ET_Descr. It returns Nothing if ET_CreateFCFromPath gives nothing
    ''' or anything throws.
    ''' </summary>
    Public Function ETS_CreateProfileFClass(ByVal sOutFName As String, ByVal sShapeType As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim app As IApplication = m_app
        Dim fc As IFeatureClass
        Dim pMx As IMxDocument = app.Document
        Dim pMap As IMap = pMx.FocusMap
        Try
            Dim sFeatType As String = ET_DatasourceType(sOutFName)
            Dim pSRef As ISpatialReference = pMap.SpatialReference
            fc = ET_CreateFCFromPath(sOutFName, "Shape", sShapeType, pSRef, "Perm", False, False)

            'add table fields
            If fc Is Nothing Then
                Return Nothing
            End If
            ETS_Utils.ET_AddField(fc, "ET_Descr", "str", 30, 0, "", 0)

            Return fc

        Catch ex As Exception
            Dim sMsg As String = ex.Message & ET_GetVerString()
            Call ET_WriteLogEntry(sMsg, "PE_CreateProfileFClass", False)
            Return Nothing
        Finally
            ET_ReleaseObject(pMx)
            ET_ReleaseObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' Returns heights at every vertex of pPl (typ 1), followed by the points where pPl crosses TIN
    ''' edges near the line (typ 0). Each crossing's height is the Z of the intersection point. The
    ''' array is not sorted; ETS_GzalsaZo sorts it. An empty or zero-length line, a failed buffer or
    ''' an exception gives a one-element default array. dYMin1 and dYMax1 are widened as heights are
    ''' read.
    ''' </summary>
    Public Function ETS_GzalsaZo_EsriTIN(ByVal pPl As IPolyline, ByVal pTin As ITin, ByRef dYMin1 As Double, ByRef dYMax1 As Double, ByVal pApp As ESRI.ArcGIS.Framework.IApplication, ByRef bDone As Boolean) As profileStruct()
        'heights at the vertices of pPl and where pPl crosses the TIN edges
        Dim aProfileArr() As profileStruct
        Dim pPointZ As IPoint = Nothing
        Dim dStation As Double
        Dim dRotation As Double
        Dim bFirst As Boolean

        Try
            Dim pStatusBar As IStatusBar
            Dim pProgress As IStepProgressor

            pStatusBar = pApp.StatusBar
            pProgress = pStatusBar.ProgressBar

            Dim pPoint As IPoint
            Dim dZn As Double
            Dim pBuffPoly As IPolygon
            Dim dDist As Double ' buffer distance

            If pPl.IsEmpty Or pPl.Length = 0 Then
                ReDim aProfileArr(0)
                ETS_GzalsaZo_EsriTIN = aProfileArr
                Exit Function
            End If
            pProgress.MinRange = 1
            pProgress.MaxRange = 4
            pProgress.StepValue = 1
            pProgress.Show()
            pProgress.Message = "Collecting data points..."
            pProgress.Position = 1
            Dim pPointCol As IPointCollection = pPl

            Dim pExtent As IEnvelope

            'step 1: Cycle through the points and get the elevations
            Dim dBuffer As Double
            pExtent = pTin.Extent
            If pExtent.IsEmpty = False Then
                Dim dWidth As Double
                Dim dHeight As Double
                dWidth = pExtent.Width
                dHeight = pExtent.Height
                If (dWidth <= 0) Or (dHeight <= 0) Then
                    dBuffer = 0
                Else
                    ' The buffer width scales with the size of the TIN. Example: an extent of 2000
                    ' by 3000 gives (2000 + 3000) / 100000 = 0.05 units.
                    dBuffer = (dWidth + dHeight) / 100000.0#
                End If
            Else
                dBuffer = 0
            End If
            Dim pGeoDS As IGeoDataset = pTin
            Dim pSpatRef As ISpatialReference = pGeoDS.SpatialReference

            'check for Lat - Long data
            If TypeOf (pSpatRef) Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
                Dim pProjCoord As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem
                Dim pLU As ESRI.ArcGIS.Geometry.ILinearUnit
                pProjCoord = pSpatRef
                pLU = pProjCoord.CoordinateUnit
                Dim dUnit As Double = pLU.MetersPerUnit
                ' A minimum width keeps the buffer from shrinking to nothing on small TINs. For
                ' projected data 0.01 meters is converted to coordinate units; with feet (0.3048 m
                ' per unit) it is about 0.0328. Geographic data uses a minimum of 1E-07 degrees.
                If dBuffer < 0.01 Then
                    dBuffer = 0.01 / dUnit
                End If
            ElseIf TypeOf (pSpatRef) Is ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem Then
                If dBuffer < 0.0000001 Then
                    dBuffer = 0.0000001
                End If
            End If

            ReDim aProfileArr(pPointCol.PointCount - 1)
            Dim j As Integer
            Dim ptNow As Integer = 0
            For j = 0 To pPointCol.PointCount - 1
                pPoint = pPointCol.Point(j)
                dZn = ETS_GetTinPointValue(pTin, pPoint)
                ' A NaN height from the functional surface is stored as dNoData, so the range test
                ' and the charts treat it as missing.
                If Double.IsNaN(dZn) Then
                    dZn = dNoData
                End If
                If j = 0 Then
                    dStation = 0.0#
                ElseIf j = pPointCol.PointCount - 1 Then
                    dStation = pPl.Length
                Else
                    pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPoint, False, pPointZ, dStation, dRotation, bFirst)
                End If
                ' Stations are rounded to ten decimals, so the same location reached by different
                ' calculations sorts as equal.
                aProfileArr(ptNow).station = Math.Round(dStation, 10)
                aProfileArr(ptNow).height = dZn
                aProfileArr(ptNow).typ = 1
                If Not dZn = dNoData Then
                    If dZn < dYMin1 Then
                        dYMin1 = dZn
                    End If
                    If dZn > dYMax1 Then
                        dYMax1 = dZn
                    End If
                End If
                ptNow += 1
            Next j

            pProgress.Position = 2
            pProgress.Step()
            dDist = dBuffer
            pBuffPoly = ETVolumeTINSupport.ET_HandleBuffer(pPl, dDist, 5)
            If pBuffPoly Is Nothing Then
                ReDim aProfileArr(0)
                ETS_GzalsaZo_EsriTIN = aProfileArr
                Exit Function
            End If
            pProgress.Position = 3
            pProgress.Step()

            Dim pTinSelect As ITinSelection
            pTinSelect = pTin
            ' The edge selection is cleared first, so the enumeration holds only the edges
            ' selected in this call.
            pTinSelect.ClearSelection(esriTinElementType.esriTinEdge)
            ' The edges lying within or passing through the narrow buffer around the line are
            ' selected (bPassThrough True). Edges outside it cannot cross the line.
            pTinSelect.SelectByArea(esriTinElementType.esriTinEdge, pBuffPoly, True, True, esriTinSelectionType.esriTinSelectionCompletelyWithin)

            pProgress.Position = 4
            pProgress.Step()
            Dim pEnumEdge As ESRI.ArcGIS.Geodatabase.IEnumTinEdge
            pEnumEdge = pTinSelect.GetSelection(esriTinElementType.esriTinEdge)
            If pEnumEdge Is Nothing Then
                ETS_GzalsaZo_EsriTIN = aProfileArr
                Exit Function
            End If

            Dim pTinEdge As ITinEdge
            pTinEdge = New TinEdge
            pEnumEdge.QueryNext(pTinEdge)
            pProgress.Position = 5
            pProgress.Step()
            pProgress.Hide()

            ' set up the progress for the edge loop
            Dim iCnt As Integer = j
            Dim dMod As Double = iCnt / 10
            If dMod < 1 Then
                dMod = 1
            End If
            If iCnt = 1 Then
                iCnt = 2
            End If
            pProgress.MinRange = 1
            pProgress.MaxRange = iCnt
            pProgress.StepValue = CInt(dMod)
            pProgress.Show()

            'now loop through the edges and get the points where they cross pPl
            pEnumEdge.Reset()
            j = 0
            Dim pTLoopLine As ILine = New ESRI.ArcGIS.Geometry.Line
            pTinEdge = New TinEdge
            pEnumEdge.QueryNext(pTinEdge)

            Dim pGeomColl As IGeometryCollection
            Dim pPolyline As IPolyline
            Dim pZaw2 As IZAware
            Dim pTopoOp2 As ITopologicalOperator2
            Dim i As Integer = 1
            ' QueryNext fills pTinEdge with an empty edge once the enumeration is exhausted, which
            ' ends the loop.
            Do While Not pTinEdge.IsEmpty
                If i < iCnt AndAlso i Mod dMod = 0 Then
                    pProgress.Position = i
                    pProgress.Message = "Extracting elevations: " & Str(i)
                    pProgress.Step()
                End If
                pTinEdge.QueryAsLine(pTLoopLine)

                'convert to polyline
                Dim pPath2 As ISegmentCollection = New ESRI.ArcGIS.Geometry.Path
                pPath2.AddSegment(pTLoopLine)

                pGeomColl = New ESRI.ArcGIS.Geometry.Polyline
                pGeomColl.AddGeometry(pPath2)
                pPolyline = pGeomColl
                pZaw2 = pPolyline
                pZaw2.ZAware = True

                pTopoOp2 = pPolyline
                pPointCol = pTopoOp2.Intersect(pPl, esriGeometryDimension.esriGeometry0Dimension)
                ' Each edge grows the array by its number of crossings plus one. ptNow counts the
                ' slots actually filled, and the ReDim after the loop trims the extra.
                ReDim Preserve aProfileArr(UBound(aProfileArr) + pPointCol.PointCount + 1)
                For j = 0 To pPointCol.PointCount - 1
                    pPoint = pPointCol.Point(j)
                    pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPoint, False, pPointZ, dStation, dRotation, bFirst)
                    aProfileArr(ptNow).station = Math.Round(dStation, 10)
                    dZn = pPoint.Z
                    If Double.IsNaN(dZn) Then
                        dZn = dNoData
                    End If
                    aProfileArr(ptNow).height = dZn

                    If dZn < dYMin1 Then
                        dYMin1 = dZn
                    End If
                    If dZn > dYMax1 Then
                        dYMax1 = dZn
                    End If
                    aProfileArr(ptNow).typ = 0
                    ptNow += 1
                Next j
                pEnumEdge.QueryNext(pTinEdge)
                i += 1
            Loop

            ReDim Preserve aProfileArr(ptNow - 1)
            pProgress.Hide()
            ' When TakaLiE returns False, bDone is cleared. ETS_GzalsaZo then keeps only the
            ' first 51 points.
            If ET_GeometrySupportCaltavan.TakaLiE() = False Then
                bDone = False
            End If
            ETS_GzalsaZo_EsriTIN = aProfileArr
        Catch ex As Exception
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ETS_GzalsaZo_EsriTIN", False)
            ReDim aProfileArr(0)
            ETS_GzalsaZo_EsriTIN = aProfileArr
        End Try
    End Function



    ''' <summary>
    ''' Returns heights at every vertex of pPl (typ 1), then at every dSampDist along the line (typ
    ''' 0) unless a vertex already sits at exactly that station. Heights come from
    ''' ETS_GetTinPointValue. The array is not sorted. A zero-length line or an exception gives a
    ''' one-element default array.
    ''' </summary>
    Public Function ETS_GzalsaZo_EsriTIN_Sample(ByVal pPl As IPolyline, ByVal pTin As ITin, ByVal dSampDist As Double, ByRef dYMin1 As Double, ByRef dYMax1 As Double, ByVal pApp As ESRI.ArcGIS.Framework.IApplication, ByRef bDone As Boolean) As profileStruct()
        'step through every sampDist along pPl and get height.
        Dim aProfileArr() As profileStruct
        Dim bRight As Boolean
        Dim dRotation As Double
        Dim dStation As Double
        Dim samplePtDictionary As Dictionary(Of Double, Double) = New Dictionary(Of Double, Double)
        Dim pPntTmp As IPoint = Nothing
        Try
            Dim pStatusBar As IStatusBar
            Dim pProgress As IStepProgressor

            pStatusBar = pApp.StatusBar
            pProgress = pStatusBar.ProgressBar

            Dim pPoint As IPoint
            Dim dZn As Double
            Dim dPolyLen As Double
            Dim ptCnt As Integer

            If pPl.IsEmpty Or pPl.Length = 0 Then
                ReDim aProfileArr(0)
                ETS_GzalsaZo_EsriTIN_Sample = aProfileArr
                Exit Function
            End If
            pProgress.MinRange = 1
            pProgress.MaxRange = 3
            pProgress.StepValue = 1
            pProgress.Show()
            pProgress.Message = "Collecting data points..."
            pProgress.Position = 1
            Dim pPointCol As IPointCollection
            pPointCol = pPl
            ReDim aProfileArr(pPointCol.PointCount - 1)
            Dim j As Integer
            ptCnt = 0
            For j = 0 To pPointCol.PointCount - 1
                pPoint = pPointCol.Point(j)
                dZn = ETS_GetTinPointValue(pTin, pPoint)
                If j = 0 Then
                    dStation = 0.0#
                ElseIf j = pPointCol.PointCount - 1 Then
                    dStation = pPl.Length
                Else
                    pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPoint, False, pPntTmp, dStation, dRotation, bRight)
                End If
                'store these in the searchdict
                samplePtDictionary.Add(dStation, dStation)
                aProfileArr(ptCnt).station = Math.Round(dStation, 10)
                aProfileArr(ptCnt).height = dZn
                aProfileArr(ptCnt).typ = 1
                If Not dZn = dNoData Then
                    If dZn < dYMin1 Then
                        dYMin1 = dZn
                    End If
                    If dZn > dYMax1 Then
                        dYMax1 = dZn
                    End If
                End If
                ptCnt += 1
            Next j
            pProgress.Position = 2
            pProgress.Step()
            dPolyLen = pPl.Length
            ' The loop from dSampDist to the length in steps of dSampDist runs floor(length /
            ' dSampDist) times, and rounding never gives less than that. Example: 1000 / 30 rounds
            ' to 33, and the loop yields 30 through 990, which is 33 samples. The unused tail is
            ' trimmed after the loop.
            Dim numSamples As Integer = CInt(Math.Round(dPolyLen / dSampDist, 0))
            ReDim Preserve aProfileArr(pPointCol.PointCount + numSamples - 1)
            'now get the samples.
            ptCnt = pPointCol.PointCount 'resume here (after the TIN nodes.)
            Dim dTestLen As Double
            For dTestLen = dSampDist To dPolyLen Step dSampDist

                If samplePtDictionary.ContainsKey(dTestLen) = False Then
                    'this is a new point.
                    pPoint = New ESRI.ArcGIS.Geometry.Point
                    pPl.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, dTestLen, False, pPoint)
                    dZn = ETS_GetTinPointValue(pTin, pPoint)
                    aProfileArr(ptCnt).station = dTestLen
                    aProfileArr(ptCnt).height = dZn
                    aProfileArr(ptCnt).typ = 0
                    If Not dZn = dNoData Then
                        If dZn < dYMin1 Then
                            dYMin1 = dZn
                        End If
                        If dZn > dYMax1 Then
                            dYMax1 = dZn
                        End If
                    End If
                    ptCnt = ptCnt + 1
                End If
            Next
            ReDim Preserve aProfileArr(ptCnt - 1)
            pProgress.Position = 3
            pProgress.Step()
            If ET_GeometrySupportCaltavan.TakaLiE() = False Then
                bDone = False
            End If
            pProgress.Hide()

            ETS_GzalsaZo_EsriTIN_Sample = aProfileArr
            Exit Function
        Catch ex As Exception
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ETS_GzalsaZo_EsriTIN_Sample", False)
            ReDim aProfileArr(0)
            ETS_GzalsaZo_EsriTIN_Sample = aProfileArr
            Exit Function
        End Try
    End Function


    ''' <summary>
    ''' Works like ETS_GzalsaZo_EsriTIN_Sample: vertex heights (typ 1), then samples every dSampDist
    ''' (typ 0), read from the raster's first band at the pixel under each point. Stations and
    ''' sample spacing are in the raster's coordinate units, because pPl has already been projected.
    ''' The result is unsorted, and a zero-length line or an exception gives a one-element default
    ''' array.
    ''' </summary>
    Public Function ETS_GzalsaZo_Raster(ByVal pPl As IPolyline, ByVal pRaster As IRaster2, ByVal dSampDist As Double, ByRef dYMin1 As Double, ByRef dYMax1 As Double, ByVal pApp As ESRI.ArcGIS.Framework.IApplication, ByRef bDone As Boolean) As profileStruct()
        'pPl is projected into the appropriate coordinate system
        Dim aProfileArr() As profileStruct
        Dim bRight As Boolean 'not used
        Dim dRotation As Double
        Dim dStation As Double
        Dim samplePtDictionary As Dictionary(Of Double, Double) = New Dictionary(Of Double, Double)
        Dim pPntTmp As IPoint = Nothing
        Try
            Dim pStatusBar As IStatusBar
            Dim pProgress As IStepProgressor
            pStatusBar = pApp.StatusBar

            pProgress = pStatusBar.ProgressBar
            Dim pPoint As IPoint
            Dim dZn As Double
            Dim ptCnt As Integer
            Dim dPolyLen As Double
            Dim pGeoDS As IGeoDataset
            Dim pSpatRef As ISpatialReference

            pProgress.MinRange = 1
            pProgress.MaxRange = 3
            pProgress.StepValue = 1
            pProgress.Show()
            pProgress.Message = "Collecting data points..."
            pProgress.Position = 1
            pGeoDS = pRaster
            pSpatRef = pGeoDS.SpatialReference

            If pPl.IsEmpty = True Or pPl.Length = 0 Then
                ReDim aProfileArr(0)
                ETS_GzalsaZo_Raster = aProfileArr
                Exit Function
            End If
            Dim pPointCol As IPointCollection
            pPointCol = pPl
            Dim j As Integer
            ReDim aProfileArr(pPointCol.PointCount - 1)
            ptCnt = 0
            For j = 0 To pPointCol.PointCount - 1
                pPoint = pPointCol.Point(j)
                dZn = ETS_GetRasterPointValue(pRaster, pPoint)
                If j = 0 Then
                    dStation = 0.0#
                ElseIf j = pPointCol.PointCount - 1 Then
                    dStation = pPl.Length
                Else
                    pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPoint, False, pPntTmp, dStation, dRotation, bRight)
                End If
                ' Vertex stations are kept for the exact-match skip in the sample loop below.
                samplePtDictionary.Add(dStation, dStation)
                aProfileArr(ptCnt).station = Math.Round(dStation, 10)
                aProfileArr(ptCnt).height = dZn
                aProfileArr(ptCnt).typ = 1
                If Not dZn = dNoData Then
                    If dZn < dYMin1 Then
                        dYMin1 = dZn
                    End If
                    If dZn > dYMax1 Then
                        dYMax1 = dZn
                    End If
                End If
                ptCnt += 1
            Next
            pProgress.Position = 2
            pProgress.Step()


            dPolyLen = pPl.Length
            Dim numSamples As Integer = CInt(Math.Round(dPolyLen / dSampDist, 0))
            ReDim Preserve aProfileArr(pPointCol.PointCount + numSamples - 1)

            'now get the samples.

            ptCnt = pPointCol.PointCount 'resume here (after the raster nodes.)
            Dim dTestLen As Double
            For dTestLen = dSampDist To dPolyLen Step dSampDist
                If samplePtDictionary.ContainsKey(dTestLen) = False Then
                    'this is a new point.
                    pPoint = New ESRI.ArcGIS.Geometry.Point
                    pPl.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, dTestLen, False, pPoint)
                    dZn = ETS_GetRasterPointValue(pRaster, pPoint)
                    aProfileArr(ptCnt).station = dTestLen
                    aProfileArr(ptCnt).height = dZn
                    aProfileArr(ptCnt).typ = 0
                    If Not dZn = dNoData Then
                        If dZn < dYMin1 Then
                            dYMin1 = dZn
                        End If
                        If dZn > dYMax1 Then
                            dYMax1 = dZn
                        End If
                    End If
                    ptCnt = ptCnt + 1
                End If
            Next
            pProgress.Position = 3
            pProgress.Step()
            ReDim Preserve aProfileArr(ptCnt - 1)
            If ET_GeometrySupportCaltavan.TakaLiE() = False Then
                bDone = False
            End If
            pProgress.Hide()
            ETS_GzalsaZo_Raster = aProfileArr
            Exit Function

        Catch ex As Exception
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ETS_GzalsaZo_Raster", False)
            ReDim aProfileArr(0)
            ETS_GzalsaZo_Raster = aProfileArr
            Exit Function
        End Try

    End Function


    ''' <summary>
    ''' Profiles a surface stored as a polygon feature class of Z-valued triangles. Step one gives
    ''' every vertex of pPl the plane height of a triangle that contains or touches it, or dNoData
    ''' if there is none. Step two appends every point where pPl crosses a triangle boundary (typ
    ''' 0), using the Z of the intersection point. Triangles that share an edge report the same
    ''' crossing, so the caller sorts the result and removes duplicates.
    ''' </summary>
    Public Function ETS_GzalsaZo_ETTIN(ByVal pPl As IPolyline, ByVal pSurfaceFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef dYMin1 As Double, ByRef dYMax1 As Double, ByVal pApp As ESRI.ArcGIS.Framework.IApplication, ByRef bDone As Boolean) As profileStruct()
        Dim aProfileArr() As profileStruct
        Dim bRight As Boolean
        Dim dDist As Double
        Dim dStation As Double
        Dim pPtZed As IPoint = Nothing
        Try
            'step 1 is to cycle through the points and get the elevations
            Dim pStatusBar As IStatusBar
            Dim pProgress As IStepProgressor

            pStatusBar = pApp.StatusBar

            pProgress = pStatusBar.ProgressBar
            Dim pPoint As IPoint

            Dim dZn As Double

            Dim pPolygon As IPolygon
            Dim pFeatCurse As IFeatureCursor
            Dim pRelOp As IRelationalOperator

            pProgress.MinRange = 1
            pProgress.MaxRange = 5
            pProgress.StepValue = 1
            pProgress.Show()
            pProgress.Message = "Collecting data points..."
            pProgress.Position = 1
            If pPl.IsEmpty Or pPl.Length = 0 Then
                ReDim aProfileArr(0)
                ETS_GzalsaZo_ETTIN = aProfileArr
                Exit Function

            End If
            Dim pPolylineZ As IPolyline = pPl
            Dim pPC1 As IPointCollection
            pPC1 = pPolylineZ
            Dim i As Integer
            Dim pPC2 As IPointCollection

            ' The vertices are copied into a multipoint, so one spatial query returns every
            ' triangle that holds any vertex.
            pPC2 = New ESRI.ArcGIS.Geometry.Multipoint

            For i = 0 To pPC1.PointCount - 1
                pPC2.AddPoint(pPC1.Point(i))
            Next i

            pProgress.Position = 2
            pProgress.Step()
            ReDim aProfileArr(pPC1.PointCount - 1)
            Dim pSFilter As ISpatialFilter
            pSFilter = New SpatialFilter
            pSFilter.Geometry = pPC2
            pSFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            pSFilter.GeometryField = pSurfaceFC.ShapeFieldName
            pFeatCurse = pSurfaceFC.Search(pSFilter, False)
            Dim pFeature As IFeature
            pFeature = pFeatCurse.NextFeature
            Dim pPolyGon1 As ESRI.ArcGIS.Geometry.IPolygon

            pProgress.Position = 3
            pProgress.Step()
            While Not pFeature Is Nothing

                pPolyGon1 = pFeature.Shape
                If pPolyGon1.IsEmpty = False Then

                    pRelOp = pPolyGon1
                    For i = 0 To pPC2.PointCount - 1
                        ' ReDim leaves typ at 0, so during this step typ 0 means "no height yet".
                        ' The first triangle the cursor returns for a vertex decides its height. A
                        ' vertex on a shared edge gets the same height from either neighbour's
                        ' plane.
                        If aProfileArr(i).typ = 0 Then
                            pPoint = pPC2.Point(i)
                            If pRelOp.Contains(pPoint) Or pRelOp.Touches(pPoint) Then
                                dZn = ETS_GetZFromTriangle(pPoint, pPolyGon1)
                                If i = 0 Then
                                    dStation = 0.0#
                                ElseIf i = pPC2.PointCount - 1 Then
                                    dStation = pPl.Length
                                Else
                                    pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPoint, False, pPtZed, dStation, dDist, bRight)
                                End If
                                aProfileArr(i).station = dStation
                                aProfileArr(i).height = dZn
                                aProfileArr(i).typ = 1
                                If dZn < dYMin1 Then
                                    dYMin1 = dZn
                                End If
                                If dZn > dYMax1 Then
                                    dYMax1 = dZn
                                End If
                            End If
                        End If
                    Next i
                End If
                pFeature = pFeatCurse.NextFeature
            End While
            ' A vertex inside no triangle is output at its own station with the -1E+09 no-data
            ' height, as ETS_GzalsaZo_ETTIN_Sample does.
            For i = 0 To pPC2.PointCount - 1
                If aProfileArr(i).typ = 0 Then
                    pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPC2.Point(i), False, pPtZed, dStation, dDist, bRight)
                    aProfileArr(i).station = dStation
                    aProfileArr(i).height = dNoData
                    aProfileArr(i).typ = 1
                End If
            Next i

            'step 2 is to find the triangles crossed by pPl

            Dim dPnts As Integer = UBound(aProfileArr) + 1
            pProgress.Position = 4
            pProgress.Step()

            pSFilter.Geometry = pPl
            pSFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            pSFilter.GeometryField = pSurfaceFC.ShapeFieldName


            Dim ptCnt As Integer

            ptCnt = pSurfaceFC.FeatureCount(pSFilter)

            pFeatCurse = pSurfaceFC.Search(pSFilter, False)
            pFeature = pFeatCurse.NextFeature
            pProgress.Position = 5
            pProgress.Step()
            pProgress.Hide()
            Dim pTopoOp2 As ITopologicalOperator2
            pTopoOp2 = pPl
            Dim dMod As Double

            ' If no triangle meets the line, the result is a one-element default array; the vertex
            ' entries from step one are not returned in that case.
            If ptCnt = 0 Then
                ReDim aProfileArr(0)
                ETS_GzalsaZo_ETTIN = aProfileArr
                Exit Function

            End If
            dMod = ptCnt / 10
            If dMod <= 1 Then
                dMod = 1
            End If
            If ptCnt = 1 Then
                ptCnt = 2
            End If
            pProgress.MinRange = 1
            pProgress.MaxRange = ptCnt
            pProgress.StepValue = dMod
            pProgress.Show()

            'now run through each triangle and generate the profile points of pPl on its edges.


            i = 0
            Do While Not pFeature Is Nothing
                If i < ptCnt AndAlso i Mod dMod = 0 Then
                    pProgress.Position = i
                    pProgress.Message = "Extracting elevations: " & Str(i)
                    pProgress.Step()
                End If
                pPolygon = pFeature.Shape

                If pPolygon.IsEmpty = False Then
                    pTopoOp2 = pPolygon
                    ' A 0-dimension intersection of the triangle with pPl gives its boundary
                    ' crossings, usually two per triangle the line passes through.
                    pPC2 = pTopoOp2.Intersect(pPl, esriGeometryDimension.esriGeometry0Dimension)

                    ReDim Preserve aProfileArr(UBound(aProfileArr) + pPC2.PointCount + 1)
                    For j = 0 To pPC2.PointCount - 1
                        pPoint = pPC2.Point(j)
                        pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPoint, False, pPtZed, dStation, dDist, bRight)
                        ' Crossing stations are rounded to two decimals, so the copies of a shared
                        ' crossing reported by neighbouring triangles end up with equal stations
                        ' for the duplicate removal in ETS_GzalsaZo.
                        aProfileArr(dPnts).station = Math.Round(dStation, 2)
                        dZn = pPoint.Z
                        aProfileArr(dPnts).height = dZn
                        aProfileArr(dPnts).typ = 0
                        If dZn < dYMin1 Then
                            dYMin1 = dZn
                        End If
                        If dZn > dYMax1 Then
                            dYMax1 = dZn
                        End If
                        dPnts += 1
                    Next j
                End If

                i = i + 1
                pFeature = pFeatCurse.NextFeature
            Loop
            ReDim Preserve aProfileArr(dPnts - 1)
            If ET_GeometrySupportCaltavan.TakaLiE() = False Then
                bDone = False
            End If
            pProgress.Hide()
            ETS_GzalsaZo_ETTIN = aProfileArr
            Exit Function
        Catch ex As Exception
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ETS_GzalsaZo_ETTIN", False)
            ReDim aProfileArr(0)
            ETS_GzalsaZo_ETTIN = aProfileArr
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Samples a triangle-feature surface at the vertices of pPl and every dSampleDistance along
    ''' it. All points are put in one multipoint and searched with one spatial query. Each point
    ''' takes the plane height of the first triangle containing it, and ptFound prevents it from
    ''' being computed twice. Points in no triangle get dNoData. typ is 1 when a station matches a
    ''' vertex station and 0 otherwise. The result is unsorted; an exception returns Nothing.
    ''' </summary>
    Public Function ETS_GzalsaZo_ETTIN_Sample(ByVal pPl As IPolyline, ByVal pSurfaceFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal dSampleDistance As Double, ByRef dYMin1 As Double, ByRef dYMax1 As Double, ByVal pApp As ESRI.ArcGIS.Framework.IApplication, ByRef bDone As Boolean) As profileStruct()
        Dim aProfileArr() As profileStruct
        Dim bRight As Boolean
        Dim dDist As Double
        Dim dStation As Double
        Dim ptCnt As Integer
        Dim dEndStation As Double
        Dim pPtZed As IPoint
        Dim samplePtDictionary As Dictionary(Of Double, IPoint) = New Dictionary(Of Double, IPoint)
        pPtZed = Nothing
        Dim ptFound As New Dictionary(Of Integer, Integer)
        Try

            Dim pStatusBar As IStatusBar
            Dim pProgress As IStepProgressor
            pStatusBar = pApp.StatusBar
            pProgress = pStatusBar.ProgressBar
            Dim pPoint As IPoint = Nothing
            Dim pPolygon As IPolygon
            Dim pFeatCurse As IFeatureCursor
            Dim pRelOp As IRelationalOperator
            pProgress.MinRange = 1
            pProgress.MaxRange = 4
            pProgress.StepValue = 1
            pProgress.Show()
            pProgress.Message = "Collecting data points..."
            pProgress.Position = 1
            If pPl.IsEmpty Or pPl.Length = 0 Then
                ReDim aProfileArr(0)
                ETS_GzalsaZo_ETTIN_Sample = aProfileArr
                Exit Function
            End If
            Dim pPolylineZ As IPolyline = pPl
            Dim pPC1 As IPointCollection = pPolylineZ
            Dim i As Integer
            Dim pPC2 As IPointCollection = New ESRI.ArcGIS.Geometry.Multipoint

            For i = 0 To pPC1.PointCount - 1 'create the multipoint used in the spatial search
                pPoint = pPC1.Point(i)
                pPC2.AddPoint(pPoint)
                'store the points in the searchdict
                If i = 0 Then
                    dStation = 0.0#
                ElseIf i = pPC1.PointCount - 1 Then
                    dStation = pPl.Length
                    dEndStation = dStation
                    ' ptCnt keeps the index of the last vertex in the multipoint. That point then
                    ' gets the exact full length as its station instead of a recalculated
                    ' distance.
                    ptCnt = i
                Else
                    'find the station and store the result in the dict.
                    pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPoint, False, pPtZed, dStation, dDist, bRight)
                End If

                ' Stations are rounded to ten decimals both here and in the sample loop, so
                ' repeated additions still match vertex keys. Example: 0.1 added three times gives
                ' 0.30000000000000004, which rounds to 0.3.
                dStation = Math.Round(dStation, 10)
                If Not samplePtDictionary.ContainsKey(dStation) Then
                    samplePtDictionary.Add(dStation, pPoint)
                End If
            Next i
            pProgress.Position = 2
            pProgress.Step()
            Dim pFullLength As Double = pPl.Length
            Dim dTestLen As Double = Math.Round(dSampleDistance, 10)
            ' The test uses "<=", so a sample lands on the end of the line when the length is a
            ' whole multiple of the spacing. In that case the dictionary check skips it, because
            ' the last vertex is already at that station.
            Do While dTestLen <= pFullLength
                pPoint = New ESRI.ArcGIS.Geometry.Point
                pPl.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, dTestLen, False, pPoint)
                If Not samplePtDictionary.ContainsKey(dTestLen) Then
                    pPC2.AddPoint(pPoint)
                End If
                dTestLen = Math.Round(dTestLen + dSampleDistance, 10)
            Loop
            pProgress.Position = 3
            pProgress.Step()

            ' The array gets one more slot than there are points. iSeqNo counts the slots filled,
            ' and the array is trimmed to that count at the end.
            ReDim aProfileArr(pPC2.PointCount)
            Dim pSFilter As ISpatialFilter
            pSFilter = New SpatialFilter
            pSFilter.Geometry = pPC2
            pSFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            pSFilter.GeometryField = pSurfaceFC.ShapeFieldName
            Dim ptCntIn As Integer

            ptCntIn = pSurfaceFC.FeatureCount(pSFilter)

            pFeatCurse = pSurfaceFC.Search(pSFilter, False)
            Dim pFeature As IFeature
            pFeature = pFeatCurse.NextFeature
            pProgress.Position = 4
            pProgress.Step()
            pProgress.Hide()

            Dim dZn As Double
            Dim iFeat As Integer = 0
            Dim iSeqNo As Integer = 0
            Dim dMod As Double

            If ptCntIn = 0 Then
                ReDim aProfileArr(0)
                ETS_GzalsaZo_ETTIN_Sample = aProfileArr
                Exit Function
            End If
            dMod = ptCntIn / 10
            If dMod < 1 Then
                dMod = 1
            End If
            If ptCntIn = 1 Then
                ptCntIn = 2
            End If
            pProgress.MinRange = 1
            pProgress.MaxRange = ptCntIn
            pProgress.StepValue = dMod
            pProgress.Show()

            While Not pFeature Is Nothing
                If iFeat < ptCntIn AndAlso iFeat Mod dMod = 0 Then
                    pProgress.Position = iFeat
                    pProgress.Message = "Extracting elevations: " & Str(iFeat)
                    pProgress.Step()
                End If
                pPolygon = pFeature.Shape
                If pPolygon.IsEmpty = False Then
                    pRelOp = pPolygon

                    For i = 0 To pPC2.PointCount - 1
                        If Not ptFound.ContainsKey(i) Then
                            pPoint = pPC2.Point(i)
                            If pRelOp.Contains(pPoint) Then
                                dZn = ETS_GetZFromTriangle(pPoint, pPolygon)
                                If i = ptCnt Then
                                    dStation = dEndStation
                                Else
                                    pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPoint, False, pPtZed, dStation, dDist, bRight)
                                End If
                                dStation = Math.Round(dStation, 10)
                                aProfileArr(iSeqNo).station = dStation
                                aProfileArr(iSeqNo).height = dZn
                                If dZn < dYMin1 Then
                                    dYMin1 = dZn
                                End If
                                If dZn > dYMax1 Then
                                    dYMax1 = dZn
                                End If
                                ' A station that matches a vertex key marks a vertex, and any
                                ' other station marks a sample.
                                If samplePtDictionary.ContainsKey(dStation) Then
                                    aProfileArr(iSeqNo).typ = 1
                                Else
                                    aProfileArr(iSeqNo).typ = 0
                                End If
                                iSeqNo = iSeqNo + 1
                                ' record the index of the computed point in the collection
                                ' so we don't compute it again
                                ptFound.Add(i, 0)

                            End If
                        End If
                    Next i
                End If
                iFeat = iFeat + 1
                pFeature = pFeatCurse.NextFeature
            End While
            'add records for the points not found
            If Not pPC2.PointCount = ptFound.Count Then
                For i = 0 To pPC2.PointCount - 1
                    If Not ptFound.ContainsKey(i) Then
                        'add this point in
                        pPoint = pPC2.Point(i)
                        dZn = dNoData
                        pPl.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pPoint, False, pPtZed, dStation, dDist, bRight)
                        dStation = Math.Round(dStation, 10)
                        aProfileArr(iSeqNo).station = dStation
                        aProfileArr(iSeqNo).height = dZn
                        If samplePtDictionary.ContainsKey(dStation) Then
                            aProfileArr(iSeqNo).typ = 1
                        Else
                            aProfileArr(iSeqNo).typ = 0
                        End If
                        iSeqNo = iSeqNo + 1

                    End If
                Next i
            End If

            ReDim Preserve aProfileArr(iSeqNo - 1)
            ' TakaLiE is consulted only when more than 52 points were produced, so short profiles
            ' keep bDone True regardless of it.
            If UBound(aProfileArr) > 51 Then
                If ET_GeometrySupportCaltavan.TakaLiE() = False Then
                    bDone = False
                End If
            End If
            pProgress.Hide()
            ETS_GzalsaZo_ETTIN_Sample = aProfileArr
            Exit Function
        Catch ex As Exception
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ETS_GzalsaZo_ETTIN_Sample", False)
            ETS_GzalsaZo_ETTIN_Sample = Nothing
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Reads the TIN's height at the point's X and Y through IFunctionalSurface. The value is
    ''' converted to a string and implicitly back to Double before it is returned. Any exception
    ''' returns dNoData.
    ''' </summary>
    Public Function ETS_GetTinPointValue(ByVal pTin As ITin, ByVal pPoint As IPoint) As Double
        Try
            Dim pFuncS As ESRI.ArcGIS.Geometry.IFunctionalSurface
            Dim dZ As Double
            Dim dUnknown As Double
            pFuncS = pTin
            dZ = pFuncS.Z(pPoint.X, pPoint.Y)
            dUnknown = CStr(dZ)
            ETS_GetTinPointValue = dUnknown
            Exit Function
        Catch ex As Exception
            ETS_GetTinPointValue = dNoData
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Converts the point's map X and Y to a pixel column and row, then reads band 0. A null pixel
    ''' value becomes an empty string, which maps to dNoData; other values are converted with CDbl.
    ''' An exception, such as a point outside the raster, also returns dNoData.
    ''' </summary>
    Public Function ETS_GetRasterPointValue(ByVal pRaster As IRaster2, ByVal pPoint As IPoint) As Double
        Try
            Dim iCol As Integer
            Dim iRow As Integer
            iCol = pRaster.ToPixelColumn(pPoint.X)
            iRow = pRaster.ToPixelRow(pPoint.Y)
            Dim sPixelValue As String
            sPixelValue = pRaster.GetPixelValue(0, iCol, iRow)
            If sPixelValue = "" Then
                ETS_GetRasterPointValue = dNoData
            Else
                ETS_GetRasterPointValue = CDbl(sPixelValue)
            End If
            Exit Function
        Catch ex As Exception
            ETS_GetRasterPointValue = dNoData
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Finds the triangle holding the point and returns its plane height. The point itself is
    ''' projected into the feature class's coordinate system, so callers pass a clone. No match
    ''' returns dNoData. With one match, that triangle is used. With several, such as a point on a
    ''' shared edge, the first one not disjoint from the point is used. If none of them qualifies,
    ''' the result is the default 0.
    ''' </summary>
    Public Function ETS_GetETTinPointValue(ByVal pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal pPoint As IPoint) As Double
        'get the Z value at the point by finding the ETTIN that contains that point.
        Try

            Dim pFeat As IFeature
            Dim pFeatCurse As IFeatureCursor
            Dim pPolyGon1 As ESRI.ArcGIS.Geometry.IPolygon

            Dim pRelOp As IRelationalOperator

            Dim pGeoDS As IGeoDataset = pFC
            Dim pSpatRef As ISpatialReference = pGeoDS.SpatialReference
            Dim pSpatRef2 As ISpatialReference2
            Dim pSFilter As ISpatialFilter
            pSFilter = New SpatialFilter

            pSpatRef2 = pPoint.SpatialReference
            pPoint.Project(pSpatRef)
            pSFilter.Geometry = pPoint
            pSFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            pSFilter.GeometryField = pFC.ShapeFieldName

            Dim cntIn As Integer

            cntIn = pFC.FeatureCount(pSFilter)
            If cntIn = 0 Then
                ETS_GetETTinPointValue = dNoData
                Exit Function
            ElseIf cntIn = 1 Then
                pFeatCurse = pFC.Search(pSFilter, False)
                pFeat = pFeatCurse.NextFeature
                pPolyGon1 = pFeat.Shape
                If pPolyGon1.IsEmpty = False Then
                    Dim dZValue As Double
                    dZValue = ETS_GetZFromTriangle(pPoint, pPolyGon1)
                    ETS_GetETTinPointValue = dZValue
                    Exit Function
                Else
                    ETS_GetETTinPointValue = dNoData
                    Exit Function
                End If


            Else
                pFeatCurse = pFC.Search(pSFilter, False)
                pFeat = pFeatCurse.NextFeature
                While Not pFeat Is Nothing
                    If Not pFeat.Shape Is Nothing Then
                        pPolyGon1 = pFeat.Shape
                        If pPolyGon1.IsEmpty = False Then
                            pRelOp = pPolyGon1
                            If pRelOp.Disjoint(pPoint) = False Then
                                Dim dZValue As Double
                                dZValue = ETS_GetZFromTriangle(pPoint, pPolyGon1)
                                ETS_GetETTinPointValue = dZValue
                                Exit Function
                            End If
                        End If
                    End If
                    pFeat = pFeatCurse.NextFeature
                End While
                pFeatCurse = Nothing
            End If
            Exit Function
        Catch ex As Exception
            ETS_GetETTinPointValue = dNoData
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Splits a geometry into single-part pieces inside a geometry bag. A polygon with one ring
    ''' goes in unchanged. Otherwise each exterior ring becomes its own polygon together with the
    ''' interior rings inside it. A polyline goes in unchanged if it has one path; otherwise each
    ''' path of non-zero length becomes its own polyline. A zero-length polyline gives an empty bag.
    ''' Any other geometry fails the cast to IPolyline, and the Catch returns Nothing.
    ''' </summary>
    Public Function ETS_ExplodeSingle(ByVal pGeometry As IGeometry) As IGeometryCollection
        ' takes input geometry and "explodes" it to equivalent singlepart geometries
        Try
            Dim pGeomBag3 As ESRI.ArcGIS.Geometry.IGeometryCollection = New ESRI.ArcGIS.Geometry.GeometryBagClass

            ' work for polylines and polygons only

            If TypeOf (pGeometry) Is ESRI.ArcGIS.Geometry.IPolygon Then
                Dim pPolygon2 As ESRI.ArcGIS.Geometry.IPolygon2 = pGeometry
                Dim pGeoColTmp As ESRI.ArcGIS.Geometry.IGeometryCollection = pPolygon2
                Dim iExtNum As Integer


                If pGeoColTmp.GeometryCount = 1 Then
                    ' nothing to do
                    pGeomBag3.AddGeometry(pPolygon2)
                Else
                    iExtNum = pPolygon2.ExteriorRingCount
                    Dim pRingArr() As IRing
                    ReDim pRingArr(iExtNum)
                    pPolygon2.QueryExteriorRingsEx(iExtNum, pRingArr)
                    Dim pRingTmp As ESRI.ArcGIS.Geometry.IRing
                    Dim pPolyTmp As ESRI.ArcGIS.Geometry.IPolygon
                    Dim pGeoColTmp2 As ESRI.ArcGIS.Geometry.IGeometryCollection
                    Dim pRingArrInt() As IRing
                    Dim i, j, iIntNum As Integer
                    For i = 0 To iExtNum - 1
                        pRingTmp = pRingArr(i)
                        pPolyTmp = New ESRI.ArcGIS.Geometry.Polygon
                        pGeoColTmp2 = pPolyTmp
                        pGeoColTmp2.AddGeometry(pRingTmp)
                        ' Interior rings are looked up for their own exterior ring, so each hole
                        ' stays with the part it belongs to.
                        iIntNum = pPolygon2.InteriorRingCount(pRingTmp)
                        If iIntNum > 0 Then
                            ReDim pRingArrInt(iIntNum)
                            pPolygon2.QueryInteriorRingsEx(pRingTmp, iIntNum, pRingArrInt)
                            For j = 0 To iIntNum - 1
                                pGeoColTmp2.AddGeometry(pRingArrInt(j))
                            Next
                        End If
                        pGeomBag3.AddGeometry(pGeoColTmp2)
                    Next


                End If
            Else
                Dim pPolyline2 As ESRI.ArcGIS.Geometry.IPolyline = pGeometry
                If pPolyline2.Length > 0 Then
                    Dim pGeoColTmp As ESRI.ArcGIS.Geometry.IGeometryCollection = pPolyline2

                    If pGeoColTmp.GeometryCount = 1 Then
                        ' nothing to do
                        pGeomBag3.AddGeometry(pPolyline2)
                    Else
                        Dim i As Integer
                        Dim pPathTmp As IPath
                        Dim pGeoColTmp2 As ESRI.ArcGIS.Geometry.IGeometryCollection
                        For i = 0 To pGeoColTmp.GeometryCount - 1
                            pPathTmp = pGeoColTmp.Geometry(i)
                            If pPathTmp.Length > 0 Then
                                pGeoColTmp2 = New ESRI.ArcGIS.Geometry.Polyline
                                pGeoColTmp2.AddGeometry(pPathTmp)
                                pGeomBag3.AddGeometry(pGeoColTmp2)
                            End If
                        Next
                    End If
                End If


            End If
            ETS_ExplodeSingle = pGeomBag3
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the Z at the point's X and Y on the plane through the first three vertices of the
    ''' polygon, which is expected to be a triangle. The plane is z = A*x + B*y + C. Example:
    ''' vertices (0,0,10), (10,0,20) and (0,10,30) give A=1, B=2, C=10, so the point (2,3) gets 18.
    ''' An exception returns the first vertex's Z if it has been read, otherwise 0.
    ''' </summary>
    Public Function ETS_GetZFromTriangle(ByVal pPoint As IPoint, ByVal pPolygon As IPolygon) As Double
        Dim dZ0 As Double
        Dim dA As Double
        Dim dB As Double
        Dim dC As Double
        Try
            Dim p0 As ESRI.ArcGIS.Geometry.IPointCollection
            p0 = pPolygon
            Dim dXp As Double
            Dim dYp As Double
            dXp = pPoint.X
            dYp = pPoint.Y
            Dim dX0 As Double
            Dim dX1 As Double
            Dim dX2 As Double
            Dim dY0 As Double
            Dim dY1 As Double
            Dim dY2 As Double
            Dim dZ1 As Double
            Dim dZ2 As Double
            Dim dS1_x As Double
            Dim dS1_y As Double
            Dim dS1_z As Double
            Dim dS2_x As Double
            Dim dS2_y As Double
            Dim dS2_z As Double
            Dim dS_z As Double

            dX0 = p0.Point(0).X
            dY0 = p0.Point(0).Y
            dZ0 = p0.Point(0).Z
            dX1 = p0.Point(1).X
            dY1 = p0.Point(1).Y
            dZ1 = p0.Point(1).Z
            dX2 = p0.Point(2).X
            dY2 = p0.Point(2).Y
            dZ2 = p0.Point(2).Z
            ' A is divided by dS1_x, so the vertices are rotated until the first two have
            ' different X values. With the second rotation at least one such pair is found, unless
            ' all three X values are equal.
            If dX1 = dX0 Then
                dX0 = p0.Point(1).X
                dY0 = p0.Point(1).Y
                dZ0 = p0.Point(1).Z
                dX1 = p0.Point(2).X
                dY1 = p0.Point(2).Y
                dZ1 = p0.Point(2).Z
                dX2 = p0.Point(0).X
                dY2 = p0.Point(0).Y
                dZ2 = p0.Point(0).Z
                If dX1 = dX0 Then
                    dX0 = p0.Point(2).X
                    dY0 = p0.Point(2).Y
                    dZ0 = p0.Point(2).Z
                    dX1 = p0.Point(0).X
                    dY1 = p0.Point(0).Y
                    dZ1 = p0.Point(0).Z
                    dX2 = p0.Point(1).X
                    dY2 = p0.Point(1).Y
                    dZ2 = p0.Point(1).Z
                End If
            End If

            dS1_x = dX1 - dX0
            dS1_y = dY1 - dY0
            dS1_z = dZ1 - dZ0
            dS2_x = dX2 - dX0
            dS2_y = dY2 - dY0
            dS2_z = dZ2 - dZ0
            ' If the triangle's vertices lie on one line in X and Y, there is no single plane, and
            ' the first vertex's Z is returned instead of dividing by zero.
            If dS1_x * (dS1_y * dS2_x - dS2_y * dS1_x) = 0 Or dS1_y * dS2_x - dS2_y * dS1_x = 0 Then
                dS_z = dZ0
                ETS_GetZFromTriangle = dS_z
                Exit Function
            End If
            'Equation of the plane through the three vertices: z = A*x + B*y + C
            dA = (dS1_z * (dS1_y * dS2_x - dS2_y * dS1_x) - dS1_y * (dS1_z * dS2_x - dS2_z * dS1_x)) / (dS1_x * (dS1_y * dS2_x - dS2_y * dS1_x))
            dB = (dS1_z * dS2_x - dS2_z * dS1_x) / (dS1_y * dS2_x - dS2_y * dS1_x)
            dC = dZ0 - dA * dX0 - dB * dY0
            'Calculate the value z of the plane at the input point.
            dS_z = dA * dXp + dB * dYp + dC
            ETS_GetZFromTriangle = dS_z
            Exit Function
        Catch ex As Exception
            ETS_GetZFromTriangle = dZ0
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' typ is 1 for a vertex of the input line and 0 for an edge crossing or sample. ETS_GzalsaZo
    ''' ORs in 2 on the first minimum and 4 on the first maximum, so a crossing at the minimum has
    ''' typ 2.
    ''' </summary>
    Public Structure profileStruct
        ''' <summary>
        ''' Distance along the profiled line. The samplers give it in the projected surface's units;
        ''' ETS_GzalsaZo rescales it to the caller's line length.
        ''' </summary>
        Dim station As Double
        ''' <summary>
        ''' Surface height at the station, or dNoData when the surface has no value there.
        ''' </summary>
        Dim height As Double
        Dim typ As Integer
        ' type of elevation profilePoint; contains bit values 2 and 4: 
        ' 1 - regular vertex
        ' 3 - minimum elevation
        ' 5 - maximum elevation
    End Structure
End Module
