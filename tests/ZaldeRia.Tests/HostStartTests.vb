' The extension enabled, the surface combo and the editor extension, through the add-in as the host stand-in starts it.
Imports ESRI.ArcGIS.Geometry

Public Class HostStartTests
    <Fact>
    Public Sub TheSurfaceComboListsSurfacesThenLinesAndPolygonsAndFollowsTheMap()
        Dim dir = NewFolder()
        Dim lines = WriteShapefile(dir, "roads", esriGeometryType.esriGeometryPolyline, False, {"NAME"}, {Shape(False, {500010, 5000050}, {500190, 5000050}), "a"})
        Dim points = WriteShapefile(dir, "wells", esriGeometryType.esriGeometryPoint, False, {"NAME"}, {New Point With {.X = 500050, .Y = 5000050}, "w"})
        Dim host = StartHost(lines, points, WriteSlopeEttin(dir), WriteSlopeTin(dir), WriteSlope(dir))
        Dim combo = DirectCast(host.Find("ETS_SurfaceLayerCombo").Instance, ESRI.ArcGIS.Desktop.AddIns.ComboBox)
        Dim captions = Function() combo.items.Select(Function(i) i.Caption).ToArray()
        Assert.True(combo.Enabled)
        ' The raster, TIN and ETTIN layers come first, then roads. The wells point layer is not
        ' listed.
        Assert.Equal({"dem.tif", "tin.tin", "ettin", "roads"}, captions())
        Dim added = host.AddLayerFile(WriteSlope(dir, "dem2"))
        ' A raster added later is listed first.
        Assert.Equal("dem2.tif", captions()(0))
        host.Map.DeleteLayer(added)
        host.Map.DeleteLayer(host.Map.LayerList.First(Function(l) l.Name = "roads"))
        ' Both deleted layers leave the combo, while the remaining order stays the same.
        Assert.Equal({"dem.tif", "tin.tin", "ettin"}, captions())
    End Sub

    <Fact>
    Public Sub PickingALayerInTheComboMakesItTheToolsCurrentSurface()
        Dim dir = NewFolder()
        Dim host = StartHost(WriteShapefile(dir, "roads", esriGeometryType.esriGeometryPolyline, False, {"NAME"}, {Shape(False, {500010, 5000050}, {500190, 5000050}), "a"}), WriteSlope(dir))
        ' The feature profile tool works on the picked line layer only.
        host.SelectItem("ETS_SurfaceLayerCombo", "roads")
        ' Press returns True here, where the combo holds a line layer, and False once a raster is
        ' picked.
        Assert.True(host.Press("ETS_ProfileFeature"))
        host.SelectItem("ETS_SurfaceLayerCombo", "dem.tif")
        Assert.False(host.Press("ETS_ProfileFeature"))
    End Sub

    <Fact>
    Public Sub TheEditorExtensionStartsWithTheEditorAndListensToIt()
        Dim host = StartHost()
        Dim ext = host.Find("ET_CyvoTor_ZaldeRia_AddInEditorExtension").Instance
        ' The extension's non-public Events property holds the same editor object as the host, so
        ' it receives the editor's events.
        Assert.Same(host.Editor, ext.GetType().GetProperty("Events", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ext))
    End Sub
End Class
