' Runs TIN tasks for ElmeRo: extracting peaks and sinks, rasterising, converting a TIN to polygon
' Z features and back, LandXML import and export, and slope and aspect features. Each public
' function follows the same order: open or load the input, refuse an output that already exists,
' check the licence codes and the data-size limit, show a progress message, hand the work to
' FeatureOutputWriter or LandXmlConverter, release any returned vector handles, log the run to
' task history and show the closing messages. The field _allowFallback and the shared
' ProcessingLimits values FeatureLimit and DoMultipart decide whether a run over the data-size
' limit may still go ahead. Every function returns 0 on success, 1 when an input check, the
' licence or the worker refuses or fails, and 1000098 when an exception is caught.
Imports AppCore

Namespace PelmeVik
Partial Public Class ElmeRo

#Region "TIN Operations"
    ''' <summary>
    ''' Writes the peak and sink points of a stored TIN to a new vector output; bZ and bNoFlat are
    ''' passed unchanged to FeatureOutputWriter.ExtractPeaksAndSinks and recorded in the history
    ''' log. Returns 0, 1 or 1000098 as described for the whole group.
    ''' </summary>
    Public Function ExtractTinPeaksAndSinks(sInTINName As String, sOutFeatureName As String, Optional bZ As Boolean = False, Optional bNoFlat As Boolean = True) As Integer
        Dim sCurrentMsg As String, sCurrentLongMsg As String
        Dim bProcess As Boolean
        ' sTaskRun is the caption of the early error messages and the task name in the history
        ' log, while sCurrentTitle captions the progress messages.
        Dim sTaskRun As String = "Extract TIN Peaks and Sinks"
        Dim sCurrentTitle As String = EmbeddedResources.GetString(13199)

        ' Starts empty so the failure message built later can always append it, even on paths
        ' where no licence branch filled it.
        sCurrentLongMsg = String.Empty

        Dim swTotalTiming As New Stopwatch
        Try
            swTotalTiming.Reset()
            swTotalTiming.Start()

            'Test if input exist
            Dim cCurrTin As New TriangulationModel
            Dim bTinExists As Boolean
            ' Load returns False when the TIN cannot be read, and the method stops here before any
            ' licence work or output is created.
            bTinExists = cCurrTin.Load(sInTINName)
            If Not bTinExists Then
                sCurrentMsg = EmbeddedResources.GetString(11900) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Test if output exists
            If VectorSource.Exists(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                ' An existing output is refused rather than overwritten; no output name is
                ' reserved or created before this point.
                sCurrentMsg = EmbeddedResources.GetString(11583) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Check Preconditions
            LicenseChecker.Validate()

            ' The weighted sum of three licence code entries must equal exactly 10; for example
            ' 2*4 + 1 + 1 = 10 passes, while 2*4 + 1 + 2 = 11 reports the licence as invalid and
            ' leaves bProcess False so only the failure messages follow.
            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                LicenseChecker.ReportInvalid(EmbeddedResources.GetString(11630))
                sCurrentLongMsg = EmbeddedResources.GetString(11651)
                bProcess = False
            ElseIf Not LicenseHelper.IsWithinLimit(LicenseHelper.GetDataSize()) Then
                ' The data is over the licensed size limit, so _allowFallback decides whether a
                ' restricted run is allowed; without it the task is refused with a long message.
                If _allowFallback Then
                    ' The vertex count of the loaded TIN is the size measure in the fallback case;
                    ' the comparison is strictly greater, so with a FeatureLimit of 5000 a TIN of
                    ' 5000 vertices runs and one of 5001 is refused.
                    Dim nInTinCt As Integer = cCurrTin.Vertices.Count
                    If nInTinCt > ProcessingLimits.FeatureLimit Then
                        ' The refusal text puts the numeric limit between two resource strings, so
                        ' the user sees the limit that was exceeded.
                        sCurrentLongMsg = EmbeddedResources.GetString(13005) + ProcessingLimits.FeatureLimit.ToString + EmbeddedResources.GetString(12058)
                        bProcess = False
                    Else
                        bProcess = True
                    End If
                Else
                    sCurrentLongMsg = EmbeddedResources.GetString(11692)
                    bProcess = False
                End If
            Else
                ' Within the size limit no vertex count is checked at all.
                bProcess = True
            End If

            If bProcess Then
                'Here is where we run the processing
                sCurrentMsg = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                ' Nothing signals that the worker could not produce the output; any other value
                ' means the output was written.
                Dim cResultPtFC As VectorSource = FeatureOutputWriter.ExtractPeaksAndSinks(cCurrTin, sOutFeatureName, bZ, bNoFlat)
                If Not cResultPtFC Is Nothing Then
                    ' The result object is only needed to tell success from failure, so its layer
                    ' and then its data source are disposed straight away.
                    cResultPtFC.Layer.Dispose()
                    cResultPtFC.DataSource.Dispose()

                    ' The parameter field joins the two flags with a resource separator string,
                    ' for example True, the separator, then False.
                    WindowNative.LogTaskHistory(sTaskRun, sInTINName, sOutFeatureName, EmbeddedResources.GetString(11726), bZ.ToString + EmbeddedResources.GetString(3260) + bNoFlat.ToString, "")

                    sCurrentMsg = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)

                    ' The same closing message with an empty second argument ends every path that
                    ' reaches processing or refusal, success or not.
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 0
                Else
                    ' Failure after processing uses the same message pair as a refused licence, so
                    ' callers can only tell the two apart by what was shown, not by the return
                    ' value, which is 1 in both cases.
                    sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)

                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 1
                End If

            Else
                ' Reached when a licence or size check refused the run; sCurrentLongMsg holds the
                ' reason set in the branch above.
                sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)

                sCurrentMsg = EmbeddedResources.GetString(11754)
                sCurrentLongMsg = ""
                WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                Return 1
            End If

        Catch ex As Exception
            ' The exception text is shown to the user, and the return value 1000098 separates an
            ' unexpected exception from an ordinary refusal, which returns 1.
            sCurrentMsg = EmbeddedResources.GetString(7154) + ex.Message + WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, False)
            Return 1000098
        Finally
            ' Finally runs on every exit, including the early Return statements after the input
            ' and output checks.
            swTotalTiming.Stop()
            ' A full garbage collection is forced after every run, whatever its outcome.
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Rasterises a stored TIN to a new raster at cell size dCellSize; the cell size is not checked
    ''' here but passed to FeatureOutputWriter.TinToRaster and written to the history log.
    ''' </summary>
    Public Function TinToRaster(sInTINName As String, sOutRasterName As String, dCellSize As Double) As Integer
        Dim sCurrentMsg As String, sCurrentLongMsg As String
        Dim bProcess As Boolean
        Dim sTaskRun As String = "TIN to Raster"
        Dim sCurrentTitle As String = EmbeddedResources.GetString(13277)

        sCurrentLongMsg = String.Empty

        Dim swTotalTiming As New Stopwatch
        Try
            swTotalTiming.Reset()
            swTotalTiming.Start()

            'Test if input exist
            Dim cCurrTin As New TriangulationModel
            Dim bTinExists As Boolean
            bTinExists = cCurrTin.Load(sInTINName)
            If Not bTinExists Then
                sCurrentMsg = EmbeddedResources.GetString(11900) + WindowNative.GetMessageSuffix()
                Dim bRd As Boolean = WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Test if output exists and is valid name
            If RasterSource.Exists(sOutRasterName) Then
                ' Raster existence is tested by name alone, unlike the vector checks in the other
                ' methods, which also pass a resource string.
                sCurrentMsg = EmbeddedResources.GetString(11583) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Check Preconditions
            LicenseChecker.Validate()

            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                LicenseChecker.ReportInvalid(EmbeddedResources.GetString(11630))
                sCurrentLongMsg = EmbeddedResources.GetString(11651)
                bProcess = False
            ElseIf Not LicenseHelper.IsWithinLimit(LicenseHelper.GetDataSize()) Then
                ' Unlike peak extraction, the fallback here does not compare the vertex count with
                ' FeatureLimit; it turns on the shared DoMultipart flag and lets the run go ahead.
                If _allowFallback Then
                    ProcessingLimits.DoMultipart = True
                    bProcess = True
                Else
                    ' This refusal uses its own resource string rather than the one shared by the
                    ' other methods.
                    sCurrentLongMsg = EmbeddedResources.GetString(13304)
                    bProcess = False
                End If
            Else
                bProcess = True
            End If

            If bProcess Then
                'Here is where we run the processing
                sCurrentMsg = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                ' The raster result is kept open here because it is still needed for
                ' post-processing and for saving metadata.
                Dim cResultRaster As RasterSource = FeatureOutputWriter.TinToRaster(cCurrTin, sOutRasterName, dCellSize)

                If Not cResultRaster Is Nothing Then
                    ' DoMultipart is read after the run, so RasterPostProcessor runs whenever the
                    ' shared flag is True at this point, whether it was set by this call or an
                    ' earlier one.
                    If ProcessingLimits.DoMultipart Then
                        RasterPostProcessor.Process(cResultRaster)
                    End If
                    ' The result of SaveMetadata does not change the return value; the run counts
                    ' as a success once the raster exists.
                    Dim bSaveXml As Boolean = cResultRaster.SaveMetadata()
                    ' The history entry records the cell size as its only parameter, using its
                    ' default string form.
                    WindowNative.LogTaskHistory(sTaskRun, sInTINName, sOutRasterName, EmbeddedResources.GetString(11726), dCellSize.ToString, "")
                    sCurrentMsg = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 0
                Else
                    sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 1
                End If

            Else
                sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                sCurrentMsg = EmbeddedResources.GetString(11754)
                sCurrentLongMsg = ""
                WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                Return 1
            End If

        Catch ex As Exception
            sCurrentMsg = EmbeddedResources.GetString(7154) + ex.Message + WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, False)
            Return 1000098
        Finally
            swTotalTiming.Stop()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Converts a stored TIN into polygon Z features that the task name describes as a hillshade
    ''' TIN; azimuth and altitude default to 315 and 45 and are passed through without range checks.
    ''' </summary>
    Public Function TinToPolygonZTin(sInTINName As String, sOutFeatureName As String, Optional dAzimuth As Double = 315, Optional dAltitude As Double = 45) As Integer
        Dim sCurrentMsg As String, sCurrentLongMsg As String
        Dim bProcess As Boolean

        Dim sTaskRun As String = "TIN to Polygon Hillshade TIN"
        Dim sCurrentTitle As String = EmbeddedResources.GetString(13358)
        sCurrentLongMsg = String.Empty

        Dim swTotalTiming As New Stopwatch
        Try
            swTotalTiming.Reset()
            swTotalTiming.Start()

            'Test if input exist
            Dim cCurrTin As New TriangulationModel
            Dim bTinExists As Boolean
            bTinExists = cCurrTin.Load(sInTINName)
            If Not bTinExists Then
                sCurrentMsg = EmbeddedResources.GetString(11900) + WindowNative.GetMessageSuffix()
                ' The return value of ShowMessage is kept in bRd here but does not change the
                ' result, which is 1.
                Dim bRd As Boolean = WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Test if output exists
            If VectorSource.Exists(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                ' As in the peak extraction, the same resource string is passed as the second
                ' argument of the vector existence check.
                sCurrentMsg = EmbeddedResources.GetString(11583) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Check Preconditions
            LicenseChecker.Validate()

            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                LicenseChecker.ReportInvalid(EmbeddedResources.GetString(11630))
                sCurrentLongMsg = EmbeddedResources.GetString(11651)
                bProcess = False
            ElseIf Not LicenseHelper.IsWithinLimit(LicenseHelper.GetDataSize()) Then
                If _allowFallback Then
                    ' The fallback turns on the shared DoMultipart flag, but this method does not
                    ' pass or read the flag itself after the run.
                    ProcessingLimits.DoMultipart = True
                    bProcess = True
                Else
                    sCurrentLongMsg = EmbeddedResources.GetString(11692)
                    bProcess = False
                End If
            Else
                bProcess = True
            End If

            If bProcess Then
                'Here is where we run the processing
                sCurrentMsg = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                ' The worker receives the loaded TIN and both angles; a Nothing result leads to
                ' the failure messages below.
                Dim cResultRaster As VectorSource = FeatureOutputWriter.TinToPolygonZ(cCurrTin, sOutFeatureName, dAzimuth, dAltitude)

                If Not cResultRaster Is Nothing Then
                    ' Only the success test needs the result, so its handles are released before
                    ' logging, layer first and then data source.
                    cResultRaster.Layer.Dispose()
                    cResultRaster.DataSource.Dispose()
                    ' The parameter field joins azimuth and altitude with the resource separator,
                    ' for example 315, the separator, then 45 with the defaults.
                    WindowNative.LogTaskHistory(sTaskRun, sInTINName, sOutFeatureName, EmbeddedResources.GetString(11726), dAzimuth.ToString + EmbeddedResources.GetString(3260) + dAltitude.ToString, "")

                    sCurrentMsg = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 0
                Else
                    sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 1
                End If

            Else
                sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                sCurrentMsg = EmbeddedResources.GetString(11754)
                sCurrentLongMsg = ""
                WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                Return 1
            End If

        Catch ex As Exception
            sCurrentMsg = EmbeddedResources.GetString(7154) + ex.Message + WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, False)
            Return 1000098
        Finally
            swTotalTiming.Stop()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Builds a new stored TIN from a polygon Z vector input; the input is opened here and closed
    ''' in Finally, so the worker only borrows it.
    ''' </summary>
    Public Function PolygonZTinToTin(sInFeatureName As String, sOutTinName As String) As Integer
        Dim sCurrentMsg As String, sCurrentLongMsg As String
        Dim bProcess As Boolean
        Dim sTaskRun As String = "Polygon Z TIN to TIN"
        Dim sCurrentTitle As String = EmbeddedResources.GetString(13428)
        ' Declared outside the Try block so Finally can see it, and set to Nothing so the cleanup
        ' can tell whether opening succeeded.
        Dim cCurrFc As VectorSource = Nothing

        sCurrentLongMsg = String.Empty

        Dim swTotalTiming As New Stopwatch
        Try
            swTotalTiming.Reset()
            swTotalTiming.Start()

            'Test if input exist
            cCurrFc = VectorSource.Open(sInFeatureName, "", False)

            ' Open returns Nothing when the input cannot be opened, and the method stops before
            ' counting features.
            If cCurrFc Is Nothing Then
                sCurrentMsg = EmbeddedResources.GetString(11441) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            ' An input layer with no features is refused with its own message before the output
            ' name is even checked.
            Dim lFeatureCt As Long = cCurrFc.Layer.GetFeatureCount(1)
            If lFeatureCt = 0 Then
                sCurrentMsg = EmbeddedResources.GetString(11510) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Test if output exist
            If TriangulationModel.Exists(sOutTinName) Then
                ' Here the output is a stored TIN, so existence is tested through
                ' TriangulationModel rather than the vector or raster source.
                sCurrentMsg = EmbeddedResources.GetString(11583) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Check Preconditions
            LicenseChecker.Validate()

            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                LicenseChecker.ReportInvalid(EmbeddedResources.GetString(11630))
                sCurrentLongMsg = EmbeddedResources.GetString(11651)
                bProcess = False
            ElseIf Not LicenseHelper.IsWithinLimit(LicenseHelper.GetDataSize()) Then
                If _allowFallback Then
                    ' As in TinToRaster, the fallback sets the shared flag and proceeds without
                    ' checking the input size against FeatureLimit.
                    ProcessingLimits.DoMultipart = True
                    bProcess = True
                Else
                    sCurrentLongMsg = EmbeddedResources.GetString(11692)
                    bProcess = False
                End If
            Else
                bProcess = True
            End If

            If bProcess Then
                'Here is where we run the processing
                sCurrentMsg = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                ' Two resource strings and False are passed to the worker along with the opened
                ' input; a Nothing result means the TIN was not built.
                Dim cResultRaster As TriangulationModel = FeatureOutputWriter.PolygonZToTin(cCurrFc, sOutTinName, EmbeddedResources.GetString(3875), EmbeddedResources.GetString(13465), False)

                If Not cResultRaster Is Nothing Then
                    ' No parameters are logged for this task, so the parameter field is empty.
                    WindowNative.LogTaskHistory(sTaskRun, sInFeatureName, sOutTinName, EmbeddedResources.GetString(11726), "", "")
                    sCurrentMsg = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 0
                Else
                    sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 1
                End If

            Else
                sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                sCurrentMsg = EmbeddedResources.GetString(11754)
                sCurrentLongMsg = ""
                WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                Return 1
            End If


        Catch ex As Exception
            sCurrentMsg = EmbeddedResources.GetString(7154) + ex.Message + WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, False)
            Return 1000098
        Finally
            swTotalTiming.Stop()
            ' The guard is needed because Open can return Nothing or throw before assignment; when
            ' it did open, the handles are released on every exit path, including the early Return
            ' for an empty layer.
            If Not cCurrFc Is Nothing Then
                cCurrFc.Layer.Dispose()
                cCurrFc.DataSource.Dispose()
            End If
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Imports a LandXML file into a new stored TIN; the size measure for the fallback check comes
    ''' from counting features in the file before any licence work.
    ''' </summary>
    Public Function ImportTinFromLandXML(sInLandXML As String, sOutTinName As String) As Integer
        Dim sCurrentMsg As String, sCurrentLongMsg As String
        Dim bProcess As Boolean
        Dim sTaskRun As String = "Import TIN From LandXML"
        Dim sCurrentTitle As String = EmbeddedResources.GetString(13519)

        sCurrentLongMsg = String.Empty

        ' Declared outside the Try block and set to 0, so the later comparison has a value even
        ' though counting happens inside the Try.
        Dim nInTinCt As Integer = 0

        Dim swTotalTiming As New Stopwatch
        Try
            swTotalTiming.Reset()
            swTotalTiming.Start()

            'Test if input exist
            If Not IO.File.Exists(sInLandXML) Then
                ' IO.File.Exists returns False for a missing file and also for a path that cannot
                ' be checked, and either case is refused here.
                sCurrentMsg = EmbeddedResources.GetString(13566) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Need to get feature count from LandXML file
            nInTinCt = LandXmlConverter.GetFeatureCount(sInLandXML)

            'Test if output exists
            If TriangulationModel.Exists(sOutTinName) Then
                ' The feature count is read before this check, so the input file is scanned even
                ' when the output name turns out to be taken.
                sCurrentMsg = EmbeddedResources.GetString(11583) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Check Preconditions
            LicenseChecker.Validate()

            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                LicenseChecker.ReportInvalid(EmbeddedResources.GetString(11630))
                sCurrentLongMsg = EmbeddedResources.GetString(11651)
                bProcess = False
            ElseIf Not LicenseHelper.IsWithinLimit(LicenseHelper.GetDataSize()) Then
                If _allowFallback Then
                    ' The comparison uses the count read from the file; for example with a
                    ' FeatureLimit of 5000, 5000 features pass and turn on DoMultipart, while 5001
                    ' are refused with the limit in the message.
                    If nInTinCt > ProcessingLimits.FeatureLimit Then
                        sCurrentLongMsg = EmbeddedResources.GetString(13637) + ProcessingLimits.FeatureLimit.ToString + EmbeddedResources.GetString(12058)
                        bProcess = False
                    Else
                        ' Unlike the vertex check in peak extraction, a fallback run here also
                        ' sets the shared flag, which is handed to the importer below.
                        ProcessingLimits.DoMultipart = True
                        bProcess = True
                    End If
                Else
                    sCurrentLongMsg = EmbeddedResources.GetString(11692)
                    bProcess = False
                End If
            Else
                bProcess = True
            End If

            If bProcess Then
                'Here is where we run the processing
                sCurrentMsg = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                ' The importer receives DoMultipart directly; on the in-limit path this method
                ' leaves the flag untouched, so its current value is what gets passed.
                Dim cResultRaster As TriangulationModel = LandXmlConverter.ImportTin(sInLandXML, sOutTinName, ProcessingLimits.DoMultipart)

                If Not cResultRaster Is Nothing Then
                    WindowNative.LogTaskHistory(sTaskRun, sInLandXML, sOutTinName, EmbeddedResources.GetString(11726), "", "")
                    sCurrentMsg = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 0
                Else
                    sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 1
                End If

            Else
                sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                sCurrentMsg = EmbeddedResources.GetString(11754)
                sCurrentLongMsg = ""
                WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                Return 1
            End If


        Catch ex As Exception
            sCurrentMsg = EmbeddedResources.GetString(7154) + ex.Message + WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, False)
            Return 1000098
        Finally
            swTotalTiming.Stop()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Exports a stored TIN to a new LandXML file; the result of the converter is an integer status
    ''' rather than an object.
    ''' </summary>
    Public Function ExportTinToLandXML(sInTinName As String, sOutLandXML As String) As Integer
        Dim sCurrentMsg As String, sCurrentLongMsg As String
        Dim bProcess As Boolean
        Dim sTaskRun As String = "Export TIN to LandXML"
        Dim sCurrentTitle As String = EmbeddedResources.GetString(13824)

        sCurrentLongMsg = String.Empty

        Dim swTotalTiming As New Stopwatch
        Try
            swTotalTiming.Reset()
            swTotalTiming.Start()

            'Test if input exist
            Dim cCurrTin As New TriangulationModel
            Dim bTinExists As Boolean
            bTinExists = cCurrTin.Load(sInTinName)
            If Not bTinExists Then
                sCurrentMsg = EmbeddedResources.GetString(11900) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            ' The output is a plain file, so its existence is tested with IO.File.Exists, and an
            ' existing file is refused rather than replaced.
            If IO.File.Exists(sOutLandXML) Then
                sCurrentMsg = EmbeddedResources.GetString(11583) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Check Preconditions
            LicenseChecker.Validate()

            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                LicenseChecker.ReportInvalid(EmbeddedResources.GetString(11630))
                sCurrentLongMsg = EmbeddedResources.GetString(11651)
                bProcess = False
            ElseIf Not LicenseHelper.IsWithinLimit(LicenseHelper.GetDataSize()) Then
                If _allowFallback Then
                    ' The same vertex-count fallback as peak extraction applies, and DoMultipart
                    ' is not set on any path of this method.
                    Dim nInTinCt As Integer = cCurrTin.Vertices.Count
                    If nInTinCt > ProcessingLimits.FeatureLimit Then
                        sCurrentLongMsg = EmbeddedResources.GetString(13005) + ProcessingLimits.FeatureLimit.ToString + EmbeddedResources.GetString(12058)
                        bProcess = False
                    Else
                        bProcess = True
                    End If
                Else
                    sCurrentLongMsg = EmbeddedResources.GetString(11692)
                    bProcess = False
                End If
            Else
                bProcess = True
            End If

            If bProcess Then
                'Here is where we run the processing
                sCurrentMsg = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                ' A status of 0 from the converter means the file was written; any other value
                ' takes the failure branch and returns 1.
                Dim nLRetVal As Integer = LandXmlConverter.ExportTin(cCurrTin, sOutLandXML)

                If nLRetVal = 0 Then
                    WindowNative.LogTaskHistory(sTaskRun, sInTinName, sOutLandXML, EmbeddedResources.GetString(11726), "", "")
                    sCurrentMsg = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 0
                Else
                    sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 1
                End If

            Else
                sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                sCurrentMsg = EmbeddedResources.GetString(11754)
                sCurrentLongMsg = ""
                WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                Return 1
            End If


        Catch ex As Exception
            sCurrentMsg = EmbeddedResources.GetString(7154) + ex.Message + WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, False)
            Return 1000098
        Finally
            swTotalTiming.Stop()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Builds slope features from a stored TIN; bPercent and the optional class break file are
    ''' passed to FeatureOutputWriter.TinSlope, and only bPercent is recorded in the history log.
    ''' </summary>
    Public Function TinSlope(sInTinName As String, sOutFeatureName As String, bPercent As Boolean, Optional sClassBreakFile As String = "") As Integer
        Dim sCurrentMsg As String, sCurrentLongMsg As String
        Dim bProcess As Boolean
        Dim sTaskRun As String = "TIN Slope"
        Dim sCurrentTitle As String = EmbeddedResources.GetString(13884)

        sCurrentLongMsg = String.Empty

        Dim swTotalTiming As New Stopwatch
        Try
            swTotalTiming.Reset()
            swTotalTiming.Start()

            'Test if input exists
            Dim cCurrTin As New TriangulationModel
            Dim bTinExists As Boolean
            bTinExists = cCurrTin.Load(sInTinName)
            If Not bTinExists Then
                sCurrentMsg = EmbeddedResources.GetString(11900) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Test for Projection
            Dim cTinSr As OSGeo.OSR.SpatialReference = cCurrTin.Projection
            ' A TIN with no projection skips this test and is processed; a geographic reference,
            ' which has angular coordinates, is refused with its own message before the output
            ' check.
            If Not cTinSr Is Nothing Then
                ' IsGeographic returns an integer, so any nonzero value counts as geographic.
                If cTinSr.IsGeographic() <> 0 Then
                    sCurrentMsg = EmbeddedResources.GetString(13903) + WindowNative.GetMessageSuffix()
                    WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                    Return 1
                End If
            End If

            'Test if output exists
            If VectorSource.Exists(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                sCurrentMsg = EmbeddedResources.GetString(11583) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Check Preconditions
            LicenseChecker.Validate()

            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                LicenseChecker.ReportInvalid(EmbeddedResources.GetString(11630))
                sCurrentLongMsg = EmbeddedResources.GetString(11651)
                bProcess = False
            ElseIf Not LicenseHelper.IsWithinLimit(LicenseHelper.GetDataSize()) Then
                If _allowFallback Then
                    Dim nInTinCt As Integer = cCurrTin.Vertices.Count
                    If nInTinCt > ProcessingLimits.FeatureLimit Then
                        ' The same vertex limit and message as peak extraction are used here.
                        sCurrentLongMsg = EmbeddedResources.GetString(13005) + ProcessingLimits.FeatureLimit.ToString + EmbeddedResources.GetString(12058)
                        bProcess = False
                    Else
                        bProcess = True
                    End If
                Else
                    sCurrentLongMsg = EmbeddedResources.GetString(11692)
                    bProcess = False
                End If
            Else
                bProcess = True
            End If

            If bProcess Then
                'Here is where we run the processing
                sCurrentMsg = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                ' An empty class break file name, the default, is passed through as it stands;
                ' what it selects is left to the worker.
                Dim cResultRaster As VectorSource = FeatureOutputWriter.TinSlope(cCurrTin, sOutFeatureName, bPercent, sClassBreakFile)

                If Not cResultRaster Is Nothing Then
                    cResultRaster.Layer.Dispose()
                    cResultRaster.DataSource.Dispose()
                    ' The history log keeps only the percent flag, so two runs that differ only in
                    ' class break file log the same parameters.
                    WindowNative.LogTaskHistory(sTaskRun, sInTinName, sOutFeatureName, EmbeddedResources.GetString(11726), bPercent.ToString, "")
                    sCurrentMsg = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 0
                Else
                    sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 1
                End If

            Else
                sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                sCurrentMsg = EmbeddedResources.GetString(11754)
                sCurrentLongMsg = ""
                WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                Return 1
            End If


        Catch ex As Exception
            sCurrentMsg = EmbeddedResources.GetString(7154) + ex.Message + WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, False)
            Return 1000098
        Finally
            swTotalTiming.Stop()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Builds aspect features from a stored TIN with an optional class break file; it shares the
    ''' projection gate, vertex-count fallback and cleanup of TinSlope.
    ''' </summary>
    Public Function TinAspect(sInTinName As String, sOutFeatureName As String, Optional sClassBreakFile As String = "") As Integer
        Dim sCurrentMsg As String, sCurrentLongMsg As String
        Dim bProcess As Boolean
        Dim sTaskRun As String = "TIN Aspect"
        Dim sCurrentTitle As String = EmbeddedResources.GetString(14052)

        sCurrentLongMsg = String.Empty

        Dim swTotalTiming As New Stopwatch
        Try
            swTotalTiming.Reset()
            swTotalTiming.Start()

            'Test if input exists
            Dim cCurrTin As New TriangulationModel
            Dim bTinExists As Boolean
            bTinExists = cCurrTin.Load(sInTinName)
            If Not bTinExists Then
                sCurrentMsg = EmbeddedResources.GetString(11900) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Test for Projection
            Dim cTinSr As OSGeo.OSR.SpatialReference = cCurrTin.Projection
            ' As in TinSlope, a missing projection lets the run go ahead and only a geographic one
            ' is refused.
            If Not cTinSr Is Nothing Then
                If cTinSr.IsGeographic() <> 0 Then
                    sCurrentMsg = EmbeddedResources.GetString(13903) + WindowNative.GetMessageSuffix()
                    WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                    Return 1
                End If
            End If

            'Test if output exists
            If VectorSource.Exists(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                sCurrentMsg = EmbeddedResources.GetString(11583) + WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(sCurrentMsg, sTaskRun, False)
                Return 1
            End If

            'Check Preconditions
            LicenseChecker.Validate()

            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                LicenseChecker.ReportInvalid(EmbeddedResources.GetString(11630))
                sCurrentLongMsg = EmbeddedResources.GetString(11651)
                bProcess = False
            ElseIf Not LicenseHelper.IsWithinLimit(LicenseHelper.GetDataSize()) Then
                If _allowFallback Then
                    ' The vertex count is taken only when the data is over the size limit and
                    ' fallback is allowed.
                    Dim nInTinCt As Integer = cCurrTin.Vertices.Count
                    If nInTinCt > ProcessingLimits.FeatureLimit Then
                        sCurrentLongMsg = EmbeddedResources.GetString(13005) + ProcessingLimits.FeatureLimit.ToString + EmbeddedResources.GetString(12058)
                        bProcess = False
                    Else
                        bProcess = True
                    End If
                Else
                    sCurrentLongMsg = EmbeddedResources.GetString(11692)
                    bProcess = False
                End If
            Else
                bProcess = True
            End If

            If bProcess Then
                'Here is where we run the processing
                sCurrentMsg = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                ' The class break file name is the only option; a Nothing result leads to the
                ' failure messages.
                Dim cResultRaster As VectorSource = FeatureOutputWriter.TinAspect(cCurrTin, sOutFeatureName, sClassBreakFile)

                If Not cResultRaster Is Nothing Then
                    cResultRaster.Layer.Dispose()
                    cResultRaster.DataSource.Dispose()
                    ' No parameters are recorded for this task, not even the class break file.
                    WindowNative.LogTaskHistory(sTaskRun, sInTinName, sOutFeatureName, EmbeddedResources.GetString(11726), "", "")
                    sCurrentMsg = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 0
                Else
                    sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                    sCurrentMsg = EmbeddedResources.GetString(11754)
                    sCurrentLongMsg = ""
                    WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                    Return 1
                End If

            Else
                sCurrentMsg = EmbeddedResources.GetString(11845) + sCurrentLongMsg
                WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, True)
                sCurrentMsg = EmbeddedResources.GetString(11754)
                sCurrentLongMsg = ""
                WindowNative.ShowMessage(sCurrentMsg, sCurrentLongMsg, False)
                Return 1
            End If

        Catch ex As Exception
            ' As in the other methods, the exception message is shown under the task title and
            ' 1000098 is returned, after which Finally stops the timer and forces a collection.
            sCurrentMsg = EmbeddedResources.GetString(7154) + ex.Message + WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(sCurrentMsg, sCurrentTitle, False)
            Return 1000098
        Finally
            swTotalTiming.Stop()
            GC.Collect()
        End Try

    End Function

#End Region

End Class
End Namespace
