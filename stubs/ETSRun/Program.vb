' Stand-in for the outside program ETSRun.exe that the add-in's ETS_Run module starts; written from those calls, not the real program.
' ETSRun FlowTrace "<D8 raster>" "<output raster>" X Y       marks the cells downstream of the cell under X Y
' ETSRun PointWatershed "<D8 raster>" "<output raster>" X Y  marks the cells that drain through the cell under X Y
' The input holds D8 flow directions (1 E, 2 SE, 4 S, 8 SW, 16 W, 32 NW, 64 N, 128 NE). The output, written through GDAL
' (Erdas IMAGINE for .img, GeoTIFF otherwise), is a copy of the input's grid and type: 1 on the marked cells, 0 (NoData) elsewhere.
' Exit code 0 on success; any other call, or a failure, exits 1.
Imports OSGeo
Imports OSGeo.GDAL

Module Program
    Private ReadOnly Steps As Integer()() = {New Integer() {1, 1, 0}, New Integer() {2, 1, 1}, New Integer() {4, 0, 1}, New Integer() {8, -1, 1},
                                             New Integer() {16, -1, 0}, New Integer() {32, -1, -1}, New Integer() {64, 0, -1}, New Integer() {128, 1, -1}}

    Function Main(args As String()) As Integer
        Try
            If args.Length <> 5 OrElse (args(0) <> "FlowTrace" AndAlso args(0) <> "PointWatershed") Then Return 1
            ' The add-in gives Windows paths ("\" separators); on another system they are mapped to its separator.
            args(1) = args(1).Replace("\"c, IO.Path.DirectorySeparatorChar) : args(2) = args(2).Replace("\"c, IO.Path.DirectorySeparatorChar)
            Gdal.AllRegister()
            Dim input As Dataset = Gdal.Open(args(1), Access.GA_ReadOnly)
            Dim w As Integer = input.RasterXSize, h As Integer = input.RasterYSize
            Dim gt(5) As Double
            input.GetGeoTransform(gt)
            Dim dirs(w * h - 1) As Double
            GDALRasterIO(input.GetRasterBand(1).Handle, GF_Read, 0, 0, w, h, dirs, w, h, DataType.GDT_Float64, 0, 0)
            Dim x As Double = Double.Parse(args(3), Globalization.CultureInfo.InvariantCulture)
            Dim y As Double = Double.Parse(args(4), Globalization.CultureInfo.InvariantCulture)
            Dim col As Integer = CInt(Math.Floor((x - gt(0)) / gt(1))), row As Integer = CInt(Math.Floor((y - gt(3)) / gt(5)))
            If col < 0 OrElse row < 0 OrElse col >= w OrElse row >= h Then Return 1

            Dim marks(w * h - 1) As Double
            If args(0) = "FlowTrace" Then
                Dim cell As Integer = row * w + col
                While cell >= 0 AndAlso marks(cell) = 0
                    marks(cell) = 1
                    cell = Downstream(dirs, w, h, cell)
                End While
            Else
                Dim target As Integer = row * w + col
                For start As Integer = 0 To w * h - 1
                    ' Follow each cell's path (at most w*h steps, so a loop ends) and mark it if it reaches the target.
                    Dim cell As Integer = start, n As Integer = 0
                    While cell >= 0 AndAlso cell <> target AndAlso n < w * h
                        cell = Downstream(dirs, w, h, cell)
                        n += 1
                    End While
                    If cell = target Then marks(start) = 1
                Next
            End If

            Dim driver As IntPtr = GDALGetDriverByName(If(args(2).EndsWith(".img", StringComparison.OrdinalIgnoreCase), "HFA", "GTiff"))
            Dim output As IntPtr = GDALCreateCopy(driver, args(2), input.Handle, 0, Nothing, IntPtr.Zero, IntPtr.Zero)
            Dim band As IntPtr = GDALGetRasterBand(output, 1)
            GDALRasterIO(band, GF_Write, 0, 0, w, h, marks, w, h, DataType.GDT_Float64, 0, 0)
            GDALSetRasterNoDataValue(band, 0)
            GDALClose(output)
            GDALClose(input.Handle)
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>The cell the given cell drains to, or -1 at the edge or where the direction is not one of the eight.</summary>
    Private Function Downstream(dirs As Double(), w As Integer, h As Integer, cell As Integer) As Integer
        For Each s In Steps
            If dirs(cell) = s(0) Then
                Dim c As Integer = cell Mod w + s(1), r As Integer = cell \ w + s(2)
                If c < 0 OrElse r < 0 OrElse c >= w OrElse r >= h Then Return -1
                Return r * w + c
            End If
        Next
        Return -1
    End Function
End Module
