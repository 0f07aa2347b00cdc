' Line of sight (ETS_DrawVisLine, ETS_DrawVisObserver, ETS_DrawVisTarget) through the add-in as the host stand-in starts it.
Imports ArcMap
Imports ZaldeRia

Public Class VisibilityToolTests
    ' 20 x 3 cells of 100 m at (500000, 5000000) along the line of sight (west to east, y = 5000150): flat at 100 m, a ridge of
    ' 150 m in column 5, a valley at 100 m behind it (column 9 NoData), then a slope rising 40 m a cell from column 12 to 420 m.
    ' Seen from column 0 (eye 1 m above the ground) the ridge hides columns 6-14; columns 15-19 rise above its horizon. The lines
    ' end in column 19 short of a sample at its centre: a sample beyond another in the same cell lies below the sight line.
    Private Shared Function WriteRidge(dir As String) As String
        Dim cells(2, 19) As Double
        For r = 0 To 2
            For c = 0 To 19
                cells(r, c) = If(c = 5, 150, If(c = 9, -9999, If(c > 11, 100 + (c - 11) * 40, 100)))
            Next
        Next
        Return WriteGrid(dir, "ridge", cells, 100, 500000, 5000000)
    End Function

    Private Shared Function Start() As ArcMapHost
        CloseCharts()
        Dim host = StartHost(WriteRidge(NewFolder()))
        UseSurface(host, "ridge")
        Return host
    End Function

    Private Shared Function Runs(chart As frmETS_Profile) As String()
        Return chart.cControl.visCollection.Cast(Of ZalsaZo.sVisibility).Select(Function(v) v.Description).ToArray()
    End Function

    ''' <summary>Drags the line-of-sight tool along the ridge grid's middle row, west to east; returns the chart window.</summary>
    Private Shared Function DrawVisLine(host As ArcMapHost) As frmETS_Profile
        Assert.True(host.Press("ETS_DrawVisLine"))
        Dim a = Px(host, 500050, 5000150), b = Px(host, 501910, 5000150)
        Assert.Empty(Answering(Sub()
                                   host.MouseDown(a.X, a.Y)
                                   host.MouseMove(b.X, b.Y)
                                   host.MouseUp(b.X, b.Y)
                               End Sub))
        Return Application.OpenForms.OfType(Of frmETS_Profile)().Single()
    End Function

    ''' <summary>Sets the target offset in the chart's line-of-sight settings dialog.</summary>
    Private Shared Sub SetTargetOffset(chart As frmETS_Profile, offset As String)
        Answering(Sub() Press(chart, "tsmLosSettings"), Sub(f)
                                                            DirectCast(Part(f, "txtTargetOffset"), TextBox).Text = offset
                                                            Press(f, "btnOK")
                                                        End Sub)
    End Sub

    <Fact>
    Public Sub AVisLineDraggedFromObserverToTargetGivesTheLineOfSightChartAndItsSegments()
        Dim host = Start()
        Dim chart = DrawVisLine(host)
        Assert.Equal("Visibility", chart.DisplayType)
        Assert.Equal({"Visible", "Invisible", "NoData", "Invisible", "Visible"}, Runs(chart))
        Assert.Single(Graphics(host, "ETVisibilityObserver"))
        Assert.Single(Graphics(host, "ETVisibilityTarget"))
        Dim segments = DirectCast(Graphics(host, "ETSVisibilityGraphic").Single(), ESRI.ArcGIS.Carto.GroupElement).Elements
        Assert.True(segments.Count >= 4)
        CloseChart(chart)
    End Sub

    <Fact>
    Public Sub ATargetOffsetFromTheSettingsLiftsTheValleyBehindTheRidgeIntoView()
        Dim chart = DrawVisLine(Start())
        Try
            ' targets 150 m above the ground: every cell rises above the ridge's horizon
            SetTargetOffset(chart, "150")
            Assert.Equal({"Visible", "NoData", "Visible"}, Runs(chart))
        Finally
            SetTargetOffset(chart, "0")
            CloseChart(chart)
        End Try
    End Sub

    <Fact>
    Public Sub TargetThenObserverClicksGiveTheMarkersAndTheChart()
        Dim host = Start()
        Assert.True(host.Press("ETS_DrawVisTarget"))
        Assert.Empty(Answering(Sub() ClickAt(host, 501910, 5000150)))
        Assert.Single(Graphics(host, "ETVisibilityTarget"))
        Assert.True(host.Press("ETS_DrawVisObserver"))
        Assert.Empty(Answering(Sub() ClickAt(host, 500050, 5000150)))
        Assert.Single(Graphics(host, "ETVisibilityObserver"))
        Dim chart = Application.OpenForms.OfType(Of frmETS_Profile)().Single()
        Assert.Equal("Visible", Runs(chart).Last())
        ' a new target in the hidden valley: the chart follows it
        host.Press("ETS_DrawVisTarget")
        Assert.Empty(Answering(Sub() ClickAt(host, 501150, 5000150)))
        Assert.Single(Graphics(host, "ETVisibilityTarget"))
        Assert.Equal({"Visible", "Invisible", "NoData", "Invisible"}, Runs(chart))
        CloseChart(chart)
    End Sub

    <Fact>
    Public Sub AnObserverOnNoDataGivesItsMessage()
        Dim host = Start()
        host.Press("ETS_DrawVisObserver")
        Dim shown = Answering(Sub() ClickAt(host, 500950, 5000150))
        Assert.Equal({"Observer point has NO DATA elevation"}, shown)
        Assert.Empty(Graphics(host, "ETVisibilityObserver"))
        host.Press("ETS_DrawVisLine")
        Dim a = Px(host, 500950, 5000150), b = Px(host, 501910, 5000150)
        shown = Answering(Sub()
                              host.MouseDown(a.X, a.Y)
                              host.MouseUp(b.X, b.Y)
                          End Sub)
        Assert.Equal({"Observer point has NO DATA elevation"}, shown)
        Assert.Empty(Application.OpenForms.OfType(Of frmETS_Profile)())
    End Sub

    <Fact>
    Public Sub ASweepPausedWithTheSightOffTheGridLeavesAChartWhoseExtentCanBeRecalculated()
        Dim chart = DrawVisLine(Start())
        Dim setSight = Sub(angle As String, eye As String) Answering(Sub() Press(chart, "tsmLosSettings"), Sub(f)
                                                                                                               DirectCast(Part(f, "txtRotationAngle"), TextBox).Text = angle
                                                                                                               DirectCast(Part(f, "txtObserverOffset"), TextBox).Text = eye
                                                                                                               Press(f, "btnOK")
                                                                                                           End Sub)
        Try
            setSight("1", "0")
            ' Pause once the sight points west: off the grid, only the observer's cell is under it (a flat profile).
            Using t As New Timer With {.Interval = 20}
                AddHandler t.Tick, Sub()
                                       If chart.pPolyline.ToPoint.X < chart.pPolyline.FromPoint.X Then Press(chart, "visRotStop")
                                   End Sub
                t.Start()
                Press(chart, "visRotClock360")
            End Using
            Assert.True(chart.pPolyline.ToPoint.X < chart.pPolyline.FromPoint.X)
            Press(chart, "visExtent")
            Dim pane = chart.cControl.chartPane
            Assert.True(pane.yMin < pane.yMax, "y extent " & pane.yMin & " to " & pane.yMax)
        Finally
            setSight("5", "1")
            CloseChart(chart)
        End Try
    End Sub

    <Fact>
    Public Sub TheProfileToolsAreDisabledBesideALineOfSightChart()
        Dim host = Start()
        Dim chart = DrawVisLine(host)
        Try
            host.UpdateAll()
            Assert.False(host.Press("ETS_DrawCrossSecLine"))
            Assert.False(host.Press("ETS_ProfileGraphic"))
        Finally
            CloseChart(chart)
        End Try
    End Sub
End Class
