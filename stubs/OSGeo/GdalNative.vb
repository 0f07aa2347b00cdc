' Stand-in for GDAL's .NET bindings: the GDAL C API of libgdal.so.32 (Debian's libgdal32) by P/Invoke; not the real bindings.
Imports System.Runtime.InteropServices

Namespace OSGeo

''' <summary>
''' The C functions the OSGeo stand-in calls. Public, so other stand-ins can call GDAL directly.
''' </summary>
Public Module GdalNative
	Public Const GdalLib As String = "libgdal.so.32"

	<DllImport(GdalLib)> Public Sub GDALAllRegister()
	End Sub
	<DllImport(GdalLib)> Public Sub OGRRegisterAll()
	End Sub
	<DllImport(GdalLib)> Public Function CPLGetLastErrorMsg() As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function CSLCount(list As IntPtr) As Integer
	End Function

	<DllImport(GdalLib)> Public Function GDALOpen(path As String, access As Integer) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Sub GDALClose(ds As IntPtr)
	End Sub
	<DllImport(GdalLib)> Public Function GDALGetRasterXSize(ds As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function GDALGetRasterYSize(ds As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function GDALGetRasterCount(ds As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function GDALGetProjectionRef(ds As IntPtr) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function GDALGetGeoTransform(ds As IntPtr, <[In], Out> transform As Double()) As Integer
	End Function
	<DllImport(GdalLib)> Public Function GDALGetRasterBand(ds As IntPtr, band As Integer) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function GDALGetRasterDataType(band As IntPtr) As Integer
	End Function
	<DllImport(GdalLib)> Public Function GDALGetRasterNoDataValue(band As IntPtr, ByRef success As Integer) As Double
	End Function
	<DllImport(GdalLib)> Public Function GDALSetRasterNoDataValue(band As IntPtr, value As Double) As Integer
	End Function
	<DllImport(GdalLib)> Public Function GDALGetRasterMinimum(band As IntPtr, ByRef success As Integer) As Double
	End Function
	<DllImport(GdalLib)> Public Function GDALGetRasterMaximum(band As IntPtr, ByRef success As Integer) As Double
	End Function
	<DllImport(GdalLib)> Public Function GDALGetMetadata(obj As IntPtr, domain As String) As IntPtr
	End Function

	<DllImport(GdalLib)> Public Function GDALGetDriverByName(name As String) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function GDALCreate(driver As IntPtr, path As String, xSize As Integer, ySize As Integer, bands As Integer, type As Integer, options As String()) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function GDALDatasetCreateLayer(ds As IntPtr, name As String, srs As IntPtr, geomType As Integer, options As String()) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function OGR_L_SyncToDisk(layer As IntPtr) As Integer
	End Function

	<DllImport(GdalLib)> Public Function OSRNewSpatialReference(wkt As String) As IntPtr
	End Function
	<DllImport(GdalLib)> Public Function OSRMorphFromESRI(srs As IntPtr) As Integer
	End Function

	''' <summary>A NULL-terminated copy of a string list for a char** argument (Nothing stays NULL).</summary>
	Public Function CslOf(list As String()) As String()
		If list Is Nothing Then Return Nothing
		' The array has one slot more than the input, and that last slot stays Nothing, which is
		' marshalled as the NULL that ends a GDAL string list.
		Dim r(list.Length) As String
		list.CopyTo(r, 0)
		Return r
	End Function

	''' <summary>The strings of a char** list that GDAL owns (not freed here).</summary>
	Public Function StringsOf(list As IntPtr) As String()
		' CSLCount returns 0 for a NULL list, so that case gives an empty array.
		Dim r(CSLCount(list) - 1) As String
		For i As Integer = 0 To r.Length - 1
			r(i) = Marshal.PtrToStringAnsi(Marshal.ReadIntPtr(list, i * IntPtr.Size))
		Next
		Return r
	End Function
End Module

End Namespace
