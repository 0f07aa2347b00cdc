' Each public function here runs one geoprocessing operation from start to finish. It returns 0 on
' success, 1 when an input is rejected or a step fails, and 1000098 when an exception is caught.
' The functions share one sequence: validate the inputs, refuse an output that already exists, run
' the license gate (which may turn on limited execution through the shared
' ProcessingLimits.bLimitedExecution flag), validate the output path, log 0% progress, call a
' builder, compute raster statistics, record the run with WindowNative.UpdateCatalog, and write
' the completion lines. Validation errors are logged under the function name, and progress and
' result lines are logged under a module name read from EmbeddedResources.
Imports OSGeo.OSR
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports AppCore
Imports System.Text

Namespace PelmeVik
Partial Public Class ElmeRo

    ' True if processing may continue in limited mode when no license is found

    Public Function Polygon3DCharacteristics(ByVal sInFeatureName As String, ByVal sOutFeatureName As String, ByVal sInTINName As String) As Integer
        '
        ' This function computes polygon characteristics based on the surface of the input TIN.
        '
        ' These characteristics are basic shape properties of polygon features in the input layer, measured on the 
        '  surface of the input TIN.
        '
        ' Returns 0 on success, non-zero error code on error.
        '
        'Logging;
        Dim sFunction As String = "Polygon3DCharacteristics"
        ' The module name comes from a resource string. It labels the progress, completion and
        ' failure lines, while the early validation errors are logged under sFunction instead.
        Dim sModuleName As String = EmbeddedResources.GetString(15119)
        Dim sMsg As String

        Dim bSuccess As Boolean
        ' This flag decides whether the characteristics are built. In this function only the
        ' license branch below sets it, because there is no separate output path check.
        Dim bContinueBuffer As Boolean
        ' sError stays empty unless the license branch fills it, and it is appended to the final
        ' failure line.
        Dim sError As String = String.Empty

        Dim swModTime As New Stopwatch

        ' Any exception from the steps below becomes return code 1000098. The Finally block runs
        ' after every Return as well as after the Catch.
        Try

            'start module progress at 0
            swModTime.Reset()
            swModTime.Start()

            ' Verify that the input feature layer and TIN exist
            Dim inLayerDef As VectorSource
            ' The empty field name means only the layer has to resolve, not a field. Nothing here
            ' means the name did not resolve to a feature layer.
            inLayerDef = VectorSource.GetFeatureDefFromNameAndField(sInFeatureName, String.Empty, False)
            If inLayerDef Is Nothing Then
                sMsg = modGlobals.gcsErrorInvalidFeatureLayerName & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If
            ' The argument 1 is the OGR force flag, so the count is computed even when the driver
            ' cannot report it cheaply. A layer with zero features ends the call with code 1.
            Dim lInCount As Long = inLayerDef.Layer.GetFeatureCount(1)
            If lInCount = 0 Then
                sMsg = modGlobals.gcsErrorEmptyFeatureLayer & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            Dim inputTIN As New TriangulationModel
            Dim bReturnedTin As Boolean
            ' InitFromFile returns False when the TIN cannot be loaded from sInTINName, and that
            ' ends the call with code 1 before any license work.
            bReturnedTin = inputTIN.InitFromFile(sInTINName)
            If bReturnedTin = False Then
                sMsg = modGlobals.gcsErrorInvalidTIN & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            ' Do not run calculations on a geographic coordinate system!
            Dim sr As SpatialReference
            ' A TIN that carries no projection skips this check and goes on as if it were
            ' projected.
            sr = inputTIN.Projection
            If Not sr Is Nothing Then
                Dim iReturn As Integer
                ' IsGeographic returns non-zero for a latitude/longitude system, and any such TIN
                ' is rejected before processing starts.
                iReturn = sr.IsGeographic()
                If iReturn <> 0 Then
                    sMsg = gcsErrorProjection3D & WindowNative.sFileName
                    bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                    Return 1
                End If
            End If

            ' Check if output feature already exists
            If VectorSource.bFeatureLayerExists(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                ' Reached when an output of that name already exists, tested with a second
                ' argument read from resource 3602. The function refuses to overwrite it and
                ' returns 1.
                sMsg = String.Concat(gcsErrorFeatureExists, WindowNative.sFileName)
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            'check the license
            LicenseChecker.Refresh()
            ' This license gate is repeated in every function here. The weighted sum of three
            ' LicenseState.Flags entries must equal exactly 10, or the failure is reported and
            ' processing is blocked. If that passes but this machine's id is not licensed,
            ' _allowFallback chooses between a limited run and a refusal. A licensed machine goes
            ' on normally.
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                ' ReportFailure is given one resource message, while sError gets another resource
                ' text that ends up in the final failure line.
                bSuccess = LicenseChecker.ReportFailure(EmbeddedResources.GetString(11630))
                sError = EmbeddedResources.GetString(12301)
                bContinueBuffer = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetMachineId()) Then
                ' Unlike the raster functions, limited mode here does not set
                ' ProcessingLimits.bLimitedExecution. It caps the size of the input TIN instead.
                If _allowFallback Then
                    'limited execution: check the number of vertices against the limit
                    Dim iNumVerts As Int32
                    iNumVerts = inputTIN.Vertices.Count
                    ' The test is strictly greater than, so a TIN with exactly gFEATURE_LIMIT
                    ' vertices still runs. For example, with a limit of 500, 500 vertices pass and
                    ' 501 are refused. The message is built as prefix, limit value, suffix.
                    If iNumVerts > ProcessingLimits.gFEATURE_LIMIT Then
                        sError = gcsErrorFeatureLimit1 & ProcessingLimits.gFEATURE_LIMIT.ToString & gcsErrorFeatureLimit2
                        bContinueBuffer = False
                    Else
                        bContinueBuffer = True
                    End If
                Else
                    ' This is an unlicensed machine with fallback disabled, so processing is
                    ' blocked and the resource text becomes the error.
                    sError = EmbeddedResources.GetString(11692)
                    bContinueBuffer = False
                End If
            Else
                bContinueBuffer = True
            End If

            If bContinueBuffer Then
                ' The 0% progress line is written only once every check has passed, so a rejected
                ' call never shows progress.
                bSuccess = WindowNative.WriteToLogFile(gcsPercent0Complete, sModuleName, True)

                'create output feature layer with the polygon characteristics
                Dim outFeatureDef As VectorSource
                ' Builds the output layer from the input features measured against the loaded TIN.
                ' Nothing signals failure and falls through to the failure log below.
                outFeatureDef = FeatureOutputWriter.CalculatePolygonCharacteristics(inLayerDef, sOutFeatureName, inputTIN)

                If outFeatureDef IsNot Nothing Then
                    ' The layer is released before the data source it belongs to, so the output is
                    ' closed before it is registered in the catalog.
                    outFeatureDef.Layer.Dispose()
                    outFeatureDef.DataSource.Dispose()

                    ' update the system catalog
                    Call WindowNative.UpdateCatalog(sFunction, sInFeatureName, sOutFeatureName, EmbeddedResources.GetString(11726), "", sInTINName)

                    ' Success writes the completion line and then the closing line from resource
                    ' 11754. Every exit after the license step writes that closing line too.
                    bSuccess = WindowNative.WriteToLogFile(gcsOperationComplete, sModuleName, True)
                    Call WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                End If

                ' Reached when the builder returned Nothing. sError is empty on this path, because
                ' it is only set on branches that block processing.
                bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
                bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

            ' Reached when the license step blocked processing, and the log line carries the
            ' reason held in sError.
            bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
            Call WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
            Return 1

        Catch ex As Exception
            ' The exception message and the file name are logged under the module name. 1000098
            ' separates an exception from the ordinary failure code 1.
            sMsg = gcsGenericError & ex.Message & WindowNative.sFileName
            bSuccess = WindowNative.WriteToLogFile(sMsg, sModuleName, False)
            Return 1000098
        Finally
            swModTime.Stop()
            ' A full garbage collection is forced on every exit, including the early validation
            ' returns.
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Rasterizes the features of sInFeatureName into a new raster file at dCellSize, optionally
    ''' laid out on a reference dataset's extent. It returns 0, 1 or 1000098 like the other
    ''' functions. sPriorityField and bThick go straight to GeometryTools.GetFeaturesRaster, and
    ''' sValueField is checked on the layer and recorded in the catalog parameters.
    ''' </summary>
    Public Function FeaturesToRaster(sInFeatureName As String, sOutRasterName As String, dCellSize As Double, sValueField As String, Optional sPriorityField As String = "", Optional bThick As Boolean = False, Optional sReferenceDataset As String = "") As Integer

        'Logging;
        Dim sFunction As String = "FeaturesToRaster"
        ' Module name from a resource string. It is used for the progress and result lines only.
        Dim sModuleName As String = EmbeddedResources.GetString(15205)
        Dim sMsg As String

        'output string, in case the module cannot be computed 
        Dim sError As String = ""
        Dim bSuccess As Boolean

        'module specific variables:

        Dim rOutputRaster As RasterSource

        'get a start time for the module
        Dim swModTime As New Stopwatch

        ' whether or not to continue with raster creation.
        Dim bContinueBuffer As Boolean

        Try
            'start module progress at 0
            swModTime.Reset()
            swModTime.Start()

            ' Verify that the input feature layer and field exist
            Dim inLayerDef As VectorSource
            ' Unlike Polygon3DCharacteristics, the value field must also exist on the layer. A
            ' missing layer or field returns Nothing and ends the call.
            inLayerDef = VectorSource.GetFeatureDefFromNameAndField(sInFeatureName, sValueField, False)
            If inLayerDef Is Nothing Then
                sMsg = modGlobals.gcsErrorInvalidFeatureLayerName & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If
            ' The forced count (flag 1) rejects an empty input layer before any output is
            ' considered.
            Dim lInCount As Long = inLayerDef.Layer.GetFeatureCount(1)
            If lInCount = 0 Then
                sMsg = modGlobals.gcsErrorEmptyFeatureLayer & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            ' Check if output raster file already exist
            If RasterSource.RasterFileExists(sOutRasterName) Then
                ' An existing output raster file is never overwritten, and the call ends with code
                ' 1.
                sMsg = modGlobals.gcsErrorFileExists & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            'check the license
            LicenseChecker.Refresh()
            ' Same license gate as above, except that limited mode here only sets the shared
            ' limited-execution flag. The run then continues without any size check.
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                bSuccess = LicenseChecker.ReportFailure(EmbeddedResources.GetString(11630))
                sError = EmbeddedResources.GetString(12301)
                bContinueBuffer = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetMachineId()) Then
                If _allowFallback Then
                    'set the limit flag
                    ProcessingLimits.bLimitedExecution = True
                    ' ProcessingLimits.bLimitedExecution is shared state. Nothing in these
                    ' functions sets it back to False, so it stays set for later calls in the same
                    ' process.
                    bContinueBuffer = True
                Else
                    sError = EmbeddedResources.GetString(11692)
                    bContinueBuffer = False
                End If
            Else
                bContinueBuffer = True
            End If

            'Determine reference dataset to use and get reference dataset mapping object
            Dim futureRefData As ExtentSource
            ' rowColMapping is the extent the output raster is laid out on, and it is handed to
            ' GetFeaturesRaster. These extent checks run whatever the license outcome, so an
            ' extent error can end the call before the license failure line is written.
            Dim rowColMapping As Envelope
            rowColMapping = Nothing
            'If no reference dataset is given, the processing extent of the input feature layer is used
            Dim pIn As Envelope
            ' The input's own processing extent. It is used directly when no reference is given,
            ' and it is the subset being tested when a reference is given.
            pIn = inLayerDef.GetProcessingExtent()
            If sReferenceDataset = String.Empty Then
                rowColMapping = inLayerDef.GetProcessingExtent()
            Else
                ' Resolves the reference dataset by name. Nothing means it could not be found,
                ' which returns code 1 with the missing reference extent message.
                futureRefData = ExtentSource.GetDefFromName(sReferenceDataset)
                If Not futureRefData Is Nothing Then
                    Dim refSpatialRef As SpatialReference = futureRefData.spatialRef
                    Dim transformRefToIn As CoordinateTransformation
                    transformRefToIn = Nothing
                    ' The helper returns True when the reference and input spatial references need
                    ' no transformation. When it returns False, its third argument is checked:
                    ' Nothing means no transform is available and the call ends with code 1.
                    Dim bTransformNotNeeded As Boolean = SpatialReferenceHelper.bGetCoordinateTransform(refSpatialRef, inLayerDef.SpatialReference, transformRefToIn)
                    If bTransformNotNeeded = False Then
                        If transformRefToIn Is Nothing Then
                            sMsg = gcsTransformCreationError & WindowNative.sFileName
                            bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                            Return 1
                        Else
                            ' The reference extent is reprojected into the input layer's
                            ' coordinates, so the subset test and the output layout both work in
                            ' the input's system.
                            rowColMapping = futureRefData.pProcessingExtent.Transform(transformRefToIn)
                        End If
                    Else
                        ' Both datasets share a coordinate system, so the reference extent is used
                        ' unchanged.
                        rowColMapping = futureRefData.pProcessingExtent
                    End If
                Else
                    sMsg = gcsErrorUnableToFindRefExtent & WindowNative.sFileName
                    bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                    Return 1
                End If
                'Verify that processing extent from input feature class is a 
                'subset of future processing extent
                Dim rowColMappingInput As Envelope
                ' GetSubsetMapping returns Nothing when the input extent does not fit inside the
                ' reference extent, and that ends the call with code 1.
                rowColMappingInput = pIn.GetSubsetMapping(rowColMapping)
                If rowColMappingInput Is Nothing Then
                    sMsg = gcsErrorExtentForInputLayerNotSubsetOfRefExtent & WindowNative.sFileName
                    bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                    Return 1
                End If
            End If

            If bContinueBuffer Then
                ' Output path validation runs only when the license step allowed processing. Its
                ' result replaces bContinueBuffer, and sError is passed in alongside the output
                ' name for the failure message.
                bContinueBuffer = OutputPathValidator.bCheckOutputUIRaster(sOutRasterName, sError)
            End If

            'returned object indicating operation successful or not
            Dim bReturnOut As Boolean

            If bContinueBuffer Then

                bSuccess = WindowNative.WriteToLogFile(gcsPercent0Complete, sModuleName, True)

                ' Create new output raster band
                rOutputRaster = GeometryTools.GetFeaturesRaster(inLayerDef, sOutRasterName, dCellSize, rowColMapping, sPriorityField, bThick)

                ' A Nothing raster means the builder failed, and control falls to the failure log
                ' with whatever sError holds.
                If Not rOutputRaster Is Nothing Then

                    ' Statistics are computed on the finished raster before it is registered in
                    ' the catalog.
                    bReturnOut = rOutputRaster.ComputeStartupStatistics()
                    ' Parameters are joined with the separator from resource 3260 in the order
                    ' cell size, value field, priority field, thick. For example, cell size 10,
                    ' field "ELEV", no priority field and bThick False give "10", sep, "ELEV",
                    ' sep, sep, "False", where the empty priority slot leaves two separators side
                    ' by side.
                    Dim sParams As String = dCellSize.ToString & EmbeddedResources.GetString(3260) & sValueField & EmbeddedResources.GetString(3260) & sPriorityField & EmbeddedResources.GetString(3260) & bThick.ToString
                    ' The reference dataset name goes in the last argument, and it is empty when
                    ' the input extent was used.
                    Call WindowNative.UpdateCatalog(sFunction, sInFeatureName, sOutRasterName, EmbeddedResources.GetString(11726), sParams, sReferenceDataset)

                    'progress status
                    bSuccess = WindowNative.WriteToLogFile(gcsOperationComplete, sModuleName, True)
                    bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                End If

                ' Reached when GetFeaturesRaster returned Nothing after every check had passed.
                Call WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
                bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

            ' Reached when the license gate or the output path check stopped processing.
            bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
            bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
            Return 1

        Catch ex As Exception
            sMsg = gcsGenericError & ex.Message & WindowNative.sFileName
            bSuccess = WindowNative.WriteToLogFile(sMsg, sModuleName, False)
            Return 1000098
        Finally
            swModTime.Stop()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Uses the same validation, license and output path steps as FeaturesToRaster but has no
    ''' reference extent. The value field must exist on the layer, yet only the layer, the output
    ''' name and the cell size reach GeometryTools.GetContoursRaster.
    ''' </summary>
    Public Function ContoursToRaster(ByVal sInFeatureName As String, ByVal sOutRasterName As String, ByVal dCellSize As Double, ByVal sValueField As String) As Integer
        '
        ' This function generates a raster surface based on the input contour values.  
        '
        ' Returns 0 on success, non-zero error code on error.
        '
        'Logging;
        Dim sFunction As String = "ContoursToRaster"
        Dim sModuleName As String = EmbeddedResources.GetString(15625)
        Dim sMsg As String

        'output string, in case the module cannot be computed 
        Dim sError As String = ""
        Dim bSuccess As Boolean
        Dim bContinueBuffer As Boolean

        'get a start time for the module
        Dim swModTime As New Stopwatch

        Try

            'start module progress at 0
            swModTime.Reset()
            swModTime.Start()

            ' Verify that the input feature layer and field exist
            Dim inLayerDef As VectorSource
            ' Both the layer and the value field have to resolve. Nothing ends the call with code
            ' 1.
            inLayerDef = VectorSource.GetFeatureDefFromNameAndField(sInFeatureName, sValueField, False)
            If inLayerDef Is Nothing Then
                sMsg = modGlobals.gcsErrorInvalidFeatureLayerName & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If
            ' An empty contour layer is rejected before the output file is checked.
            Dim lInCount As Long = inLayerDef.Layer.GetFeatureCount(1)
            If lInCount = 0 Then
                sMsg = modGlobals.gcsErrorEmptyFeatureLayer & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            ' Check if output raster file already exist
            If RasterSource.RasterFileExists(sOutRasterName) Then
                ' The output file must not exist yet, or the call stops with code 1.
                sMsg = modGlobals.gcsErrorFileExists & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            'check the license
            LicenseChecker.Refresh()
            ' Same license gate as FeaturesToRaster. In limited mode the shared flag is set, and
            ' later it triggers the post-processing step below.
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                bSuccess = LicenseChecker.ReportFailure(EmbeddedResources.GetString(11630))
                sError = EmbeddedResources.GetString(12301)
                bContinueBuffer = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetMachineId()) Then
                If _allowFallback Then
                    'set the limit flag
                    ProcessingLimits.bLimitedExecution = True
                    bContinueBuffer = True
                Else
                    sError = EmbeddedResources.GetString(11692)
                    bContinueBuffer = False
                End If
            Else
                bContinueBuffer = True
            End If

            If bContinueBuffer Then
                ' Output path validation is reached only after the license step allowed
                ' processing, and its result replaces the flag.
                bContinueBuffer = OutputPathValidator.bCheckOutputUIRaster(sOutRasterName, sError)
            End If

            'get contours from input feature class(es)
            Dim rOutputRaster As RasterSource

            'returned object indicating operation successful or not
            Dim bReturnOut As Boolean

            If bContinueBuffer Then

                bSuccess = WindowNative.WriteToLogFile(gcsPercent0Complete, sModuleName, True)

                ' Create new output raster band
                rOutputRaster = GeometryTools.GetContoursRaster(inLayerDef, sOutRasterName, dCellSize)

                ' Nothing from GetContoursRaster falls through to the failure log with code 1.
                If rOutputRaster IsNot Nothing Then
                    ' In limited mode the raster goes through
                    ' RasterPostProcessor.bForceGroupingsRAM before ComputeStartupStatistics, so
                    ' the statistics are computed after that step.
                    If ProcessingLimits.bLimitedExecution Then
                        bSuccess = RasterPostProcessor.bForceGroupingsRAM(rOutputRaster)
                    End If
                    bReturnOut = rOutputRaster.ComputeStartupStatistics()

                    ' The catalog parameters are cell size and value field joined by the resource
                    ' 3260 separator, and no reference dataset is recorded.
                    Call WindowNative.UpdateCatalog(sFunction, sInFeatureName, sOutRasterName, EmbeddedResources.GetString(11726), dCellSize.ToString & EmbeddedResources.GetString(3260) & sValueField, "")

                    'progress status
                    bSuccess = WindowNative.WriteToLogFile(gcsOperationComplete, sModuleName, True)
                    Call WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                End If

                ' Reached when the builder returned Nothing. sError can only hold text from the
                ' output path check here.
                bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
                Call WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

            ' Reached when the license gate or the output path check blocked processing.
            bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
            bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
            Return 1

        Catch ex As Exception
            sMsg = gcsGenericError & ex.Message & WindowNative.sFileName
            bSuccess = WindowNative.WriteToLogFile(sMsg, sModuleName, False)
            Return 1000098
        Finally
            swModTime.Stop()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' dPower, iNumPoints and dCutoff are passed unchanged to GeometryTools.GetIDWRaster. dCutoff
    ''' is 0 when the caller omits it.
    ''' </summary>
    Public Function IDW(ByVal sInFeatureName As String, ByVal sOutRasterName As String, ByVal dCellSize As Double, ByVal sValueField As String, ByVal dPower As Double, ByVal iNumPoints As Integer, Optional ByVal dCutoff As Double = 0) As Integer
        '
        ' This function generates a raster surface using inverse distance weighting of the input
        '  point values.
        ' Returns 0 on success, non-zero error code on error.
        '
        'Logging;
        Dim sFunction As String = "IDW"
        ' Unlike the other functions, the module name here is a literal, not a resource string.
        Dim sModuleName As String = "IDW"
        Dim sMsg As String

        Dim bSuccess As Boolean
        Dim bContinueBuffer As Boolean
        Dim sError As String = ""

        'get a start time for the module
        Dim swModTime As New Stopwatch

        Try

            'start module progress at 0
            swModTime.Reset()
            swModTime.Start()

            ' Verify that the input feature layer and field exist
            Dim inLayerDef As VectorSource
            ' The point layer and the value field must both resolve, or the call returns 1.
            inLayerDef = VectorSource.GetFeatureDefFromNameAndField(sInFeatureName, sValueField, False)
            If inLayerDef Is Nothing Then
                sMsg = modGlobals.gcsErrorInvalidFeatureLayerName & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If
            ' A forced feature count of zero rejects the layer.
            Dim lInCount As Long = inLayerDef.Layer.GetFeatureCount(1)
            If lInCount = 0 Then
                sMsg = modGlobals.gcsErrorEmptyFeatureLayer & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            ' Check if output raster file already exist
            If RasterSource.RasterFileExists(sOutRasterName) Then
                ' Reached when the output raster file already exists.
                sMsg = modGlobals.gcsErrorFileExists & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            'check the license
            LicenseChecker.Refresh()
            ' Same license gate as FeaturesToRaster. Limited mode sets the shared flag that the
            ' post-processing check below reads.
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                bSuccess = LicenseChecker.ReportFailure(EmbeddedResources.GetString(11630))
                sError = EmbeddedResources.GetString(12301)
                bContinueBuffer = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetMachineId()) Then
                If _allowFallback Then
                    'set the limit flag
                    ProcessingLimits.bLimitedExecution = True
                    bContinueBuffer = True
                Else
                    sError = EmbeddedResources.GetString(11692)
                    bContinueBuffer = False
                End If
            Else
                bContinueBuffer = True
            End If

            If bContinueBuffer Then
                ' The output path check runs only after the license step passed, and it may stop
                ' processing with its message in sError.
                bContinueBuffer = OutputPathValidator.bCheckOutputUIRaster(sOutRasterName, sError)
            End If

            Dim rOutputRaster As RasterSource

            'returned object indicating operation successful or not
            Dim bReturnOut As Boolean

            If bContinueBuffer Then

                bSuccess = WindowNative.WriteToLogFile(gcsPercent0Complete, sModuleName, True)

                ' Create new output raster band
                rOutputRaster = GeometryTools.GetIDWRaster(inLayerDef, sOutRasterName, dCellSize, dPower, iNumPoints, dCutoff)

                ' Nothing from GetIDWRaster falls through to the failure log.
                If rOutputRaster IsNot Nothing Then
                    ' Limited mode post-processes the raster before the statistics are computed,
                    ' as in ContoursToRaster.
                    If ProcessingLimits.bLimitedExecution Then
                        bSuccess = RasterPostProcessor.bForceGroupingsRAM(rOutputRaster)
                    End If
                    bReturnOut = rOutputRaster.ComputeStartupStatistics()
                    ' Parameters are joined with the resource 3260 separator in the order cell
                    ' size, value field, power, number of points, cutoff. For example, 5, "Z", 2,
                    ' 12 and the default cutoff give "5", sep, "Z", sep, "2", sep, "12", sep, "0".
                    Call WindowNative.UpdateCatalog(sFunction, sInFeatureName, sOutRasterName, EmbeddedResources.GetString(11726), dCellSize.ToString & EmbeddedResources.GetString(3260) & sValueField & EmbeddedResources.GetString(3260) & dPower.ToString & EmbeddedResources.GetString(3260) & iNumPoints.ToString & EmbeddedResources.GetString(3260) & dCutoff.ToString, "")

                    'progress status
                    bSuccess = WindowNative.WriteToLogFile(gcsOperationComplete, sModuleName, True)
                    bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                End If

                ' Reached when the builder returned Nothing after every check had passed.
                bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
                Call WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

            ' Reached when the license gate or the output path check blocked processing.
            bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
            bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
            Return 1

        Catch ex As Exception
            sMsg = gcsGenericError & ex.Message & WindowNative.sFileName
            bSuccess = WindowNative.WriteToLogFile(sMsg, sModuleName, False)
            Return 1000098
        Finally
            swModTime.Stop()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Passes dCellSize, dRadius and an area unit factor derived from areaUnits to
    ''' GeometryTools.GetDensityRaster. The steps around it match ContoursToRaster, including
    ''' post-processing in limited mode.
    ''' </summary>
    Public Function DensityRaster(ByVal sInFeatureName As String, _
                                      ByVal sOutRasterName As String, _
                                        ByVal dCellSize As Double, _
                                      ByVal sValueField As String, _
                                       ByVal dRadius As Double, _
                                       Optional ByVal areaUnits As String = "") As Integer

        'Logging;
        Dim sFunction As String = "DensityRaster"
        ' Module name from a resource string, used for the progress and result lines.
        Dim sModuleName As String = EmbeddedResources.GetString(15696)
        Dim sMsg As String

        'output string, in case the module cannot be computed 
        Dim sError As String = ""
        Dim bSuccess As Boolean
        Dim bContinueBuffer As Boolean

        'get a start time for the module
        Dim swModTime As New Stopwatch

        Try
            'start module progress at 0
            swModTime.Reset()
            swModTime.Start()

            ' Verify that the input feature layer and field exist
            Dim inLayerDef As VectorSource
            ' Layer and value field must both resolve on the input.
            inLayerDef = VectorSource.GetFeatureDefFromNameAndField(sInFeatureName, sValueField, False)
            If inLayerDef Is Nothing Then
                sMsg = modGlobals.gcsErrorInvalidFeatureLayerName & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If
            ' An empty input layer is rejected with code 1.
            Dim lInCount As Long = inLayerDef.Layer.GetFeatureCount(1)
            If lInCount = 0 Then
                sMsg = modGlobals.gcsErrorEmptyFeatureLayer & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            ' Check if output raster file already exist
            If RasterSource.RasterFileExists(sOutRasterName) Then
                ' Reached when the output raster file already exists.
                sMsg = modGlobals.gcsErrorFileExists & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            'check the license
            LicenseChecker.Refresh()
            ' Same license gate as the other raster functions. Limited mode sets the shared flag.
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                bSuccess = LicenseChecker.ReportFailure(EmbeddedResources.GetString(11630))
                sError = EmbeddedResources.GetString(12301)
                bContinueBuffer = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetMachineId()) Then
                If _allowFallback Then
                    'set the limit flag
                    ProcessingLimits.bLimitedExecution = True
                    bContinueBuffer = True
                Else
                    sError = EmbeddedResources.GetString(11692)
                    bContinueBuffer = False
                End If
            Else
                bContinueBuffer = True
            End If

            'convert the area to the appropriate unit
            Dim dAreaUnits As Double = 1.0
            ' Without a unit name the factor stays at 1.0. Otherwise GetAreaUnits is asked about
            ' the named unit in the layer's spatial reference, and its reciprocal is used. A
            ' result of 0 falls back to 1.0 instead of dividing by zero. For example, a returned 4
            ' gives a factor of 0.25. This runs whatever the license outcome, but it only affects
            ' the builder call.
            If areaUnits <> String.Empty Then
                Dim sr As SpatialReference
                sr = inLayerDef.SpatialReference
                dAreaUnits = OutputPathValidator.GetAreaUnits(sr, areaUnits)
                If dAreaUnits = 0 Then
                    dAreaUnits = 1.0
                Else
                    dAreaUnits = 1.0 / dAreaUnits
                End If
            End If

            If bContinueBuffer Then
                ' The output path check runs only after the license step passed, and its result
                ' replaces the flag.
                bContinueBuffer = OutputPathValidator.bCheckOutputUIRaster(sOutRasterName, sError)
            End If

            Dim rOutputRaster As RasterSource

            'returned object indicating operation successful or not
            Dim bReturnOut As Boolean

            If bContinueBuffer Then

                bSuccess = WindowNative.WriteToLogFile(gcsPercent0Complete, sModuleName, True)

                ' Create new output raster band
                rOutputRaster = GeometryTools.GetDensityRaster(inLayerDef, sOutRasterName, dCellSize, dRadius, dAreaUnits)

                ' Nothing from GetDensityRaster falls through to the failure log with code 1.
                If rOutputRaster IsNot Nothing Then
                    ' Limited mode post-processes the raster before the statistics are computed.
                    If ProcessingLimits.bLimitedExecution Then
                        Call RasterPostProcessor.bForceGroupingsRAM(rOutputRaster)
                    End If
                    bReturnOut = rOutputRaster.ComputeStartupStatistics()

                    ' The catalog records cell size, value field, radius and the raw areaUnits
                    ' text, not the computed factor, joined by the resource 3260 separator.
                    Call WindowNative.UpdateCatalog(sFunction, sInFeatureName, sOutRasterName, EmbeddedResources.GetString(11726), dCellSize.ToString & EmbeddedResources.GetString(3260) & sValueField & EmbeddedResources.GetString(3260) & dRadius.ToString & EmbeddedResources.GetString(3260) & areaUnits, "")

                    'progress status
                    Call WindowNative.WriteToLogFile(gcsOperationComplete, sModuleName, True)
                    Call WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                End If

                ' Reached when the builder returned Nothing after every check had passed.
                bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
                bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

            ' Reached when the license gate or the output path check blocked processing.
            bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
            Call WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
            Return 1

        Catch ex As Exception
            sMsg = gcsGenericError & ex.Message & WindowNative.sFileName
            bSuccess = WindowNative.WriteToLogFile(sMsg, sModuleName, False)
            Return 1000098
        Finally
            swModTime.Stop()
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Creates a raster filled with outValue at outCellSize and data type sDataType. The raster is
    ''' laid on either a named dataset's extent or an explicit envelope. It returns 0, 1 or 1000098
    ''' like the other functions. There is no input layer, so validation covers only the output name
    ''' and the extent arguments.
    ''' </summary>
    Public Function CreateConstantRaster(sRasterOut As String, _
                                              sDataType As String, _
                                             outValue As Double, _
                                            outCellSize As Double, _
                                  bExtentsFromReference As Boolean, _
                                    Optional sExtentDataset As String = "", _
                                           Optional envXmin As Double = 0, _
                                           Optional envXmax As Double = 0, _
                                           Optional envYmin As Double = 0, _
                                           Optional envYmax As Double = 0) As Integer

        'Logging;
        Dim sFunction As String = "CreateConstantRaster"
        Dim sModuleName As String = EmbeddedResources.GetString(15766)
        Dim sMsg As String

        'output string, in case the module cannot be computed 
        Dim sError As String = ""
        Dim bSuccess As Boolean
        Dim bContinueBuffer As Boolean

        'get a start time for the module
        Dim swModTime As New Stopwatch

        Try
            'start module progress at 0
            swModTime.Reset()
            swModTime.Start()

            'deal with extents
            Dim outEnvelope As Envelope = Nothing
            ' pOutExtent holds the chosen dataset's spatial reference WKT, not an extent, and it
            ' stays empty when no dataset is named.
            Dim pOutExtent As String = String.Empty
            Dim tDataset As ExtentSource = Nothing

            ' Here the output-exists check comes first, before any extent handling or license
            ' work.
            If RasterSource.RasterFileExists(sRasterOut) Then
                sMsg = gcsErrorFileExists & WindowNative.sFileName
                bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                Return 1
            End If

            ' Figure out what dataset to use as a reference
            If bExtentsFromReference Then
                ' With bExtentsFromReference set, a dataset name is required. Both its processing
                ' extent and its WKT are taken from it, and the envelope arguments are ignored.
                If (sExtentDataset <> "") Then
                    tDataset = ExtentSource.GetDefFromName(sExtentDataset)
                    If tDataset Is Nothing Then
                        sMsg = gcsErrorUnableToFindRefExtent & WindowNative.sFileName
                        bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                        Return 1
                    End If
                    pOutExtent = tDataset.sSpatialRefWkt
                    outEnvelope = tDataset.pProcessingExtent
                Else
                    ' Reference extents were requested but no dataset was named, so the call
                    ' returns 1.
                    sMsg = gcsErrorRefRasterMissing & WindowNative.sFileName
                    bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                    Return 1
                End If
            Else
                ' All four bounds at zero counts as no envelope, so an envelope from (0,0) to
                ' (0,0) cannot be asked for. Any other combination then has to pass the width and
                ' height test below.
                If (envXmin = 0) And (envXmax = 0) And (envYmin = 0) And (envYmax = 0) Then ' Environment extents do not seem to have been given
                    sMsg = gcsErrorBadEnvelope & WindowNative.sFileName
                    bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                    Return 1
                ElseIf (envXmax <= envXmin) Or (envYmax <= envYmin) Then                    ' Environment extents should be non-empty
                    sMsg = gcsErrorBadEnvelope & WindowNative.sFileName
                    bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                    Return 1
                Else
                    ' The Envelope constructor takes xmin, xmax, ymin, ymax in that order. A named
                    ' dataset then supplies only its spatial reference WKT, and its extent is not
                    ' used.
                    outEnvelope = New Envelope(envXmin, envXmax, envYmin, envYmax)
                    If (sExtentDataset <> "") Then
                        tDataset = ExtentSource.GetDefFromName(sExtentDataset)
                        If tDataset Is Nothing Then
                            sMsg = gcsErrorUnableToFindRefExtent & WindowNative.sFileName
                            bSuccess = WindowNative.WriteToLogFile(sMsg, sFunction, False)
                            Return 1
                        End If
                        pOutExtent = tDataset.sSpatialRefWkt
                    End If
                End If
            End If

            'check the license
            LicenseChecker.Refresh()
            ' Same license gate as the raster functions, but the error texts come from resources
            ' 11651 and 13304 instead of 12301 and 11692.
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                bSuccess = LicenseChecker.ReportFailure(EmbeddedResources.GetString(11630))
                sError = EmbeddedResources.GetString(11651)
                bContinueBuffer = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetMachineId()) Then
                If _allowFallback Then
                    'set the limit flag
                    ProcessingLimits.bLimitedExecution = True
                    bContinueBuffer = True
                Else
                    sError = EmbeddedResources.GetString(13304)
                    bContinueBuffer = False
                End If
            Else
                bContinueBuffer = True
            End If

            Dim rConstantRaster As RasterSource

            If bContinueBuffer Then
                ' The output path check runs only after the license step allowed processing.
                bContinueBuffer = OutputPathValidator.bCheckOutputUIRaster(sRasterOut, sError)
            End If

            If bContinueBuffer Then

                bSuccess = WindowNative.WriteToLogFile(gcsPercent0Complete, sModuleName, True)

                ' Every branch above that reaches this point has assigned outEnvelope. pOutExtent
                ' may still be empty when explicit bounds were given without a dataset name.
                rConstantRaster = ConstantRasterFactory.GetConstantRaster(sRasterOut, outCellSize, outValue, sDataType, outEnvelope, pOutExtent)

                If rConstantRaster IsNot Nothing Then
                    ' Statistics are computed before the raster is registered. The result of this
                    ' call is not kept.
                    rConstantRaster.ComputeStartupStatistics()
                    ' There is no input layer, so the input argument is empty. The parameters are
                    ' value, cell size and the reference flag, and sExtentDataset is recorded even
                    ' when only its WKT was used.
                    Call WindowNative.UpdateCatalog(sFunction, "", sRasterOut, EmbeddedResources.GetString(11726), outValue.ToString() & EmbeddedResources.GetString(3260) & outCellSize.ToString() & EmbeddedResources.GetString(3260) & bExtentsFromReference.ToString(), sExtentDataset)

                    'progress status
                    bSuccess = WindowNative.WriteToLogFile(gcsOperationComplete, sModuleName, True)
                    bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                End If

                ' Reached when ConstantRasterFactory returned Nothing after every check had
                ' passed.
                bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
                Call WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

            ' Reached when the license gate or the output path check blocked processing.
            bSuccess = WindowNative.WriteToLogFile(gcsErrorProcFail & sError, sModuleName, True)
            bSuccess = WindowNative.WriteToLogFile(EmbeddedResources.GetString(11754), "", False)
            Return 1

        Catch ex As Exception
            sMsg = gcsGenericError & ex.Message & WindowNative.sFileName
            bSuccess = WindowNative.WriteToLogFile(sMsg, sModuleName, False)
            Return 1000098
        Finally
            swModTime.Stop()
            GC.Collect()
        End Try

    End Function

End Class
End Namespace
