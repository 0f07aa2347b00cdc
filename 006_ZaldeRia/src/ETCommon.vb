Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Shared helpers: version text for log entries, COM release, number-key filter, progress dialog,
''' feature class facts and the install folder.
''' </summary>
Module ETCommon

    ''' <summary>
    ''' Appended straight after an error message in every log entry.
    ''' </summary>
    Public Function ET_GetVerString() As String
        Return " (" & cET_Product & " " & cET_Version & ", " & cET_Built & ")"
    End Function

    ''' <summary>
    ''' Releases a COM reference; Nothing and managed objects are left alone.
    ''' </summary>
    Public Sub ET_ReleaseObject(ByVal o As Object)
        If Not o Is Nothing AndAlso Marshal.IsComObject(o) Then Marshal.ReleaseComObject(o)
    End Sub

    ''' <summary>
    ''' KeyPress filter: True when the key must be rejected. Digits, control keys and one decimal
    ''' sign of the current culture pass; a leading minus passes only when bNegative is True.
    ''' </summary>
    Public Function ET_CheckNumber(ByVal txt As System.Windows.Forms.TextBox, ByVal key As Char, ByVal bNegative As Boolean) As Boolean
        If Char.IsDigit(key) Or Char.IsControl(key) Then Return False
        Dim sRest As String = txt.Text.Remove(txt.SelectionStart, txt.SelectionLength)
        If key.ToString = ET_GetDecimalSign() Then Return sRest.Contains(key)
        If key = "-"c And bNegative Then Return txt.SelectionStart <> 0 Or sRest.Contains("-")
        Return True
    End Function

    Public Function ET_GetDecimalSign() As String
        Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    End Function

    ''' <summary>
    ''' Shows a step progress dialog and returns it, its step progressor and its cancel tracker.
    ''' </summary>
    Public Function ET_GetProgressor(ByRef pProgDlg As IProgressDialog2, ByRef pStepProg As IStepProgressor, ByRef pTrackCancel As ITrackCancel,
                                     ByVal iMax As Integer, ByVal iStep As Integer, ByVal sTitle As String, ByVal sMsg As String, ByVal bCancel As Boolean) As Boolean
        Try
            pTrackCancel = New CancelTracker
            Dim pFactory As IProgressDialogFactory = New ProgressDialogFactory
            pProgDlg = pFactory.Create(pTrackCancel, My.ArcMap.Application.hWnd)
            pProgDlg.CancelEnabled = bCancel
            pProgDlg.Title = sTitle
            pStepProg = pProgDlg
            pStepProg.MinRange = 0
            pStepProg.MaxRange = iMax
            pStepProg.StepValue = iStep
            pStepProg.Message = sMsg
            pProgDlg.ShowDialog()
            Return True
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ET_GetProgressor", False)
            Return False
        End Try
    End Function

    Public Function ET_CleanProgressor(ByRef pProgDlg As IProgressDialog2, ByRef pStepProg As IStepProgressor, ByRef pTrackCancel As ITrackCancel) As Boolean
        Try
            If Not pProgDlg Is Nothing Then pProgDlg.HideDialog()
            Return True
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ET_CleanProgressor", False)
            Return False
        Finally
            pProgDlg = Nothing
            pStepProg = Nothing
            pTrackCancel = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Progress update interval: about 100 updates over count, never below 1.
    ''' </summary>
    Public Function ET_GetStep(ByVal count As Integer) As Integer
        Return Math.Max(1, count \ 100)
    End Function

    Public Function ET_FCHasZ(ByVal pFC As IFeatureClass) As Boolean
        Return pFC.Fields.Field(pFC.Fields.FindField(pFC.ShapeFieldName)).GeometryDef.HasZ
    End Function

    Public Function ET_GetShapeType(ByVal pFC As IFeatureClass) As String
        Select Case pFC.ShapeType
            Case esriGeometryType.esriGeometryPoint : Return "Point"
            Case esriGeometryType.esriGeometryMultipoint : Return "Multipoint"
            Case esriGeometryType.esriGeometryPolyline : Return "Polyline"
            Case esriGeometryType.esriGeometryPolygon : Return "Polygon"
            Case esriGeometryType.esriGeometryMultiPatch : Return "MultiPatch"
        End Select
        Return "Unknown"
    End Function

    ''' <summary>
    ''' The ArcGIS version from the registry (RealVersion, e.g. "10.8.1"); empty when not found.
    ''' </summary>
    Public Function ET_GetArcGISVersion() As String
        Return ET_ReadMachineOrUser("SOFTWARE\ESRI\ArcGIS", "RealVersion")
    End Function

    ''' <summary>
    ''' The product install folder (no trailing "\"), read as ETS_Run.ETS_GetETS70RunEXE reads it.
    ''' </summary>
    Public Function ET_GetInstallPath() As String
        Return ET_ReadMachineOrUser("SOFTWARE\MiviLin\FenlaNia", "InstallPath")
    End Function

    Private Function ET_ReadMachineOrUser(ByVal sKey As String, ByVal sValue As String) As String
        Try
            For Each hive As RegistryHive In {RegistryHive.LocalMachine, RegistryHive.CurrentUser}
                Dim key As RegistryKey = RegistryKey.OpenBaseKey(hive, RegistryView.Registry64).OpenSubKey(sKey)
                If Not key Is Nothing AndAlso Not key.GetValue(sValue) Is Nothing Then Return key.GetValue(sValue).ToString
            Next
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ET_ReadMachineOrUser", False)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Makes a dataset name valid: characters other than letters, digits and "_" become "_", and a
    ''' name starting with a digit gets a leading "T".
    ''' </summary>
    Public Function ET_ValidateFCName(ByVal sName As String, ByVal pFWS As IFeatureWorkspace) As String
        Dim s As String = Text.RegularExpressions.Regex.Replace(sName, "[^A-Za-z0-9_]", "_")
        If s.Length > 0 AndAlso Char.IsDigit(s(0)) Then s = "T" & s
        Return s
    End Function

    ''' <summary>
    ''' Default fuzzy tolerance of a feature class: a millionth of the larger side of its extent.
    ''' </summary>
    Public Function ET_CalcFuzzyToleranceFC2(ByVal pFC As IFeatureClass) As Double
        Dim pEnv As IEnvelope = CType(pFC, IGeoDataset).Extent
        Return Math.Max(pEnv.Width, pEnv.Height) / 1000000.0
    End Function

    Public Function ET_CountFeaturesSpatialy(ByVal pGeom As IEnvelope, ByVal pFC As IFeatureClass, ByVal pSR As ISpatialReference, ByVal sRel As String) As Integer
        Return pFC.FeatureCount(ET_SpatialFilter(pGeom, pFC, pSR, sRel))
    End Function

    Public Function ET_FindFeaturesSpatialy(ByVal pGeom As IEnvelope, ByVal pFC As IFeatureClass, ByVal pSR As ISpatialReference, ByVal sRel As String) As IFeatureCursor
        Return pFC.Search(ET_SpatialFilter(pGeom, pFC, pSR, sRel), False)
    End Function

    ''' <summary>
    ''' sRel "Contains" or "Intersects" (any other value); the geometry is taken in pSR.
    ''' </summary>
    Private Function ET_SpatialFilter(ByVal pGeom As IEnvelope, ByVal pFC As IFeatureClass, ByVal pSR As ISpatialReference, ByVal sRel As String) As ISpatialFilter
        Dim pFilter As ISpatialFilter = New SpatialFilter
        If Not pSR Is Nothing Then pGeom.SpatialReference = pSR
        pFilter.Geometry = pGeom
        pFilter.GeometryField = pFC.ShapeFieldName
        pFilter.SpatialRel = If(sRel = "Contains", esriSpatialRelEnum.esriSpatialRelContains, esriSpatialRelEnum.esriSpatialRelIntersects)
        Return pFilter
    End Function

    ''' <summary>
    ''' "Feature", "Tin" or "Raster" for a dataset path that opens as such; "" otherwise.
    ''' </summary>
    Public Function ETS_DatasetType(ByVal sPath As String) As String
        If Not ET_FeatureClasses.ET_FCFromString(sPath) Is Nothing Then Return "Feature"
        If Not ETG_ReadWriteRasters.ETG_OpenTin(sPath) Is Nothing Then Return "Tin"
        If Not ET_FeatureClasses.ET_RasterFromString(sPath) Is Nothing Then Return "Raster"
        Return ""
    End Function

    Public Sub ET_AddTinToMap(ByVal sName As String, ByVal pTin As ITin, ByVal pMap As IMap)
        Try
            Dim pTinLayer As ITinLayer = New TinLayer
            pTinLayer.Dataset = pTin
            pTinLayer.Name = sName
            pMap.AddLayer(pTinLayer)
            CType(pMap, IActiveView).Refresh()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ET_AddTinToMap", False)
        End Try
    End Sub
End Module
