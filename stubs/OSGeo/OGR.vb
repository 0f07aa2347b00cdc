' Stand-in for GDAL's OSGeo.OGR binding, over the GDAL C API of libgdal.so.32 (GdalNative); not the real binding.
Imports OSGeo.GdalNative

Namespace OSGeo.OGR

Public Enum FieldType
	OFTInteger = 0
	OFTIntegerList = 1
	OFTReal = 2
	OFTRealList = 3
	OFTString = 4
	OFTStringList = 5
	OFTWideString = 6
	OFTWideStringList = 7
	OFTBinary = 8
	OFTDate = 9
	OFTTime = 10
	OFTDateTime = 11
	OFTInteger64 = 12
	OFTInteger64List = 13
End Enum

Public Enum wkbGeometryType
	wkbUnknown = 0
	wkbPoint = 1
	wkbLineString = 2
	wkbPolygon = 3
	wkbMultiPoint = 4
	wkbMultiLineString = 5
	wkbMultiPolygon = 6
	wkbGeometryCollection = 7
	wkbNone = 100
	wkbPoint25D = -2147483647
	wkbLineString25D = -2147483646
	wkbPolygon25D = -2147483645
	wkbMultiPoint25D = -2147483644
	wkbMultiLineString25D = -2147483643
	wkbMultiPolygon25D = -2147483642
	wkbGeometryCollection25D = -2147483641
End Enum

Partial Public Class Ogr
	''' <summary>Registers GDAL's vector drivers.</summary>
	Public Shared Sub RegisterAll()
		OGRRegisterAll()
	End Sub

	''' <summary>Nothing when no driver has that name.</summary>
	Public Shared Function GetDriverByName(name As String) As Driver
		Dim h As IntPtr = GDALGetDriverByName(name)
		Return If(h = IntPtr.Zero, Nothing, New Driver(h))
	End Function
End Class

Partial Public Class Driver
	Public Handle As IntPtr

	Public Sub New(handle As IntPtr)
		Me.Handle = handle
	End Sub

	''' <summary>A new vector data source at the path; Nothing when GDAL cannot create it.</summary>
	Public Function CreateDataSource(utf8_path As String, options As String()) As DataSource
		Dim h As IntPtr = GDALCreate(Handle, utf8_path, 0, 0, 0, GDAL.DataType.GDT_Unknown, CslOf(options))
		Return If(h = IntPtr.Zero, Nothing, New DataSource(h))
	End Function
End Class

Partial Public Class DataSource
	Implements IDisposable
	Public Handle As IntPtr

	Public Sub New(handle As IntPtr)
		Me.Handle = handle
	End Sub

	''' <summary>A new layer; Nothing when GDAL cannot create it.</summary>
	Public Function CreateLayer(name As String, srs As OSR.SpatialReference, geom_type As wkbGeometryType, options As String()) As Layer
		Dim h As IntPtr = GDALDatasetCreateLayer(Handle, name, If(srs Is Nothing, IntPtr.Zero, srs.Handle), geom_type, CslOf(options))
		Return If(h = IntPtr.Zero, Nothing, New Layer(h))
	End Function

	''' <summary>Closes the data source, writing what it holds to its files.</summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		If Handle <> IntPtr.Zero Then GDALClose(Handle)
		Handle = IntPtr.Zero
	End Sub
End Class

Partial Public Class Layer
	Implements IDisposable
	Public Handle As IntPtr

	Public Sub New(handle As IntPtr)
		Me.Handle = handle
	End Sub

	Public Function SyncToDisk() As Integer
		Return OGR_L_SyncToDisk(Handle)
	End Function

	''' <summary>The layer belongs to its data source, which frees it; only the handle is dropped.</summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Handle = IntPtr.Zero
	End Sub
End Class

Partial Public Class FeatureDefn
End Class

Partial Public Class Geometry
End Class

End Namespace
