' ETS_PointOnSurface, ETS_PolylineOnSurface and ETS_PolygonOnSurface through the add-in as the host stand-in starts it,
' on WriteSlope's grid (height 100.5 in the west column, 1 m more a 10 m column to the east).
Imports ArcMap
Imports ZaldeRia
Imports ESRI.ArcGIS.Geometry

Public Class SurfaceToolTests
    ''' <summary>
    ''' Closes charts left by earlier tests, loads the slope grid, picks dem as the surface and
    ''' asserts that pressing the tool succeeds.
    ''' </summary>
    Private Shared Function Start(tool As String) As ArcMapHost
        CloseCharts()
        Dim host = StartHost(WriteSlope(NewFolder()))
        UseSurface(host, "dem")
        Assert.True(host.Press(tool))
        Return host
    End Function

    ''' <summary>Clicks the vertices (map x, y pairs) and double-clicks, as a user digitises; returns the messages shown.</summary>
    Private Shared Function Digitise(host As ArcMapHost, ParamArray xy As Double()) As List(Of String)
        Return Answering(Sub()
                             ' xy holds x, y pairs, so its length must be even: an odd length
                             ' makes xy(i + 1) run past the end.
                             For i = 0 To xy.Length - 1 Step 2
                                 ClickAt(host, xy(i), xy(i + 1))
                             Next
                             host.DoubleClick()
                         End Sub)
    End Function

    ''' <summary>Presses S and answers the sample-distance dialog with the distance.</summary>
    Private Shared Sub SetSampleDistance(host As ArcMapHost, distance As String)
        ' The S key opens the sample-distance dialog, and the callback fills it in and confirms.
        Answering(Sub() host.KeyDown(Keys.S), Sub(f)
                                                 DirectCast(Part(f, "txtValue"), TextBox).Text = distance
                                                 Press(f, "btnOK")
                                             End Sub)
    End Sub

    Private Shared Function Zs(geometry As IGeometry) As Double()
        Dim pc = DirectCast(geometry, IPointCollection)
        ' Heights are rounded to one decimal so they compare with the expected values.
        Return Enumerable.Range(0, pc.PointCount).Select(Function(i) Math.Round(pc.Point(i).Z, 1)).ToArray()
    End Function

    <Fact>
    Public Sub AClickGivesAMarkerAndItsElevationLabel()
        Dim host = Start("ETS_PointOnSurface")
        ' 500055 is five 10 m columns east of 500005, where the grid gives 100.5, so the surface
        ' height is 105.5.
        Assert.Empty(Answering(Sub() ClickAt(host, 500055, 5000050)))
        Dim marker = Graphics(host, "ETSGraphicZ").Single()
        Assert.Equal(105.5, DirectCast(marker.Geometry, IPoint).Z)
        ' The expected text is built with FormatNumber, so it follows the current culture's number
        ' format.
        Assert.Equal("  " & FormatNumber(105.5, 2), DirectCast(Graphics(host, "ETSGraphicZLabel").Single(), ESRI.ArcGIS.Carto.ITextElement).Text)
    End Sub

    <Fact>
    Public Sub InAnEditSessionOnAPointZLayerAClickInsertsAZPointInstead()
        Dim host = Start("ETS_PointOnSurface")
        Dim layer = DirectCast(host.AddLayerFile(WriteShapefile(NewFolder(), "pts", esriGeometryType.esriGeometryPoint, True, New String() {})), ESRI.ArcGIS.Carto.IFeatureLayer)
        host.StartEditing("pts")
        Try
            ' With a Z-aware point layer being edited, the click inserts a feature rather than
            ' adding a marker graphic.
            Assert.Empty(Answering(Sub() ClickAt(host, 500055, 5000050)))
        Finally
            ' Stopping with True saves the edits, so the search below finds the inserted point.
            host.Editor.StopEditing(True)
        End Try
        Assert.Empty(Graphics(host, "ETSGraphicZ"))
        Assert.Equal("Digitize Point Interpolate Z from surface.", host.Editor.Operations.Last())
        Dim feature = layer.FeatureClass.Search(Nothing, False).NextFeature()
        Assert.Equal(105.5, DirectCast(feature.Shape, IPoint).Z)
    End Sub

    <Fact>
    Public Sub ALineClickedAndDoubleClickedIsDrapedOnTheSurfaceAndSTakesTheSampleDistance()
        Dim host = Start("ETS_PolylineOnSurface")
        ' The line is 190 m long, so its Zs at stations 0, 100 and 190 are 100.5, 110.5 and 119.5.
        Assert.Empty(Digitise(host, 500005, 5000050, 500195, 5000050))
        ' vertices at both ends and a sample every 100 m (the setting's default)
        Assert.Equal({100.5, 110.5, 119.5}, Zs(Graphics(host, "ETSGraphicZ").Single().Geometry))
        SetSampleDistance(host, "50")
        Try
            Assert.Empty(Digitise(host, 500005, 5000040, 500195, 5000040))
            ' At a 50 m distance the stations are 0, 50, 100, 150 and 190, rising one metre of
            ' height per 10 m.
            Assert.Equal({100.5, 105.5, 110.5, 115.5, 119.5}, Zs(Graphics(host, "ETSGraphicZ").Last().Geometry))
        Finally
            ' Puts the 100 m distance back even when the check fails.
            SetSampleDistance(host, "100")
        End Try
    End Sub

    <Fact>
    Public Sub APolygonClickedAndDoubleClickedIsDrapedOnTheSurface()
        Dim host = Start("ETS_PolygonOnSurface")
        ' The vertices span 500005 to 500195, so the lowest height sits at the west vertex and the
        ' highest at the two east ones.
        Assert.Empty(Digitise(host, 500005, 5000015, 500195, 5000015, 500195, 5000085))
        Dim polygon = Graphics(host, "ETSGraphicZ").Single().Geometry
        Assert.Equal(esriGeometryType.esriGeometryPolygon, polygon.GeometryType)
        Dim z = Zs(polygon)
        Assert.Equal(100.5, z.Min())
        Assert.Equal(119.5, z.Max())
    End Sub
End Class
