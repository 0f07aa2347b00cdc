' Runs raster statistics and point-Z edits as public entry points that each return an integer
' status: 0 on success, 1 when validation, licensing or the operation itself fails, and 1000098
' when an exception escapes. Every method follows the same order. It opens and checks its inputs,
' refuses an output that already exists, loads the license and decides bOkToRun, then hands the
' opened handles to ConstantRasterFactory or GeometryTools, releases what came back and logs
' through WindowNative. When the file size check fails, the _allowFallback field decides what
' happens next. FocalStatistics then switches ProcessingLimits.DeploymentMode on, while the three
' layer-plus-raster methods cap the raster at ProcessingLimits.MaxPixels. All messages and labels
' come from EmbeddedResources by numeric key.
Imports AppCore

Namespace PelmeVik
Partial Public Class ElmeRo
    '*
    '* Raster products
    '*
#Region "Raster"

    ''' <summary>
    ''' Runs ConstantRasterFactory.FocalStats on sRasterIn to create the new raster sRasterOut,
    ''' passing sStatsType, sNeighborhoodType and iSize through without checking them here. It
    ''' returns 0 on success, 1 on any refusal or a Nothing result, and 1000098 on an exception.
    ''' Unlike the vector methods, it also validates the output file name, after the license step
    ''' and before any work starts.
    ''' </summary>
    Public Function FocalStatistics(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal sStatsType As String, _
                                  ByVal sNeighborhoodType As String, ByVal iSize As Int32) As Integer

        Dim bOkToRun As Boolean
        ' sSubsName labels the early-exit lines and the WriteOutput record, while sCategory labels
        ' the progress and result lines; every method in this file keeps that split, with one
        ' exception in SplitPolylineZ.
        Dim sSubsName As String = EmbeddedResources.GetText(22317)
        ' Starts empty and is filled only by a refusing branch, so the final failure message
        ' appends a reason only when a check actually set one.
        Dim sErrorReport As String = String.Empty
        Dim sCategory As String = EmbeddedResources.GetText(22348)
        Dim sMsg As String

        Dim sw As Stopwatch = New Stopwatch

        Try
            'Start the timer
            sw.Reset()
            sw.Start()

            'Get handle to the input raster
            Dim hRasterIn As New RasterSource(sRasterIn)
            If hRasterIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(16183) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Run checks and make sure that the output coverage does not already exist
            If RasterSource.Exists(sRasterOut) Then
                ' An existing sRasterOut is never overwritten: the call ends with 1 here, before
                ' the license is even loaded.
                sMsg = EmbeddedResources.GetText(11583) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Sanity checks complete

            'Is there a lincense
            LicenseChecker.Load()

            ' The license passes only when twice Flags(5) plus Flags(2) plus Flags(9) equals
            ' exactly 10. For example, values 4, 1 and 1 give 8 + 1 + 1 = 10 and pass, while 4, 1
            ' and 2 give 11 and fail. The same sum is tested in every method of this file.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                ' Whatever WriteFreeVersionMessage returns, bOkToRun is forced to False two lines
                ' down, so this branch always ends in the failure report with reason text 12301.
                bOkToRun = LicenseChecker.WriteFreeVersionMessage(EmbeddedResources.GetText(11630))
                sErrorReport = EmbeddedResources.GetText(12301)
                bOkToRun = False
            Else
                ' With the license sum correct, the size check on LicenseHelper.ProcessingFileSize
                ' decides. If it fails, _allowFallback chooses between running anyway and refusing
                ' with reason text 11692.
                If Not LicenseHelper.FileSizeOk(LicenseHelper.ProcessingFileSize()) Then
                    If _allowFallback Then
                        ' In this method the fallback runs the job with
                        ' ProcessingLimits.DeploymentMode set True. Nothing here sets it back, and
                        ' the same flag later decides whether RemoveDeploymentMessage is applied
                        ' to the output.
                        ProcessingLimits.DeploymentMode = True
                        bOkToRun = True
                    Else
                        sErrorReport = EmbeddedResources.GetText(11692)
                        bOkToRun = False
                    End If
                Else
                    bOkToRun = True
                End If
            End If

            'Need to check that it is a valid output filename
            If bOkToRun Then
                ' Reached only when licensing allowed the run. sErrorReport is handed over with
                ' the name, and whatever it holds afterwards is appended to the failure message if
                ' the name is rejected.
                If OutputPathValidator.FileNameOk(sRasterOut, sErrorReport) Then
                    bOkToRun = True
                Else
                    bOkToRun = False
                End If
            End If

            If bOkToRun Then


                ' Progress line logged just before the work starts; only runs that passed every
                ' check reach it.
                sMsg = EmbeddedResources.GetText(11715)
                WindowNative.WriteLine(sMsg, sCategory, True)

                'Run the function
                Dim hRasterOut As RasterSource = ConstantRasterFactory.FocalStats(hRasterIn, sRasterOut, sStatsType, sNeighborhoodType, iSize)

                'Close the input raster
                hRasterIn.Close()

                ' A Nothing handle means the factory produced no output. The input raster was
                ' closed just above, before this test, so it is released in both outcomes.
                If Not hRasterOut Is Nothing Then

                    ' Works on the still-open output handle, which is why it comes before
                    ' hRasterOut.Close; it runs only when the fallback path turned DeploymentMode
                    ' on.
                    If ProcessingLimits.DeploymentMode = True Then
                        Dim bok As Boolean = RasterPostProcessor.RemoveDeploymentMessage(hRasterOut)
                    End If

                    'Close the output
                    hRasterOut.Close()

                    'Write the extra output 
                    WindowNative.WriteOutput(sSubsName, sRasterIn, sRasterOut, EmbeddedResources.GetText(11726), sStatsType & EmbeddedResources.GetText(3260) & sNeighborhoodType & EmbeddedResources.GetText(3260) & _
                                       iSize.ToString, "")
                    'Report end 

                    sMsg = EmbeddedResources.GetText(11735)
                    ' Success path: a completion line under sCategory, then a closing line with an
                    ' empty category, then 0. The parameter record written just above joins
                    ' sStatsType, sNeighborhoodType and iSize with the key 3260 separator. For
                    ' example, MEAN, CIRCLE and 3 give MEAN, separator, CIRCLE, separator, 3; its
                    ' last argument is empty because there is no second input.
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    WindowNative.WriteLine(sMsg, "", False)

                    Return 0
                Else
                    ' The factory returned Nothing after all checks passed; the generic failure
                    ' text is followed by whatever sErrorReport holds at this point.
                    sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    WindowNative.WriteLine(sMsg, "", False)
                    Return 1

                End If

            Else

                ' Refused run: sErrorReport names the reason chosen above (license, file size or
                ' output name), and the factory is never called on this path.
                sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                sMsg = EmbeddedResources.GetText(11754)
                bTmp = WindowNative.WriteLine(sMsg, "", False)
                Return 1
            End If

        Catch ex As System.Exception
            ' Any exception, from opening the input through writing the output, is logged with its
            ' message and a time string and mapped to 1000098, which is distinct from the ordinary
            ' failure code 1.
            sMsg = EmbeddedResources.GetText(7154) & ex.Message & WindowNative.GetTimeString
            WindowNative.WriteLine(sMsg, sCategory, False)

            Return 1000098
        Finally
            'Stop the timer
            sw.Stop()
            ' Finally runs on every exit, including each early Return inside Try and the exception
            ' path, so the timer stops and a full garbage collection is forced once per call
            ' whatever the outcome.
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Runs ConstantRasterFactory.PointStats on the features of sLayerIn and the raster sRasterIn
    ''' to create the new layer sLayerOut, passing sKernelType, iSize and sPrefix (empty by default)
    ''' through unchanged. The return codes match FocalStatistics. The fallback path here limits the
    ''' raster's pixel count instead of setting DeploymentMode.
    ''' </summary>
    Public Function PointStatistics(ByVal sLayerIn As String, ByVal sLayerOut As String, ByVal sRasterIn As String, ByVal sKernelType As String, ByVal iSize As Int32, _
                      Optional ByVal sPrefix As String = "") As Integer

        Dim bOkToRun As Boolean
        Dim sSubsName As String = EmbeddedResources.GetText(22381)
        Dim sErrorReport As String = String.Empty
        Dim sCategory As String = EmbeddedResources.GetText(22412)
        Dim sMsg As String

        Dim sw As Stopwatch = New Stopwatch

        Try
            'Start the timer
            sw.Reset()
            sw.Start()

            'Get handle to the input layer
            Dim hLayerIn As VectorSource = VectorSource.Open(sLayerIn, String.Empty, False)
            ' The layer must open and hold at least one feature; both checks end the call with 1
            ' before the raster is opened.
            If hLayerIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(22445) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If
            ' A layer with no features is refused here, so the factory is never handed an empty
            ' layer.
            Dim lCount As Int64 = hLayerIn.Layer.GetFeatureCount(1)
            If lCount = 0 Then
                sMsg = EmbeddedResources.GetText(11510) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Get handle to the raster
            Dim hRasterIn As New RasterSource(sRasterIn)
            If hRasterIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(16183) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Run checks and make sure that the output coverage does not already exist
            If VectorSource.Exists(sLayerOut, EmbeddedResources.GetText(3602)) Then
                ' VectorSource.Exists takes the output name together with resource text 3602. An
                ' existing output ends the call before licensing, the same rule as for rasters.
                sMsg = EmbeddedResources.GetText(11583) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Sanity checks complete

            'Is there a lincense
            LicenseChecker.Load()

            ' Same license sum as in FocalStatistics: 2 × Flags(5) + Flags(2) + Flags(9) must
            ' equal 10, otherwise the run is refused with reason 12301.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bOkToRun = LicenseChecker.WriteFreeVersionMessage(EmbeddedResources.GetText(11630))
                sErrorReport = EmbeddedResources.GetText(12301)
                bOkToRun = False
            Else
                If Not LicenseHelper.FileSizeOk(LicenseHelper.ProcessingFileSize()) Then
                    If _allowFallback Then
                        ' The fallback allows the run only for rasters within
                        ' ProcessingLimits.MaxPixels. A 3000 × 2000 raster gives iCount 6,000,000,
                        ' which passes only when MaxPixels is at least 6,000,000, because the test
                        ' below is strictly greater-than.
                        Dim iCount As Integer = hRasterIn.Width * hRasterIn.Height
                        If iCount > ProcessingLimits.MaxPixels Then
                            ' The reason embeds the MaxPixels number between two resource texts,
                            ' so the refusal message shows the actual limit.
                            sErrorReport = EmbeddedResources.GetText(18783) & ProcessingLimits.MaxPixels.ToString & EmbeddedResources.GetText(18870)
                            bOkToRun = False
                        Else
                            bOkToRun = True
                        End If
                    Else
                        sErrorReport = EmbeddedResources.GetText(11692)
                        bOkToRun = False
                    End If
                Else
                    bOkToRun = True
                End If
            End If

            If bOkToRun Then

                ' Logged only once every check has passed, right before the factory call.
                sMsg = EmbeddedResources.GetText(11715)
                WindowNative.WriteLine(sMsg, sCategory, True)

                'Run the function
                Dim hLayerOut As VectorSource = ConstantRasterFactory.PointStats(hLayerIn, hRasterIn, sLayerOut, sKernelType, iSize, sPrefix)

                'Close the input raster
                hRasterIn.Close()

                ' A Nothing result means no output layer; otherwise the layer is disposed first
                ' and then its data source, before the run is reported.
                If Not hLayerOut Is Nothing Then
                    'Close the output
                    hLayerOut.Layer.Dispose()
                    hLayerOut.DataSource.Dispose()

                    'Write the extra output 
                    WindowNative.WriteOutput(sSubsName, sLayerIn, sLayerOut, EmbeddedResources.GetText(11726), sKernelType & EmbeddedResources.GetText(3260) & iSize.ToString & EmbeddedResources.GetText(3260) & _
                                       sPrefix, sRasterIn)
                    'Report end 

                    sMsg = EmbeddedResources.GetText(11735)
                    ' The parameter record above joins sKernelType, iSize and sPrefix with the key
                    ' 3260 separator. For example, kernel K, size 5 and prefix p_ give K,
                    ' separator, 5, separator, p_, and sRasterIn fills the last slot as the
                    ' secondary input.
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    bTmp = WindowNative.WriteLine(sMsg, "", False)

                    Return 0
                Else


                    ' The factory returned Nothing after all checks passed, so the failure text
                    ' carries whatever sErrorReport holds at this point.
                    sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    WindowNative.WriteLine(sMsg, "", False)
                    Return 1

                End If

            Else

                ' Refusal from the license, file size or pixel-count step, with sErrorReport
                ' giving the reason; the factory has not run.
                sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                sMsg = EmbeddedResources.GetText(11754)
                bTmp = WindowNative.WriteLine(sMsg, "", False)
                Return 1
            End If

        Catch ex As System.Exception
            ' Same exception mapping as the other methods: the message and a time string under
            ' sCategory, and the result 1000098.
            sMsg = EmbeddedResources.GetText(7154) & ex.Message & WindowNative.GetTimeString
            WindowNative.WriteLine(sMsg, sCategory, False)

            Return 1000098
        Finally
            'Stop the timer
            sw.Stop()
            ' Forced collection after every call, success or not, because Finally always runs.
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Runs ConstantRasterFactory.ZonalStats on the features of sLayerIn and the raster sRasterIn
    ''' to create sLayerOut, with sPrefix (empty by default) passed through. The input checks, the
    ''' licensing with its pixel cap and the return codes are the same as in PointStatistics.
    ''' </summary>
    Public Function ZonalStatistics(ByVal sLayerIn As String, ByVal sLayerOut As String, ByVal sRasterIn As String, _
                                    Optional ByVal sPrefix As String = "") As Integer

        Dim bOkToRun As Boolean
        Dim sSubsName As String = EmbeddedResources.GetText(22512)
        Dim sErrorReport As String = String.Empty
        Dim sCategory As String = EmbeddedResources.GetText(22543)
        Dim sMsg As String

        Dim sw As Stopwatch = New Stopwatch

        Try
            'Start the timer
            sw.Reset()
            sw.Start()

            'Get handle to the input layer
            Dim hLayerIn As VectorSource = VectorSource.Open(sLayerIn, String.Empty, False)
            ' Open failure uses message 22445, shared with PointStatistics and ZonalMinMaxPoints.
            If hLayerIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(22445) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If
            ' Zero features ends the call with 1 and message 11510, the same text every vector
            ' method in this file uses.
            Dim lCount As Int64 = hLayerIn.Layer.GetFeatureCount(1)
            If lCount = 0 Then
                sMsg = EmbeddedResources.GetText(11510) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Get handle to the raster
            Dim hRasterIn As New RasterSource(sRasterIn)
            If hRasterIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(16183) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Run checks and make sure that the output coverage does not already exist
            If VectorSource.Exists(sLayerOut, EmbeddedResources.GetText(3602)) Then
                ' Existing output layer: the call ends with 1 and nothing is written.
                sMsg = EmbeddedResources.GetText(11583) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Sanity checks complete

            'Is there a lincense
            LicenseChecker.Load()

            ' License sum test, identical to the other methods; a wrong sum always ends in
            ' refusal.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bOkToRun = LicenseChecker.WriteFreeVersionMessage(EmbeddedResources.GetText(11630))
                sErrorReport = EmbeddedResources.GetText(12301)
                bOkToRun = False
            Else
                If Not LicenseHelper.FileSizeOk(LicenseHelper.ProcessingFileSize()) Then
                    If _allowFallback Then
                        ' Fallback pixel cap: a 10,000 × 10,000 raster gives 100,000,000 pixels
                        ' and is refused whenever MaxPixels is smaller.
                        Dim iCount As Integer = hRasterIn.Width * hRasterIn.Height
                        If iCount > ProcessingLimits.MaxPixels Then
                            sErrorReport = EmbeddedResources.GetText(18783) & ProcessingLimits.MaxPixels.ToString & EmbeddedResources.GetText(18870)
                            bOkToRun = False
                        Else
                            bOkToRun = True
                        End If
                    Else
                        sErrorReport = EmbeddedResources.GetText(11692)
                        bOkToRun = False
                    End If
                Else
                    bOkToRun = True
                End If
            End If

            If bOkToRun Then

                sMsg = EmbeddedResources.GetText(11715)
                WindowNative.WriteLine(sMsg, sCategory, True)

                'Run the function
                Dim hLayerOut As VectorSource = ConstantRasterFactory.ZonalStats(hLayerIn, sLayerOut, hRasterIn, sPrefix)
                ' The input raster is closed right after the factory returns, before its result is
                ' examined, so it is released whether or not an output was produced; the Boolean
                ' from Close is only stored.
                Dim brc As Boolean = hRasterIn.Close
                If Not hLayerOut Is Nothing Then
                    'Close the output
                    hLayerOut.Layer.Dispose()
                    hLayerOut.DataSource.Dispose()

                    'Write the extra output 
                    WindowNative.WriteOutput(sSubsName, sLayerIn, sLayerOut, EmbeddedResources.GetText(11726), sPrefix, sRasterIn)
                    'Report end 

                    sMsg = EmbeddedResources.GetText(11735)
                    ' The parameter record here is sPrefix alone, with sRasterIn as the secondary
                    ' input.
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    bTmp = WindowNative.WriteLine(sMsg, "", False)

                    Return 0
                Else

                    ' The factory returned Nothing, so the failure text carries whatever
                    ' sErrorReport holds at this point.
                    sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    WindowNative.WriteLine(sMsg, "", False)
                    Return 1
                End If

            Else

                ' Refused by licensing or the pixel cap; the reason in sErrorReport is appended to
                ' the failure text.
                sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                WindowNative.WriteLine(sMsg, sCategory, True)

                sMsg = EmbeddedResources.GetText(11754)
                WindowNative.WriteLine(sMsg, "", False)
                Return 1
            End If

        Catch ex As System.Exception
            ' Exception path: logged under sCategory and mapped to 1000098.
            sMsg = EmbeddedResources.GetText(7154) & ex.Message & WindowNative.GetTimeString
            WindowNative.WriteLine(sMsg, sCategory, False)

            Return 1000098
        Finally
            'Stop the timer
            sw.Stop()
            ' Runs on every exit path, including the early Returns above.
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Runs ConstantRasterFactory.ZonalMinMaxPoints on sLayerIn and sRasterIn to create sLayerOut,
    ''' with sOption (empty by default) passed through without checking it here. The structure, the
    ''' pixel cap and the return codes match ZonalStatistics.
    ''' </summary>
    Public Function ZonalMinMaxPoints(ByVal sLayerIn As String, ByVal sLayerOut As String, ByVal sRasterIn As String, _
                                    Optional ByVal sOption As String = "") As Integer

        Dim bOkToRun As Boolean
        Dim sSubsName As String = EmbeddedResources.GetText(22576)
        Dim sErrorReport As String = String.Empty
        Dim sCategory As String = EmbeddedResources.GetText(22611)
        Dim sMsg As String

        Dim sw As Stopwatch = New Stopwatch

        Try
            'Start the timer
            sw.Reset()
            sw.Start()

            'Get handle to the input layer
            Dim hLayerIn As VectorSource = VectorSource.Open(sLayerIn, String.Empty, False)
            ' Open failure ends with 1 before any count, raster or license work.
            If hLayerIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(22445) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If
            Dim lCount As Int64 = hLayerIn.Layer.GetFeatureCount(1)
            ' An empty input layer is refused before the raster is opened.
            If lCount = 0 Then
                sMsg = EmbeddedResources.GetText(11510) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Get handle to the raster
            Dim hRasterIn As New RasterSource(sRasterIn)
            If hRasterIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(16183) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Run checks and make sure that the output coverage does not already exist
            If VectorSource.Exists(sLayerOut, EmbeddedResources.GetText(3602)) Then
                ' An existing output layer is never overwritten.
                sMsg = EmbeddedResources.GetText(11583) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Sanity checks complete

            'Is there a lincense
            LicenseChecker.Load()

            ' Same license sum rule: 2 × Flags(5) + Flags(2) + Flags(9) must be exactly 10.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bOkToRun = LicenseChecker.WriteFreeVersionMessage(EmbeddedResources.GetText(11630))
                sErrorReport = EmbeddedResources.GetText(12301)
                bOkToRun = False
            Else
                If Not LicenseHelper.FileSizeOk(LicenseHelper.ProcessingFileSize()) Then
                    If _allowFallback Then
                        ' Pixel cap on the fallback path, as in the other layer-plus-raster
                        ' methods; a raster exactly at MaxPixels still passes.
                        Dim iCount As Integer = hRasterIn.Width * hRasterIn.Height
                        If iCount > ProcessingLimits.MaxPixels Then
                            sErrorReport = EmbeddedResources.GetText(18783) & ProcessingLimits.MaxPixels.ToString & EmbeddedResources.GetText(18870)
                            bOkToRun = False
                        Else
                            bOkToRun = True
                        End If
                    Else
                        sErrorReport = EmbeddedResources.GetText(11692)
                        bOkToRun = False
                    End If
                Else
                    bOkToRun = True
                End If
            End If

            If bOkToRun Then

                sMsg = EmbeddedResources.GetText(11715)
                WindowNative.WriteLine(sMsg, sCategory, True)

                'Run the function
                Dim hLayerOut As VectorSource = ConstantRasterFactory.ZonalMinMaxPoints(hLayerIn, sLayerOut, hRasterIn, sOption)
                ' Closed before the Nothing test, so the raster is released on both the success
                ' and the failure branch.
                hRasterIn.Close()
                If Not hLayerOut Is Nothing Then
                    'Close the output
                    hLayerOut.Layer.Dispose()
                    ' Disposal order is the layer first, then its data source.
                    hLayerOut.DataSource.Dispose()

                    'Write the extra output 
                    WindowNative.WriteOutput(sSubsName, sLayerIn, sLayerOut, EmbeddedResources.GetText(11726), sOption, sRasterIn)
                    'Report end 

                    sMsg = EmbeddedResources.GetText(11735)
                    ' The parameter record is sOption alone, with sRasterIn as the secondary
                    ' input.
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    bTmp = WindowNative.WriteLine(sMsg, "", False)

                    Return 0
                Else

                    ' The factory returned Nothing; the failure text carries whatever sErrorReport
                    ' holds at this point.
                    sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    WindowNative.WriteLine(sMsg, "", False)
                    Return 1
                End If

            Else

                ' Refusal from the license or pixel step, with the reason in sErrorReport.
                sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                sMsg = EmbeddedResources.GetText(11754)
                bTmp = WindowNative.WriteLine(sMsg, "", False)
                Return 1
            End If

        Catch ex As System.Exception
            ' Exception path: logged and mapped to 1000098.
            sMsg = EmbeddedResources.GetText(7154) & ex.Message & WindowNative.GetTimeString
            WindowNative.WriteLine(sMsg, sCategory, False)

            Return 1000098
        Finally
            'Stop the timer
            sw.Stop()
            ' Forced collection on every exit.
            GC.Collect()
        End Try
    End Function

#End Region

#Region "Feature"

    ''' <summary>
    ''' Passes the point layer sInFeatureName and offsetValue to GeometryTools.OffsetPointZ, which
    ''' creates sOutFeatureName. No raster is involved, so the fallback path has no pixel cap and
    ''' leaves DeploymentMode unchanged. The return codes are 0, 1 or 1000098, as elsewhere.
    ''' </summary>
    Public Function OffsetFeatureZs(ByVal sInFeatureName As String, ByVal sOutFeatureName As String, ByVal offsetValue As Double) As Integer

        Dim bOkToRun As Boolean
        Dim sSubsName As String = EmbeddedResources.GetText(22652)
        Dim sErrorReport As String = String.Empty
        Dim sCategory As String = EmbeddedResources.GetText(22683)
        Dim sMsg As String

        Dim sw As Stopwatch = New Stopwatch

        Try
            'Start the timer
            sw.Reset()
            sw.Start()

            'Get handle to the input layer
            Dim hLayerIn As VectorSource = VectorSource.Open(sInFeatureName, "", False)
            ' Open failure here uses message 11441, not the 22445 text of the layer-plus-raster
            ' methods.
            If hLayerIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(11441) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If
            ' Only point layers are accepted. The geometry test comes before the feature count, so
            ' a non-point layer is refused with message 22730 even when it is empty.
            Dim bIsPoint As Boolean = OutputPathValidator.IsPoint(hLayerIn)
            If Not bIsPoint Then
                sMsg = EmbeddedResources.GetText(22730) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If
            ' A point layer with no features is refused with 11510.
            Dim lCount As Int64 = hLayerIn.Layer.GetFeatureCount(1)
            If lCount = 0 Then
                sMsg = EmbeddedResources.GetText(11510) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Run checks and make sure that the output coverage does not already exist
            If VectorSource.Exists(sOutFeatureName, EmbeddedResources.GetText(3602)) Then
                ' An existing output ends the call with 1 before licensing.
                sMsg = EmbeddedResources.GetText(11583) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Sanity checks complete

            'Is there a lincense
            LicenseChecker.Load()

            ' License sum test, the same as in the raster methods.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bOkToRun = LicenseChecker.WriteFreeVersionMessage(EmbeddedResources.GetText(11630))
                sErrorReport = EmbeddedResources.GetText(12301)
                bOkToRun = False
            Else
                If Not LicenseHelper.FileSizeOk(LicenseHelper.ProcessingFileSize()) Then
                    ' The fallback simply allows the run: no size limit applies here and
                    ' DeploymentMode is not touched.
                    If _allowFallback Then
                        bOkToRun = True
                    Else
                        sErrorReport = EmbeddedResources.GetText(11692)
                        bOkToRun = False
                    End If
                Else
                    bOkToRun = True
                End If
            End If

            If bOkToRun Then

                sMsg = EmbeddedResources.GetText(11715)
                WindowNative.WriteLine(sMsg, sCategory, True)

                'Run the function
                Dim hLayerOut As VectorSource = GeometryTools.OffsetPointZ(hLayerIn, sOutFeatureName, offsetValue)

                ' A Nothing result from OffsetPointZ means no output was made and leads to return
                ' 1.
                If Not hLayerOut Is Nothing Then
                    'Close the output
                    hLayerOut.Layer.Dispose()
                    hLayerOut.DataSource.Dispose()

                    'Write the extra output 
                    WindowNative.WriteOutput(sSubsName, sInFeatureName, sOutFeatureName, EmbeddedResources.GetText(11726), offsetValue.ToString, "")
                    'Report end 

                    sMsg = EmbeddedResources.GetText(11735)
                    ' The parameter record above is offsetValue.ToString, which formats with the
                    ' current culture, so 0.5 may be logged as 0,5 on some systems.
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    bTmp = WindowNative.WriteLine(sMsg, "", False)

                    Return 0
                Else

                    ' No output after all checks passed; the failure text carries whatever
                    ' sErrorReport holds at this point.
                    sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    bTmp = WindowNative.WriteLine(sMsg, "", False)
                    Return 1
                End If

            Else

                ' Refusal from the license or size step, with the reason in sErrorReport.
                sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                sMsg = EmbeddedResources.GetText(11754)
                bTmp = WindowNative.WriteLine(sMsg, "", False)
                Return 1
            End If

        Catch ex As System.Exception
            ' Exception path: logged under sCategory and mapped to 1000098.
            sMsg = EmbeddedResources.GetText(7154) & ex.Message & WindowNative.GetTimeString
            WindowNative.WriteLine(sMsg, sCategory, False)

            Return 1000098
        Finally
            'Stop the timer
            sw.Stop()
            ' Forced collection on every exit.
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Same flow as OffsetFeatureZs, but calls GeometryTools.MultiplyPointZ with multiplyValue. No
    ''' value, including 0 or 1, is special-cased here; it is forwarded as given.
    ''' </summary>
    Public Function MultiplyFeatureZs(ByVal sInFeatureName As String, ByVal sOutFeatureName As String, ByVal multiplyValue As Double) As Integer

        Dim bOkToRun As Boolean
        Dim sSubsName As String = EmbeddedResources.GetText(22805)
        Dim sErrorReport As String = String.Empty
        Dim sCategory As String = EmbeddedResources.GetText(22840)
        Dim sMsg As String

        Dim sw As Stopwatch = New Stopwatch

        Try
            'Start the timer
            sw.Reset()
            sw.Start()

            'Get handle to the input layer
            Dim hLayerIn As VectorSource = VectorSource.Open(sInFeatureName, String.Empty, False)
            ' Open failure uses message 11441, as in OffsetFeatureZs.
            If hLayerIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(11441) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If
            ' The point-geometry test precedes the count test, so a non-point layer gets message
            ' 22730 even when empty.
            Dim bIsPoint As Boolean = OutputPathValidator.IsPoint(hLayerIn)
            If Not bIsPoint Then
                sMsg = EmbeddedResources.GetText(22730) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If
            ' An empty point layer is refused with 11510.
            Dim lCount As Int64 = hLayerIn.Layer.GetFeatureCount(1)
            If lCount = 0 Then
                sMsg = EmbeddedResources.GetText(11510) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Run checks and make sure that the output coverage does not already exist
            If VectorSource.Exists(sOutFeatureName, EmbeddedResources.GetText(3602)) Then
                ' An existing output ends the call before licensing.
                sMsg = EmbeddedResources.GetText(11583) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Sanity checks complete

            'Is there a lincense
            LicenseChecker.Load()

            ' License sum test: 2 × Flags(5) + Flags(2) + Flags(9) must equal 10.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bOkToRun = LicenseChecker.WriteFreeVersionMessage(EmbeddedResources.GetText(11630))
                sErrorReport = EmbeddedResources.GetText(12301)
                bOkToRun = False
            Else
                If Not LicenseHelper.FileSizeOk(LicenseHelper.ProcessingFileSize()) Then
                    ' The fallback allows the run with no further limit.
                    If _allowFallback Then
                        bOkToRun = True
                    Else
                        sErrorReport = EmbeddedResources.GetText(11692)
                        bOkToRun = False
                    End If
                Else
                    bOkToRun = True
                End If
            End If

            If bOkToRun Then

                sMsg = EmbeddedResources.GetText(11715)
                WindowNative.WriteLine(sMsg, sCategory, True)

                'Run the function
                Dim hLayerOut As VectorSource = GeometryTools.MultiplyPointZ(hLayerIn, sOutFeatureName, multiplyValue)


                ' A Nothing result from MultiplyPointZ leads to return 1.
                If Not hLayerOut Is Nothing Then
                    'Close the output
                    hLayerOut.Layer.Dispose()
                    hLayerOut.DataSource.Dispose()

                    'Write the extra output 
                    WindowNative.WriteOutput(sSubsName, sInFeatureName, sOutFeatureName, EmbeddedResources.GetText(11726), multiplyValue.ToString, "")
                    'Report end 

                    sMsg = EmbeddedResources.GetText(11735)
                    ' Completion line; the record above logs multiplyValue with current-culture
                    ' formatting.
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    WindowNative.WriteLine(sMsg, "", False)

                    Return 0
                Else

                    ' No output after all checks passed; the failure text carries whatever
                    ' sErrorReport holds at this point.
                    sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    bTmp = WindowNative.WriteLine(sMsg, "", False)
                    Return 1
                End If

            Else

                ' Refusal from the license or size step, with the reason in sErrorReport.
                sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                sMsg = EmbeddedResources.GetText(11754)
                bTmp = WindowNative.WriteLine(sMsg, "", False)
                Return 1
            End If

        Catch ex As System.Exception
            ' Exception path: logged and mapped to 1000098.
            sMsg = EmbeddedResources.GetText(7154) & ex.Message & WindowNative.GetTimeString
            WindowNative.WriteLine(sMsg, sCategory, False)

            Return 1000098
        Finally
            'Stop the timer
            sw.Stop()
            ' Forced collection on every exit.
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Passes the layer opened from sInDatasetName to GeometryTools.SplitPolylineZ together with
    ''' the precision, nodata, percent and ridge-point options, creating sOutFeatureName. The
    ''' defaults are 2 for both precisions, -1000000000 for dNodata, False for bPercent and an empty
    ''' sOutRidgePoints. All of them are forwarded unchanged and echoed in the parameter record.
    ''' </summary>
    Public Function SplitPolylineZ(ByVal sInDatasetName As String, ByVal sOutFeatureName As String, Optional ByVal iLinearPrecision As Int32 = 2, _
                                   Optional ByVal iAngularPrecision As Int32 = 2, Optional ByVal dNodata As Double = -1000000000, Optional ByVal bPercent As Boolean = False, _
                                   Optional ByVal sOutRidgePoints As String = "") As Integer

        Dim bOkToRun As Boolean
        Dim sSubsName As String = EmbeddedResources.GetText(22891)
        Dim sErrorReport As String = String.Empty
        Dim sCategory As String = EmbeddedResources.GetText(22920)
        Dim sMsg As String

        Dim sw As Stopwatch = New Stopwatch

        Try
            'Start the timer
            sw.Reset()
            sw.Start()

            'Get handle to the input layer
            Dim hLayerIn As VectorSource = VectorSource.Open(sInDatasetName, "", False)
            If hLayerIn Is Nothing Then
                sMsg = EmbeddedResources.GetText(11441) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            Dim sLayerName As String = hLayerIn.LayerName
            ' Instead of a geometry test, the input is accepted only when its layer name equals
            ' resource text 992; any other name ends the call with 1 and message 22980.
            If sLayerName <> EmbeddedResources.GetText(992) Then
                sMsg = EmbeddedResources.GetText(22980) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            Dim lCount As Int64 = hLayerIn.Layer.GetFeatureCount(1)
            ' An empty layer is refused with 11510 after the name check passes.
            If lCount = 0 Then
                sMsg = EmbeddedResources.GetText(11510) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Run checks and make sure that the output coverage does not already exist
            If VectorSource.Exists(sOutFeatureName, EmbeddedResources.GetText(3602)) Then
                ' An existing output ends the call before licensing.
                sMsg = EmbeddedResources.GetText(11583) & WindowNative.GetTimeString
                WindowNative.WriteLine(sMsg, sSubsName, False)
                Return 1
            End If

            'Sanity checks complete

            'Is there a lincense
            LicenseChecker.Load()

            ' A failed license sum here reports reason text 11651 rather than the 12301 used by
            ' the other methods.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bOkToRun = LicenseChecker.WriteFreeVersionMessage(EmbeddedResources.GetText(11630))
                sErrorReport = EmbeddedResources.GetText(11651)
                bOkToRun = False
            Else
                If Not LicenseHelper.FileSizeOk(LicenseHelper.ProcessingFileSize()) Then
                    ' The fallback allows the run with no size limit and leaves DeploymentMode
                    ' unchanged.
                    If _allowFallback Then
                        bOkToRun = True
                    Else
                        sErrorReport = EmbeddedResources.GetText(11692)
                        bOkToRun = False
                    End If
                Else
                    bOkToRun = True
                End If
            End If

            If bOkToRun Then

                sMsg = EmbeddedResources.GetText(11715)
                WindowNative.WriteLine(sMsg, sCategory, True)

                'Run the function
                Dim hLayerOut As VectorSource = GeometryTools.SplitPolylineZ(hLayerIn, sOutFeatureName, iLinearPrecision, iAngularPrecision, dNodata, bPercent, sOutRidgePoints)


                ' A Nothing result from SplitPolylineZ leads to return 1.
                If Not hLayerOut Is Nothing Then
                    'Close the output
                    hLayerOut.Layer.Dispose()
                    hLayerOut.DataSource.Dispose()

                    'Write the extra output 
                    WindowNative.WriteOutput(sSubsName, sInDatasetName, sOutFeatureName, EmbeddedResources.GetText(11726), iLinearPrecision.ToString & EmbeddedResources.GetText(3260) & _
                                       iAngularPrecision.ToString & EmbeddedResources.GetText(3260) & dNodata.ToString & EmbeddedResources.GetText(3260) & bPercent.ToString & EmbeddedResources.GetText(3260) & sOutRidgePoints, "")
                    'Report end 

                    sMsg = EmbeddedResources.GetText(11735)
                    ' The record above joins five values with the 3260 separator. With the
                    ' defaults it holds 2, 2, -1000000000, False and an empty ridge-point name, so
                    ' it ends in a separator.
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    bTmp = WindowNative.WriteLine(sMsg, "", False)

                    Return 0
                Else

                    ' No output after all checks passed; the failure text carries whatever
                    ' sErrorReport holds at this point.
                    sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                    Dim bTmp As Boolean = WindowNative.WriteLine(sMsg, sCategory, True)

                    sMsg = EmbeddedResources.GetText(11754)
                    bTmp = WindowNative.WriteLine(sMsg, "", False)
                    Return 1
                End If

            Else

                ' Refusal from the license or size step, with the reason in sErrorReport.
                sMsg = EmbeddedResources.GetText(11845) & sErrorReport
                WindowNative.WriteLine(sMsg, sCategory, True)

                sMsg = EmbeddedResources.GetText(11754)
                WindowNative.WriteLine(sMsg, "", False)
                Return 1
            End If

        Catch ex As System.Exception
            ' Unlike the other methods, the exception line is logged under sSubsName instead of
            ' sCategory; the result is still 1000098.
            sMsg = EmbeddedResources.GetText(7154) & ex.Message & WindowNative.GetTimeString
            WindowNative.WriteLine(sMsg, sSubsName, False)

            Return 1000098
        Finally
            'Stop the timer
            sw.Stop()
            ' Forced collection on every exit, including the exception path.
            GC.Collect()
        End Try
    End Function

#End Region


End Class
End Namespace
