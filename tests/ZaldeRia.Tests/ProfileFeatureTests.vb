' ETS_ProfileFeature: with a line layer picked in the surface combo, a click on one of its features profiles it.
Imports ESRI.ArcGIS.Geometry
Imports ZaldeRia

Public Class ProfileFeatureTests
    <Fact>
    Public Sub AClickOnAFeatureProfilesItAndAZAwareOneAlsoShowsItsOwnZ()
        Dim dir = NewFolder()
        ' A single Z-aware polyline runs 180 m east along y = 5000050 with vertex Zs 7 and 9, and
        ' the click at x = 500100 lands on its middle.
        Dim roads = WriteShapefile(dir, "roads", esriGeometryType.esriGeometryPolyline, True, {"NAME"}, {Shape(False, {500010, 5000050, 7}, {500190, 5000050, 9}), "a"})
        Dim host = StartHost(roads, WriteSlope(dir))
        UseSurface(host, "roads")
        Assert.True(host.Press("ETS_ProfileFeature"))
        ClickAt(host, 500100, 5000050)
        Dim chart = Application.OpenForms.OfType(Of frmETS_Profile)().LastOrDefault()
        Try
            ' The DEM samples at stations 0, 100 and 180 give 101.5, 111.5 and 119.5, while the
            ' PolylineZ series holds only the line's two vertex Zs.
            Assert.Equal({101.5F, 111.5F, 119.5F}, ProfileToolTests.Samples(chart, "dem.tif").Select(Function(s) s.Height))
            Assert.Equal({7.0F, 9.0F}, ProfileToolTests.Samples(chart, "PolylineZ").Select(Function(s) s.Height))
        Finally
            CloseChart(chart)
        End Try
    End Sub
End Class
