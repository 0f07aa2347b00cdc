' Inputs the job tests make for themselves, and the add-in started in the host stand-in on them.
Imports ArcMap
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports IOPath = System.IO.Path

Public Module Inputs
    ''' <summary>A projected coordinate system (UTM zone 33N on WGS 84), written as the .prj of every made input.</summary>
    Public Const Utm33 As String = "PROJCS[""WGS_1984_UTM_Zone_33N"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",15.0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]"

    ''' <summary>A new empty folder for one test's files.</summary>
    Public Function NewFolder() As String
        Dim dir = IOPath.Combine(IOPath.GetTempPath(), "zr_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Writes an ASCII grid (rows from north to south) with its .prj, the lower-left corner at (x0, y0), and returns its
    ''' GeoTIFF copy (name.tif): the add-in takes TIFF, IMAGINE and GRID rasters only.</summary>
    Public Function WriteGrid(dir As String, name As String, cells As Double(,), cellSize As Double, x0 As Double, y0 As Double, Optional noData As Double = -9999) As String
        Dim fileName = IOPath.Combine(dir, name & ".asc")
        Dim text As New Text.StringBuilder
        text.AppendLine("ncols " & cells.GetLength(1)).AppendLine("nrows " & cells.GetLength(0))
        text.AppendLine("xllcorner " & Fmt(x0)).AppendLine("yllcorner " & Fmt(y0)).AppendLine("cellsize " & Fmt(cellSize)).AppendLine("NODATA_value " & Fmt(noData))
        For row = 0 To cells.GetLength(0) - 1
            Dim r = row
            text.AppendLine(String.Join(" ", Enumerable.Range(0, cells.GetLength(1)).Select(Function(c) Fmt(cells(r, c)))))
        Next
        File.WriteAllText(fileName, text.ToString())
        File.WriteAllText(IOPath.Combine(dir, name & ".prj"), Utm33)
        Dim ws = CType(New RasterWorkspaceFactory(), IWorkspaceFactory).OpenFromFile(dir, 0)
        CType(CType(ws, IRasterWorkspace).OpenRasterDataset(name & ".asc"), ISaveAs2).SaveAs(name & ".tif", ws, "TIFF")
        Return IOPath.Combine(dir, name & ".tif")
    End Function

    ''' <summary>A 20 x 10 grid of 10 m cells at (500000, 5000000): each cell has the height at its centre of the plane 100 + the
    ''' distance east from the west edge / 10 (100.5 to 119.5);
    ''' its first noDataColumns columns hold no data.</summary>
    Public Function WriteSlope(dir As String, Optional name As String = "dem", Optional noDataColumns As Integer = 0) As String
        Dim cells(9, 19) As Double
        For r = 0 To 9
            For c = 0 To 19
                cells(r, c) = If(c < noDataColumns, -9999, 100 + c + 0.5)
            Next
        Next
        Return WriteGrid(dir, name, cells, 10, 500000, 5000000)
    End Function

    ''' <summary>Writes a TIN file of the stand-in's text format from nodes (x, y, z) and triangles (node numbers).</summary>
    Public Function WriteTin(dir As String, name As String, nodes As Double()(), triangles As Integer()()) As String
        Dim fileName = IOPath.Combine(dir, name & ".tin")
        Dim lines As New List(Of String) From {"TIN", "PRJ " & Utm33, "NODES " & nodes.Length}
        lines.AddRange(nodes.Select(Function(n) String.Join(" ", n.Select(AddressOf Fmt))))
        lines.Add("TRIANGLES " & triangles.Length)
        lines.AddRange(triangles.Select(Function(t) String.Join(" ", t)))
        File.WriteAllLines(fileName, lines)
        Return fileName
    End Function

    ''' <summary>A polyline (with polygon, a polygon of one ring) through the points {x, y} or {x, y, z}; Z-aware when they have Z.</summary>
    Public Function Shape(polygon As Boolean, ParamArray pts As Double()()) As IGeometry
        Dim g As GeometryBase = If(polygon, New Polygon, CType(New Polyline, GeometryBase))
        For Each p In pts
            CType(g, IPointCollection).AddPoint(New Point With {.X = p(0), .Y = p(1), .Z = If(p.Length > 2, p(2), Double.NaN)})
        Next
        g.ZAware = pts(0).Length > 2
        Return g
    End Function

    ''' <summary>Writes a shapefile with its .prj through the stand-in's shapefile workspace (CreateFeatureClass, insert cursor):
    ''' the field names, then one row {shape, value...} per feature; a field is text when its first value is, else Double.</summary>
    Public Function WriteShapefile(dir As String, name As String, type As esriGeometryType, hasZ As Boolean, fieldNames As String(), ParamArray rows As Object()()) As String
        Dim fields As New Fields, sr = SpatialReferenceBase.FromWkt(Utm33)
        fields.AddField(New Field With {.Name = "FID", .Type = esriFieldType.esriFieldTypeOID})
        fields.AddField(New Field With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry, .GeometryDef = New GeometryDef With {.GeometryType = type, .HasZ = hasZ, .SpatialReference = sr}})
        For i = 0 To fieldNames.Length - 1
            Dim text = TypeOf rows(0)(i + 1) Is String
            fields.AddField(New Field With {.Name = fieldNames(i), .Type = If(text, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeDouble), .Precision = If(text, 0, 18), .Scale = If(text, 0, 6)})
        Next
        Dim ws = CType(New ShapefileWorkspaceFactory(), IWorkspaceFactory).OpenFromFile(dir, 0)
        Dim fc = CType(ws, IFeatureWorkspace).CreateFeatureClass(name, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Dim cursor = fc.Insert(True)
        For Each row In rows
            Dim buffer = fc.CreateFeatureBuffer()
            CType(row(0), IGeometry).SpatialReference = sr
            buffer.Shape = CType(row(0), IGeometry)
            For i = 1 To row.Length - 1
                buffer.Value(i + 1) = row(i)
            Next
            cursor.InsertFeature(buffer)
        Next
        Return IOPath.Combine(dir, name & ".shp")
    End Function

    ''' <summary>A TIN of the same plane as WriteSlope (height 100 + distance east / 10) over its 200 x 100 m: the four corners
    ''' and two triangles split along the diagonal from the south-west to the north-east corner.</summary>
    Public Function WriteSlopeTin(dir As String, Optional name As String = "tin") As String
        Return WriteTin(dir, name, {New Double() {500000, 5000000, 100}, New Double() {500200, 5000000, 120}, New Double() {500200, 5000100, 120}, New Double() {500000, 5000100, 100}},
                        {New Integer() {0, 1, 2}, New Integer() {0, 2, 3}})
    End Function

    ''' <summary>An ETTIN layer (triangles as a Z-aware polygon shapefile with ET_ElMin, ET_ElMax and ET_Slope_D) of the same
    ''' plane and triangles as WriteSlopeTin.</summary>
    Public Function WriteSlopeEttin(dir As String, Optional name As String = "ettin") As String
        Dim slope = Math.Atan(0.1) * 180 / Math.PI
        Return WriteShapefile(dir, name, esriGeometryType.esriGeometryPolygon, True, {"ET_ElMin", "ET_ElMax", "ET_Slope_D"},
            {Shape(True, {500000, 5000000, 100}, {500200, 5000100, 120}, {500200, 5000000, 120}, {500000, 5000000, 100}), 100.0, 120.0, slope},
            {Shape(True, {500000, 5000000, 100}, {500000, 5000100, 100}, {500200, 5000100, 120}, {500000, 5000000, 100}), 100.0, 120.0, slope})
    End Function

    ''' <summary>A D8 flow-direction raster (integer GeoTIFF) of 10 x 5 cells of 10 m at (500000, 5000000): every cell flows
    ''' east (1) into the last column, whose cells are sinks (0).</summary>
    Public Function WriteD8(dir As String, Optional name As String = "d8") As String
        Dim cells(4, 9) As Double
        For r = 0 To 4
            For c = 0 To 8
                cells(r, c) = 1
            Next
        Next
        Return WriteGrid(dir, name, cells, 10, 500000, 5000000)
    End Function

    Public Function Fmt(v As Double) As String
        Return v.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Starts the add-in in the host stand-in, as the host's start does, with the layer files in the map (a later call
    ''' opens a new document in the same session, as the host does).</summary>
    Public Function StartHost(ParamArray layers As String()) As ArcMapHost
        Return ArcMapHost.Start(IOPath.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config.esriaddinx"), layers)
    End Function
End Module
