' ETS_ProfileGraphic: a click on a map graphic profiles it.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ZaldeRia

Public Class ProfileGraphicTests
    ''' <summary>Adds the graphic, clicks it with the tool and returns the chart window and the message boxes shown.</summary>
    Private Shared Function ClickGraphic(host As ArcMap.ArcMapHost, element As IElement, x As Double, y As Double) As (Chart As frmETS_Profile, Messages As List(Of String))
        CType(host.Map, IGraphicsContainer).AddElement(element, 0)
        host.Press("ETS_ProfileGraphic")
        Dim shown = Answering(Sub() ClickAt(host, x, y))
        ' LastOrDefault gives Nothing when the click opened no chart, which the multipart case
        ' relies on.
        Return (Application.OpenForms.OfType(Of frmETS_Profile)().LastOrDefault(), shown)
    End Function

    <Fact>
    Public Sub AClickOnALineGraphicProfilesIt()
        Dim host = StartHost(WriteSlope(NewFolder()))
        ' The line is an L: 90 m east, then 60 m north at x = 500100, so the click at (500100,
        ' 5000050) lands on the north leg.
        Dim graphic As New LineElement With {.Geometry = Shape(False, {500010, 5000020}, {500100, 5000020}, {500100, 5000080})}
        Dim r = ClickGraphic(host, graphic, 500100, 5000050)
        Try
            ' Profiling the graphic tags it with this custom property.
            Assert.Equal("ET_Profile_Graphic", CType(graphic, IElementProperties2).CustomProperty)
            Dim p = ProfileToolTests.Samples(r.Chart, "dem.tif")
            ' The stations are the start, the corner at 90, the 100 m sample and the end at 150;
            ' along the north leg x stays 500100, so the height holds at 110.5.
            Assert.Equal({0, 90, 100, 150}, p.Select(Function(s) CInt(s.Station)))
            Assert.Equal({101.5F, 110.5F, 110.5F, 110.5F}, p.Select(Function(s) s.Height))
        Finally
            CloseChart(r.Chart)
        End Try
    End Sub

    <Fact>
    Public Sub APolygonIsProfiledAlongItsBoundaryAndAMultipartGraphicIsRefused()
        Dim host = StartHost(WriteSlope(NewFolder()))
        ' The square has 60 m sides and is clicked on its west edge, so its boundary is 4 x 60 =
        ' 240 m, which is the last station.
        Dim r = ClickGraphic(host, New PolygonElement With {.Geometry = Shape(True, {500020, 5000020}, {500020, 5000080}, {500080, 5000080}, {500080, 5000020})}, 500020, 5000050)
        Try
            Assert.Equal(240, CInt(ProfileToolTests.Samples(r.Chart, "dem.tif").Last().Station))
        Finally
            CloseChart(r.Chart)
        End Try
        ' Two parallel 60 m paths are joined into one polyline, so the graphic has two parts.
        Dim twoParts = CType(Shape(False, {500120, 5000020}, {500180, 5000020}), IGeometryCollection)
        twoParts.AddGeometry(CType(Shape(False, {500120, 5000080}, {500180, 5000080}), IGeometryCollection).Geometry(0))
        r = ClickGraphic(host, New LineElement With {.Geometry = CType(twoParts, IGeometry)}, 500150, 5000020)
        Assert.Equal({"A single part graphic should be selected!!"}, r.Messages)
        Assert.Null(r.Chart)
    End Sub
End Class
