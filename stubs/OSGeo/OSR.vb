' Stand-in for GDAL's OSGeo.OSR binding, over the GDAL C API of libgdal.so.32 (GdalNative); not the real binding.
Imports OSGeo.GdalNative

Namespace OSGeo.OSR

Partial Public Class SpatialReference
	Public Handle As IntPtr

	''' <summary>A spatial reference read from WKT (Nothing or "" gives an empty one).</summary>
	Public Sub New(wkt As String)
		Handle = OSRNewSpatialReference(wkt)
	End Sub

	''' <summary>Turns an ESRI-flavoured definition into OGC form; 0 (OGRERR_NONE) when done.</summary>
	Public Function MorphFromESRI() As Integer
		Return OSRMorphFromESRI(Handle)
	End Function
End Class

End Namespace
