' Stand-in for the host's raster datasets (ESRI.ArcGIS.Geodatabase / DataSourcesRaster), written from this project's calls; not the real library.
' Rasters are files GDAL reads (stubs/OSGeo): size, georeferencing, projection, no-data and cells come from the file.
' A GRID is a folder holding <name>.tif (or an ArcInfo grid GDAL reads); a geodatabase raster is a GeoTIFF named <name>.
Imports System.IO
Imports G = ESRI.ArcGIS.Geometry
Imports DSR = ESRI.ArcGIS.DataSourcesRaster
Imports OSGeo.GdalNative
Imports OSGeo.GdalNativeData

Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>What a raster and each of its bands report about the dataset (IRasterProps).</summary>
    Public MustInherit Class RasterPropsBase
        Implements DSR.IRasterProps, IGeoDataset
        Friend MustOverride ReadOnly Property Ds As RasterDataset
        Protected MustOverride Function BandOf(p1 As Integer) As RasterBand
        Public ReadOnly Property Width As Integer Implements DSR.IRasterProps.Width
            Get
                Return Ds.Cols
            End Get
        End Property
        Public ReadOnly Property Height As Integer Implements DSR.IRasterProps.Height
            Get
                Return Ds.Rows
            End Get
        End Property
        Public ReadOnly Property Extent As G.IEnvelope Implements DSR.IRasterProps.Extent, IGeoDataset.Extent
            Get
                Dim gt = Ds.Gt
                Return New G.Envelope With {.XMin = gt(0), .XMax = gt(0) + Ds.Cols * gt(1), .YMin = Math.Min(gt(3), gt(3) + Ds.Rows * gt(5)), .YMax = Math.Max(gt(3), gt(3) + Ds.Rows * gt(5)), .SpatialReference = SpatialReference}
            End Get
        End Property
        ''' <summary>A point whose X and Y are the cell width and height.</summary>
        Public ReadOnly Property MeanCellSize As Object Implements DSR.IRasterProps.MeanCellSize
            Get
                Return New G.Point With {.X = Math.Abs(Ds.Gt(1)), .Y = Math.Abs(Ds.Gt(5))}
            End Get
        End Property
        Public ReadOnly Property IsInteger As Boolean Implements DSR.IRasterProps.IsInteger
            Get
                Return Ds.DataType >= OSGeo.GDAL.DataType.GDT_Byte AndAlso Ds.DataType <= OSGeo.GDAL.DataType.GDT_Int32
            End Get
        End Property
        Public ReadOnly Property PixelType As rstPixelType Implements DSR.IRasterProps.PixelType
            Get
                Return {rstPixelType.PT_DOUBLE, rstPixelType.PT_UCHAR, rstPixelType.PT_USHORT, rstPixelType.PT_SHORT, rstPixelType.PT_ULONG, rstPixelType.PT_LONG, rstPixelType.PT_FLOAT, rstPixelType.PT_DOUBLE}(If(Ds.DataType <= OSGeo.GDAL.DataType.GDT_Float64, Ds.DataType, 0))
            End Get
        End Property
        Public ReadOnly Property SpatialReference As G.ISpatialReference2 Implements DSR.IRasterProps.SpatialReference
            Get
                Return CType(G.SpatialReferenceBase.FromWkt(Ds.Wkt), G.ISpatialReference2)
            End Get
        End Property
        Private ReadOnly Property GeoSpatialReference As G.ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return SpatialReference
            End Get
        End Property
        ''' <summary>The band's no-data value; NaN when the file names none (then no cell is no-data).</summary>
        Public Property NoDataValue(Optional p1 As Integer = 0) As Double Implements DSR.IRasterProps.NoDataValue
            Get
                Return If(BandOf(p1).NoData, Double.NaN)
            End Get
            Set(value As Double)
                BandOf(p1).NoData = value
            End Set
        End Property
    End Class

    Public Class RasterStatistics
        Implements DSR.IRasterStatistics
        Private ReadOnly m_band As RasterBand
        Public ReadOnly Property Minimum As Double Implements DSR.IRasterStatistics.Minimum
        Public ReadOnly Property Maximum As Double Implements DSR.IRasterStatistics.Maximum
        Friend Sub New(band As RasterBand)
            m_band = band
            Recalculate()
        End Sub
        ''' <summary>Minimum and maximum of the band's cells that hold data.</summary>
        Public Sub Recalculate() Implements DSR.IRasterStatistics.Recalculate
            Dim vals = m_band.Cells.Where(Function(v) m_band.HasData(v)).DefaultIfEmpty(Double.NaN)
            _Minimum = vals.Min() : _Maximum = vals.Max()
        End Sub
    End Class

    Public Class RasterBand
        Inherits RasterPropsBase
        Implements DSR.IRasterBand, DSR.IRawPixels
        Private ReadOnly m_ds As RasterDataset, m_index As Integer
        Private m_cells As Double(), m_stats As RasterStatistics
        Friend NoData As Double?
        Friend Sub New(ds As RasterDataset, index As Integer, noData As Double?)
            m_ds = ds : m_index = index : Me.NoData = noData
        End Sub
        Friend Overrides ReadOnly Property Ds As RasterDataset
            Get
                Return m_ds
            End Get
        End Property
        Protected Overrides Function BandOf(p1 As Integer) As RasterBand
            Return Me
        End Function
        ''' <summary>The band's cells row by row from the top, read from the file when first needed.</summary>
        Friend ReadOnly Property Cells As Double()
            Get
                If m_cells Is Nothing Then
                    Dim c(m_ds.Cols * m_ds.Rows - 1) As Double
                    Dim h = GDALOpen(m_ds.FilePath, OSGeo.GDAL.Access.GA_ReadOnly)
                    Try
                        If GDALRasterIO(GDALGetRasterBand(h, m_index + 1), GF_Read, 0, 0, m_ds.Cols, m_ds.Rows, c, m_ds.Cols, m_ds.Rows, OSGeo.GDAL.DataType.GDT_Float64, 0, 0) <> 0 Then Throw New IOException(OSGeo.GDAL.Gdal.GetLastErrorMsg())
                    Finally
                        GDALClose(h)
                    End Try
                    m_cells = c
                End If
                Return m_cells
            End Get
        End Property
        Friend Function HasData(v As Double) As Boolean
            Return Not Double.IsNaN(v) AndAlso Not (NoData.HasValue AndAlso v = NoData.Value)
        End Function
        Public ReadOnly Property Statistics As DSR.IRasterStatistics Implements DSR.IRasterBand.Statistics
            Get
                If m_stats Is Nothing Then m_stats = New RasterStatistics(Me)
                Return m_stats
            End Get
        End Property
        Public Sub ComputeStatsAndHist() Implements DSR.IRasterBand.ComputeStatsAndHist
            m_stats = New RasterStatistics(Me)
        End Sub
    End Class

    ''' <summary>The raster of a dataset (CreateFullRaster): cells by column and row, map and pixel positions.</summary>
    Public Class Raster
        Inherits RasterPropsBase
        Implements IRaster, DSR.IRaster2, DSR.IRasterBandCollection
        Private ReadOnly m_ds As RasterDataset
        Friend Sub New(ds As RasterDataset)
            m_ds = ds
        End Sub
        Friend Overrides ReadOnly Property Ds As RasterDataset
            Get
                Return m_ds
            End Get
        End Property
        Protected Overrides Function BandOf(p1 As Integer) As RasterBand
            Return m_ds.Bands(p1)
        End Function
        Public ReadOnly Property Count As Integer Implements DSR.IRasterBandCollection.Count
            Get
                Return m_ds.Bands.Count
            End Get
        End Property
        Public Function Item(i As Integer) As DSR.IRasterBand Implements DSR.IRasterBandCollection.Item
            Return m_ds.Bands(i)
        End Function
        ''' <summary>The cell value; Nothing outside the raster and for no-data cells.</summary>
        Public Function GetPixelValue(band As Integer, col As Integer, row As Integer) As Object Implements DSR.IRaster2.GetPixelValue
            If col < 0 OrElse row < 0 OrElse col >= m_ds.Cols OrElse row >= m_ds.Rows Then Return Nothing
            Dim b = m_ds.Bands(band), v = b.Cells(row * m_ds.Cols + col)
            Return If(b.HasData(v), CObj(v), Nothing)
        End Function
        Public Function ToPixelColumn(x As Double) As Integer Implements DSR.IRaster2.ToPixelColumn
            Return CInt(Math.Floor((x - m_ds.Gt(0)) / m_ds.Gt(1)))
        End Function
        Public Function ToPixelRow(y As Double) As Integer Implements DSR.IRaster2.ToPixelRow
            Return CInt(Math.Floor((y - m_ds.Gt(3)) / m_ds.Gt(5)))
        End Function
        ''' <summary>The left edge of the column (the callers take it as the cell's upper left corner).</summary>
        Public Function ToMapX(col As Integer) As Double Implements DSR.IRaster2.ToMapX
            ' Gives the left edge of the column, unlike ArcObjects, whose IRaster2.ToMapX gives
            ' the x of the cell's centre. With an origin of 0 and cells 10 wide, column 2 gives 20
            ' here and 25 there.
            Return m_ds.Gt(0) + col * m_ds.Gt(1)
        End Function
        ''' <summary>The top edge of the row.</summary>
        Public Function ToMapY(row As Integer) As Double Implements DSR.IRaster2.ToMapY
            ' Gives the top edge of the row, unlike ArcObjects, which gives the y of the cell's
            ' centre. With an origin of 100 and a cell height of -10, row 3 gives 70 here and 65
            ' there.
            Return m_ds.Gt(3) + row * m_ds.Gt(5)
        End Function
    End Class

    Public Class RasterDataset
        Inherits RasterPropsBase
        Implements IRasterDataset, IRasterDataset2, IRasterDatasetEdit2, ISaveAs2, IDataset, DSR.IRasterBandCollection, DSR.IRasterPyramid, DSR.IRasterPyramid2
        Private ReadOnly m_ws As Workspace
        Friend ReadOnly FilePath As String, Name As String, Cols As Integer, Rows As Integer, DataType As Integer, Wkt As String, Driver As String
        Friend ReadOnly Gt(5) As Double, Bands As New List(Of RasterBand)

        ''' <summary>Reads the raster's description from the file GDAL opens (filePath) that holds the dataset called name in ws.</summary>
        Friend Sub New(ws As Workspace, filePath As String, name As String)
            m_ws = ws : Me.FilePath = filePath : Me.Name = name
            Dim h = GDALOpen(filePath, OSGeo.GDAL.Access.GA_ReadOnly)
            ' A file GDAL cannot open throws IOException here, while ArcObjects reports such
            ' failures as COMException.
            If h = IntPtr.Zero Then Throw New IOException("GDAL cannot open " & filePath & ": " & OSGeo.GDAL.Gdal.GetLastErrorMsg())
            Try
                Cols = GDALGetRasterXSize(h) : Rows = GDALGetRasterYSize(h)
                GDALGetGeoTransform(h, Gt)
                Wkt = PtrStr(GDALGetProjectionRef(h))
                Driver = PtrStr(GDALGetDriverShortName(GDALGetDatasetDriver(h)))
                For i = 1 To GDALGetRasterCount(h)
                    Dim b = GDALGetRasterBand(h, i), ok As Integer
                    If i = 1 Then DataType = GDALGetRasterDataType(b)
                    Dim nd = GDALGetRasterNoDataValue(b, ok)
                    Bands.Add(New RasterBand(Me, i - 1, If(ok <> 0, nd, CType(Nothing, Double?))))
                Next
            Finally
                GDALClose(h)
            End Try
        End Sub
        Friend Overrides ReadOnly Property Ds As RasterDataset
            Get
                Return Me
            End Get
        End Property
        Protected Overrides Function BandOf(p1 As Integer) As RasterBand
            Return Bands(p1)
        End Function

        Public ReadOnly Property CompleteName As String Implements IRasterDataset2.CompleteName
            Get
                Return Path.Combine(m_ws.Dir, Name).Replace("/"c, "\"c)
            End Get
        End Property
        ''' <summary>The code's format names: FGDBR/PGDBR in a geodatabase, GRID for a grid folder, else TIFF, IMAGINE Image or GDAL's driver name.</summary>
        Public ReadOnly Property Format As String Implements IRasterDataset2.Format
            Get
                If m_ws.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then Return If(m_ws.Dir.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase), "PGDBR", "FGDBR")
                If Directory.Exists(Path.Combine(m_ws.Dir, Name)) Then Return "GRID"
                Return If(Driver = "GTiff", "TIFF", If(Driver = "HFA", "IMAGINE Image", Driver))
            End Get
        End Property
        Public ReadOnly Property CreateFullRaster As IRaster Implements IRasterDataset2.CreateFullRaster
            Get
                Return New Raster(Me)
            End Get
        End Property
        Public ReadOnly Property Count As Integer Implements DSR.IRasterBandCollection.Count
            Get
                Return Bands.Count
            End Get
        End Property
        Public Function Item(i As Integer) As DSR.IRasterBand Implements DSR.IRasterBandCollection.Item
            Return Bands(i)
        End Function
        Public Sub ComputeStats(p1 As Integer) Implements IRasterDatasetEdit2.ComputeStats
            For Each b In Bands
                b.ComputeStatsAndHist()
            Next
        End Sub

        Public ReadOnly Property Present As Boolean Implements DSR.IRasterPyramid.Present, DSR.IRasterPyramid2.Present
            Get
                Dim h = GDALOpen(FilePath, OSGeo.GDAL.Access.GA_ReadOnly)
                Try
                    Return GDALGetOverviewCount(GDALGetRasterBand(h, 1)) > 0
                Finally
                    GDALClose(h)
                End Try
            End Get
        End Property
        ''' <summary>Builds overviews (halving until a side would fall under one cell), kept by GDAL beside the file.</summary>
        Public Sub Create() Implements DSR.IRasterPyramid.Create, DSR.IRasterPyramid2.Create
            Dim levels = Enumerable.Range(1, 10).Select(Function(i) 1 << i).Where(Function(l) Math.Min(Cols, Rows) \ l >= 1).DefaultIfEmpty(2).ToArray()
            Dim h = GDALOpen(FilePath, OSGeo.GDAL.Access.GA_ReadOnly)
            Try
                If GDALBuildOverviews(h, "NEAREST", levels.Length, levels, 0, Nothing, IntPtr.Zero, IntPtr.Zero) <> 0 Then Throw New IOException(OSGeo.GDAL.Gdal.GetLastErrorMsg())
            Finally
                GDALClose(h)
            End Try
        End Sub

        Private Shared Function DriverFor(format As String) As String
            Select Case format
                Case "TIFF", "GRID", "GDB" : Return "GTiff"
                Case "IMAGINE Image" : Return "HFA"
                Case Else : Return Nothing
            End Select
        End Function
        Public Function CanSaveAs(format As String) As Boolean Implements ISaveAs2.CanSaveAs
            Return DriverFor(format) IsNot Nothing
        End Function
        ''' <summary>Copies the raster (with the no-data values set on its bands) to a new file in ws: name as given for TIFF/IMAGINE Image, a folder name holding name.tif for GRID, a GeoTIFF called name for GDB.</summary>
        Public Function SaveAs(name As String, ws As IWorkspace, format As String) As IRasterDataset2 Implements ISaveAs2.SaveAs
            Dim target = CType(ws, Workspace).FullPath(name, "")
            If format = "GRID" Then
                Directory.CreateDirectory(target)
                target = Path.Combine(target, Path.GetFileName(target) & ".tif")
            End If
            Dim src = GDALOpen(FilePath, OSGeo.GDAL.Access.GA_ReadOnly)
            If src = IntPtr.Zero Then Throw New IOException(OSGeo.GDAL.Gdal.GetLastErrorMsg())
            Try
                Dim dst = GDALCreateCopy(GDALGetDriverByName(DriverFor(format)), target, src, 0, Nothing, IntPtr.Zero, IntPtr.Zero)
                If dst = IntPtr.Zero Then Throw New IOException("GDAL cannot write " & target & ": " & OSGeo.GDAL.Gdal.GetLastErrorMsg())
                For i = 0 To Bands.Count - 1
                    If Bands(i).NoData.HasValue Then GDALSetRasterNoDataValue(GDALGetRasterBand(dst, i + 1), Bands(i).NoData.Value)
                Next
                GDALClose(dst)
            Finally
                GDALClose(src)
            End Try
            Return CType(ws, Workspace).OpenRasterDataset(name)
        End Function

        Private ReadOnly Property DsName As String Implements IDataset.Name, IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return m_ws
            End Get
        End Property
        Public ReadOnly Property CanDelete As Boolean Implements IDataset.CanDelete
            Get
                Return True
            End Get
        End Property
        ''' <summary>Deletes the file with its side files (a GRID folder as a whole).</summary>
        Public Sub Delete() Implements IDataset.Delete
            If Directory.Exists(Path.Combine(m_ws.Dir, Name)) Then
                Directory.Delete(Path.Combine(m_ws.Dir, Name), True)
            ElseIf GDALDeleteDataset(GDALGetDriverByName(Driver), FilePath) <> 0 Then
                Throw New IOException("Cannot delete " & FilePath)
            End If
        End Sub
    End Class
End Namespace
