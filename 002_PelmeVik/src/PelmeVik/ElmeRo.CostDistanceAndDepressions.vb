' Runs six raster and path operations, each as a public function that returns 0 on success, 1 on a
' rejected input or an empty result, and 1000098 when an exception is caught. Every function
' follows the same order: open and check the inputs, refuse an output name that already exists,
' refresh and test the license state, optionally check the output path, then hand the work to
' ExtendedGridNeighbors or RadialTables. A successful result is post-processed when
' ProcessingLimits.FallbackActive is set, gets its spatial reference defined, and gets a metadata
' file. ProcessingLimits.FallbackActive is shared state that several functions set to True and
' none of them set back to False.
Imports System.IO
Imports System.Windows.Forms
Imports ETSCommonApp
Imports ETParser64.clsETParser
Imports PelmeVik.clsOptimizations
Imports PelmeVik.clsGlobals
Imports AppCore


Namespace PelmeVik
Partial Public Class ElmeRo

#Region "Private Variables"

#End Region

#Region "2 Source Distance"

    ''' <summary>
    ''' Builds an accumulated cost distance raster from the features of sInFeatureName. It returns 0
    ''' when the raster was produced and recorded, 1 when a check fails or the core call returns
    ''' Nothing, and 1000098 when an exception is caught. dCutoff defaults to 0 and is passed on
    ''' unchanged; unlike the raster versions below, this function does not replace 0 with a large
    ''' value.
    ''' </summary>
    Public Function CostDistanceSource(ByVal sInFeatureName As String, _
                                        ByVal sOutRasterName As String, _
                                        ByVal dCellSize As Double, _
                                        ByVal sWeightField As String, _
                                        Optional ByVal dCutoff As Double = 0) As Integer

        ' Gate for the processing step. It starts False and is set True only by the license
        ' branch, so any path that skips that branch leaves processing off.
        Dim CheckDevices As Boolean
        Dim sFunctionName As String = MODULE_NAME & " - clsElmeRo.CostDistanceSource"
        ' Holds the reason text appended to sMsgErrorCheckS when processing is refused. It stays
        ' empty when the license passed but the core call returned Nothing, so that error line
        ' then carries no reason.
        Dim jobResult As String = String.Empty
        Dim sFunctionShortName As String = "Accumulated Cost Distance- Source"
        Dim bWarningShown As Boolean
        Dim stopWatchTotalProcessing As New Stopwatch()

        Try

            stopWatchTotalProcessing.Reset()
            stopWatchTotalProcessing.Start()

            ' The layer is looked up together with the weight field, so a missing layer or a
            ' missing field both end here as Nothing and return 1 before any license work is done.
            Dim input As VectorSource = VectorSource.FindLayer(sInFeatureName, sWeightField, False)

            If input Is Nothing Then
                Dim sMsg As String = sMsgErrorOpeningInputs & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            ' A layer with zero features is rejected as well, because there would be no sources to
            ' measure distance from.
            Dim nFeatureCount As Long = input.Layer.GetFeatureCount(1)
            If nFeatureCount = 0 Then
                Dim sMsg As String = sMsgInFeatureEmptyS & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            ' An existing raster with the output name is never overwritten; the call stops with 1
            ' and leaves that raster untouched.
            If RasterSource.RasterExists(sOutRasterName) Then
                Dim sMsg As String = sMsgCheckOutputName & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            ' Refresh runs before LicenseState.Flags is read, so the test below sees the current
            ' state and not a value left over from an earlier call.
            LicenseChecker.Refresh()

            ' The weighted sum of the three flags must equal exactly 10. Any other sum shows a
            ' warning, stores the no-device reason and leaves processing off. The returned warning
            ' result is kept in bWarningShown but not used afterwards.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bWarningShown = LicenseChecker.ShowWarning(sMsgProcessingMode)
                jobResult = sMsgNoValidProcessingDevice
                CheckDevices = False
            Else
                ' When the flag sum passes but the machine key is not valid, processing can still
                ' go ahead, but only in fallback mode, and only when _allowFallback is True.
                If Not (LicenseHelper.IsKeyValid(LicenseHelper.GetMachineKey())) Then
                    If _allowFallback = True Then
                        ' Setting this shared flag makes the result be post-processed by
                        ' RasterPostProcessor.ApplyFallback below. Nothing in this file resets it,
                        ' so later calls also see it as True.
                        ProcessingLimits.FallbackActive = True
                        CheckDevices = True
                    Else
                        jobResult = sMsgProcessOutDEMExtent
                        CheckDevices = False
                    End If
                Else
                    CheckDevices = True
                End If
            End If

            If CheckDevices = True Then

                Call WindowNative.ReportMessage(sMsgStart, sFunctionName, True)
                ' The metadata content is tab-separated: cell size, weight field, cutoff. For
                ' example, 30, "W" and 0 give "30<tab>W<tab>0". Double.ToString follows the
                ' current culture, so 0.5 may be written as "0,5".
                Dim contentMD As String = dCellSize.ToString() & vbTab
                contentMD += sWeightField & vbTab
                contentMD += dCutoff.ToString()

                ' Only the layer, the output name, the cell size and the cutoff reach the core
                ' call. The weight field is used for the layer lookup and the metadata, but it is
                ' not passed here.
                Dim costdistanceSourceResult As RasterSource = ExtendedGridNeighbors.GetCostDistanceSource(input, sOutRasterName, dCellSize, dCutoff)

                If costdistanceSourceResult IsNot Nothing Then

                    ' The fallback step runs before the spatial reference is defined, so
                    ' DefineSpatialReference always acts on the final, post-processed raster.
                    If ProcessingLimits.FallbackActive Then
                        RasterPostProcessor.ApplyFallback(costdistanceSourceResult)
                    End If
                    Call costdistanceSourceResult.DefineSpatialReference()

                    'write MetaData
                    Call WindowNative.WriteMetaDataFile(sFunctionShortName, sInFeatureName, sOutRasterName, sMetaDataNote, contentMD, "")

                    Call WindowNative.ReportMessage(sMsgEnd, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 0
                Else
                    ' Reached when the core call returned Nothing. It reports the error together
                    ' with whatever is in jobResult and returns 1.
                    Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 1
                End If

            Else

                Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                Return 1

            End If

        Catch ex As Exception
            ' Any exception from the lookup, the license calls or the core call ends here. It is
            ' reported with the project info, and the method returns 1000098 instead of 1, so
            ' callers can tell a crash from a rejected input.
            Call WindowNative.ReportMessage(sMsgException & ex.Message & WindowNative.GetProjectInfo(), sFunctionName, False)
            Return 1000098
        Finally

            stopWatchTotalProcessing.Stop()
            ' The Finally block runs on every exit, including the early Return statements, so the
            ' stopwatch is stopped and a full garbage collection is forced even after a validation
            ' failure.
            System.GC.Collect()
        End Try

    End Function

#End Region

#Region "2 source Allocation"

    ''' <summary>
    ''' Builds an accumulated cost allocation raster. It uses the same checks, license gate and
    ''' return codes as CostDistanceSource, but it takes both a value field and a weight field.
    ''' </summary>
    Public Function CostAllocationSource(ByVal sInFeatureName As String, _
                                        ByVal sOutRasterName As String, _
                                        ByVal dCellSize As Double, _
                                        ByVal sValueField As String, _
                                        ByVal sWeightField As String, _
                                        Optional ByVal dCutoff As Double = 0) As Integer

        Dim CheckDevices As Boolean
        Dim sFunctionName As String = MODULE_NAME & " - clsElmeRo.CostAllocationSource"
        Dim jobResult As String = String.Empty
        Dim sFunctionShortName As String = "Accumulated Cost Allocation- Source"
        Dim bWarningShown As Boolean
        Dim stopWatchTotalProcessing As New Stopwatch()

        Try

            stopWatchTotalProcessing.Reset()
            stopWatchTotalProcessing.Start()

            ' The layer lookup here checks sValueField, not the weight field, so a missing value
            ' field is what makes the input Nothing.
            Dim input As VectorSource = VectorSource.FindLayer(sInFeatureName, sValueField, False)

            If input Is Nothing Then
                Dim sMsg As String = sMsgErrorOpeningInputs & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            Dim nFeatureCount As Long = input.Layer.GetFeatureCount(1)
            If nFeatureCount = 0 Then
                Dim sMsg As String = sMsgInFeatureEmptyS & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            If RasterSource.RasterExists(sOutRasterName) Then
                Dim sMsg As String = sMsgCheckOutputName & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            LicenseChecker.Refresh()

            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bWarningShown = LicenseChecker.ShowWarning(sMsgProcessingMode)
                jobResult = sMsgNoValidProcessingDevice
                CheckDevices = False
            Else
                If Not (LicenseHelper.IsKeyValid(LicenseHelper.GetMachineKey())) Then
                    If _allowFallback = True Then
                        ProcessingLimits.FallbackActive = True
                        CheckDevices = True
                    Else
                        jobResult = sMsgProcessOutDEMExtent
                        CheckDevices = False
                    End If
                Else
                    CheckDevices = True
                End If
            End If

            If CheckDevices = True Then

                Call WindowNative.ReportMessage(sMsgStart, sFunctionName, True)
                ' The metadata line has four tab-separated parts in this order: cell size, value
                ' field, weight field, cutoff.
                Dim contentMD As String = dCellSize.ToString() & vbTab
                contentMD += sValueField & vbTab
                contentMD += sWeightField & vbTab
                contentMD += dCutoff.ToString()

                ' The weight field is passed into the core call here, while the value field was
                ' used only for the layer lookup and the metadata.
                Dim costdistanceSourceResult As RasterSource = ExtendedGridNeighbors.GetCostAllocationSource(input, sOutRasterName, sWeightField, dCellSize, dCutoff)

                If costdistanceSourceResult IsNot Nothing Then

                    If ProcessingLimits.FallbackActive Then
                        ' The Boolean result of ApplyFallback is stored in temp but never checked,
                        ' so a failed post-process does not stop the function from returning 0.
                        Dim temp As Boolean = RasterPostProcessor.ApplyFallback(costdistanceSourceResult)
                    End If
                    Call costdistanceSourceResult.DefineSpatialReference()

                    'write MetaData
                    Call WindowNative.WriteMetaDataFile(sFunctionShortName, sInFeatureName, sOutRasterName, sMetaDataNote, contentMD, "")

                    Call WindowNative.ReportMessage(sMsgEnd, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 0
                Else
                    Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 1
                End If

            Else

                Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                Return 1

            End If

        Catch ex As Exception
            Call WindowNative.ReportMessage(sMsgException & ex.Message & WindowNative.GetProjectInfo(), sFunctionName, False)
            Return 1000098
        Finally

            stopWatchTotalProcessing.Stop()
            System.GC.Collect()
        End Try

    End Function

#End Region

#Region "Cost Distance (Raster Version)"

    ''' <summary>
    ''' Accumulates cost from the input features across a cost raster instead of across a fixed cell
    ''' size. This version validates the cost raster, turns a zero cutoff into Single.MaxValue, and
    ''' validates the output path before processing.
    ''' </summary>
    Public Function CostDistanceRaster(ByVal sInFeatureName As String, _
                                      ByVal sOutRasterName As String, _
                                      ByVal sCostRasterName As String, _
                                      Optional ByVal dCutoff As Double = 0) As Integer

        Dim CheckDevices As Boolean
        Dim sFunctionName As String = MODULE_NAME & " - clsElmeRo.CostAccumulatedDistanceRaster"
        Dim jobResult As String = String.Empty
        Dim sFunctionShortName As String = "Accumulated Cost Distance"
        Dim bWarningShown As Boolean
        Dim stopWatchTotalProcessing As New Stopwatch()

        Try

            stopWatchTotalProcessing.Reset()
            stopWatchTotalProcessing.Start()

            ' No attribute field is required, so an empty field name is passed and only the
            ' existence of the layer is checked.
            Dim input As VectorSource = VectorSource.FindLayer(sInFeatureName, "", False)

            If input Is Nothing Then
                Dim sMsg As String = sMsgErrorOpeningInputs & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            Dim nFeatureCount As Long = input.Layer.GetFeatureCount(1)
            If nFeatureCount = 0 Then
                Dim sMsg As String = sMsgInFeatureEmptyS & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If


            'InCostRaster checks
            Dim inputTauDemR As RasterSource = New RasterSource(sCostRasterName)
            ' Only band 0 of the cost raster is checked. Its NoData value must be greater than 0,
            ' so -9999 and 0 are both rejected with 1 before the license is consulted.
            Dim dfNoDataValueInput As Double = inputTauDemR.Bands(0).NoDataValue

            'Make sure that cost is always positive
            If dfNoDataValueInput <= 0 Then
                Dim sMsg As String = sMsgNoDataMustBePositive
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            ' The output-name check comes after the cost raster check, so a bad NoData value is
            ' reported first even when the output name also exists.
            If RasterSource.RasterExists(sOutRasterName) Then
                Dim sMsg As String = sMsgCheckOutputName & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            LicenseChecker.Refresh()

            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bWarningShown = LicenseChecker.ShowWarning(sMsgProcessingMode)
                jobResult = sMsgNoValidProcessingDevice
                CheckDevices = False
            Else
                If Not (LicenseHelper.IsKeyValid(LicenseHelper.GetMachineKey())) Then
                    If _allowFallback = True Then
                        ProcessingLimits.FallbackActive = True
                        CheckDevices = True
                    Else
                        jobResult = sMsgProcessOutDEMExtent
                        CheckDevices = False
                    End If
                Else
                    CheckDevices = True
                End If
            End If

            ' A cutoff of 0 means no limit, so it becomes Single.MaxValue; for example, 0 becomes
            ' about 3.4e38, while 500 stays 500. This runs even when the license check failed, but
            ' in that case the value is never used.
            If dCutoff = 0 Then
                dCutoff = Single.MaxValue '3.4028234663852886e+38
            End If

            If CheckDevices = True Then
                ' The output path is checked only after the license has passed. A failure turns
                ' processing off, and jobResult is handed to the validator so the error report can
                ' use it.
                If OutputPathValidator.Validate(sOutRasterName, jobResult) Then
                    CheckDevices = True
                Else
                    CheckDevices = False
                End If
            End If

            If CheckDevices = True Then
                Call WindowNative.ReportMessage(sMsgStart, sFunctionName, True)

                ' The opened cost raster object itself is passed to the core call, not its name.
                Dim costdistanceRResult As RasterSource = ExtendedGridNeighbors.GetCostDistanceRaster(input, sOutRasterName, inputTauDemR, dCutoff)

                If costdistanceRResult IsNot Nothing Then

                    If ProcessingLimits.FallbackActive Then
                        Dim temp As Boolean = RasterPostProcessor.ApplyFallback(costdistanceRResult)
                    End If
                    ' The metadata written next records dCutoff after the zero replacement, so a
                    ' caller who passed 0 sees the large Single.MaxValue in the file, not 0. The
                    ' cost raster name is recorded in the last argument.
                    Call costdistanceRResult.DefineSpatialReference()

                    'write MetaData
                    Call WindowNative.WriteMetaDataFile(sFunctionShortName, sInFeatureName, sOutRasterName, sMetaDataNote, dCutoff.ToString(), sCostRasterName)
                    Call WindowNative.ReportMessage(sMsgEnd, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 0
                Else
                    Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 1
                End If

            Else

                Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                Return 1

            End If

        Catch ex As Exception
            Call WindowNative.ReportMessage(sMsgException & ex.Message & WindowNative.GetProjectInfo(), sFunctionName, False)
            Return 1000098
        Finally

            stopWatchTotalProcessing.Stop()
            System.GC.Collect()
        End Try

    End Function

#End Region


#Region "Cost Allocation (Raster Version)"

    ''' <summary>
    ''' Allocates each cell of the cost raster to a source feature. It uses the same checks, cutoff
    ''' rule and path validation as CostDistanceRaster, and requires the value field to exist on the
    ''' input layer.
    ''' </summary>
    Public Function CostAllocationRaster(ByVal sInFeatureName As String, _
                                        ByVal sOutRasterName As String, _
                                        ByVal sCostRasterName As String, _
                                        ByVal sValueField As String, _
                                        Optional ByVal dCutoff As Double = 0) As Integer

        Dim CheckDevices As Boolean
        Dim sFunctionName As String = MODULE_NAME & " - clsElmeRo.CostAllocationRaster"
        Dim jobResult As String = String.Empty
        Dim sFunctionShortName As String = "Accumulated Cost Allocation"
        Dim bWarningShown As Boolean
        Dim stopWatchTotalProcessing As New Stopwatch()

        Try

            stopWatchTotalProcessing.Reset()
            stopWatchTotalProcessing.Start()

            ' sValueField is used to find the layer and is written to the metadata, but it is not
            ' an argument of GetCostAllocationRaster below.
            Dim input As VectorSource = VectorSource.FindLayer(sInFeatureName, sValueField, False)

            If input Is Nothing Then
                Dim sMsg As String = sMsgErrorOpeningInputs & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            Dim nFeatureCount As Long = input.Layer.GetFeatureCount(1)
            If nFeatureCount = 0 Then
                Dim sMsg As String = sMsgInFeatureEmptyS & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If


            'InCostRaster checks
            Dim inputTauDemR As RasterSource = New RasterSource(sCostRasterName)
            ' The same NoData rule as in CostDistanceRaster applies here: band 0 must have a
            ' NoData value greater than 0.
            Dim dfNoDataValueInput As Double = inputTauDemR.Bands(0).NoDataValue

            'Make sure that cost is always positive
            If dfNoDataValueInput <= 0 Then
                Dim sMsg As String = sMsgNoDataMustBePositive
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            If RasterSource.RasterExists(sOutRasterName) Then
                Dim sMsg As String = sMsgCheckOutputName & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            LicenseChecker.Refresh()

            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bWarningShown = LicenseChecker.ShowWarning(sMsgProcessingMode)
                jobResult = sMsgNoValidProcessingDevice
                CheckDevices = False
            Else
                If Not (LicenseHelper.IsKeyValid(LicenseHelper.GetMachineKey())) Then
                    If _allowFallback = True Then
                        ProcessingLimits.FallbackActive = True
                        CheckDevices = True
                    Else
                        jobResult = sMsgProcessOutDEMExtent
                        CheckDevices = False
                    End If
                Else
                    CheckDevices = True
                End If
            End If

            ' The zero cutoff is replaced here too, so 0 reaches the core call and the metadata as
            ' Single.MaxValue.
            If dCutoff = 0 Then
                dCutoff = Single.MaxValue '3.4028234663852886e+38
            End If

            If CheckDevices = True Then
                If OutputPathValidator.Validate(sOutRasterName, jobResult) Then
                    CheckDevices = True
                Else
                    CheckDevices = False
                End If
            End If

            If CheckDevices = True Then

                Call WindowNative.ReportMessage(sMsgStart, sFunctionName, True)

                ' The allocation is computed from the input layer, the opened cost raster and the
                ' cutoff; the output is written under sOutRasterName.
                Dim costallocationResult As RasterSource = ExtendedGridNeighbors.GetCostAllocationRaster(input, sOutRasterName, inputTauDemR, dCutoff)

                If costallocationResult IsNot Nothing Then

                    If ProcessingLimits.FallbackActive Then
                        Dim temp As Boolean = RasterPostProcessor.ApplyFallback(costallocationResult)
                    End If
                    ' The metadata content joins the value field and the cutoff with a tab, for
                    ' example "ZONE<tab>500"; the cost raster name goes in the last argument.
                    Call costallocationResult.DefineSpatialReference()

                    'write MetaData
                    Call WindowNative.WriteMetaDataFile(sFunctionShortName, sInFeatureName, sOutRasterName, sMetaDataNote, sValueField & vbTab & dCutoff.ToString(), sCostRasterName)
                    Call WindowNative.ReportMessage(sMsgEnd, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 0
                Else
                    Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 1
                End If

            Else

                Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                Return 1

            End If

        Catch ex As Exception
            Call WindowNative.ReportMessage(sMsgException & ex.Message & WindowNative.GetProjectInfo(), sFunctionName, False)
            Return 1000098
        Finally

            stopWatchTotalProcessing.Stop()
            System.GC.Collect()
        End Try

    End Function

#End Region

#Region "Cost Path  (Raster Version)"

    ''' <summary>
    ''' Traces least-cost paths from source features to destination features across a cost raster,
    ''' and writes the paths to a vector layer. Both layers must hold their ID fields and at least
    ''' one feature. In fallback mode, this function caps the raster size instead of setting
    ''' ProcessingLimits.FallbackActive.
    ''' </summary>
    Public Function CostPathRaster(ByVal sInFeatureName As String, _
                                        ByVal sDestFeatureName As String, _
                                        ByVal sCostRasterName As String, _
                                        ByVal sOutLayer As String, _
                                        ByVal sSourceIDField As String, _
                                        ByVal sDestIDField As String, _
                                        Optional ByVal dCutoff As Double = 0) As Integer

        Dim CheckDevices As Boolean
        Dim sFunctionName As String = MODULE_NAME & " - clsElmeRo.CostPathRaster"
        Dim jobResult As String = String.Empty
        Dim sFunctionShortName As String = "Cost Path"
        Dim bWarningShown As Boolean
        Dim stopWatchTotalProcessing As New Stopwatch()

        Try

            stopWatchTotalProcessing.Reset()
            stopWatchTotalProcessing.Start()

            ' Source lookup failures use the ID-specific messages, because here the field is the
            ' source ID field and not a weight or value field.
            Dim input As VectorSource = VectorSource.FindLayer(sInFeatureName, sSourceIDField, False)
            If input Is Nothing Then
                Dim sMsg As String = sMsgErrorOpeningInputsID & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            Dim nFeatureCount As Long = input.Layer.GetFeatureCount(1)
            If nFeatureCount = 0 Then
                Dim sMsg As String = sMsgInFeatureEmptySIDS & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            ' The destination layer passes through the same lookup and empty check as the source
            ' layer, using its own ID field and messages.
            Dim inputDest As VectorSource = VectorSource.FindLayer(sDestFeatureName, sDestIDField, False)
            If inputDest Is Nothing Then
                Dim sMsg As String = sMsgErrorOpeningDestID & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            ' nFeatureCount is reused for the destination count; the source count has already been
            ' checked and is no longer needed.
            nFeatureCount = inputDest.Layer.GetFeatureCount(1)
            If nFeatureCount = 0 Then
                Dim sMsg As String = sMsgDestEmptyS & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If


            'InCostRaster checks
            Dim inputTauDemR As RasterSource = New RasterSource(sCostRasterName)
            Dim dfNoDataValueInput As Double = inputTauDemR.Bands(0).NoDataValue

            'Make sure that cost is always positive
            If dfNoDataValueInput <= 0 Then
                Dim sMsg As String = sMsgNoDataMustBePositive
                ' When the NoData value is rejected, the message is reported under a separate
                ' short title rather than under sFunctionShortName.
                Dim sMsgShort As String = sMsgNoDataMustBePositiveOther
                Call WindowNative.ReportMessage(sMsg, sMsgShort, False)
                Return 1
            End If

            ' The output here is a vector layer, so its existence is tested with
            ' VectorSource.LayerExists and LAYER_PROGIS_KEYWORD instead of
            ' RasterSource.RasterExists.
            If VectorSource.LayerExists(sOutLayer, LAYER_PROGIS_KEYWORD) Then
                Dim sMsg As String = sMsgCheckOutputName & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            LicenseChecker.Refresh()

            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bWarningShown = LicenseChecker.ShowWarning(sMsgProcessingMode)
                jobResult = sMsgNoValidProcessingDevice
                CheckDevices = False
            Else
                If Not (LicenseHelper.IsKeyValid(LicenseHelper.GetMachineKey())) Then
                    If _allowFallback = True Then
                        ' In fallback mode this function does not set FallbackActive. Instead it
                        ' refuses rasters with more cells than ProcessingLimits.MaxCellCount: for
                        ' example, a 5000 by 4000 raster has 20,000,000 cells and passes only when
                        ' MaxCellCount is at least that. The product is held in an Integer.
                        Dim nCellCount As Integer = inputTauDemR.Width * inputTauDemR.Height
                        If nCellCount > ProcessingLimits.MaxCellCount Then
                            ' The refusal reason is built as text: the message, then the limit,
                            ' then the closing message.
                            jobResult = sMsgTooManyCells & ProcessingLimits.MaxCellCount.ToString() & sMsgTooManyCellsEnd
                            CheckDevices = False
                        Else
                            CheckDevices = True
                        End If
                    Else
                        jobResult = sMsgProcessOutDEMExtent
                        CheckDevices = False
                    End If
                Else
                    CheckDevices = True
                End If
            End If

            ' A zero cutoff is replaced with Single.MaxValue, as in the raster versions above.
            If dCutoff = 0 Then
                dCutoff = Single.MaxValue '3.4028234663852886e+38
            End If

            ' No OutputPathValidator check is made before the path search in this function.
            If CheckDevices = True Then

                Call WindowNative.ReportMessage(sMsgStart, sFunctionName, True)
                ' The metadata is tab-separated: source ID field, destination ID field, then the
                ' cutoff after the zero replacement.
                Dim contentMD As String = sSourceIDField & vbTab
                contentMD += sDestIDField & vbTab
                contentMD += dCutoff.ToString()

                ' Both layers and the opened cost raster go to GetCostPath, which returns the new
                ' vector layer, or Nothing on failure.
                Dim costpathResult As VectorSource = ExtendedGridNeighbors.GetCostPath(input, inputDest, inputTauDemR, sOutLayer, dCutoff)

                If costpathResult IsNot Nothing Then

                    ' The layer is disposed before its data source, which releases the written
                    ' output before the metadata is written and before the call returns. No
                    ' fallback post-processing or spatial reference step is applied to this vector
                    ' result.
                    costpathResult.Layer.Dispose()
                    costpathResult.DataSource.Dispose()

                    'write MetaData
                    Call WindowNative.WriteMetaDataFile(sFunctionShortName, sInFeatureName, sOutLayer, sMetaDataNote, contentMD, sDestFeatureName)
                    Call WindowNative.ReportMessage(sMsgEnd, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 0
                Else
                    Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 1
                End If

            Else

                Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                Return 1

            End If

        Catch ex As Exception
            Call WindowNative.ReportMessage(sMsgException & ex.Message & WindowNative.GetProjectInfo(), sFunctionName, False)
            Return 1000098
        Finally

            stopWatchTotalProcessing.Stop()
            System.GC.Collect()
        End Try

    End Function

#End Region

#Region "Find No Flow Areas"

    ''' <summary>
    ''' Finds areas of an input raster that have no flow, and writes them to a new raster. The same
    ''' license gate is used, but with reason messages of its own, and the work is done by
    ''' RadialTables instead of ExtendedGridNeighbors.
    ''' </summary>
    Public Function FindNoFlowAreas(ByVal sRasterIn As String, _
                                    ByVal sRasterOut As String) As Integer

        Dim CheckDevices As Boolean
        Dim sFunctionName As String = MODULE_NAME & " - clsElmeRo.FindNoFlowAreas"
        Dim jobResult As String = String.Empty
        Dim sFunctionShortName As String = "Find No Flow Areas"
        Dim bWarningShown As Boolean
        Dim stopWatchTotalProcessing As New Stopwatch()

        Try

            stopWatchTotalProcessing.Reset()
            stopWatchTotalProcessing.Start()

            ' The input is opened by name with no further validation here; no NoData or feature
            ' checks apply to this operation.
            Dim input As RasterSource = New RasterSource(sRasterIn)
            If input Is Nothing Then
                Dim sMsg As String = sMsgErrorInTauDem & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            If RasterSource.RasterExists(sRasterOut) Then
                Dim sMsg As String = sMsgCheckOutputName & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            LicenseChecker.Refresh()

            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bWarningShown = LicenseChecker.ShowWarning(sMsgProcessingMode)
                ' This operation and FillDepressions use the TauDem variants of the refusal
                ' messages, so the reason text differs from the cost functions even though the
                ' checks are the same.
                jobResult = sMsgNoValidProcessingDeviceTauDem
                CheckDevices = False
            Else
                If Not (LicenseHelper.IsKeyValid(LicenseHelper.GetMachineKey())) Then
                    If _allowFallback = True Then
                        ProcessingLimits.FallbackActive = True
                        CheckDevices = True
                    Else
                        jobResult = sMsgProcessOutDEMExtentTauDem
                        CheckDevices = False
                    End If
                Else
                    CheckDevices = True
                End If
            End If

            If CheckDevices = True Then
                ' The output path is validated only after the license has passed; a failure keeps
                ' processing off.
                If OutputPathValidator.Validate(sRasterOut, jobResult) Then
                    CheckDevices = True
                Else
                    CheckDevices = False
                End If
            End If

            If CheckDevices = True Then
                Call WindowNative.ReportMessage(sMsgStart, sFunctionName, True)

                ' The operation reads the input raster and writes the result under sRasterOut.
                Dim findNoFlowAreasResult As RasterSource = RadialTables.RunNoFlowRasterOperation(input, sRasterOut)

                ' DefineSpatialReference is called on the input raster before the result is
                ' checked, so it runs even when the operation returned Nothing. Its Boolean result
                ' is not used.
                Dim temp As Boolean = input.DefineSpatialReference()

                If findNoFlowAreasResult IsNot Nothing Then

                    If ProcessingLimits.FallbackActive Then
                        Dim bApplied As Boolean = RasterPostProcessor.ApplyFallback(findNoFlowAreasResult)
                    End If

                    ' After any fallback post-processing, the result gets its spatial reference,
                    ' and its metadata is written with empty content and no extra input.
                    findNoFlowAreasResult.DefineSpatialReference()

                    'write MetaData
                    Call WindowNative.WriteMetaDataFile(sFunctionShortName, sRasterIn, sRasterOut, sMetaDataNote, "", "")
                    Call WindowNative.ReportMessage(sMsgEnd, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 0
                Else
                    Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 1
                End If

            Else

                Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                Return 1

            End If

        Catch ex As Exception
            Call WindowNative.ReportMessage(sMsgException & ex.Message & WindowNative.GetProjectInfo(), sFunctionName, False)
            Return 1000098
        Finally

            stopWatchTotalProcessing.Stop()
            System.GC.Collect()
        End Try

    End Function

#End Region

#Region "Fill Depressions"

    ''' <summary>
    ''' Fills the depressions of an input raster and writes the result to a new raster. It follows
    ''' the same steps and returns the same codes as FindNoFlowAreas.
    ''' </summary>
    Public Function FillDepressions(ByVal sRasterIn As String, _
                                    ByVal sRasterOut As String) As Integer

        Dim CheckDevices As Boolean
        Dim sFunctionName As String = MODULE_NAME & " - clsElmeRo.FillDepressions"
        Dim jobResult As String = String.Empty
        Dim sFunctionShortName As String = "Fill Depressions"
        Dim bWarningShown As Boolean
        Dim stopWatchTotalProcessing As New Stopwatch()

        Try

            stopWatchTotalProcessing.Reset()
            stopWatchTotalProcessing.Start()

            ' The input raster is opened directly by name, so its existence is only tested
            ' indirectly, through any exception the later calls raise.
            Dim input As RasterSource = New RasterSource(sRasterIn)
            If input Is Nothing Then
                Dim sMsg As String = sMsgErrorInTauDem & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            If RasterSource.RasterExists(sRasterOut) Then
                Dim sMsg As String = sMsgCheckOutputName & WindowNative.GetProjectInfo()
                Call WindowNative.ReportMessage(sMsg, sFunctionShortName, False)
                Return 1
            End If

            LicenseChecker.Refresh()

            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bWarningShown = LicenseChecker.ShowWarning(sMsgProcessingMode)
                ' The TauDem variants of the refusal messages apply here as well.
                jobResult = sMsgNoValidProcessingDeviceTauDem
                CheckDevices = False
            Else
                If Not (LicenseHelper.IsKeyValid(LicenseHelper.GetMachineKey())) Then
                    If _allowFallback = True Then
                        ProcessingLimits.FallbackActive = True
                        CheckDevices = True
                    Else
                        jobResult = sMsgProcessOutDEMExtentTauDem
                        CheckDevices = False
                    End If
                Else
                    CheckDevices = True
                End If
            End If

            If CheckDevices = True Then
                ' Path validation happens after the license check and before any processing
                ' starts.
                If OutputPathValidator.Validate(sRasterOut, jobResult) Then
                    CheckDevices = True
                Else
                    CheckDevices = False
                End If
            End If

            If CheckDevices = True Then
                Call WindowNative.ReportMessage(sMsgStart, sFunctionName, True)

                ' RunPitRemoveRasterOperation does the filling; its return value decides between
                ' success and the error branch.
                Dim fillDepressionsResult As RasterSource = RadialTables.RunPitRemoveRasterOperation(input, sRasterOut)

                ' As in FindNoFlowAreas, the input raster's spatial reference is defined whether
                ' or not the operation succeeded.
                Dim temp As Boolean = input.DefineSpatialReference()

                If fillDepressionsResult IsNot Nothing Then

                    If ProcessingLimits.FallbackActive Then
                        ' The fallback post-processing result is stored but not checked, so the
                        ' function can return 0 even if that step failed.
                        Dim bApplied As Boolean = RasterPostProcessor.ApplyFallback(fillDepressionsResult)
                    End If

                    ' The Boolean from DefineSpatialReference is kept in result but not checked
                    ' before the metadata is written and 0 is returned.
                    Dim result As Boolean = fillDepressionsResult.DefineSpatialReference()

                    'write MetaData
                    Call WindowNative.WriteMetaDataFile(sFunctionShortName, sRasterIn, sRasterOut, sMetaDataNote, "", "")
                    Call WindowNative.ReportMessage(sMsgEnd, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 0
                Else
                    Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                    Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                    Return 1
                End If

            Else

                Call WindowNative.ReportMessage(sMsgErrorCheckS & jobResult, sFunctionName, True)
                Call WindowNative.ReportMessage(sMsgSeparatorLine, "", False)
                Return 1

            End If

        Catch ex As Exception
            Call WindowNative.ReportMessage(sMsgException & ex.Message & WindowNative.GetProjectInfo(), sFunctionName, False)
            Return 1000098
        Finally

            stopWatchTotalProcessing.Stop()
            System.GC.Collect()
        End Try

    End Function

#End Region

End Class

End Namespace
