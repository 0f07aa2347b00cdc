' Wraps eight raster geoprocessing operations as public functions of ElmeRo that each return an
' integer status: lines made 3D from a surface raster; plan, profile and general curvature; and
' Euclidean distance, direction, allocation and weighted Voronoi allocation. Each follows the same
' sequence: open and validate the inputs, reject an output that already exists, decide through a
' license check whether the run may go ahead, call GeometryTools, ConstantRasterFactory or
' DistanceTools, then close the result, write the log and report through WindowNative messages.
' When the machine license is invalid but _allowFallback is set, seven of the tools raise the
' shared ProcessingLimits.LimitCheck flag and go on, which later makes them build statistics on
' the output; the 3D tool instead caps the input raster's cell count. Any exception becomes
' cCriticalError, and every exit passes through a Finally that stops the stopwatch and forces a
' garbage collection.
Imports OSGeo.OSR
Imports ETParser
Imports System.IO
Imports AppCore

Imports PRIVALINCommonApp.mdExceptionControl
Imports OSGeo.GDAL

Namespace PelmeVik
Partial Public Class ElmeRo

#Region "3D Analysis Tools for Raster toolset"

    ''' <summary>
    ''' 0	To 3D Raster succeeded.
    ''' 1	To 3D Raster failed. Errors will be reported.
    ''' 1000098	Unknown error occured in the tool.
    ''' </summary>
    ''' <param name="sInFeatureName">Line that will be converted to 3D line.</param>
    ''' <param name="sOutFeatureName">Output 3D line.</param>
    ''' <param name="sInRasterName">Raster that will be used as surface.</param>
    ''' <param name="sampleDistance">Sample distance that will be used for extraction.</param>
    ''' <returns></returns>
    Public Function FeaturesTo3DRaster(ByVal sInFeatureName As String, ByVal sOutFeatureName As String, ByVal sInRasterName As String, ByVal sampleDistance As Double) As Integer

        '-----------------------------
        ' message strings
        Dim sProcedureName As String = "Features To 3D By Raster"

        '-----------------------------
        'error
        Dim sErr As String

        '-----------------------------
        'message
        Dim sMsg As String = ""
        ' sErr starts empty, so a failure message built as gsFAILED_MSG & sErr adds nothing when
        ' no step recorded a reason, for example when the tool call returns Nothing after a clean
        ' license check.
        sErr = String.Empty

        '-----------------------------
        'stop watch
        Dim oStopWatch As New Stopwatch()

        ' Opening the inputs, the license check, the tool run and the reporting all sit inside
        ' Try, so an exception from any library call becomes cCriticalError instead of reaching
        ' the caller.
        Try

            '-----------------------------
            'stop watch
            oStopWatch.Reset()
            ' Reset before Start makes the timing begin at zero for this call.
            oStopWatch.Start()

            '-----------------------------
            'Check the input feature

            Dim oInFeature As VectorSource = VectorSource.Open(sInFeatureName, String.Empty, False)
            ' VectorSource.Open returning Nothing is treated as a missing input: the function
            ' reports it and returns cFailed before the raster is opened or any license state is
            ' touched.
            If oInFeature Is Nothing Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NOT_FOUND & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'check record count
            Dim lFeatureCount As Long = oInFeature.Layer.GetFeatureCount(1)
            ' Passing 1 forces OGR to count features even when the driver cannot do so cheaply, so
            ' the count is exact; an empty layer gives 0 and ends the run here.
            If lFeatureCount = 0 Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NO_RECORD & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'Check the input raster
            Dim oInRaster As New RasterSource(sInRasterName)
            If oInRaster Is Nothing Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_RATER_NOT_FOUND & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'coordinate system
            Dim oInRasterSR As SpatialReference = oInRaster.SpatialReference
            ' A raster with no spatial reference passes this test; only one whose OSR reference
            ' reports geographic (a nonzero IsGeographic) is rejected, so the run proceeds only on
            ' projected or unreferenced rasters.
            If Not oInRasterSR Is Nothing Then
                If oInRasterSR.IsGeographic() <> 0 Then
                    Call WindowNative.ShowMessage(gsWARNING_GEO_MSG & WindowNative.GetExceptionInfo(), sProcedureName, False)
                    Return CInt(emErrorValue.cFailed)
                End If
            End If

            '-----------------------------
            'Check output feature class
            If VectorSource.Exists(sOutFeatureName, gpDefaultGDBEx) = True Then
                ' The output name is looked up with VectorSource.Exists in gpDefaultGDBEx, and an
                ' existing name fails the run instead of being overwritten.
                Call WindowNative.ShowMessage(clsGlobal.gsOUTPUT_FEATURE_ALREADY_EXIST & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-------------------------------
            'check license for raster analyst

            Call LicenseChecker.InitializeLicenses()

            ' bExtensionCheck is the single go/no-go flag; each branch of the license check below
            ' assigns it, and only True lets the tool run.
            Dim bExtensionCheck As Boolean
            ' Three product statuses are combined as 2 × status(5) + status(2) + status(9), and
            ' any total but 10 refuses the run; for example statuses 4, 1 and 1 give 8 + 1 + 1 =
            ' 10 and go on to the machine-code check, while 4, 1 and 0 give 9 and stop here.
            If 2 * LicenseState.ProductStatus(5) + LicenseState.ProductStatus(2) + LicenseState.ProductStatus(9) <> 10 Then
                Dim bLicensedCheck As Boolean = LicenseChecker.CheckOutLicense(gsLICENSE_PRODUCT)
                ' This branch always ends with the flag False and sErr set to the checkout
                ' warning, which the failure message below shows.
                sErr = gsWARNING_LICENSE_CHECHKOUT_FAILED
                bExtensionCheck = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetMachineCode()) Then
                If _allowFallback Then
                    ' Width is widened to Long before multiplying, so large rasters cannot
                    ' overflow Integer: 50,000 × 50,000 = 2,500,000,000 fits in Long but is above
                    ' the Integer maximum of 2,147,483,647.
                    Dim lCellCount As Long = CLng(oInRaster.Width) * oInRaster.Height
                    ' The cap is strict: a raster with exactly CellLimit cells still runs, and one
                    ' with a single cell more is refused with the message built on the next line.
                    If lCellCount > ProcessingLimits.CellLimit Then
                        sErr = "Row count not meet to the requairments (>=" & ProcessingLimits.CellLimit.ToString() & ")"
                        bExtensionCheck = False
                    Else
                        ' Unlike the other tools in this file, this fallback path does not set
                        ' ProcessingLimits.LimitCheck, and the 3D conversion below has no
                        ' statistics step.
                        bExtensionCheck = True
                    End If
                Else
                    ' Without fallback, an invalid machine license refuses the run with
                    ' gsWARNING_LICENSE_NOT_VALID.
                    sErr = gsWARNING_LICENSE_NOT_VALID
                    bExtensionCheck = False
                End If
            Else
                ' Status sum and machine license both passed, so the run goes ahead with no cell
                ' cap.
                bExtensionCheck = True
            End If

            ' Validation is complete; the tool runs only when one of the license branches left the
            ' flag True.
            If bExtensionCheck = True Then

                '-----------------------------
                'To 3D ras
                Call WindowNative.ShowMessage(gsMSG_RUNNING, sMsg, True)

                'run tool
                Dim pERFeat As VectorSource = GeometryTools.FeatureTo3DByRaster(oInFeature, sOutFeatureName, oInRaster, sampleDistance)
                ' A Nothing result means no output was produced; that path reports gsFAILED_MSG
                ' with sErr, which is normally still empty here.
                If Not pERFeat Is Nothing Then
                    ' The layer is disposed before its data source because an OGR layer belongs to
                    ' the data source that opened it and must not outlive it.
                    pERFeat.Layer.Dispose()
                    pERFeat.DataSource.Dispose()

                    ' The log records the procedure, input, output, global parameter name, sample
                    ' distance as text and the surface raster name.
                    Call WindowNative.WriteLog(sProcedureName, sInFeatureName, sOutFeatureName, clsGlobal.cGlobalParameterName, sampleDistance.ToString, sInRasterName)
                    Call WindowNative.ShowMessage(gsSUCCESS_MSG, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    ' Success is returned only after the output handles are released and the log
                    ' and end messages are written.
                    Return CInt(emErrorValue.cSucceed)
                Else
                    ' The tool returned Nothing although the license allowed the run; the end
                    ' message still follows so the caller's message sequence closes the same way
                    ' as on success.
                    Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cFailed)
                End If
            Else
                ' Reached when the license check refused the run; sErr holds the reason from
                ' whichever branch set the flag False.
                Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                Call WindowNative.ShowMessage(gsMSG_END, "", False)
                Return CInt(emErrorValue.cFailed)
            End If

        Catch ex As Exception
            ' ex.Message is added to the general error text so the user sees the library's own
            ' reason, while the caller only receives cCriticalError.
            Call WindowNative.ShowMessage(clsGlobal.gsGENERAL_ERROR & ex.Message & WindowNative.GetExceptionInfo(), sMsg, False)
            Return CInt(emErrorValue.cCriticalError)
        Finally
            ' Finally runs after every Return above, including the early validation failures, so
            ' the stopwatch is stopped and a full collection is forced on each call, making
            ' unreferenced wrapper objects such as the input sources eligible for finalization.
            oStopWatch.Stop()
            GC.Collect()
        End Try

    End Function

#End Region

#Region "Raster Surface Tools"
    ''' <summary>
    ''' 0	Curvature succeeded.
    ''' 1	Curvature failed. Errors will be reported.
    ''' 1000098	Unknown error occured in the tool.
    ''' </summary>
    ''' <param name="sRasterIn">Input raster dataset</param>
    ''' <param name="sRasterOut">Output raster dataset</param>
    ''' <returns></returns>
    Public Function RasterPlanCurvature(ByVal sRasterIn As String, ByVal sRasterOut As String) As Integer

        '-----------------------------
        ' message strings

        Dim sProcedureName As String = "Raster Plan Curvature"

        '-----------------------------
        Dim sErr As String

        '-----------------------------
        'msg 
        Dim sMsg As String = ""
        ' sErr is later handed to ConstructFullPath along with the output name, so a path problem
        ' can reach the failure message; otherwise it stays empty or takes a license warning.
        sErr = String.Empty

        '-----------------------------
        'stop watch
        Dim oStopWatch As New Stopwatch()

        ' Declared before Try because the license check and then the output path check both write
        ' it in turn.
        Dim bExtensionCheck As Boolean

        ' All steps below share one Catch that turns any exception into cCriticalError.
        Try

            '-----------------------------
            'stop watch
            oStopWatch.Reset()
            ' The stopwatch starts before the input raster is opened, so the timing covers
            ' validation as well as the tool run.
            oStopWatch.Start()

            '-----------------------------
            'Check the input raster
            Dim oInputRaster As New RasterSource(sRasterIn)

            If oInputRaster Is Nothing Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_RATER_NOT_FOUND & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'coordinate system
            Dim oInRasterSR As SpatialReference = oInputRaster.SpatialReference
            ' Rasters whose spatial reference is geographic are refused; a raster without any
            ' spatial reference is let through.
            If Not oInRasterSR Is Nothing Then
                If oInRasterSR.IsGeographic() <> 0 Then
                    Call WindowNative.ShowMessage(gsWARNING_GEO_MSG & WindowNative.GetExceptionInfo(), sProcedureName, False)
                    Return CInt(emErrorValue.cFailed)
                End If
            End If

            '-----------------------------
            'Check output raster
            If RasterSource.Exists(sRasterOut) = True Then
                ' Existence is tested on sRasterOut as given, before ConstructFullPath runs
                ' further down.
                Call WindowNative.ShowMessage(clsGlobal.gsOUTPUT_RASTER_ALREADY_EXIST & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-------------------------------
            'check license for raster analyst

            Call LicenseChecker.InitializeLicenses()

            ' Same status test as in FeaturesTo3DRaster: any total of 2 × status(5) + status(2) +
            ' status(9) other than 10 refuses the run.
            If 2 * LicenseState.ProductStatus(5) + LicenseState.ProductStatus(2) + LicenseState.ProductStatus(9) <> 10 Then
                Dim bLicensedCheck As Boolean = LicenseChecker.CheckOutLicense(gsLICENSE_PRODUCT)
                sErr = gsWARNING_LICENSE_CHECHKOUT_FAILED
                bExtensionCheck = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetMachineCode()) Then
                If _allowFallback Then
                    ' In fallback mode the run goes ahead without a size cap, but the shared
                    ' ProcessingLimits.LimitCheck flag is raised, which makes the code after the
                    ' tool build statistics on the output; these methods only ever set the flag to
                    ' True.
                    ProcessingLimits.LimitCheck = True
                    bExtensionCheck = True
                Else
                    ' The curvature tools use the raster-specific warning
                    ' gsWARNING_RASTER_LICENSE_NOT_VALID instead of the general license warning.
                    sErr = gsWARNING_RASTER_LICENSE_NOT_VALID
                    bExtensionCheck = False
                End If
            Else
                bExtensionCheck = True
            End If

            '--------------------------------
            'output path
            If bExtensionCheck = True Then
                ' The output path is checked only once the license allowed the run; a False result
                ' drops the flag, and the failure branch below then shows sErr as this call leaves
                ' it.
                If OutputPathValidator.ConstructFullPath(sRasterOut, sErr) = True Then
                    bExtensionCheck = True
                Else
                    bExtensionCheck = False
                End If
            End If

            '-------------------
            'processing algorithm
            If bExtensionCheck = True Then

                'start running the tool
                Call WindowNative.ShowMessage(gsMSG_RUNNING, sMsg, True)

                '-------------------
                'run tool
                Dim pERRaster As RasterSource = ConstantRasterFactory.Curvature(oInputRaster, sRasterOut, gsCURVATURE_PLAN)
                ' The input is closed as soon as Curvature returns and before its result is
                ' tested, so neither branch below uses oInputRaster again.
                Call oInputRaster.Close()

                If Not pERRaster Is Nothing Then
                    ' Statistics are built only when LimitCheck is True, as the fallback branch
                    ' above sets it; otherwise the output is closed as the factory returned it.
                    If ProcessingLimits.LimitCheck = True Then
                        Call RasterPostProcessor.BuildStatistics(pERRaster)
                    End If

                    ' The output is closed after BuildStatistics because that step works on the
                    ' open source.
                    Call pERRaster.Close()

                    'write the log file
                    Call WindowNative.WriteLog(sProcedureName, sRasterIn, sRasterOut, clsGlobal.cGlobalParameterName, "", "")
                    ' The success and end messages follow the log entry, so a logged run is always
                    ' reported as successful.
                    Call WindowNative.ShowMessage(gsSUCCESS_MSG, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    ' cSucceed is returned only when Curvature produced an output.
                    Return CInt(emErrorValue.cSucceed)
                Else
                    Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cFailed)
                End If
            Else
                ' Reached when either the license check or the output path check cleared the flag;
                ' sErr tells which.
                Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                Call WindowNative.ShowMessage(gsMSG_END, "", False)
                Return CInt(emErrorValue.cFailed)

            End If

        Catch ex As Exception
            ' Exceptions from opening, the license calls or the curvature itself all end here with
            ' cCriticalError.
            Call WindowNative.ShowMessage(clsGlobal.gsGENERAL_ERROR & ex.Message & WindowNative.GetExceptionInfo(), sMsg, False)
            Return CInt(emErrorValue.cCriticalError)
        Finally
            oStopWatch.Stop()
            ' The forced collection runs on every exit, including the early cFailed returns during
            ' validation.
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' 0	Curvature succeeded.
    ''' 1	Curvature failed. Errors will be reported.
    ''' 1000098	Unknown error occured in the tool.
    ''' </summary>
    ''' <param name="sRasterIn">Input raster dataset</param>
    ''' <param name="sRasterOut">Output raster dataset</param>
    ''' <returns></returns>
    Public Function RasterProfileCurvature(ByVal sRasterIn As String, ByVal sRasterOut As String) As Integer

        '-----------------------------
        ' message strings

        Dim sProcedureName As String = "Raster Profile Curvature"

        '-----------------------------
        Dim sErr As String

        '-----------------------------
        'msg 
        Dim sMsg As String = ""
        ' Starts empty; a license branch or ConstructFullPath may fill it before it is shown in a
        ' failure message.
        sErr = String.Empty

        '-----------------------------
        'stop watch
        Dim oStopWatch As New Stopwatch()

        ' One flag carries the result of the license check into the path check and then into the
        ' run decision.
        Dim bExtensionCheck As Boolean

        Try

            '-----------------------------
            'stop watch
            oStopWatch.Reset()
            ' Timing begins before the input raster is opened.
            oStopWatch.Start()

            '-----------------------------
            'Check the input raster
            Dim oInputRaster As New RasterSource(sRasterIn)

            If oInputRaster Is Nothing Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_RATER_NOT_FOUND & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'coordinate system
            Dim oInRasterSR As SpatialReference = oInputRaster.SpatialReference
            ' Only a geographic spatial reference stops the run; a missing one does not.
            If Not oInRasterSR Is Nothing Then
                If oInRasterSR.IsGeographic() <> 0 Then
                    Call WindowNative.ShowMessage(gsWARNING_GEO_MSG & WindowNative.GetExceptionInfo(), sProcedureName, False)
                    Return CInt(emErrorValue.cFailed)
                End If
            End If

            '-----------------------------
            'Check output raster
            If RasterSource.Exists(sRasterOut) = True Then
                ' An existing output raster is never overwritten; the run stops with cFailed
                ' before any license call.
                Call WindowNative.ShowMessage(clsGlobal.gsOUTPUT_RASTER_ALREADY_EXIST & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-------------------------------
            'check license for raster analyst

            Call LicenseChecker.InitializeLicenses()

            ' The weighted status sum must be exactly 10; for example 3, 2 and 2 give 6 + 2 + 2 =
            ' 10 and pass.
            If 2 * LicenseState.ProductStatus(5) + LicenseState.ProductStatus(2) + LicenseState.ProductStatus(9) <> 10 Then
                Dim bLicensedCheck As Boolean = LicenseChecker.CheckOutLicense(gsLICENSE_PRODUCT)
                sErr = gsWARNING_LICENSE_CHECHKOUT_FAILED
                bExtensionCheck = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetMachineCode()) Then
                If _allowFallback Then
                    ' Fallback raises the shared LimitCheck flag, so statistics are built on the
                    ' output after the tool returns.
                    ProcessingLimits.LimitCheck = True
                    bExtensionCheck = True
                Else
                    ' Without fallback, an invalid machine license ends the run with the raster
                    ' license warning.
                    sErr = gsWARNING_RASTER_LICENSE_NOT_VALID
                    bExtensionCheck = False
                End If
            Else
                bExtensionCheck = True
            End If

            '--------------------------------
            'output path
            If bExtensionCheck = True Then
                ' Path construction runs only for a run the license check allowed; its False
                ' result keeps the tool from running.
                If OutputPathValidator.ConstructFullPath(sRasterOut, sErr) = True Then
                    bExtensionCheck = True
                Else
                    bExtensionCheck = False
                End If
            End If

            '-------------------
            'processing algorithm
            If bExtensionCheck = True Then

                'start running the tool
                Call WindowNative.ShowMessage(gsMSG_RUNNING, sMsg, True)

                '-------------------
                'run tool
                Dim pERRaster As RasterSource = ConstantRasterFactory.Curvature(oInputRaster, sRasterOut, gsCURVATURE_PROFILE)
                ' Apart from the procedure name, the only difference from RasterPlanCurvature is
                ' the gsCURVATURE_PROFILE selector passed to Curvature; the input is closed right
                ' after that call.
                Call oInputRaster.Close()

                If Not pERRaster Is Nothing Then
                    ' Statistics depend on the LimitCheck flag, not on which license branch ran in
                    ' this call.
                    If ProcessingLimits.LimitCheck = True Then
                        Call RasterPostProcessor.BuildStatistics(pERRaster)
                    End If

                    ' Closing the output releases it before the log entry is written.
                    Call pERRaster.Close()

                    'write the log file
                    Call WindowNative.WriteLog(sProcedureName, sRasterIn, sRasterOut, clsGlobal.cGlobalParameterName, "", "")
                    ' The success message is shown only after the output has been closed and
                    ' logged.
                    Call WindowNative.ShowMessage(gsSUCCESS_MSG, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cSucceed)
                Else
                    Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cFailed)
                End If
            Else
                Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                Call WindowNative.ShowMessage(gsMSG_END, "", False)
                ' Reached when the license check or the path check refused the run.
                Return CInt(emErrorValue.cFailed)

            End If

        Catch ex As Exception
            Call WindowNative.ShowMessage(clsGlobal.gsGENERAL_ERROR & ex.Message & WindowNative.GetExceptionInfo(), sMsg, False)
            ' Any exception, including one thrown inside Curvature, gives cCriticalError.
            Return CInt(emErrorValue.cCriticalError)
        Finally
            oStopWatch.Stop()
            ' Collection is forced on every exit path of this function.
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' 0	Curvature succeeded.
    ''' 1	Curvature failed. Errors will be reported.
    ''' 1000098	Unknown error occured in the tool.
    ''' </summary>
    ''' <param name="sRasterIn">Input raster dataset</param>
    ''' <param name="sRasterOut">Output raster dataset</param>
    ''' <returns></returns>
    Public Function RasterGeneralCurvature(ByVal sRasterIn As String, ByVal sRasterOut As String) As Integer

        '-----------------------------
        ' message strings

        Dim sProcedureName As String = "Raster General Curvature"

        '-----------------------------
        Dim sErr As String

        '-----------------------------
        'msg 
        Dim sMsg As String = ""
        ' Empty unless a license branch or ConstructFullPath sets it.
        sErr = String.Empty

        '-----------------------------
        'stop watch
        Dim oStopWatch As New Stopwatch()

        ' Set by the license check, then possibly cleared by the output path check, before it
        ' decides whether Curvature runs.
        Dim bExtensionCheck As Boolean

        Try

            '-----------------------------
            'stop watch
            oStopWatch.Reset()
            ' Timing covers everything from opening the input raster to the final message.
            oStopWatch.Start()

            '-----------------------------
            'Check the input raster
            Dim oInputRaster As New RasterSource(sRasterIn)

            If oInputRaster Is Nothing Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_RATER_NOT_FOUND & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'coordinate system
            Dim oInRasterSR As SpatialReference = oInputRaster.SpatialReference
            ' A geographic spatial reference ends the run; rasters with no reference continue.
            If Not oInRasterSR Is Nothing Then
                If oInRasterSR.IsGeographic() <> 0 Then
                    Call WindowNative.ShowMessage(gsWARNING_GEO_MSG & WindowNative.GetExceptionInfo(), sProcedureName, False)
                    Return CInt(emErrorValue.cFailed)
                End If
            End If

            '-----------------------------
            'Check output raster
            If RasterSource.Exists(sRasterOut) = True Then
                ' The output must not exist yet; an existing one stops the run with cFailed.
                Call WindowNative.ShowMessage(clsGlobal.gsOUTPUT_RASTER_ALREADY_EXIST & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-------------------------------
            'check license for raster analyst

            Call LicenseChecker.InitializeLicenses()

            ' The same weighted status total of 10 is required here as in the other tools.
            If 2 * LicenseState.ProductStatus(5) + LicenseState.ProductStatus(2) + LicenseState.ProductStatus(9) <> 10 Then
                Dim bLicensedCheck As Boolean = LicenseChecker.CheckOutLicense(gsLICENSE_PRODUCT)
                sErr = gsWARNING_LICENSE_CHECHKOUT_FAILED
                bExtensionCheck = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetMachineCode()) Then
                If _allowFallback Then
                    ' Fallback lets the run continue and raises LimitCheck, which triggers
                    ' BuildStatistics on the output below.
                    ProcessingLimits.LimitCheck = True
                    bExtensionCheck = True
                Else
                    sErr = gsWARNING_RASTER_LICENSE_NOT_VALID
                    bExtensionCheck = False
                End If
            Else
                ' Fully licensed: no statistics flag is raised by this branch.
                bExtensionCheck = True
            End If

            '--------------------------------
            'output path
            If bExtensionCheck = True Then
                ' ConstructFullPath decides the final go/no-go for the run; on False the failure
                ' message shows sErr as it stands after this call.
                If OutputPathValidator.ConstructFullPath(sRasterOut, sErr) = True Then
                    bExtensionCheck = True
                Else
                    bExtensionCheck = False
                End If
            End If

            '-------------------
            'processing algorithm
            If bExtensionCheck = True Then

                'start running the tool
                Call WindowNative.ShowMessage(gsMSG_RUNNING, sMsg, True)

                '-------------------
                'run tool
                Dim pERRaster As RasterSource = ConstantRasterFactory.Curvature(oInputRaster, sRasterOut, gsCURVATURE_GENERAL)
                ' The selector gsCURVATURE_GENERAL is what makes this general curvature; the input
                ' is closed right after the call, whatever it returned.
                Call oInputRaster.Close()

                If Not pERRaster Is Nothing Then
                    If ProcessingLimits.LimitCheck = True Then
                        ' Statistics are built only when LimitCheck is True, which the fallback
                        ' branch sets.
                        Call RasterPostProcessor.BuildStatistics(pERRaster)
                    End If

                    ' The output is closed after statistics and before logging.
                    Call pERRaster.Close()

                    'write the log file
                    Call WindowNative.WriteLog(sProcedureName, sRasterIn, sRasterOut, clsGlobal.cGlobalParameterName, "", "")
                    Call WindowNative.ShowMessage(gsSUCCESS_MSG, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    ' cSucceed is returned only after a non-Nothing output has been closed and
                    ' logged.
                    Return CInt(emErrorValue.cSucceed)
                Else
                    Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cFailed)
                End If
            Else
                Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                Call WindowNative.ShowMessage(gsMSG_END, "", False)
                ' A refused license or output path ends here with cFailed.
                Return CInt(emErrorValue.cFailed)

            End If

        Catch ex As Exception
            Call WindowNative.ShowMessage(clsGlobal.gsGENERAL_ERROR & ex.Message & WindowNative.GetExceptionInfo(), sMsg, False)
            ' Exceptions anywhere in the run give cCriticalError after the message is shown.
            Return CInt(emErrorValue.cCriticalError)
        Finally
            oStopWatch.Stop()
            ' Forced collection on every exit, early validation returns included.
            GC.Collect()
        End Try

    End Function

#End Region

#Region "Raster Distance Tools"

    ''' <summary>
    ''' 
    ''' 0	Euclidean Distance succeeded.
    ''' 1	Euclidean Distance failed. Errors will be reported.
    ''' 1000098	Unknown error occured in the tool.
    ''' </summary>
    ''' <param name="sInFeatureName"></param>
    ''' <param name="sOutRasterName"></param>
    ''' <param name="dCellSize"></param>
    ''' <returns></returns>
    Public Function EucledeanDistance(ByVal sInFeatureName As String, ByVal sOutRasterName As String, ByVal dCellSize As Double) As Integer

        '-----------------------------
        ' message strings
        Dim sProcedureName As String = "EucledeanDistance"

        '-----------------------------
        'error
        Dim sErr As String

        '-----------------------------
        'message
        Dim sMsg As String = ""
        ' Shown after gsFAILED_MSG; stays empty unless a license branch fills it.
        sErr = String.Empty

        '-----------------------------
        'stop watch
        Dim oStopWatch As New Stopwatch()

        ' The distance tools skip the spatial reference check and the output path construction
        ' that the curvature tools perform.
        Try

            '-----------------------------
            'stop watch
            oStopWatch.Reset()
            oStopWatch.Start()

            '-----------------------------
            'Get input featureClass 
            Dim oInFeatureClass As VectorSource = VectorSource.Open(sInFeatureName, String.Empty, False)

            ' A feature source that cannot be opened, with no value field requested, ends the run
            ' with cFailed.
            If oInFeatureClass Is Nothing Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NOT_FOUND & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'check record count
            Dim lFeatureCount As Long = oInFeatureClass.Layer.GetFeatureCount(1)
            ' The forced count (argument 1) must be nonzero; an empty layer has nothing to measure
            ' distance from.
            If lFeatureCount = 0 Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NO_RECORD & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'Check output raster
            If RasterSource.Exists(sOutRasterName) = True Then
                ' The output raster must not exist yet; the check runs before any license call.
                Call WindowNative.ShowMessage(clsGlobal.gsOUTPUT_RASTER_ALREADY_EXIST & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-------------------------------
            'check license for raster analyst

            Call LicenseChecker.InitializeLicenses()

            ' Assigned in every branch of the license check below.
            Dim bExtensionCheck As Boolean

            ' The status total must be exactly 10; for example 4, 1 and 1 give 8 + 1 + 1 = 10 and
            ' pass.
            If 2 * LicenseState.ProductStatus(5) + LicenseState.ProductStatus(2) + LicenseState.ProductStatus(9) <> 10 Then
                Dim bLicensedCheck As Boolean = LicenseChecker.CheckOutLicense(gsLICENSE_PRODUCT)
                sErr = gsWARNING_LICENSE_CHECHKOUT_FAILED
                bExtensionCheck = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetMachineCode()) Then
                If _allowFallback Then
                    ' Fallback allows the run and raises the shared LimitCheck flag, so statistics
                    ' are built on the output below.
                    ProcessingLimits.LimitCheck = True
                    bExtensionCheck = True
                Else
                    ' Without fallback, an invalid machine license refuses the run with the
                    ' general license warning.
                    sErr = gsWARNING_LICENSE_NOT_VALID
                    bExtensionCheck = False
                End If
            Else
                bExtensionCheck = True
            End If

            ' Only a license branch that set the flag True lets the distance tool run.
            If bExtensionCheck = True Then

                '-----------------------------
                'run tool
                Call WindowNative.ShowMessage(gsMSG_RUNNING, sMsg, True)

                ' The cell size is passed to EuclideanDistance unchanged; no range check is made
                ' on it here.
                Dim pERRaster As RasterSource = DistanceTools.EuclideanDistance(oInFeatureClass, sOutRasterName, dCellSize)

                ' A Nothing result is reported as failure with sErr, which is normally empty on
                ' this path.
                If Not pERRaster Is Nothing Then

                    ' BuildStatistics runs only when LimitCheck is True, as the fallback branch
                    ' above sets it.
                    If ProcessingLimits.LimitCheck = True Then
                        Call RasterPostProcessor.BuildStatistics(pERRaster)
                    End If

                    ' The output is closed after statistics and before logging.
                    pERRaster.Close()

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'write the log file
                    Call WindowNative.WriteLog(sProcedureName, sInFeatureName, sOutRasterName, clsGlobal.cGlobalParameterName, _
                                   dCellSize.ToString, "")

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'final output message
                    Call WindowNative.ShowMessage(gsSUCCESS_MSG, sMsg, True)
                    ' The end message closes the message sequence on success as on every failure
                    ' path.
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cSucceed)
                Else
                    Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cFailed)
                End If
            Else
                ' Reached when the license check refused the run.
                Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                Call WindowNative.ShowMessage(gsMSG_END, "", False)
                Return CInt(emErrorValue.cFailed)
            End If

        Catch ex As Exception
            ' Exceptions from opening, counting or the distance tool become cCriticalError.
            Call WindowNative.ShowMessage(clsGlobal.gsGENERAL_ERROR & ex.Message & WindowNative.GetExceptionInfo(), sMsg, False)
            Return CInt(emErrorValue.cCriticalError)
        Finally
            ' Finally runs after each Return above, stopping the timer and forcing a collection.
            oStopWatch.Stop()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' 
    ''' 0	Euclidean Direction succeeded.
    ''' 1	Euclidean Direction failed. Errors will be reported.
    ''' 1000098	Unknown error occured in the tool.
    ''' </summary>
    ''' <param name="sInFeatureName"></param>
    ''' <param name="sOutRasterName"></param>
    ''' <param name="dCellSize"></param>
    ''' <returns></returns>
    Public Function EucledeanDirection(ByVal sInFeatureName As String, ByVal sOutRasterName As String, ByVal dCellSize As Double) As Integer

        '-----------------------------
        ' message strings
        Dim sProcedureName As String = "EucledeanDirection"

        '-----------------------------
        'error
        Dim sErr As String

        '-----------------------------
        'message
        Dim sMsg As String = ""
        ' Empty unless a license branch sets it.
        sErr = String.Empty

        '-----------------------------
        'stop watch
        Dim oStopWatch As New Stopwatch()

        ' Same sequence as EucledeanDistance except for the tool called.
        Try

            '-----------------------------
            'stop watch
            oStopWatch.Reset()
            oStopWatch.Start()

            '-----------------------------
            'Get input featureClass 
            Dim oInFeatureClass As VectorSource = VectorSource.Open(sInFeatureName, String.Empty, False)

            ' The input is opened with no value field; Nothing stops the run.
            If oInFeatureClass Is Nothing Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NOT_FOUND & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If


            '-----------------------------
            'check record count
            Dim lFeatureCount As Long = oInFeatureClass.Layer.GetFeatureCount(1)
            ' An empty layer ends the run before the output or license checks.
            If lFeatureCount = 0 Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NO_RECORD & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'Check output raster
            If RasterSource.Exists(sOutRasterName) = True Then
                ' An existing output raster is never replaced.
                Call WindowNative.ShowMessage(clsGlobal.gsOUTPUT_RASTER_ALREADY_EXIST & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-------------------------------
            'check license for raster analyst

            Call LicenseChecker.InitializeLicenses()

            ' Set by the license check below and read once to decide the run.
            Dim bExtensionCheck As Boolean

            ' Any weighted status total other than 10 refuses the run.
            If 2 * LicenseState.ProductStatus(5) + LicenseState.ProductStatus(2) + LicenseState.ProductStatus(9) <> 10 Then
                Dim bLicensedCheck As Boolean = LicenseChecker.CheckOutLicense(gsLICENSE_PRODUCT)
                sErr = gsWARNING_LICENSE_CHECHKOUT_FAILED
                bExtensionCheck = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetMachineCode()) Then
                If _allowFallback Then
                    ' Fallback continues the run and raises LimitCheck so statistics follow the
                    ' tool.
                    ProcessingLimits.LimitCheck = True
                    bExtensionCheck = True
                Else
                    ' No fallback: an invalid license gives the general license warning.
                    sErr = gsWARNING_LICENSE_NOT_VALID
                    bExtensionCheck = False
                End If
            Else
                bExtensionCheck = True
            End If

            ' Direction is computed only when the license check allowed it.
            If bExtensionCheck = True Then

                '-----------------------------
                'run tool
                Call WindowNative.ShowMessage(gsMSG_RUNNING, sMsg, True)

                ' EuclideanDirection receives the opened features, the output name and the cell
                ' size unchanged.
                Dim pERRaster As RasterSource = DistanceTools.EuclideanDirection(oInFeatureClass, sOutRasterName, dCellSize)

                ' Nothing means no output raster was produced.
                If Not pERRaster Is Nothing Then

                    ' Statistics depend on the LimitCheck flag raised in fallback mode.
                    If ProcessingLimits.LimitCheck = True Then
                        Call RasterPostProcessor.BuildStatistics(pERRaster)
                    End If

                    ' The output is closed after statistics so the log refers to a finished
                    ' raster.
                    pERRaster.Close()

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'write the log file
                    Call WindowNative.WriteLog(sProcedureName, sInFeatureName, sOutRasterName, clsGlobal.cGlobalParameterName, _
                                   dCellSize.ToString, "")

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'final output message
                    Call WindowNative.ShowMessage(gsSUCCESS_MSG, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    ' cSucceed only after a produced output has been closed and logged.
                    Return CInt(emErrorValue.cSucceed)
                Else
                    Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cFailed)
                End If
            Else
                ' A refused license ends here with the reason in sErr.
                Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                Call WindowNative.ShowMessage(gsMSG_END, "", False)
                Return CInt(emErrorValue.cFailed)
            End If

        Catch ex As Exception
            Call WindowNative.ShowMessage(clsGlobal.gsGENERAL_ERROR & ex.Message & WindowNative.GetExceptionInfo(), sMsg, False)
            ' Any exception gives cCriticalError.
            Return CInt(emErrorValue.cCriticalError)
        Finally
            oStopWatch.Stop()
            ' The forced collection happens on every exit.
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' 
    ''' 0	Euclidean Allocation succeeded.
    ''' 1	Euclidean Allocation failed. Errors will be reported.
    ''' 1000098	Unknown error occured in the tool.
    ''' </summary>
    ''' <param name="sInFeatureName"></param>
    ''' <param name="sOutRasterName"></param>
    ''' <param name="dCellSize"></param>
    ''' <param name="sValueField"></param>
    ''' <returns></returns>
    Public Function EucledeanAllocation(ByVal sInFeatureName As String, ByVal sOutRasterName As String, ByVal dCellSize As Double, ByVal sValueField As String) As Integer

        '-----------------------------
        ' message strings
        Dim sProcedureName As String = "EucledeanAllocation"

        '-----------------------------
        'error
        Dim sErr As String

        '-----------------------------
        'message
        Dim sMsg As String = ""
        ' Empty unless a license branch sets it.
        sErr = String.Empty

        '-----------------------------
        'stop watch
        Dim oStopWatch As New Stopwatch()

        ' Differs from EucledeanDistance in opening the source with sValueField and in logging
        ' that field.
        Try

            '-----------------------------
            'stop watch
            oStopWatch.Reset()
            oStopWatch.Start()

            '-----------------------------
            'Get input featureClass 
            Dim oInFeatureClass As VectorSource = VectorSource.Open(sInFeatureName, sValueField, False)

            ' The source is opened with sValueField; if it cannot be opened with that field the
            ' result is Nothing and the run stops.
            If oInFeatureClass Is Nothing Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NOT_FOUND & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'check record count
            Dim lFeatureCount As Long = oInFeatureClass.Layer.GetFeatureCount(1)
            ' At least one feature is needed to allocate cells to.
            If lFeatureCount = 0 Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NO_RECORD & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'Check output raster
            If RasterSource.Exists(sOutRasterName) = True Then
                ' An existing output raster stops the run with cFailed.
                Call WindowNative.ShowMessage(clsGlobal.gsOUTPUT_RASTER_ALREADY_EXIST & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-------------------------------
            'check license for raster analyst

            Call LicenseChecker.InitializeLicenses()

            ' The go/no-go flag for the allocation run.
            Dim bExtensionCheck As Boolean

            ' The weighted status total must be exactly 10.
            If 2 * LicenseState.ProductStatus(5) + LicenseState.ProductStatus(2) + LicenseState.ProductStatus(9) <> 10 Then
                Dim bLicensedCheck As Boolean = LicenseChecker.CheckOutLicense(gsLICENSE_PRODUCT)
                sErr = gsWARNING_LICENSE_CHECHKOUT_FAILED
                bExtensionCheck = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetMachineCode()) Then
                If _allowFallback Then
                    ' Fallback raises LimitCheck, so statistics are built on the allocation
                    ' output.
                    ProcessingLimits.LimitCheck = True
                    bExtensionCheck = True
                Else
                    ' No fallback: the general license warning is shown.
                    sErr = gsWARNING_LICENSE_NOT_VALID
                    bExtensionCheck = False
                End If
            Else
                bExtensionCheck = True
            End If

            ' The allocation runs only when the license check allowed it.
            If bExtensionCheck = True Then

                '-----------------------------
                'run tool
                Call WindowNative.ShowMessage(gsMSG_RUNNING, sMsg, True)

                ' Only the opened source, output name and cell size are passed; the value field
                ' reaches the tool through the source opened with it.
                Dim pERRaster As RasterSource = DistanceTools.EuclideanAllocation(oInFeatureClass, sOutRasterName, dCellSize)

                If Not pERRaster Is Nothing Then

                    If ProcessingLimits.LimitCheck = True Then
                        ' Statistics are built only under the LimitCheck flag.
                        Call RasterPostProcessor.BuildStatistics(pERRaster)
                    End If

                    ' After closing, the log joins cell size and value field with ";", for example
                    ' 25 and ZONE give "25;ZONE", with the number formatted by the current
                    ' culture.
                    pERRaster.Close()

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'write the log file
                    Call WindowNative.WriteLog(sProcedureName, sInFeatureName, sOutRasterName, clsGlobal.cGlobalParameterName, _
                                   dCellSize.ToString & ";" & sValueField, "")

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'final output message
                    Call WindowNative.ShowMessage(gsSUCCESS_MSG, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    ' cSucceed only after a produced output has been closed and logged.
                    Return CInt(emErrorValue.cSucceed)
                Else
                    Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cFailed)
                End If
            Else
                ' A refused license ends here with cFailed.
                Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                Call WindowNative.ShowMessage(gsMSG_END, "", False)
                Return CInt(emErrorValue.cFailed)
            End If

        Catch ex As Exception
            Call WindowNative.ShowMessage(clsGlobal.gsGENERAL_ERROR & ex.Message & WindowNative.GetExceptionInfo(), sMsg, False)
            ' Any exception becomes cCriticalError.
            Return CInt(emErrorValue.cCriticalError)
        Finally
            oStopWatch.Stop()
            ' Collection is forced on every exit.
            GC.Collect()
        End Try

    End Function


    ''' <summary>
    ''' 
    ''' 0	Weighted Allocation succeeded.
    ''' 1	Weighted Allocation failed. Errors will be reported.
    ''' 1000098	Unknown error occured in the tool.
    ''' </summary>
    ''' <param name="sInFeatureName"></param>
    ''' <param name="sOutRasterName"></param>
    ''' <param name="dCellSize"></param>
    ''' <param name="sValueField"></param>
    ''' <returns></returns>
    Public Function WeightedVoronoiAllocation(ByVal sInFeatureName As String, _
                                              ByVal sOutRasterName As String, _
                                              ByVal dCellSize As Double, _
                                              ByVal sValueField As String, _
                                              ByVal sWeightField As String, _
                                              Optional ByVal dCutoff As Double = 0.0) As Integer

        '-----------------------------
        ' message strings
        Dim sProcedureName As String = "Weighted Voronoi Raster"

        '-----------------------------
        'error
        Dim sErr As String

        '-----------------------------
        'message
        Dim sMsg As String = ""
        ' Empty unless a license branch sets it.
        sErr = String.Empty

        '-----------------------------
        'stop watch
        Dim oStopWatch As New Stopwatch()

        ' Same validation and license sequence as the other allocation tools, followed by
        ' GeometryTools.WeightedVoronoiAllocation.
        Try

            '-----------------------------
            'stop watch
            oStopWatch.Reset()
            oStopWatch.Start()

            '-----------------------------
            'Get input featureClass 
            Dim oInFeatureClass As VectorSource = VectorSource.Open(sInFeatureName, sValueField, False)

            ' The source is opened with sValueField; Nothing ends the run.
            If oInFeatureClass Is Nothing Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NOT_FOUND & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'check record count
            Dim lFeatureCount As Long = oInFeatureClass.Layer.GetFeatureCount(1)
            ' At least one feature is required.
            If lFeatureCount = 0 Then
                Call WindowNative.ShowMessage(clsGlobal.gsINPUT_FEATURE_NO_RECORD & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-----------------------------
            'Check output raster
            If RasterSource.Exists(sOutRasterName) = True Then
                ' An existing output raster stops the run; the message text used here is
                ' gsOUTPUT_FEATURE_ALREADY_EXIST.
                Call WindowNative.ShowMessage(gsOUTPUT_FEATURE_ALREADY_EXIST & WindowNative.GetExceptionInfo(), sProcedureName, False)
                Return CInt(emErrorValue.cFailed)
            End If

            '-------------------------------
            'check license for raster analyst

            Call LicenseChecker.InitializeLicenses()

            Dim bExtensionCheck As Boolean

            ' The weighted status total must be exactly 10 to continue.
            If 2 * LicenseState.ProductStatus(5) + LicenseState.ProductStatus(2) + LicenseState.ProductStatus(9) <> 10 Then
                Dim bLicensedCheck As Boolean = LicenseChecker.CheckOutLicense(gsLICENSE_PRODUCT)
                sErr = gsWARNING_LICENSE_CHECHKOUT_FAILED
                bExtensionCheck = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetMachineCode()) Then
                If _allowFallback Then
                    ' Fallback continues the run and raises LimitCheck, so statistics follow the
                    ' tool.
                    ProcessingLimits.LimitCheck = True
                    bExtensionCheck = True
                Else
                    sErr = gsWARNING_LICENSE_NOT_VALID
                    bExtensionCheck = False
                End If
            Else
                bExtensionCheck = True
            End If

            ' The weighted allocation runs only when the license check allowed it.
            If bExtensionCheck = True Then

                '-----------------------------
                'run tool
                Call WindowNative.ShowMessage(gsMSG_RUNNING, sMsg, True)

                ' sWeightField, dCellSize and dCutoff go to the tool unchanged, with dCutoff 0.0
                ' when the caller omits it; sValueField is used only when opening the source.
                Dim oERWRaster As RasterSource = GeometryTools.WeightedVoronoiAllocation(oInFeatureClass, sOutRasterName, sWeightField, dCellSize, dCutoff)

                ' Nothing means no output raster was produced.
                If Not oERWRaster Is Nothing Then

                    If ProcessingLimits.LimitCheck = True Then
                        Call RasterPostProcessor.BuildStatistics(oERWRaster)
                    End If

                    ' The log joins cell size, value field, weight field and cutoff with ";", so
                    ' 10, ID, W and the default cutoff give "10;ID;W;0".
                    oERWRaster.Close()

                    ''''''''''''''''''''''''''''''''''''''''''''''
                    'write the log file
                    Call WindowNative.WriteLog(sProcedureName, sInFeatureName, sOutRasterName, clsGlobal.cGlobalParameterName, _
                                  dCellSize.ToString & ";" & sValueField & ";" & sWeightField & ";" & dCutoff.ToString, "")

                    '''''''''''''''''''''''''''''''''''''''''''''''
                    'final output message
                    Call WindowNative.ShowMessage(gsSUCCESS_MSG, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    ' cSucceed only after a produced output has been closed and logged.
                    Return CInt(emErrorValue.cSucceed)
                Else
                    Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                    Call WindowNative.ShowMessage(gsMSG_END, "", False)
                    Return CInt(emErrorValue.cFailed)
                End If
            Else
                ' A refused license ends here with the reason in sErr.
                Call WindowNative.ShowMessage(gsFAILED_MSG & sErr, sMsg, True)
                Call WindowNative.ShowMessage(gsMSG_END, "", False)
                Return CInt(emErrorValue.cFailed)
            End If

        Catch ex As Exception
            Call WindowNative.ShowMessage(clsGlobal.gsGENERAL_ERROR & ex.Message & WindowNative.GetExceptionInfo(), sMsg, False)
            ' Any exception becomes cCriticalError after the message is shown.
            Return CInt(emErrorValue.cCriticalError)
        Finally
            oStopWatch.Stop()
            ' The forced collection runs on every exit, including early validation failures.
            GC.Collect()
        End Try

    End Function


#End Region


End Class
End Namespace
