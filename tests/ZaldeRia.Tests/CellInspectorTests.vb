' ETS_RasterCellInspector through the add-in as the host stand-in starts it, on WriteSlope's grid.
Imports ArcMap
Imports ZaldeRia

Public Class CellInspectorTests
    ''' <summary>
    ''' Reads a TextBox of the form by its Friend name through Part.
    ''' </summary>
    Private Shared Function Text(f As Form, name As String) As String
        Return DirectCast(Part(f, name), TextBox).Text
    End Function

    <Fact>
    Public Sub PressAndDragShowTheCellsCoordinatesSlopeAspectCurvatureAndFlow()
        CloseCharts()
        Dim host = StartHost(WriteSlope(NewFolder()))
        UseSurface(host, "dem")
        Assert.True(host.Press("ETS_RasterCellInspector"))
        ' The slope grid has 10 m cells from x = 500000 and a height of 100.5 plus the column. So
        ' x 500055 is column 5 and x 500075 is column 7, on the same row, and the drag ends on
        ' column 7.
        Dim a = Px(host, 500055, 5000055), b = Px(host, 500075, 5000055)
        ' No answers are given, so an empty result means no message box appeared.
        Assert.Empty(Answering(Sub()
                                   host.MouseDown(a.X, a.Y)
                                   host.MouseMove(b.X, b.Y)
                                   host.MouseUp(b.X, b.Y)
                               End Sub))
        Dim form = Application.OpenForms.OfType(Of frmETS_CellInspector)().Single()
        Try
            ' the 3 x 3 cells around column 7
            Dim grid = DirectCast(Part(form, "dgvCells"), DataGridView)
            ' Grid row 1 is the middle row. Its cells are columns 6, 7 and 8, with heights 100.5
            ' plus 6, 7 and 8.
            Assert.Equal({"106.50", "107.50", "108.50"}, Enumerable.Range(0, 3).Select(Function(c) CStr(grid.Rows(1).Cells(c).Value)).ToArray())
            Assert.Equal((500070.0).ToString("N2"), Text(form, "txtDetail1"))
            ' a plane rising 1 m in 10 m to the east: slope atan(0.1), facing west, no curvature, flowing west (16)
            Press(form, "butSlopeAspect")
            ' The plane rises 1 m per 10 m cell, so the slope is atan(0.1), about 5.71 degrees.
            Assert.Equal((Math.Atan(0.1) * 180 / Math.PI).ToString("N2"), Text(form, "txtDetail1"))
            Assert.Equal((270.0).ToString("N2") & " (West)", Text(form, "txtDetail2"))
            Press(form, "butCurvature")
            Assert.Equal((0.0).ToString("N2"), Text(form, "txtDetail1"))
            Press(form, "butFlow")
            Assert.StartsWith("16 (West)", Text(form, "txtDetail1"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub APressAfterPickingAnotherRasterInspectsThatRaster()
        CloseCharts()
        Dim dir = NewFolder()
        ' A 10 by 20 grid of height 50, with 10 m cells from (500000, 5000000), covering the same
        ' ground as dem.
        Dim flat(9, 19) As Double
        For r = 0 To 9
            For c = 0 To 19
                flat(r, c) = 50
            Next
        Next
        Dim host = StartHost(WriteSlope(dir), WriteGrid(dir, "flat", flat, 10, 500000, 5000000))
        UseSurface(host, "dem")
        Assert.True(host.Press("ETS_RasterCellInspector"))
        Assert.Empty(Answering(Sub() ClickAt(host, 500055, 5000055)))
        UseSurface(host, "flat")
        ' Same point, but after the surface switch flat is read, so the middle cell is 50.00.
        Assert.Empty(Answering(Sub() ClickAt(host, 500055, 5000055)))
        Dim form = Application.OpenForms.OfType(Of frmETS_CellInspector)().Single()
        Try
            Dim grid = DirectCast(Part(form, "dgvCells"), DataGridView)
            Assert.Equal("50.00", CStr(grid.Rows(1).Cells(1).Value))
        Finally
            form.Close()
        End Try
    End Sub
End Class
