Imports System.IO

Namespace AppCore

Friend NotInheritable Class WindowNative
	''' <summary>
	''' The top-left corner of open form number index, or of the primary screen's working area
	''' when there is no such form.
	''' </summary>
	Friend Shared Sub GetWindowPosition(ByVal index As Integer, ByRef x As Integer, ByRef y As Integer)
		Dim r As Drawing.Rectangle = If(index < Application.OpenForms.Count, Application.OpenForms(index).Bounds, Screen.PrimaryScreen.WorkingArea)
		x = r.Left
		y = r.Top
	End Sub
End Class

Friend NotInheritable Class FileDialogs
	''' <summary>
	''' A path in the temp folder for the file name with add put before its extension:
	''' ("pts.shp", "_1") gives temp/pts_1.shp.
	''' </summary>
	Friend Shared Function AddStringToFileName(ByVal name As String, ByVal add As String) As String
		Dim fn As String = Path.GetFileName(name)
		Return Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(fn) & add & Path.GetExtension(fn))
	End Function
End Class

Friend NotInheritable Class Defaults
	''' <summary>
	''' NAD 1983 (EPSG:4269) as GDAL gives a dataset's projection reference.
	''' </summary>
	Friend Const Projection_NAD_1983 As String = "GEOGCS[""NAD83"",DATUM[""North_American_Datum_1983"",SPHEROID[""GRS 1980"",6378137,298.257222101,AUTHORITY[""EPSG"",""7019""]],AUTHORITY[""EPSG"",""6269""]],PRIMEM[""Greenwich"",0,AUTHORITY[""EPSG"",""8901""]],UNIT[""degree"",0.0174532925199433,AUTHORITY[""EPSG"",""9122""]],AXIS[""Latitude"",NORTH],AXIS[""Longitude"",EAST],AUTHORITY[""EPSG"",""4269""]]"
End Class

Friend Module ErrorMessages
	''' <summary>
	''' GDAL's last error message on a new line, or "" when there is none.
	''' </summary>
	Friend Function CheckErrorMsg() As String
		Dim msg As String = OSGeo.GDAL.Gdal.GetLastErrorMsg()
		Return If(String.IsNullOrEmpty(msg), String.Empty, Environment.NewLine & msg)
	End Function

	''' <summary>
	''' Shows the message in a message box, with a warning icon when isWarning and an error icon
	''' otherwise; True once it is closed.
	''' </summary>
	Friend Function DisplayHandleErrorMessageBox(ByVal msg As String, ByVal caption As String, ByVal isWarning As Boolean) As Boolean
		MessageBox.Show(msg, caption, MessageBoxButtons.OK, If(isWarning, MessageBoxIcon.Warning, MessageBoxIcon.Error))
		Return True
	End Function
End Module

End Namespace
