' Turns input rasters into derived outputs: D8 and D-infinity flow direction and accumulation
' rasters, stream rasters, Strahler order and stream link rasters, and an outlet feature file.
' Each public entry point opens its inputs with RasterSource, clears or refuses an existing
' output, runs a key check, then passes the open datasets to DirectionTables, AngleDirectionTables
' or BitTables, which write and return the result. Every entry point returns 0 on success, 1 on a
' handled failure and 1000098 when an exception is caught, and logs through
' WindowNative.WriteToLog. ProcessingLimits.savesettings is shared state: the key fallback sets
' it, later outputs go through RasterPostProcessor.ClrTblPtr while it is True, and nothing here
' resets it.
Imports System.IO
Imports System.Drawing.Imaging
Imports OSGeo.OGR
Imports OSGeo.OSR
Imports OSGeo.GDAL
Imports AppCore

Namespace PelmeVik
Partial Public Class ElmeRo

    ''' <summary>
    ''' Builds a D8 flow-direction raster at sRasterOut from sRasterIn through
    ''' DirectionTables.dfl_fdr1. It returns 0 once the output is written, closed and recorded, 1
    ''' when a check or the builder fails, and 1000098 for a caught exception.
    ''' </summary>
    Public Function FlowDirectionD8(ByVal sRasterIn As String, ByVal sRasterOut As String) As Integer

        Dim sMod As String = "FlowDirectionD8"
        Dim sMsg As String 'general output message
        ' sErr holds the reason logged after "Failure! ". It stays empty unless the key branch, or
        ' a callee that receives it, fills it in, so a failure can log just "Failure! ".
        Dim sErr As String = String.Empty
        ' procString labels the log lines from the build step on. Earlier validation lines are
        ' labelled with sMod instead.
        Dim procString As String = "Finished Flow Direction D8"

        ' The stopwatch starts here and is stopped in Finally, so it covers the whole call on
        ' every exit path.
        Dim swTot As New Stopwatch
        Try

            swTot.Reset()
            swTot.Start()

            Dim rsIn As New RasterSource(sRasterIn)
            If rsIn Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If

            'delete output if selected by user
            If RasterSource.DeleteIfSelected(sRasterOut) = True Then
                ' A True result from DeleteIfSelected means the existing output was not cleared.
                ' The run stops with 1 before any key work or computation, so an old file at
                ' sRasterOut is never silently mixed with a new one.
                sMsg = "Cannot overwrite " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If

            ' Init runs before the Select below reads LicenseState.nZs, so the sum is taken after
            ' initialisation.
            Call LicenseChecker.Init()

            Dim bIsW As Boolean
            Dim bIsWrite As Boolean
            ' nZs(5) is weighted twice. Only a total of exactly 10 reaches key validation; any
            ' other total opens the dialog through LicenseChecker.SHOW and leaves bIsW False.
            Select Case (2 * LicenseState.nZs(5)) + LicenseState.nZs(2) + LicenseState.nZs(9)
                Case 10
                    ' An invalid key is tolerated only when _allowFallback is set. The run then
                    ' continues, but savesettings is raised so the output later passes through
                    ' RasterPostProcessor.ClrTblPtr.
                    If LicenseHelper.IsValid(LicenseHelper.GetKey()) = False Then
                        If _allowFallback Then
                            ProcessingLimits.savesettings = True
                            bIsW = True
                        Else
                            sErr = "License is not valid"
                            bIsW = False
                        End If
                    Else
                        bIsW = True
                    End If
                Case Else
                    bIsWrite = LicenseChecker.SHOW("License")
                    sErr = "Output directory is not writeable: "
                    bIsW = False
            End Select

            bIsW = True

            If bIsW = True Then
                ' OutputPathValidator.DoesDirExist is asked about sRasterOut and also receives
                ' sErr. When it returns False, the build is skipped and sErr supplies the logged
                ' reason.
                If OutputPathValidator.DoesDirExist(sRasterOut, sErr) = True Then
                    bIsW = True
                Else
                    bIsW = False
                End If
            End If

            If bIsW = True Then

                ' sPreamble is logged before the build and is passed again to WindowNative.XML
                ' once the output exists.
                Dim sPreamble As String = "Creating output raster: "
                Dim rsFdr As RasterSource = Nothing

                Call WindowNative.WriteToLog(sPreamble, procString, True)

                ' dfl_fdr1 reads rsIn and writes sRasterOut, returning the new RasterSource or
                ' Nothing. The input is closed straight after either result, so its dataset is
                ' released before the output is post-processed.
                rsFdr = DirectionTables.dfl_fdr1(rsIn, sRasterOut)
                Call rsIn.CloseDataset()

                If rsFdr IsNot Nothing Then

                    ' ClrTblPtr runs only while savesettings is True. That flag is set by the
                    ' fallback branch of this or any earlier call in the same process.
                    If ProcessingLimits.savesettings = True Then
                        bIsWrite = RasterPostProcessor.ClrTblPtr(rsFdr)
                    End If

                    ' The output is closed before the run is recorded and success is logged, so
                    ' the file on disk is complete when it is reported.
                    Call rsFdr.CloseDataset()
                    Call WindowNative.XML(sMod, sRasterIn, sRasterOut, sPreamble, "", "")
                    Call WindowNative.WriteToLog("Success!", procString, True)
                    Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                    Return 0
                End If

                ' This is reached only when the builder returned Nothing after all checks passed.
                sMsg = "Failure! " & sErr
                Call WindowNative.WriteToLog(sMsg, procString, True)
                Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                Return 1
            End If

            ' This is reached when the key check or the directory check left bIsW False; no output
            ' was attempted.
            sMsg = "Failure! " & sErr
            Call WindowNative.WriteToLog(sMsg, procString, True)
            Call WindowNative.WriteToLog("ETS processing time: ", "", False)

            Return 1

        Catch ex As Exception
            ' A caught exception returns 1000098 rather than 1, so a caller can tell an unexpected
            ' error from a handled refusal.
            sMsg = "Error in " & ex.Message & WindowNative.LogAMes()
            Call WindowNative.WriteToLog(sMsg, procString, False)
            Return 1000098

        Finally

            ' Finally runs after every Return above as well as after the Catch.
            swTot.Stop()
            ' A full collection runs after every call, so wrapper objects dropped during the run
            ' are reclaimed before control returns.
            Call GC.Collect()

        End Try

    End Function

    ''' <summary>
    ''' Same sequence as the flow-direction entry point, with DirectionTables.dfl_fac1 as the
    ''' builder. Outcomes: 0 when the accumulation raster is written, 1 for a refused or failed
    ''' step, 1000098 for an exception.
    ''' </summary>
    Public Function FlowAccumulationD8(ByVal sRasterIn As String, ByVal sRasterOut As String) As Integer

        Dim sMod As String = "FlowAccumulationD8"
        Dim sMsg As String = ""
        Dim sErr As String = String.Empty
        Dim procString As String = "Finished Flow Accumulation D8"
        Dim swTot As New Stopwatch
        Try

            swTot.Reset()
            swTot.Start()

            Dim rsIn As New RasterSource(sRasterIn)
            If rsIn Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)

                Return 1
            End If

            'delete output if selected by user
            If RasterSource.DeleteIfSelected(sRasterOut) = True Then
                ' The existing output is removed before any other work. If removal is refused, the
                ' run ends at once with 1.
                sMsg = "Cannot overwrite " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)

                Return 1
            End If

            Call LicenseChecker.Init()

            Dim bIsW As Boolean
            Dim bIsWrite As Boolean
            ' The same weighted total decides the branch here. Only 10 leads to key validation;
            ' anything else shows the dialog and fails with the logged reason.
            Select Case (2 * LicenseState.nZs(5)) + LicenseState.nZs(2) + LicenseState.nZs(9)
                Case 10
                    If LicenseHelper.IsValid(LicenseHelper.GetKey()) = False Then
                        ' The fallback lets an invalid key through but sets savesettings. That
                        ' causes ClrTblPtr to run on this output and on outputs of later calls.
                        If _allowFallback Then
                            ProcessingLimits.savesettings = True
                            bIsW = True
                        Else
                            sErr = "License is not valid"
                            bIsW = False
                        End If
                    Else
                        bIsW = True
                    End If
                Case Else
                    bIsWrite = LicenseChecker.SHOW("License")
                    sErr = "Output directory is not writeable: "
                    bIsW = False
            End Select

            ' The directory check runs only if the key step passed, so a key failure is reported
            ' with the key branch's sErr, not the directory's.
            If bIsW = True Then
                If OutputPathValidator.DoesDirExist(sRasterOut, sErr) = True Then
                    bIsW = True
                Else
                    bIsW = False
                End If
            End If

            If bIsW = True Then

                Dim sPreamble As String = "Creating output raster: "
                Dim rsFac As RasterSource = Nothing

                Call WindowNative.WriteToLog(sPreamble, procString, True)

                ' dfl_fac1 is handed the open input and the output path. A Nothing result sends
                ' control to the failure log below instead of the success branch.
                rsFac = DirectionTables.dfl_fac1(rsIn, sRasterOut)
                Call rsIn.CloseDataset()

                If rsFac IsNot Nothing Then

                    If ProcessingLimits.savesettings = True Then
                        bIsWrite = RasterPostProcessor.ClrTblPtr(rsFac)
                    End If

                    Call rsFac.CloseDataset()
                    ' The two empty arguments mean this operation records no threshold and no
                    ' secondary raster.
                    Call WindowNative.XML(sMod, sRasterIn, sRasterOut, sPreamble, "", "")
                    Call WindowNative.WriteToLog("Success!", procString, True)
                    Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                    Return 0
                End If

                ' The builder produced nothing. sErr still holds whatever the checks left, often
                ' empty, so the log can read just "Failure! ".
                sMsg = "Failure! " & sErr
                Call WindowNative.WriteToLog(sMsg, procString, True)
                Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                Return 1
            End If

            sMsg = "Failure! " & sErr
            Call WindowNative.WriteToLog(sMsg, procString, True)
            Call WindowNative.WriteToLog("ETS processing time: ", "", False)

            Return 1


        Catch ex As Exception
            sMsg = "Error in " & ex.Message & WindowNative.LogAMes()
            Call WindowNative.WriteToLog(sMsg, procString, False)

            ' Any exception from opening, checking or building lands here, after the output may
            ' already have been deleted by DeleteIfSelected.
            Return 1000098

        Finally

            swTot.Stop()

            Call GC.Collect()

        End Try

    End Function

    ''' <summary>
    ''' Builds a D-infinity flow-direction raster through AngleDirectionTables.dfl_fdr_dinfX,
    ''' following the same open, clear, key, directory, build and record order as the D8 version.
    ''' </summary>
    Public Function FlowDirectionDinf(ByVal sRasterIn As String, ByVal sRasterOut As String) As Integer

        Dim sMod As String = "FlowDirectionDinf"
        Dim sMsg As String 'general output message
        Dim sErr As String = String.Empty
        Dim procString As String = "Finished Flow Direction d-infinity"

        Dim swTot As New Stopwatch
        Try

            swTot.Reset()
            swTot.Start()

            Dim rsIn As New RasterSource(sRasterIn)
            If rsIn Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If

            'delete output if selected by user
            If RasterSource.DeleteIfSelected(sRasterOut) = True Then
                ' Clearing the output happens before the key check, so a key failure can still
                ' leave sRasterOut removed.
                sMsg = "Cannot overwrite " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If

            Call LicenseChecker.Init()

            Dim bIsW As Boolean
            Dim bIsWrite As Boolean

            ' The branch key is the weighted LicenseState total. Only 10 proceeds to key
            ' validation; every other value routes through LicenseChecker.SHOW and ends with bIsW
            ' False.
            Select Case (2 * LicenseState.nZs(5)) + LicenseState.nZs(2) + LicenseState.nZs(9)
                Case 10
                    If LicenseHelper.IsValid(LicenseHelper.GetKey()) = False Then
                        If _allowFallback Then
                            ProcessingLimits.savesettings = True
                            bIsW = True
                        Else
                            sErr = "License is not valid"
                            bIsW = False
                        End If
                    Else
                        bIsW = True
                    End If
                Case Else
                    bIsWrite = LicenseChecker.SHOW("License")
                    sErr = "Output directory is not writeable: "
                    bIsW = False
            End Select

            If bIsW = True Then
                ' bIsW is overwritten with the directory result, so both the key step and this
                ' check must pass before the build.
                If OutputPathValidator.DoesDirExist(sRasterOut, sErr) = True Then
                    bIsW = True
                Else
                    bIsW = False
                End If
            End If

            If bIsW = True Then

                Dim sPreamble As String = "Creating output raster: "
                Dim rsFdr As RasterSource = Nothing

                Call WindowNative.WriteToLog(sPreamble, procString, True)

                ' dfl_fdr_dinfX returns the written raster or Nothing. Closing rsIn afterwards
                ' does not depend on that result.
                rsFdr = AngleDirectionTables.dfl_fdr_dinfX(rsIn, sRasterOut)
                Call rsIn.CloseDataset()

                If rsFdr IsNot Nothing Then

                    If ProcessingLimits.savesettings = True Then
                        bIsWrite = RasterPostProcessor.ClrTblPtr(rsFdr)
                    End If

                    ' The dataset is closed before WindowNative.XML and the success log, mirroring
                    ' the other entry points.
                    Call rsFdr.CloseDataset()
                    Call WindowNative.XML(sMod, sRasterIn, sRasterOut, sPreamble, "", "")
                    Call WindowNative.WriteToLog("Success!", procString, True)
                    Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                    Return 0
                End If

                sMsg = "Failure! " & sErr
                Call WindowNative.WriteToLog(sMsg, procString, True)
                Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                Return 1
            End If

            sMsg = "Failure! " & sErr
            Call WindowNative.WriteToLog(sMsg, procString, True)
            Call WindowNative.WriteToLog("ETS processing time: ", "", False)

            Return 1

        Catch ex As Exception
            sMsg = "Error in " & ex.Message & WindowNative.LogAMes()
            Call WindowNative.WriteToLog(sMsg, procString, False)

            ' 1000098 is the shared exception code of every entry point in this class.
            Return 1000098

        Finally

            swTot.Stop()

            Call GC.Collect()

        End Try

    End Function

    ''' <summary>
    ''' Builds a D-infinity accumulation raster. When sRasterD8 names a raster, that raster and
    ''' dThreshhold go to dfl_fac_dinfX2; otherwise dfl_fac_dinfX uses sRasterIn alone. The optional
    ''' raster must match the input's projection and pixel width, or the call fails with 1.
    ''' </summary>
    Function FlowAccumulationDinf(ByVal sRasterIn As String, ByVal sRasterOut As String,
                                  Optional ByVal dThreshhold As Integer = 0, Optional ByVal sRasterD8 As String = "") As Integer

        Dim sMod As String = "FlowAccumulationDinf"
        Dim sMsg As String 'general output message
        Dim sErr As String = String.Empty
        Dim procString As String = "Finished Flow Accumulation d-infinity"

        Dim swTot As New Stopwatch
        Try

            swTot.Reset()
            swTot.Start()

            Dim rsIn As New RasterSource(sRasterIn)
            If rsIn Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If

            'delete output if selected by user
            If RasterSource.DeleteIfSelected(sRasterOut) = True Then
                sMsg = "Cannot overwrite " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)

                Return 1
            End If

            'this is optional; if set to "" then do not use accumulation threshhold option
            Dim vraD8 As RasterSource

            ' An empty sRasterD8, which is the default, turns the threshold option off. vraD8
            ' stays Nothing, and that later selects the single-input builder.
            If sRasterD8 = String.Empty Then
                vraD8 = Nothing
            Else
                vraD8 = New RasterSource(sRasterD8)

                ' Both spatial references are read so SameProjection can compare them before any
                ' output is touched.
                Dim pSRfull As SpatialReference = rsIn.SpatialReference
                Dim pSRd8 As SpatialReference = vraD8.SpatialReference

                Dim pCt As CoordinateTransformation = Nothing

                ' Only the Boolean result is used; pCt is passed to satisfy the call and is not
                ' read afterwards.
                Dim bIsSameProj As Boolean = SpatialReferenceHelper.SameProjection(pSRfull, pSRd8, pCt)
                If bIsSameProj = False Then
                    sMsg = "Upstream and local DEM projections must be the same! " & WindowNative.LogAMes()
                    Call WindowNative.WriteToLog(sMsg, sMod, False)
                    Return 1
                End If

                ' Pixel widths must be exactly equal. For example, 30 against 30.0001 is refused,
                ' because the comparison is exact, not within a tolerance.
                If rsIn.PixelWidth <> vraD8.PixelWidth Then
                    sMsg = "Upstream and local DEM must have same cell size! " & WindowNative.LogAMes()
                    Call WindowNative.WriteToLog(sMsg, sMod, False)
                    Return 1
                End If
            End If

            Call LicenseChecker.Init()

            Dim bIsW As Boolean
            Dim bIsWrite As Boolean

            ' The key check runs only after the optional raster has been validated, so a
            ' projection or cell-size mismatch returns 1 without reaching LicenseChecker.
            Select Case (2 * LicenseState.nZs(5)) + LicenseState.nZs(2) + LicenseState.nZs(9)
                Case 10
                    If LicenseHelper.IsValid(LicenseHelper.GetKey()) = False Then
                        If _allowFallback Then
                            ProcessingLimits.savesettings = True
                            bIsW = True
                        Else
                            sErr = "License is not valid"
                            bIsW = False
                        End If
                    Else
                        bIsW = True
                    End If
                Case Else
                    bIsWrite = LicenseChecker.SHOW("License")
                    sErr = "Output directory is not writeable: "
                    bIsW = False
            End Select

            If bIsW = True Then
                If OutputPathValidator.DoesDirExist(sRasterOut, sErr) = True Then
                    bIsW = True
                Else
                    bIsW = False
                End If
            End If

            If bIsW = True Then

                Dim sPreamble As String = "Creating output raster: "
                Dim rsFac As RasterSource = Nothing

                Call WindowNative.WriteToLog(sPreamble, procString, True)

                ' The builder is chosen by vraD8 alone. With no D8 raster, dThreshhold is ignored
                ' even if non-zero.
                If vraD8 Is Nothing Then
                    rsFac = AngleDirectionTables.dfl_fac_dinfX(rsIn, sRasterOut)
                Else
                    ' dfl_fac_dinfX2 receives the threshold and the already-open D8 source
                    ' together with the main input and output path.
                    rsFac = AngleDirectionTables.dfl_fac_dinfX2(rsIn, sRasterOut, dThreshhold, vraD8)
                End If

                Call rsIn.CloseDataset()

                If rsFac IsNot Nothing Then

                    If ProcessingLimits.savesettings = True Then
                        bIsWrite = RasterPostProcessor.ClrTblPtr(rsFac)
                    End If

                    Call rsFac.CloseDataset()
                    ' The threshold is always recorded as text; with the default, "0" is stored
                    ' along with an empty sRasterD8.
                    Call WindowNative.XML(sMod, sRasterIn, sRasterOut, sPreamble, _
                                          dThreshhold.ToString, sRasterD8)
                    Call WindowNative.WriteToLog("Success!", procString, True)
                    Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                    Return 0
                End If

                sMsg = "Failure! " & sErr
                Call WindowNative.WriteToLog(sMsg, procString, True)
                Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                Return 1
            End If

            sMsg = "Failure! " & sErr
            Call WindowNative.WriteToLog(sMsg, procString, True)
            Call WindowNative.WriteToLog("ETS processing time: ", "", False)

            Return 1

        Catch ex As Exception
            sMsg = "Error in " & ex.Message & WindowNative.LogAMes()
            Call WindowNative.WriteToLog(sMsg, procString, False)

            ' An exception while opening sRasterD8 or comparing references also ends here with
            ' 1000098.
            Return 1000098

        Finally

            swTot.Stop()

            Call GC.Collect()

        End Try

    End Function

    ''' <summary>
    ''' Extracts outlet locations from sRasterIn into a new feature file through
    ''' BitTables.ExtractOutlets. Unlike the raster entry points, it refuses an existing output
    ''' instead of deleting it, skips the directory check, and limits cell count when the key
    ''' fallback is used.
    ''' </summary>
    Function ExtractOutlets(ByVal sRasterIn As String, ByVal sOutFeatureName As String) As Integer

        Dim sMod As String = "ExtractOutlets"
        Dim sMsg As String 'general output message
        Dim sErr As String = String.Empty
        Dim sProcString As String = "Finished Extract Outlet to feature file"
        Dim swTot As New Stopwatch
        Try

            swTot.Reset()
            swTot.Start()

            Dim rsIn As New RasterSource(sRasterIn)

            If rsIn Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If

            'delete output if selected by user
            If VectorSource.IsFeature(sOutFeatureName, "") = True Then
                ' IsFeature returning True means sOutFeatureName already exists. The run stops
                ' with 1 rather than replacing it.
                sMsg = "Cannot overwrite " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If

            Call LicenseChecker.Init()

            Dim bIsW As Boolean
            Dim bIsWrite As Boolean
            Dim nCells As Integer
            ' The same LicenseState total selects the branch. Only 10 leads to key validation;
            ' other totals show the dialog and fail.
            Select Case (2 * LicenseState.nZs(5)) + LicenseState.nZs(2) + LicenseState.nZs(9)
                Case 10
                    If LicenseHelper.IsValid(LicenseHelper.GetKey()) = False Then
                        If _allowFallback Then
                            ' In the fallback branch, the raster is measured instead of setting
                            ' savesettings. For example, 2000 columns by 3000 rows gives 6,000,000
                            ' cells, which is refused if it exceeds ProcessingLimits.MaxCells.
                            ' Width times Height is Integer arithmetic, so very large rasters
                            ' overflow and end in the exception path.
                            nCells = rsIn.Width * rsIn.Height
                            If nCells > ProcessingLimits.MaxCells Then
                                sErr = "Input raster exceeds the limit of " & ProcessingLimits.MaxCells.ToString() & " cells"
                                bIsW = False
                            Else
                                bIsW = True
                            End If
                        Else
                            sErr = "License is not valid"
                            bIsW = False
                        End If
                    Else
                        bIsW = True
                    End If
                Case Else
                    bIsWrite = LicenseChecker.SHOW("License")
                    sErr = "Output directory is not writeable: "
                    bIsW = False
            End Select

            ' No output-directory check is made here; bIsW reflects only the key step and the cell
            ' limit.
            If bIsW = True Then

                Dim sPreamble As String = "Creating output feature file: "
                Dim rsOut As VectorSource = Nothing

                Call WindowNative.WriteToLog(sPreamble, sProcString, True)

                ' The builder returns a VectorSource holding the layer and its data source, or
                ' Nothing on failure.
                rsOut = BitTables.ExtractOutlets(rsIn, sOutFeatureName)
                Call rsIn.CloseDataset()

                If rsOut IsNot Nothing Then

                    ' The layer belongs to the data source, so it is disposed first, and the data
                    ' source is disposed after it to finish the file.
                    Call rsOut.Layer.Dispose()
                    Call rsOut.DataSource.Dispose()

                    ' WindowNative.XML records the feature file name in the output slot, with no
                    ' extra parameters.
                    Call WindowNative.XML(sMod, sRasterIn, sOutFeatureName, sPreamble, "", "")
                    Call WindowNative.WriteToLog("Success!", sProcString, True)
                    Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                    Return 0
                End If

                sMsg = "Failure! " & sErr
                Call WindowNative.WriteToLog(sMsg, sProcString, True)
                Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                Return 1
            End If

            sMsg = "Failure! " & sErr
            Call WindowNative.WriteToLog(sMsg, sProcString, True)
            Call WindowNative.WriteToLog("ETS processing time: ", "", False)

            Return 1

        Catch ex As Exception
            sMsg = "Error in " & ex.Message & WindowNative.LogAMes()
            Call WindowNative.WriteToLog(sMsg, sProcString, False)

            ' An exception here leaves no ClrTblPtr step, since this path never touches
            ' savesettings.
            Return 1000098

        Finally

            swTot.Stop()

            Call GC.Collect()

        End Try

    End Function

    ''' <summary>
    ''' Creates a stream raster from sRasterIn through BitTables.CreateStreams using iThreshhold.
    ''' The threshold is also recorded with the run, and the return codes match the other entry
    ''' points.
    ''' </summary>
    Function CreateStreamRaster(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal iThreshhold As Integer) As Integer

        Dim sMod As String = "CreateStreamRaster"
        Dim sMsg As String 'general output message
        Dim sErr As String = String.Empty
        Dim procString As String = "Finished Create Stream Raster"
        Dim swTot As New Stopwatch
        Try

            swTot.Reset()
            swTot.Start()

            Dim rsStrIn As New RasterSource(sRasterIn)
            If rsStrIn Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If

            'delete output if selected by user
            If RasterSource.DeleteIfSelected(sRasterOut) = True Then
                ' As elsewhere, a True result from DeleteIfSelected ends the call with 1 before
                ' the key check.
                sMsg = "Cannot overwrite " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If

            Call LicenseChecker.Init()

            Dim bIsW As Boolean
            Dim bIsWrite As Boolean
            ' Only a weighted LicenseState total of 10 proceeds to key validation; other values
            ' fail after showing the dialog.
            Select Case (2 * LicenseState.nZs(5)) + LicenseState.nZs(2) + LicenseState.nZs(9)
                Case 10
                    If LicenseHelper.IsValid(LicenseHelper.GetKey()) = False Then
                        If _allowFallback Then
                            ProcessingLimits.savesettings = True
                            bIsW = True
                        Else
                            sErr = "License is not valid"
                            bIsW = False
                        End If
                    Else
                        bIsW = True
                    End If
                Case Else
                    bIsWrite = LicenseChecker.SHOW("License")
                    sErr = "Output directory is not writeable: "
                    bIsW = False
            End Select

            If bIsW = True Then
                ' The output directory is checked only when the key step succeeded, and its
                ' failure reason arrives through sErr.
                If OutputPathValidator.DoesDirExist(sRasterOut, sErr) = True Then
                    bIsW = True
                Else
                    bIsW = False
                End If
            End If

            If bIsW = True Then

                Dim sPreamble As String = "Creating output stream raster: "
                Dim rsStrOut As RasterSource = Nothing

                Call WindowNative.WriteToLog(sPreamble, procString, True)

                ' iThreshhold is passed through unchanged; this method applies no range check to
                ' it, so zero or negative values reach CreateStreams as given.
                rsStrOut = BitTables.CreateStreams(rsStrIn, sRasterOut, iThreshhold)
                Call rsStrIn.CloseDataset()

                If rsStrOut IsNot Nothing Then

                    If ProcessingLimits.savesettings = True Then
                        bIsWrite = RasterPostProcessor.ClrTblPtr(rsStrOut)
                    End If

                    Call rsStrOut.CloseDataset()
                    ' The threshold is stored as text in the fifth argument, for example "1000"
                    ' for iThreshhold = 1000.
                    Call WindowNative.XML(sMod, sRasterIn, sRasterOut, sPreamble, iThreshhold.ToString, "")
                    Call WindowNative.WriteToLog("Success!", procString, True)
                    Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                    Return 0
                End If

                sMsg = "Failure! " & sErr
                Call WindowNative.WriteToLog(sMsg, procString, True)
                Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                Return 1
            End If

            sMsg = "Failure! " & sErr
            Call WindowNative.WriteToLog(sMsg, procString, True)
            Call WindowNative.WriteToLog("ETS processing time: ", "", False)

            Return 1


        Catch ex As Exception
            sMsg = "Error in " & ex.Message & WindowNative.LogAMes()
            Call WindowNative.WriteToLog(sMsg, procString, False)

            ' The exception code is the same 1000098 as the other entry points.
            Return 1000098

        Finally

            swTot.Stop()

            Call GC.Collect()

        End Try

    End Function

    ''' <summary>
    ''' Computes Strahler order from a stream raster and a direction raster through
    ''' BitTables.CreateStrahlerStreamOrder. Both inputs must share projection and pixel width
    ''' before the output is cleared, and the direction raster path is recorded with the run.
    ''' </summary>
    Function StrahlerStreamOrder(ByVal streamRasterIn As String, ByVal dirRasterIn As String, ByVal sRasterOut As String) As Integer

        Dim sMod As String = "StrahlerStreamOrder"
        Dim sMsg As String = ""
        Dim sErr As String = String.Empty
        Dim procString As String = "Finished Strahler Stream order"
        Dim swTot As New Stopwatch
        Try

            swTot.Reset()
            swTot.Start()

            ' The stream raster is opened first; a failure here returns before the direction
            ' raster is touched.
            Dim rsStream As New RasterSource(streamRasterIn)
            If rsStream Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If


            Dim rsDir As New RasterSource(dirRasterIn)
            If rsDir Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1

            End If

            ' The projection comparison runs before DeleteIfSelected, so mismatched inputs return
            ' 1 without removing an existing output.
            Dim pSRfull As SpatialReference = rsStream.SpatialReference
            Dim pSRd8 As SpatialReference = rsDir.SpatialReference

            Dim pCt As CoordinateTransformation = Nothing

            Dim bIsSameProj As Boolean = SpatialReferenceHelper.SameProjection(pSRfull, pSRd8, pCt)
            If bIsSameProj = False Then
                sMsg = "Upstream and local DEM projections must be the same! " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1

            End If

            ' The pixel widths of the two inputs must match exactly, or the call returns 1.
            If rsStream.PixelWidth <> rsDir.PixelWidth Then
                sMsg = "Upstream and local DEM must have same cell size! " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1

            End If


            ' Only after both inputs are accepted is the old output cleared; if that is refused,
            ' the call returns 1.
            If RasterSource.DeleteIfSelected(sRasterOut) = True Then
                sMsg = "Cannot overwrite " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)

                Return 1
            End If

            Call LicenseChecker.Init()

            Dim bIsW As Boolean
            Dim bIsWrite As Boolean
            ' The key step follows the same weighted total rule: 10 reaches validation, and
            ' anything else fails.
            Select Case (2 * LicenseState.nZs(5)) + LicenseState.nZs(2) + LicenseState.nZs(9)
                Case 10
                    If LicenseHelper.IsValid(LicenseHelper.GetKey()) = False Then
                        If _allowFallback Then
                            ProcessingLimits.savesettings = True
                            bIsW = True
                        Else
                            sErr = "License is not valid"
                            bIsW = False
                        End If
                    Else
                        bIsW = True
                    End If
                Case Else
                    bIsWrite = LicenseChecker.SHOW("License")
                    sErr = "Output directory is not writeable: "
                    bIsW = False
            End Select

            If bIsW = True Then
                If OutputPathValidator.DoesDirExist(sRasterOut, sErr) = True Then
                    bIsW = True
                Else
                    bIsW = False
                End If
            End If

            If bIsW = True Then

                Dim sPreamble As String = "Creating output raster: "
                Dim rsOrd As RasterSource = Nothing

                Call WindowNative.WriteToLog(sPreamble, procString, True)

                ' Both open inputs are handed over together; the builder reads them side by side
                ' and writes sRasterOut.
                rsOrd = BitTables.CreateStrahlerStreamOrder(rsStream, rsDir, sRasterOut)

                ' Both inputs are closed whatever the builder returned, before the output is
                ' post-processed or closed.
                rsStream.CloseDataset()
                rsDir.CloseDataset()

                If rsOrd IsNot Nothing Then

                    If ProcessingLimits.savesettings = True Then
                        bIsWrite = RasterPostProcessor.ClrTblPtr(rsOrd)
                    End If

                    Call rsOrd.CloseDataset()
                    ' The direction raster goes in the last argument, and no threshold is
                    ' recorded.
                    Call WindowNative.XML(sMod, streamRasterIn, sRasterOut, sPreamble, "", dirRasterIn)
                    Call WindowNative.WriteToLog("Success!", procString, True)
                    Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                    Return 0
                End If

                sMsg = "Failure! " & sErr
                Call WindowNative.WriteToLog(sMsg, procString, True)
                Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                Return 1
            End If

            sMsg = "Failure! " & sErr
            Call WindowNative.WriteToLog(sMsg, procString, True)
            Call WindowNative.WriteToLog("ETS processing time: ", "", False)

            Return 1

        Catch ex As Exception
            sMsg = "Error in " & ex.Message & WindowNative.LogAMes()
            Call WindowNative.WriteToLog(sMsg, procString, False)

            ' Exceptions from opening either input or comparing references also return 1000098.
            Return 1000098

        Finally

            swTot.Stop()

            Call GC.Collect()

        End Try

    End Function

    ''' <summary>
    ''' Builds a stream link raster from a stream raster and a direction raster through
    ''' BitTables.CreateLinkRaster. It uses the same input pairing checks, clearing order and return
    ''' codes as StrahlerStreamOrder.
    ''' </summary>
    Function StreamLink(ByVal streamRasterIn As String, ByVal dirRasterIn As String, ByVal sRasterOut As String) As Integer

        Dim sMod As String = "StreamLink"
        Dim sMsg As String = ""
        Dim sErr As String = String.Empty
        Dim procString As String = "Finished Stream Link"
        Dim swTot As New Stopwatch
        Try

            swTot.Reset()
            swTot.Start()

            Dim rsStream As New RasterSource(streamRasterIn)
            If rsStream Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1
            End If


            ' A second RasterSource is opened for the direction input; both stay open until after
            ' the build.
            Dim rsDir As New RasterSource(dirRasterIn)
            If rsDir Is Nothing Then
                sMsg = "Cannot get valid raster object for " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1

            End If

            Dim pSRfull As SpatialReference = rsStream.SpatialReference
            Dim pSRd8 As SpatialReference = rsDir.SpatialReference

            Dim pCt As CoordinateTransformation = Nothing

            ' The projections must agree; pCt is not used after this call.
            Dim bIsSameProj As Boolean = SpatialReferenceHelper.SameProjection(pSRfull, pSRd8, pCt)
            If bIsSameProj = False Then
                sMsg = "Upstream and local DEM projections must be the same! " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1

            End If

            ' Exact pixel-width equality is required between the stream and direction rasters.
            If rsStream.PixelWidth <> rsDir.PixelWidth Then
                sMsg = "Upstream and local DEM must have same cell size! " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)
                Return 1

            End If


            ' The output is cleared only after both inputs pass the pairing checks, so bad inputs
            ' leave an existing file alone.
            If RasterSource.DeleteIfSelected(sRasterOut) = True Then
                sMsg = "Cannot overwrite " & WindowNative.LogAMes()
                Call WindowNative.WriteToLog(sMsg, sMod, False)

                Return 1
            End If

            Call LicenseChecker.Init()

            Dim bIsW As Boolean
            Dim bIsWrite As Boolean
            ' The same LicenseState rule applies: a total of 10 goes to key validation, and other
            ' totals fail after the dialog.
            Select Case (2 * LicenseState.nZs(5)) + LicenseState.nZs(2) + LicenseState.nZs(9)
                Case 10
                    If LicenseHelper.IsValid(LicenseHelper.GetKey()) = False Then
                        If _allowFallback Then
                            ProcessingLimits.savesettings = True
                            bIsW = True
                        Else
                            sErr = "License is not valid"
                            bIsW = False
                        End If
                    Else
                        bIsW = True
                    End If
                Case Else
                    bIsWrite = LicenseChecker.SHOW("License")
                    sErr = "Output directory is not writeable: "
                    bIsW = False
            End Select

            If bIsW = True Then
                ' The directory check runs only after a passing key step, and sErr carries its
                ' reason on failure.
                If OutputPathValidator.DoesDirExist(sRasterOut, sErr) = True Then
                    bIsW = True
                Else
                    bIsW = False
                End If
            End If

            If bIsW = True Then

                Dim sPreamble As String = "Creating output raster: "
                Dim rsOrd As RasterSource = Nothing

                Call WindowNative.WriteToLog(sPreamble, procString, True)

                ' CreateLinkRaster gets the stream and direction sources and the output path,
                ' returning the written raster or Nothing.
                rsOrd = BitTables.CreateLinkRaster(rsStream, rsDir, sRasterOut)

                rsStream.CloseDataset()
                rsDir.CloseDataset()

                If rsOrd IsNot Nothing Then

                    If ProcessingLimits.savesettings = True Then
                        bIsWrite = RasterPostProcessor.ClrTblPtr(rsOrd)
                    End If

                    Call rsOrd.CloseDataset()
                    ' As with Strahler order, the direction raster path is recorded in the last
                    ' argument.
                    Call WindowNative.XML(sMod, streamRasterIn, sRasterOut, sPreamble, "", dirRasterIn)
                    Call WindowNative.WriteToLog("Success!", procString, True)
                    Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                    Return 0
                End If

                sMsg = "Failure! " & sErr
                Call WindowNative.WriteToLog(sMsg, procString, True)
                Call WindowNative.WriteToLog("ETS processing time: ", "", False)

                Return 1
            End If

            sMsg = "Failure! " & sErr
            Call WindowNative.WriteToLog(sMsg, procString, True)
            Call WindowNative.WriteToLog("ETS processing time: ", "", False)

            Return 1

        Catch ex As Exception
            sMsg = "Error in " & ex.Message & WindowNative.LogAMes()
            Call WindowNative.WriteToLog(sMsg, procString, False)

            ' Returns 1000098, and Finally still stops the stopwatch and forces a collection.
            Return 1000098

        Finally

            swTot.Stop()

            Call GC.Collect()

        End Try

    End Function


End Class
End Namespace
