' Stand-in for GDAL's .NET bindings: further GDAL C API calls of libgdal.so.32 that the ArcObjects stand-in's data objects make; not the real bindings.
Imports System.Runtime.InteropServices
Imports OSGeo.GdalNative

Namespace OSGeo

''' <summary>Raster cell I/O, copies, overviews and the OGR feature calls that the ArcObjects stand-in reads and writes files with.</summary>
Public Module GdalNativeData
	Public Const GF_Read As Integer = 0, GF_Write As Integer = 1
	Public Const GDAL_OF_UPDATE As Integer = 1, GDAL_OF_VECTOR As Integer = 4

	''' <summary>
	''' Unlike the C function, whose buffer can be of any type, this declaration passes only Double
	''' arrays, so bufType must be GDT_Float64 (7) for GDAL to treat the buffer as doubles;
	''' pixelSpace and lineSpace of 0 let GDAL use packed rows.
	''' </summary>
	<DllImport(GdalLib)> Public Function GDALRasterIO(band As IntPtr, rw As Integer, xOff As Integer, yOff As Integer, xSize As Integer, ySize As Integer, <[In], Out> buffer As Double(), bufX As Integer, bufY As Integer, bufType As Integer, pixelSpace As Integer, lineSpace As Integer) As Integer
	End Function
	<DllImport(GdalLib)> Public Function GDALCreateCopy(driver As IntPtr, path As String, src As IntPtr, strict As Integer, options As String(), progress As IntPtr, data As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function GDALGetDatasetDriver(ds As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function GDALGetDriverShortName(driver As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function GDALDeleteDataset(driver As IntPtr, path As String) As Integer
	End Function
	<DllImport(GdalLib)> Public Function GDALGetOverviewCount(band As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function GDALBuildOverviews(ds As IntPtr, resampling As String, nOverviews As Integer, levels As Integer(), nBands As Integer, bands As Integer(), progress As IntPtr, data As IntPtr) As Integer
	End Function

	<DllImport(GdalLib)> Public Function GDALOpenEx(path As String, flags As Integer, drivers As String(), options As String(), siblings As String()) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function GDALDatasetGetLayer(ds As IntPtr, i As Integer) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Sub OGR_L_ResetReading(layer As IntPtr)
	End Sub
	<DllImport(GdalLib)> Public Function OGR_L_GetNextFeature(layer As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function OGR_L_GetLayerDefn(layer As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function OGR_L_GetGeomType(layer As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_L_GetSpatialRef(layer As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function OGR_L_GetExtent(layer As IntPtr, <Out> envelope As Double(), force As Integer) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_L_CreateField(layer As IntPtr, field As IntPtr, approxOk As Integer) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_L_CreateFeature(layer As IntPtr, feature As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_FD_GetFieldCount(defn As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_FD_GetFieldDefn(defn As IntPtr, i As Integer) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function OGR_Fld_Create(name As String, type As Integer) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Sub OGR_Fld_Destroy(field As IntPtr)
	End Sub
	<DllImport(GdalLib)> Public Function OGR_Fld_GetNameRef(field As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function OGR_Fld_GetType(field As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_Fld_GetWidth(field As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_Fld_GetPrecision(field As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Sub OGR_Fld_SetWidth(field As IntPtr, width As Integer)
	End Sub
	<DllImport(GdalLib)> Public Sub OGR_Fld_SetPrecision(field As IntPtr, precision As Integer)
	End Sub
	<DllImport(GdalLib)> Public Function OGR_F_Create(defn As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Sub OGR_F_Destroy(feature As IntPtr)
	End Sub
	<DllImport(GdalLib)> Public Function OGR_F_GetFID(feature As IntPtr) As Long
	End Function
	<DllImport(GdalLib)> Public Function OGR_F_IsFieldSetAndNotNull(feature As IntPtr, i As Integer) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_F_GetFieldAsInteger64(feature As IntPtr, i As Integer) As Long
	End Function
	<DllImport(GdalLib)> Public Function OGR_F_GetFieldAsDouble(feature As IntPtr, i As Integer) As Double
	End Function
	<DllImport(GdalLib)> Public Function OGR_F_GetFieldAsString(feature As IntPtr, i As Integer) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function OGR_F_GetFieldAsDateTime(feature As IntPtr, i As Integer, ByRef y As Integer, ByRef m As Integer, ByRef d As Integer, ByRef h As Integer, ByRef mi As Integer, ByRef s As Integer, ByRef tz As Integer) As Integer
	End Function
	<DllImport(GdalLib)> Public Sub OGR_F_SetFieldInteger64(feature As IntPtr, i As Integer, value As Long)
	End Sub
	<DllImport(GdalLib)> Public Sub OGR_F_SetFieldDouble(feature As IntPtr, i As Integer, value As Double)
	End Sub
	<DllImport(GdalLib)> Public Sub OGR_F_SetFieldString(feature As IntPtr, i As Integer, value As String)
	End Sub
	<DllImport(GdalLib)> Public Sub OGR_F_SetFieldDateTime(feature As IntPtr, i As Integer, y As Integer, m As Integer, d As Integer, h As Integer, mi As Integer, s As Integer, tz As Integer)
	End Sub
	<DllImport(GdalLib)> Public Function OGR_F_GetGeometryRef(feature As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function OGR_F_SetGeometry(feature As IntPtr, geometry As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_G_WkbSize(geometry As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_G_ExportToIsoWkb(geometry As IntPtr, byteOrder As Integer, <Out> buffer As Byte()) As Integer
	End Function
	<DllImport(GdalLib)> Public Function OGR_G_CreateFromWkb(data As Byte(), srs As IntPtr, ByRef geometry As IntPtr, size As Integer) As Integer
	End Function
	<DllImport(GdalLib)> Public Sub OGR_G_DestroyGeometry(geometry As IntPtr)
	End Sub
	<DllImport(GdalLib)> Public Function OSRExportToWkt(srs As IntPtr, ByRef wkt As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Sub OSRRelease(srs As IntPtr)
	End Sub
	<DllImport(GdalLib)> Public Sub VSIFree(p As IntPtr)
	End Sub

	''' <summary>A string GDAL owns (not freed here); Nothing for NULL.</summary>
	Public Function PtrStr(p As IntPtr) As String
		Return If(p = IntPtr.Zero, Nothing, Marshal.PtrToStringAnsi(p))
	End Function

	''' <summary>An OGR spatial reference as WKT; "" when there is none.</summary>
	Public Function SrsWkt(srs As IntPtr) As String
		If srs = IntPtr.Zero Then Return ""
		Dim p As IntPtr
		OSRExportToWkt(srs, p)
		Dim s = PtrStr(p)
		' GDAL allocates the WKT text for the caller, so it is copied into a managed string before
		' VSIFree releases it.
		VSIFree(p)
		Return If(s, "")
	End Function

	''' <summary>An OGR geometry as ISO WKB (little-endian); Nothing for NULL.</summary>
	Public Function GeometryWkb(geometry As IntPtr) As Byte()
		If geometry = IntPtr.Zero Then Return Nothing
		Dim b(OGR_G_WkbSize(geometry) - 1) As Byte
		' Byte order 1 is GDAL's wkbNDR (little-endian); the buffer was sized by OGR_G_WkbSize
		' beforehand.
		OGR_G_ExportToIsoWkb(geometry, 1, b)
		Return b
	End Function
End Module

End Namespace
