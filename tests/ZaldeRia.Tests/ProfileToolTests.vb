' ETS_DrawCrossSecLine and the profile engine it runs: raster, TIN and ETTIN surfaces and the licence rule.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ZaldeRia

Public Class ProfileToolTests
    ''' <summary>The profile of the chart with the layer's name, as (station, height) pairs.</summary>
    Public Shared Function Samples(chart As frmETS_Profile, name As String) As (Station As Single, Height As Single)()
        Return CType(chart.cControl.ColProfiles(name), ZalsaZo.Profile).pointList.Select(Function(p) (p.Station, p.Height)).ToArray()
    End Function

    <Fact>
    Public Sub ADragOverTheRasterDrawsTheRedLineAndChartsTheRastersHeights()
        Dim host = StartHost(WriteSlope(NewFolder()))
        Dim chart = DrawProfile(host, 500005, 5000050, 500195, 5000050)
        Try
            Dim line = DirectCast(Graphics(host, "ETSCrossSectionLineGraphic").Single(), ILineElement)
            Assert.Equal(255, CType(line.Symbol.Color, IRgbColor).RGB)
            Dim ends = CType(CType(line, IElement).Geometry, IPolyline)
            Assert.InRange(ends.FromPoint.X, 500004, 500006)
            Assert.InRange(ends.ToPoint.X, 500194, 500196)
            Dim p = Samples(chart, "dem.tif")
            Assert.Equal({100.5F, 110.5F, 119.5F}, p.Select(Function(s) s.Height))
            Assert.Equal({0, 100, 190}, p.Select(Function(s) CInt(s.Station)))
        Finally
            CloseChart(chart)
        End Try
    End Sub

    <Fact>
    Public Sub ALineEndedWithADoubleClickChartsTheRastersHeights()
        ' Clicks at the first and second points and a double-click at the end, as the map panel gets them from the mouse: the
        ' first press starts the rubber band, which takes the rest; a double-click is a press, a release, a press, a double-click.
        Dim host = StartHost(WriteSlope(NewFolder()))
        host.Press("ETS_DrawCrossSecLine")
        Dim a = Px(host, 500005, 5000050), b = Px(host, 500105, 5000050), c = Px(host, 500195, 5000050)
        Dim chart As frmETS_Profile = Nothing
        Tracking.Interactive = True
        Try
            Using rest As New Timer With {.Interval = 40, .Enabled = True}
                AddHandler rest.Tick, Sub()
                                          rest.Stop()
                                          host.MouseUp(a.X, a.Y)
                                          host.Click(b.X, b.Y)
                                          host.Click(c.X, c.Y)
                                          host.MouseDown(c.X, c.Y)
                                          host.DoubleClick()
                                      End Sub
                host.MouseDown(a.X, a.Y)
            End Using
            chart = Application.OpenForms.OfType(Of frmETS_Profile)().Last()
            Assert.Equal({100.5F, 110.5F, 110.5F, 119.5F}, Samples(chart, "dem.tif").Select(Function(s) s.Height)) ' the vertices and every 100 m
        Finally
            Tracking.Interactive = False
            CloseChart(chart)
        End Try
    End Sub

    <Fact>
    Public Sub TinAndEttinSurfacesAreSampledByTheirOwnBranches()
        ' Each gives its planes at the line's vertices and the triangle edges crossed. The TIN is a hill: corners at 100, its top
        ' (150) at (500100, 5000060), four triangles; the line crosses the edges from the south corners to the top at 141.7.
        Dim dir = NewFolder()
        Dim hill = WriteTin(dir, "hill", {New Double() {500000, 5000000, 100}, New Double() {500200, 5000000, 100}, New Double() {500200, 5000100, 100}, New Double() {500000, 5000100, 100}, New Double() {500100, 5000060, 150}},
                            {New Integer() {0, 1, 4}, New Integer() {1, 2, 4}, New Integer() {2, 3, 4}, New Integer() {3, 0, 4}})
        Dim host = StartHost(hill, WriteSlopeEttin(dir))
        Dim chart = DrawProfile(host, 500002, 5000050, 500198, 5000050)
        Try
            Dim tin = Samples(chart, "hill.tin"), ettin = Samples(chart, "ettin")
            Assert.Equal({101, 141.7, 141.7, 101}, tin.Select(Function(s) Math.Round(s.Height, 1)))
            Assert.Equal({0, 81, 115, 196}, tin.Select(Function(s) CInt(s.Station)))
            Assert.Equal({100.2, 110, 119.8}, ettin.Select(Function(s) Math.Round(s.Height, 1)))
            Assert.InRange(ettin(1).Station, 97.9, 98.1)
            CloseChart(chart)
            chart = DrawProfile(host, 499997, 5000050, 500198, 5000050) ' from west of both surfaces
            Assert.Equal((0F, -1.0E+9F), Samples(chart, "ettin")(0)) ' the first vertex, in no triangle, has no height
        Finally
            CloseChart(chart)
        End Try
    End Sub

    <Fact>
    Public Sub AnUnlicensedProfileKeepsItsFirst51Points()
        Dim settings = GetType(frmETS_Profile).Assembly.GetType("ZaldeRia.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim distance = CallByName(settings, "SampleDistance", CallType.Get)
        CallByName(settings, "SampleDistance", CallType.Let, 1.0)
        Dim host = StartHost(WriteSlope(NewFolder()))
        Dim chart = DrawProfile(host, 500005, 5000050, 500195, 5000050)
        Try
            Dim p = Samples(chart, "dem.tif")
            Assert.Equal(51, p.Length)
            Assert.Equal(50, CInt(p.Last().Station))
        Finally
            CallByName(settings, "SampleDistance", CallType.Let, distance)
            CloseChart(chart)
        End Try
    End Sub
End Class
