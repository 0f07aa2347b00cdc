' Stand-in for GDAL's OSGeo.GDAL binding, over the GDAL C API of libgdal.so.32 (GdalNative); not the real binding.
Imports System.Runtime.InteropServices
Imports OSGeo.GdalNative

Namespace OSGeo.GDAL

Public Enum Access
	GA_ReadOnly = 0
	GA_Update = 1
End Enum

Public Enum CPLErr
	CE_None = 0
	CE_Debug = 1
	CE_Warning = 2
	CE_Failure = 3
	CE_Fatal = 4
End Enum

Public Enum DataType
	GDT_Unknown = 0
	GDT_Byte = 1
	GDT_UInt16 = 2
	GDT_Int16 = 3
	GDT_UInt32 = 4
	GDT_Int32 = 5
	GDT_Float32 = 6
	GDT_Float64 = 7
	GDT_CInt16 = 8
	GDT_CInt32 = 9
	GDT_CFloat32 = 10
	GDT_CFloat64 = 11
	GDT_UInt64 = 12
	GDT_Int64 = 13
End Enum

Partial Public Class Gdal
	''' <summary>Registers GDAL's raster and vector drivers.</summary>
	Public Shared Sub AllRegister()
		GDALAllRegister()
	End Sub

	''' <summary>Nothing when GDAL cannot open the file.</summary>
	Public Shared Function Open(utf8_path As String, eAccess As Access) As Dataset
		Dim h As IntPtr = GDALOpen(utf8_path, eAccess)
		Return If(h = IntPtr.Zero, Nothing, New Dataset(h))
	End Function

	Public Shared Function GetLastErrorMsg() As String
		Return Marshal.PtrToStringAnsi(CPLGetLastErrorMsg())
	End Function
End Class

Partial Public Class Dataset
	Public Handle As IntPtr

	Public Sub New(handle As IntPtr)
		Me.Handle = handle
	End Sub

	Public ReadOnly Property RasterXSize As Integer
		Get
			Return GDALGetRasterXSize(Handle)
		End Get
	End Property

	Public ReadOnly Property RasterYSize As Integer
		Get
			Return GDALGetRasterYSize(Handle)
		End Get
	End Property

	Public ReadOnly Property RasterCount As Integer
		Get
			Return GDALGetRasterCount(Handle)
		End Get
	End Property

	Public Function GetProjectionRef() As String
		Return Marshal.PtrToStringAnsi(GDALGetProjectionRef(Handle))
	End Function

	''' <summary>Fills argout (6 elements) with the affine transform; GDAL's default (0,1,0,0,0,1) when the file has none.</summary>
	Public Sub GetGeoTransform(argout As Double())
		GDALGetGeoTransform(Handle, argout)
	End Sub

	''' <summary>Band 1 is the first; Nothing when there is no such band.</summary>
	Public Function GetRasterBand(nBand As Integer) As Band
		Dim h As IntPtr = GDALGetRasterBand(Handle, nBand)
		Return If(h = IntPtr.Zero, Nothing, New Band(h))
	End Function
End Class

Partial Public Class Band
	Public Handle As IntPtr

	Public Sub New(handle As IntPtr)
		Me.Handle = handle
	End Sub

	Public ReadOnly Property DataType As DataType
		Get
			Return CType(GDALGetRasterDataType(Handle), DataType)
		End Get
	End Property

	Public Sub GetNoDataValue(ByRef val As Double, ByRef hasval As Integer)
		val = GDALGetRasterNoDataValue(Handle, hasval)
	End Sub

	Public Sub GetMinimum(ByRef val As Double, ByRef hasval As Integer)
		val = GDALGetRasterMinimum(Handle, hasval)
	End Sub

	Public Sub GetMaximum(ByRef val As Double, ByRef hasval As Integer)
		val = GDALGetRasterMaximum(Handle, hasval)
	End Sub

	''' <summary>The "KEY=VALUE" entries of a metadata domain (Nothing or "" for the default one); empty when there are none.</summary>
	Public Function GetMetadata(pszDomain As String) As String()
		Return StringsOf(GDALGetMetadata(Handle, pszDomain))
	End Function

	Public Function SetNoDataValue(d As Double) As CPLErr
		Return CType(GDALSetRasterNoDataValue(Handle, d), CPLErr)
	End Function
End Class

End Namespace
