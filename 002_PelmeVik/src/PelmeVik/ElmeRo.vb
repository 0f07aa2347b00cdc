' Runs a set of triangulated-model operations: build from features, modify with features, clip and
' erase with polygons, reproject, difference two models, and export nodes or edges as features.
' Each public function takes the same path. It opens and validates its inputs, refuses to
' overwrite an existing output, and passes a shared permission gate built on LicenseState,
' LicenseHelper and _allowFallback. Only then does it call one FeatureOutputWriter method and
' write progress and command-log entries. The constructor must run first because it fixes
' _allowFallback, which decides the gate whenever LicenseHelper reports no license. Each function
' returns 0 on success and 1 on rejected input or a failed write; a caught exception returns
' either 1 or 1000098, depending on the function.
Imports System.Text.RegularExpressions
Imports AppCore


Namespace PelmeVik
Partial Public Class ElmeRo

    ''' <summary>
    ''' Written only in the constructor and read by every operation's gate when
    ''' LicenseHelper.IsLicensed returns False. True lets the operation continue, in some functions
    ''' after a vertex-count test. False stops it with warning 11692.
    ''' </summary>
    Private _allowFallback As Boolean = False

    ''' <summary>
    ''' Passing bInit False skips LocalizedStrings.Initialize. The key comparison runs either way,
    ''' so _allowFallback is True only when ComputeKey on sSource equals ExpectedKey. Any other
    ''' sSource, including an empty one, leaves it False.
    ''' </summary>
    Public Sub New(Optional ByVal bInit As Boolean = True, Optional ByVal sSource As String = "EE81EF21TE65OE85UH21")

        If (bInit) Then
            LocalizedStrings.Initialize()
        End If

        ' Only equality of the two results matters. No partial match or error path changes the
        ' flag, and a mismatch leaves it at its False initializer.
        If LicenseState.ComputeKey(sSource) = LicenseState.ExpectedKey() Then
            _allowFallback = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a new model named sOutTinName from the features of sInFeatureName, using sZfield for
    ''' heights. The checks run in a fixed order: the source opens, it has at least one feature, the
    ''' output name is free, then the gate. The first failure logs its own resource message and
    ''' returns 1. Success needs the writer to return a non-Nothing model; any exception also
    ''' returns 1.
    ''' </summary>
    Public Function CreateTin(ByVal sInFeatureName As String, ByVal sOutTinName As String, ByVal sZfield As String, ByVal sInterpolate As String) As Integer
        ' CurrentRoutine tags validation failures and the command log. cmdStr tags the progress
        ' and result lines. Both are read from the resource table by number.
        Dim CurrentRoutine As String = EmbeddedResources.GetString(11401)
        Dim sMsg As String
        Dim cmdStr As String = EmbeddedResources.GetString(11420)
        ' Starts empty, so a failure on the licensed path logs resource 11845 with nothing
        ' appended. The gate fills it only on the paths that stop the run.
        Dim sWarningFlag As String = String.Empty
        Dim bProceed As Boolean
        Dim tmrAccum As New Stopwatch


        Try
            tmrAccum.Reset()
            tmrAccum.Start()

            ' A Nothing result is treated as "cannot open" and stops before any feature is
            ' counted.
            Dim inputDs As VectorSource = VectorSource.Open(sInFeatureName, sZfield, False)
            If inputDs Is Nothing Then
                sMsg = EmbeddedResources.GetString(11441) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            ' An empty layer stops here with 11510, before the output check and the gate. An empty
            ' source therefore never reaches LicenseChecker.
            Dim iCount As Long = inputDs.Layer.GetFeatureCount(1)
            If iCount = 0 Then
                sMsg = EmbeddedResources.GetString(11510) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            ' Runs before the gate, so an existing output always fails with 11583, whatever the
            ' license state.
            If TriangulationModel.Exists(sOutTinName) Then
                sMsg = EmbeddedResources.GetString(11583) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Check input layer feature count & row limit
            LicenseChecker.Refresh()

            ' This is the first branch of the three-way gate. If 2×Digits(5)+Digits(2)+Digits(9)
            ' is not 10, LicenseChecker.Verify is called and the run stops with warning 11651. For
            ' example, digits 3, 2 and 2 give 6+2+2=10 and go on to the IsLicensed test, while 4,
            ' 2 and 2 give 12 and stop.
            If 2 * LicenseState.Digits(5) + LicenseState.Digits(2) + LicenseState.Digits(9) <> 10 Then
                LicenseChecker.Verify(EmbeddedResources.GetString(11630))
                sWarningFlag = EmbeddedResources.GetString(11651)
                bProceed = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetKey()) Then
                ' This branch covers a failed IsLicensed check. The outcome then depends only on
                ' the constructor's key comparison.
                If _allowFallback Then
                    ' FullMode is set True here and passed to the writer below. Nothing in this
                    ' class sets it back to False, so it stays True for later calls that read it.
                    ProcessingLimits.FullMode = True
                    bProceed = True
                Else
                    sWarningFlag = EmbeddedResources.GetString(11692)
                    bProceed = False
                End If
            Else
                ' The licensed path does not touch FullMode. The writer receives whatever value
                ' FullMode already holds.
                bProceed = True
            End If

            ' Removes every match of the pattern held in resource 5411. This runs whether or not
            ' the gate passed, so the cleaned value is what reaches both the writer and the
            ' command log.
            sInterpolate = Regex.Replace(sInterpolate, EmbeddedResources.GetString(5411), "")

            If bProceed Then
                WindowNative.WriteLog(EmbeddedResources.GetString(11715), cmdStr, True)
                ' The returned model serves only as a success flag. A non-Nothing result leads to
                ' return 0 and the model is not used further.
                Dim oNewTinDS As TriangulationModel = FeatureOutputWriter.CreateTin(inputDs, sOutTinName, sZfield, sInterpolate, ProcessingLimits.FullMode)
                If Not oNewTinDS Is Nothing Then
                    ' The parameter field joins sZfield and the cleaned sInterpolate with
                    ' separator 3260. For example, "Z" and "linear" become "Z", the separator,
                    ' then "linear". The last field is empty because there is no second input.
                    WindowNative.WriteCommandLog(CurrentRoutine, sInFeatureName, sOutTinName, EmbeddedResources.GetString(11726), sZfield & EmbeddedResources.GetString(3260) & sInterpolate, "")
                    WindowNative.WriteLog(EmbeddedResources.GetString(11735), cmdStr, True)
                    sMsg = EmbeddedResources.GetString(11754)
                    WindowNative.WriteLog(sMsg, "", False)
                    Return 0
                Else
                    ' A writer failure logs the same text as a gate rejection, so the appended
                    ' sWarningFlag is the only difference. It is empty on the licensed path.
                    sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                    WindowNative.WriteLog(sMsg, cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If

            Else
                ' A gate rejection ends with the same two log lines as a writer failure: 11845
                ' plus the warning under cmdStr, then 11754 untagged.
                sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                WindowNative.WriteLog(sMsg, cmdStr, True)
                WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Message 7154 is followed by the exception text. This function returns 1 here;
            ' ClipTinWithPolygons, EraseTinWithPolygons, ProjectTin, TinDifference and the two
            ' extract functions return 1000098.
            sMsg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.ErrorStopSuffix()
            WindowNative.WriteLog(sMsg, cmdStr, False)
            Return 1
        Finally
            tmrAccum.Stop()
            ' Finally runs on every exit, including the early validation returns, so a full
            ' collection follows each call.
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Applies the features of sInFeatureName to the model sInTinName and writes the result to
    ''' sOutTinName. The input model is opened before the features, so a bad model name is reported
    ''' with 11900 before any feature problem. The rest matches CreateTin: the same checks, the same
    ''' digit-test warning 11651, the same interpolation cleanup, and a return of 1 on exception.
    ''' </summary>
    Public Function ModifyTin(ByVal sInTinName As String, ByVal sInFeatureName As String, ByVal sOutTinName As String, ByVal sZfield As String, ByVal sInterpolate As String) As Integer
        Dim CurrentRoutine As String = EmbeddedResources.GetString(11860)
        Dim sMsg As String
        Dim cmdStr As String = EmbeddedResources.GetString(11879)
        Dim sWarningFlag As String = String.Empty
        Dim bProceed As Boolean
        Dim tmrAccum As New Stopwatch

        Try
            tmrAccum.Reset()
            tmrAccum.Start()

            Dim oInTin As New TriangulationModel
            ' Open reports failure through its Boolean result rather than by returning Nothing.
            Dim bRes As Boolean = oInTin.Open(sInTinName) 'Open TIN
            If Not bRes Then
                sMsg = EmbeddedResources.GetString(11900) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If
            ' The features are opened with sZfield, the same way CreateTin opens them.
            Dim inputDs As VectorSource = VectorSource.Open(sInFeatureName, sZfield, False)
            If inputDs Is Nothing Then
                sMsg = EmbeddedResources.GetString(11441) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            Dim iCount As Long = inputDs.Layer.GetFeatureCount(1)
            If iCount = 0 Then
                sMsg = EmbeddedResources.GetString(11510) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            If TriangulationModel.Exists(sOutTinName) Then
                sMsg = EmbeddedResources.GetString(11583) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Check input layer feature count & row limit
            LicenseChecker.Refresh()

            If 2 * LicenseState.Digits(5) + LicenseState.Digits(2) + LicenseState.Digits(9) <> 10 Then
                LicenseChecker.Verify(EmbeddedResources.GetString(11630))
                sWarningFlag = EmbeddedResources.GetString(11651)
                bProceed = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetKey()) Then
                If _allowFallback Then
                    ' The vertex count of the opened input model is read only on the fallback
                    ' path.
                    Dim lNodeCnt As Integer = oInTin.Vertices.Count 'This needs to be smaller than the insert feature limit. That's all we do. No edits to long tins with short lists for now.
                    If lNodeCnt > ProcessingLimits.MaxFreeFeatures Then 'allow larger max but only on small edit groups
                        sWarningFlag = EmbeddedResources.GetString(11961) & ProcessingLimits.MaxFreeFeatures.ToString & EmbeddedResources.GetString(12058)
                        bProceed = False
                    End If
                    ProcessingLimits.FullMode = True
                    bProceed = True
                Else
                    sWarningFlag = EmbeddedResources.GetString(11692)
                    bProceed = False
                End If
            Else
                bProceed = True
            End If

            ' The same cleanup as in CreateTin, again applied before both the writer call and the
            ' log.
            sInterpolate = Regex.Replace(sInterpolate, EmbeddedResources.GetString(5411), "")

            If bProceed Then
                WindowNative.WriteLog(EmbeddedResources.GetString(11715), cmdStr, True)
                ' The writer receives the already opened model and feature source together with
                ' FullMode. Success is judged only by a non-Nothing result.
                Dim newTin As TriangulationModel = FeatureOutputWriter.ModifyTin(oInTin, inputDs, sOutTinName, sZfield, sInterpolate, ProcessingLimits.FullMode)
                If Not newTin Is Nothing Then
                    ' Compared with CreateTin, the parameter field adds FullMode as "True" or
                    ' "False" after a second separator. The last field records sInFeatureName, and
                    ' the second field is the input model rather than the feature source.
                    WindowNative.WriteCommandLog(CurrentRoutine, sInTinName, sOutTinName, EmbeddedResources.GetString(11726), sZfield & EmbeddedResources.GetString(3260) & sInterpolate & EmbeddedResources.GetString(3260) & CStr(ProcessingLimits.FullMode), sInFeatureName)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11735), cmdStr, True)
                    sMsg = EmbeddedResources.GetString(11754)
                    WindowNative.WriteLog(sMsg, "", False)
                    Return 0
                Else
                    sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                    WindowNative.WriteLog(sMsg, cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If

            Else
                sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                WindowNative.WriteLog(sMsg, cmdStr, True)
                WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception
            ' An exception returns 1, the same code as an ordinary failure in this function.
            sMsg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.ErrorStopSuffix()
            WindowNative.WriteLog(sMsg, cmdStr, False)
            Return 1
        Finally
            tmrAccum.Stop()
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Clips the model sInTinName with the polygons of clipLayerName into sOutTinName. It checks
    ''' that the model opens, the layer opens, the layer's name matches resource 3839 and the output
    ''' is free, then runs the gate. There is no feature-count check on the clip layer. On exception
    ''' it returns 1000098, so callers can tell an exception from an ordinary failure, which returns
    ''' 1.
    ''' </summary>
    Public Function ClipTinWithPolygons(ByVal sInTinName As String, ByVal sOutTinName As String, ByVal clipLayerName As String) As Integer
        Dim CurrentRoutine As String = EmbeddedResources.GetString(12091)
        Dim sMsg As String
        Dim cmdStr As String = EmbeddedResources.GetString(12130)
        Dim sWarningFlag As String = String.Empty
        Dim bProceed As Boolean
        Dim tmrAccum As New Stopwatch


        Try
            tmrAccum.Reset()
            tmrAccum.Start()

            'Open input tin
            Dim oInTin As New TriangulationModel
            Dim bRes As Boolean = oInTin.Open(sInTinName)
            If Not bRes Then
                sMsg = EmbeddedResources.GetString(11900) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Open the polygon layer
            Dim polygonLayerDS As VectorSource = VectorSource.Open(clipLayerName, "", False)
            If polygonLayerDS Is Nothing Then
                sMsg = EmbeddedResources.GetString(12175) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Fail if the clip layer is not a polygon layer
            If polygonLayerDS.LayerName <> EmbeddedResources.GetString(3839) Then
                ' The test looks at LayerName alone and compares it with resource 3839. Any other
                ' name stops here before the output and license checks.
                sMsg = EmbeddedResources.GetString(12240) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If


            If TriangulationModel.Exists(sOutTinName) Then
                sMsg = EmbeddedResources.GetString(11583) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Check input layer feature count & row limit
            LicenseChecker.Refresh()

            ' The gate is the same as in CreateTin except for the digit-test warning, which here
            ' is 12301 instead of 11651.
            If 2 * LicenseState.Digits(5) + LicenseState.Digits(2) + LicenseState.Digits(9) <> 10 Then
                LicenseChecker.Verify(EmbeddedResources.GetString(11630))
                sWarningFlag = EmbeddedResources.GetString(12301)
                bProceed = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetKey()) Then
                If _allowFallback Then
                    Dim lNodeCnt As Integer = oInTin.Vertices.Count 'This needs to be smaller than the insert feature limit. That's all we do. No edits to long tins with short lists for now.
                    If lNodeCnt > ProcessingLimits.MaxFreeFeatures Then 'allow larger max but only on small edit groups
                        sWarningFlag = EmbeddedResources.GetString(11961) & ProcessingLimits.MaxFreeFeatures.ToString & EmbeddedResources.GetString(12058)
                        bProceed = False
                    End If
                    ProcessingLimits.FullMode = True
                    bProceed = True
                Else
                    sWarningFlag = EmbeddedResources.GetString(11692)
                    bProceed = False
                End If
            Else
                bProceed = True
            End If

            If bProceed Then
                'Process input to output

                WindowNative.WriteLog(EmbeddedResources.GetString(11715), cmdStr, True)
                ' The writer receives the clip source exactly as opened and validated above.
                Dim oNewETSTin As TriangulationModel = FeatureOutputWriter.ClipWithPolygons(oInTin, sOutTinName, polygonLayerDS)
                If Not oNewETSTin Is Nothing Then

                    ' The parameter field is empty, and the last field records the clip layer
                    ' name.
                    WindowNative.WriteCommandLog(CurrentRoutine, sInTinName, sOutTinName, EmbeddedResources.GetString(11726), "", clipLayerName)

                    WindowNative.WriteLog(EmbeddedResources.GetString(11735), cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else
                    sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                    WindowNative.WriteLog(sMsg, cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 1 'Failing
                End If

            Else
                sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                WindowNative.WriteLog(sMsg, cmdStr, True)
                WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception
            sMsg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.ErrorStopSuffix()
            WindowNative.WriteLog(sMsg, cmdStr, False)
            ' 1000098 is distinct from the ordinary failure code 1.
            Return 1000098
        Finally
            tmrAccum.Stop()
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Mirrors ClipTinWithPolygons step for step: the same open order, the same layer-name test
    ''' against resource 3839, the same gate with warning 12301, and 1000098 on exception. The only
    ''' difference is that the work goes to FeatureOutputWriter.EraseWithPolygons.
    ''' </summary>
    Public Function EraseTinWithPolygons(ByVal sInTinName As String, ByVal sOutTinName As String, ByVal eraseLayerName As String) As Integer

        Dim CurrentRoutine As String = EmbeddedResources.GetString(12344)
        Dim sMsg As String
        Dim cmdStr As String = EmbeddedResources.GetString(12385)
        Dim sWarningFlag As String = String.Empty
        Dim bProceed As Boolean
        Dim tmrAccum As New Stopwatch


        Try
            tmrAccum.Reset()
            tmrAccum.Start()

            'Open input tin
            Dim oInTin As New TriangulationModel
            Dim bRes As Boolean = oInTin.Open(sInTinName)
            If Not bRes Then
                sMsg = EmbeddedResources.GetString(11900) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Open the polygon layer
            Dim polygonLayerDS As VectorSource = VectorSource.Open(eraseLayerName, "", False)
            If polygonLayerDS Is Nothing Then
                sMsg = EmbeddedResources.GetString(12175) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Fail if the clip layer is not a polygon layer
            If polygonLayerDS.LayerName <> EmbeddedResources.GetString(3839) Then
                sMsg = EmbeddedResources.GetString(12240) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If


            ' The existing-output check runs only after both inputs are validated, so input errors
            ' are reported first.
            If TriangulationModel.Exists(sOutTinName) Then
                sMsg = EmbeddedResources.GetString(11583) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Check input layer feature count & row limit
            LicenseChecker.Refresh()

            If 2 * LicenseState.Digits(5) + LicenseState.Digits(2) + LicenseState.Digits(9) <> 10 Then
                LicenseChecker.Verify(EmbeddedResources.GetString(11630))
                sWarningFlag = EmbeddedResources.GetString(12301)
                bProceed = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetKey()) Then
                If _allowFallback Then
                    Dim lNodeCnt As Integer = oInTin.Vertices.Count 'This needs to be smaller than the insert feature limit. That's all we do. No edits to long tins with short lists for now.
                    If lNodeCnt > ProcessingLimits.MaxFreeFeatures Then 'allow larger max but only on small edit groups
                        sWarningFlag = EmbeddedResources.GetString(11961) & ProcessingLimits.MaxFreeFeatures.ToString & EmbeddedResources.GetString(12058)
                        bProceed = False
                    End If
                    ProcessingLimits.FullMode = True
                    bProceed = True
                Else
                    sWarningFlag = EmbeddedResources.GetString(11692)
                    bProceed = False
                End If
            Else
                bProceed = True
            End If

            If bProceed Then
                'Process input to output

                WindowNative.WriteLog(EmbeddedResources.GetString(11715), cmdStr, True)
                ' Non-Nothing means success. The model itself is not used after this.
                Dim oNewETSTin As TriangulationModel = FeatureOutputWriter.EraseWithPolygons(oInTin, sOutTinName, polygonLayerDS)
                If Not oNewETSTin Is Nothing Then

                    ' The erase layer name goes in the last field, with an empty parameter field.
                    WindowNative.WriteCommandLog(CurrentRoutine, sInTinName, sOutTinName, EmbeddedResources.GetString(11726), "", eraseLayerName)

                    WindowNative.WriteLog(EmbeddedResources.GetString(11735), cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else
                    sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                    WindowNative.WriteLog(sMsg, cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 1 'Failing
                End If

            Else
                sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                WindowNative.WriteLog(sMsg, cmdStr, True)
                WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception

            sMsg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.ErrorStopSuffix()
            WindowNative.WriteLog(sMsg, cmdStr, False)
            ' The exception code matches the clip function.
            Return 1000098

        Finally
            tmrAccum.Stop()
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Reprojects the model sInTINName into sTinOut, using the SpatialReference of the layer
    ''' sRefLayerName. The order is: open the model, check that the output is free, open the
    ''' reference through ExtentSource, then require a non-Nothing spatial reference. Its gate is
    ''' simpler than the others, with no vertex limit and no change to FullMode. It returns 1000098
    ''' on exception.
    ''' </summary>
    Public Function ProjectTin(ByVal sInTINName As String, ByVal sTinOut As String, ByVal sRefLayerName As String) As Integer
        Dim CurrentRoutine As String = EmbeddedResources.GetString(12432)
        Dim sMsg As String
        Dim cmdStr As String = EmbeddedResources.GetString(12453)
        Dim sWarningFlag As String = String.Empty
        Dim bProceed As Boolean
        Dim tmrAccum As New Stopwatch

        Try
            tmrAccum.Reset()
            tmrAccum.Start()

            Dim oInTin As New TriangulationModel
            Dim bOK As Boolean = oInTin.Open(sInTINName)
            If Not bOK Then
                sMsg = EmbeddedResources.GetString(11900) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            ' The output clash is checked before the reference layer is opened. A taken output
            ' name is therefore reported even when the reference layer is missing.
            If TriangulationModel.Exists(sTinOut) Then
                sMsg = EmbeddedResources.GetString(11583) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            Dim oSrOut As OSGeo.OSR.SpatialReference

            'read spatial reference from layer
            Dim reflayer As ExtentSource = ExtentSource.Open(sRefLayerName)
            ' A reference layer that cannot be opened fails with 12476. This is separate from the
            ' case where the layer opens but has no spatial reference.
            If reflayer Is Nothing Then
                sMsg = EmbeddedResources.GetString(12476) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1 'cant open layer
            End If

            oSrOut = reflayer.SpatialReference

            ' A layer can open yet carry no spatial reference. That case fails with 12571, because
            ' the writer needs a target reference.
            If oSrOut Is Nothing Then
                sMsg = EmbeddedResources.GetString(12571) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            LicenseChecker.Refresh()

            ' The digit-test warning here is 12301, as in the clip and erase functions.
            If 2 * LicenseState.Digits(5) + LicenseState.Digits(2) + LicenseState.Digits(9) <> 10 Then
                LicenseChecker.Verify(EmbeddedResources.GetString(11630))
                sWarningFlag = EmbeddedResources.GetString(12301)
                bProceed = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetKey()) Then
                ' Fallback proceeds with no size limit, and FullMode is not touched because
                ' ProjectTin does not take it.
                If _allowFallback Then
                    bProceed = True
                Else
                    sWarningFlag = EmbeddedResources.GetString(11692)
                    bProceed = False
                End If
            Else
                bProceed = True
            End If


            If bProceed Then
                'Process input to output
                WindowNative.WriteLog(EmbeddedResources.GetString(11715), cmdStr, True)

                ' Only the opened model, the output name and the spatial reference object go to
                ' the writer. The reference layer itself is not passed on.
                Dim oNewTin As TriangulationModel = FeatureOutputWriter.ProjectTin(oInTin, sTinOut, oSrOut)

                If Not oNewTin Is Nothing Then

                    ' The reference layer name goes in the last field, with an empty parameter
                    ' field.
                    WindowNative.WriteCommandLog(CurrentRoutine, sInTINName, sTinOut, EmbeddedResources.GetString(11726), "", sRefLayerName)

                    WindowNative.WriteLog(EmbeddedResources.GetString(11735), cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else  'failed
                    sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                    WindowNative.WriteLog(sMsg, cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If

            Else
                sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                WindowNative.WriteLog(sMsg, cmdStr, True)
                WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If


        Catch ex As Exception
            sMsg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.ErrorStopSuffix()
            WindowNative.WriteLog(sMsg, cmdStr, False)
            Return 1000098
        Finally
            tmrAccum.Stop()
            GC.Collect()
        End Try
    End Function


    ''' <summary>
    ''' Computes a difference between the model sInTinName and the model sDiffTinName and writes it
    ''' to sOutTinName. The two models open in order, each with its own failure message (11900, then
    ''' 12771), before the output check and the gate. On the fallback path, both models must be
    ''' within the vertex limit. It returns 1000098 on exception.
    ''' </summary>
    Public Function TinDifference(ByVal sInTinName As String, ByVal sDiffTinName As String, sOutTinName As String) As Integer
        Dim CurrentRoutine As String = EmbeddedResources.GetString(12715)
        Dim sMsg As String
        Dim cmdStr As String = EmbeddedResources.GetString(12742)
        Dim sWarningFlag As String = String.Empty
        Dim bProceed As Boolean
        Dim tmrAccum As New Stopwatch

        Try
            tmrAccum.Reset()
            tmrAccum.Start()

            Dim oInTin1 As New TriangulationModel
            Dim bRes As Boolean = oInTin1.Open(sInTinName) 'Open TIN
            If Not bRes Then
                sMsg = EmbeddedResources.GetString(11900) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            Dim oInTin2 As New TriangulationModel
            ' bRes is reused for the second open, so each result is tested immediately after its
            ' own Open call.
            bRes = oInTin2.Open(sDiffTinName) 'Open Difference TIN
            If Not bRes Then
                sMsg = EmbeddedResources.GetString(12771) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            If TriangulationModel.Exists(sOutTinName) Then
                sMsg = EmbeddedResources.GetString(11583) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Check input layer feature count & row limit
            LicenseChecker.Refresh()

            If 2 * LicenseState.Digits(5) + LicenseState.Digits(2) + LicenseState.Digits(9) <> 10 Then
                LicenseChecker.Verify(EmbeddedResources.GetString(11630))
                ' The digit-test warning here is 11651, as in CreateTin.
                sWarningFlag = EmbeddedResources.GetString(11651)
                bProceed = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetKey()) Then
                If _allowFallback Then
                    Dim lNodeCnt1 As Integer = oInTin1.Vertices.Count 'This needs to be smaller than the insert feature limit. That's all we do. No edits to long tins with short lists for now.
                    Dim lNodeCnt2 As Integer = oInTin2.Vertices.Count
                    ' The run stops if either model is over the limit. For example, with
                    ' MaxFreeFeatures at 1000 and vertex counts of 800 and 1200, the second
                    ' comparison is True, so the warning becomes 12840, then "1000", then 12058. A
                    ' count equal to the limit passes, because the test is a strict greater-than.
                    If lNodeCnt1 > ProcessingLimits.MaxFreeFeatures Or lNodeCnt2 > ProcessingLimits.MaxFreeFeatures Then 'allow larger max but only on small edit groups
                        sWarningFlag = EmbeddedResources.GetString(12840) & ProcessingLimits.MaxFreeFeatures.ToString & EmbeddedResources.GetString(12058)
                        bProceed = False
                    Else
                        bProceed = True
                    End If
                Else
                    sWarningFlag = EmbeddedResources.GetString(11692)
                    bProceed = False
                End If
            Else
                bProceed = True
            End If

            If bProceed Then
                WindowNative.WriteLog(EmbeddedResources.GetString(11715), cmdStr, True)
                ' The models are passed in parameter order: the model named by sInTinName first,
                ' then the one named by sDiffTinName.
                Dim oDiffTIN As TriangulationModel = FeatureOutputWriter.Difference(oInTin1, oInTin2, sOutTinName)
                If Not oDiffTIN Is Nothing Then
                    ' The difference model's name goes in the last field, with an empty parameter
                    ' field.
                    WindowNative.WriteCommandLog(CurrentRoutine, sInTinName, sOutTinName, EmbeddedResources.GetString(11726), "", sDiffTinName)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11735), cmdStr, True)
                    sMsg = EmbeddedResources.GetString(11754)
                    WindowNative.WriteLog(sMsg, "", False)
                    Return 0
                Else
                    sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                    WindowNative.WriteLog(sMsg, cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If
            Else
                sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                WindowNative.WriteLog(sMsg, cmdStr, True)
                WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception
            sMsg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.ErrorStopSuffix()
            WindowNative.WriteLog(sMsg, cmdStr, False)
            Return 1000098
        Finally
            tmrAccum.Stop()
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Writes the vertices of the model sInTINName as point features to sOutFeatureName, passing bZ
    ''' through to the writer. The output clash is checked with VectorSource.Exists and format
    ''' string 3602 because the output is a feature source, not a model. The fallback path limits
    ''' the input's vertex count. It returns 1000098 on exception.
    ''' </summary>
    Public Function ExtractTinNodes(ByVal sInTINName As String, ByVal sOutFeatureName As String, Optional ByVal bZ As Boolean = False) As Integer
        Dim CurrentRoutine As String = EmbeddedResources.GetString(12939)
        Dim sMsg As String
        Dim cmdStr As String = EmbeddedResources.GetString(12970)
        Dim sWarningFlag As String = String.Empty
        Dim bProceed As Boolean
        Dim tmrAccum As New Stopwatch


        Try
            tmrAccum.Reset()
            tmrAccum.Start()

            'Open input tin
            Dim oInTin As New TriangulationModel
            Dim bRes As Boolean = oInTin.Open(sInTINName)
            If Not bRes Then
                sMsg = EmbeddedResources.GetString(11900) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            ' Resource 3602 is passed as the second argument, so the existence test depends on
            ' that stored value as well as on the name.
            If VectorSource.Exists(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                sMsg = EmbeddedResources.GetString(11583) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Check input layer feature count & row limit
            LicenseChecker.Refresh()
            If 2 * LicenseState.Digits(5) + LicenseState.Digits(2) + LicenseState.Digits(9) <> 10 Then
                LicenseChecker.Verify(EmbeddedResources.GetString(11630))
                sWarningFlag = EmbeddedResources.GetString(11651)
                bProceed = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetKey()) Then ' We are limited
                If _allowFallback Then
                    Dim lNodeCnt As Integer = oInTin.Vertices.Count
                    ' A strict greater-than, so a count equal to the limit proceeds. For example,
                    ' with a limit of 1000, a model with 1000 vertices runs and one with 1001
                    ' stops with warning 13005, then "1000", then 12058.
                    If lNodeCnt > ProcessingLimits.MaxFreeFeatures Then
                        sWarningFlag = EmbeddedResources.GetString(13005) & ProcessingLimits.MaxFreeFeatures.ToString & EmbeddedResources.GetString(12058)
                        bProceed = False
                    Else
                        bProceed = True
                    End If
                Else
                    sWarningFlag = EmbeddedResources.GetString(11692)
                    bProceed = False
                End If
            Else
                bProceed = True
            End If

            If bProceed Then
                'Process input to output
                WindowNative.WriteLog(EmbeddedResources.GetString(11715), cmdStr, True)
                ' The writer returns the new source. Nothing means failure, and there is no other
                ' error signal.
                Dim oPT As VectorSource = FeatureOutputWriter.TinNodesToPoints(oInTin, sOutFeatureName, bZ)
                If Not oPT Is Nothing Then
                    ' The layer is released first, then its data source, before logging. The
                    ' returned object is not used after these two calls.
                    oPT.Layer.Dispose()
                    oPT.DataSource.Dispose()
                    ' bZ is logged in the parameter field as "True" or "False".
                    WindowNative.WriteCommandLog(CurrentRoutine, sInTINName, sOutFeatureName, EmbeddedResources.GetString(11726), bZ.ToString, "")
                    WindowNative.WriteLog(EmbeddedResources.GetString(11735), cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else  'failed
                    sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                    WindowNative.WriteLog(sMsg, cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 1 'Failing
                End If
            Else
                sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                WindowNative.WriteLog(sMsg, cmdStr, True)
                WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception

            sMsg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.ErrorStopSuffix()
            WindowNative.WriteLog(sMsg, cmdStr, False)
            Return 1000098

        Finally
            tmrAccum.Stop()
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Writes the edges of the model sInTINName as line features to sOutFeatureName. bZ and sOption
    ''' (default "All") are passed unchanged to FeatureOutputWriter.TinEdgesToLines, and the option
    ''' is not validated here. The checks, the gate, the warnings and the return codes match
    ''' ExtractTinNodes. The fallback limit is applied to the vertex count, not to an edge count.
    ''' </summary>
    Public Function ExtractTinEdges(ByVal sInTINName As String, ByVal sOutFeatureName As String, Optional ByVal bZ As Boolean = False, Optional ByVal sOption As String = "All") As Integer
        Dim CurrentRoutine As String = EmbeddedResources.GetString(13086)
        Dim sMsg As String
        Dim cmdStr As String = EmbeddedResources.GetString(13117)
        Dim sWarningFlag As String = String.Empty
        Dim bProceed As Boolean
        Dim tmrAccum As New Stopwatch

        Try
            tmrAccum.Reset()
            tmrAccum.Start()

            'Open input tin
            Dim oInTin As New TriangulationModel
            Dim bRes As Boolean = oInTin.Open(sInTINName)
            If Not bRes Then
                sMsg = EmbeddedResources.GetString(11900) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            ' The same existence test as for nodes, with format string 3602.
            If VectorSource.Exists(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                sMsg = EmbeddedResources.GetString(11583) & WindowNative.ErrorStopSuffix()
                WindowNative.WriteLog(sMsg, CurrentRoutine, False)
                Return 1
            End If

            'Check input layer feature count & row limit
            LicenseChecker.Refresh()
            If 2 * LicenseState.Digits(5) + LicenseState.Digits(2) + LicenseState.Digits(9) <> 10 Then
                LicenseChecker.Verify(EmbeddedResources.GetString(11630))
                sWarningFlag = EmbeddedResources.GetString(11651)
                bProceed = False
            ElseIf Not LicenseHelper.IsLicensed(LicenseHelper.GetKey()) Then ' We are limited
                If _allowFallback Then
                    Dim lNodeCnt As Integer = oInTin.Vertices.Count
                    ' The test uses vertex count even though edges are exported. A model within
                    ' the vertex limit passes whatever its edge count.
                    If lNodeCnt > ProcessingLimits.MaxFreeFeatures Then
                        sWarningFlag = EmbeddedResources.GetString(13005) & ProcessingLimits.MaxFreeFeatures.ToString & EmbeddedResources.GetString(12058)
                        bProceed = False
                    Else
                        bProceed = True
                    End If
                Else
                    sWarningFlag = EmbeddedResources.GetString(11692)
                    bProceed = False
                End If
            Else
                bProceed = True
            End If

            If bProceed Then
                'Process input to output
                WindowNative.WriteLog(EmbeddedResources.GetString(11715), cmdStr, True)
                ' sOption is passed through as given. Its meaning is decided by the writer.
                Dim oPT As VectorSource = FeatureOutputWriter.TinEdgesToLines(oInTin, sOutFeatureName, bZ, sOption)
                If Not oPT Is Nothing Then
                    ' Releases the returned layer and then its data source, in the same order as
                    ' the node export.
                    oPT.Layer.Dispose()
                    oPT.DataSource.Dispose()
                    ' The parameter field joins bZ and sOption with separator 3260. The defaults
                    ' give "False", the separator, then "All".
                    WindowNative.WriteCommandLog(CurrentRoutine, sInTINName, sOutFeatureName, EmbeddedResources.GetString(11726), bZ.ToString & EmbeddedResources.GetString(3260) & sOption, "")
                    WindowNative.WriteLog(EmbeddedResources.GetString(11735), cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else 'failed
                    sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                    WindowNative.WriteLog(sMsg, cmdStr, True)
                    WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                    Return 1 'Failing
                End If
            Else
                sMsg = EmbeddedResources.GetString(11845) & sWarningFlag
                WindowNative.WriteLog(sMsg, cmdStr, True)
                WindowNative.WriteLog(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception

            sMsg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.ErrorStopSuffix()
            WindowNative.WriteLog(sMsg, cmdStr, False)
            ' The exception code matches the other functions after CreateTin and ModifyTin.
            Return 1000098

        Finally
            tmrAccum.Stop()
            GC.Collect()
        End Try
    End Function
End Class
End Namespace
