' Runs six TIN surface analyses as public entry points that return an integer status: 0 on
' success, 1 on a checked failure and 1000098 when an exception is caught. Each one starts a
' stopwatch, loads the TIN into a TriangulationModel, refuses a TIN whose projection is
' geographic, and passes a license gate that reads the shared _allowFallback field and may cap the
' TIN's vertex count. It then hands the model to a FeatureOutputWriter builder. Methods that take
' input layers read and check them before the TIN is loaded. Every method that writes a feature
' layer refuses an output that already exists, while TinVolume appends to a text report instead.
' Outcomes go to WindowNative log entries and, on success, to a history record.
Option Strict Off
Option Explicit On

Imports AppCore
Imports OSGeo.OSR
Imports System.IO

Namespace PelmeVik
Partial Public Class ElmeRo

    ''' <summary>
    ''' Computes TIN volume figures against dLevel and writes them as a labelled text block to
    ''' sOutFName, creating the file or appending to it. Returns 0 after writing, and 1 when the TIN
    ''' fails to load, is geographic, the license refuses or the builder yields Nothing. Any
    ''' exception returns 1000098. Unlike the feature-layer methods, it reads no input layer and
    ''' does not refuse an existing output.
    ''' </summary>
    Public Function TinVolume(sInTinName As String, sOutFName As String, dLevel As Double) As Integer

        ' ssgp_ labels the early validation log entries and is the first history argument, while
        ' sTitleInfo labels the progress and exception entries. Both are looked up by resource
        ' number, and each method in this class uses its own pair.
        Dim ssgp_ As String = EmbeddedResources.GetString(14073)
        Dim sTitleInfo As String = EmbeddedResources.GetString(14092)

        ' sMessage stays empty unless a license branch refuses the run. It is appended to the
        ' failure log entry, so when permission is granted but the builder fails, that entry
        ' carries only its prefix.
        Dim sMessage As String = String.Empty
        Dim bHasRunPermissions As Boolean

        '//Start time
        Dim stpWatch As New Stopwatch()

        ' Every Return inside this Try, including the early validation exits, still passes through
        ' the Finally block. The stopwatch is therefore stopped and a collection forced on all
        ' paths.
        Try
            stpWatch.Reset()
            stpWatch.Start()

            '//Load the TIN and check 
            Dim saTinHelper As New TriangulationModel()
            Dim bLoadTinSuccess As Boolean
            ' LoadTin reports failure by returning False rather than by throwing. The log entry
            ' appends whatever WindowNative.GetLastError returns to the resource text.
            bLoadTinSuccess = saTinHelper.LoadTin(sInTinName)
            If Not bLoadTinSuccess Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11900) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim tinSpatialReference As SpatialReference
            tinSpatialReference = saTinHelper.Projection
            Dim iIsGeographic As Integer
            ' A TIN with no spatial reference skips this check and is processed as is. Only a
            ' reference whose IsGeographic result is nonzero, OSR's flag for a latitude/longitude
            ' system, is rejected.
            If Not tinSpatialReference Is Nothing Then
                iIsGeographic = tinSpatialReference.IsGeographic()
                If (iIsGeographic <> 0) Then
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(13903) & WindowNative.GetLastError(), ssgp_, False)
                    Return 1
                End If
            End If

            Dim bIsRealTime As Boolean
            ' ReadKey is called before KeyValues is examined, so the test below sees the key as
            ' just read.
            LicenseChecker.ReadKey()
            ' The key passes this first test only when 2 × KeyValues(5) + KeyValues(2) +
            ' KeyValues(9) equals exactly 10. For instance, values 4, 1 and 2 give 8 + 1 + 2 = 11,
            ' which refuses the run. Here the refusal message is resource 11651, as in the contour
            ' method; the other feature-layer methods use 12301.
            If 2 * LicenseState.KeyValues(5) + LicenseState.KeyValues(2) + LicenseState.KeyValues(9) <> 10 Then
                bIsRealTime = LicenseChecker.ProductIsRT(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(11651)
                bHasRunPermissions = False
            ElseIf Not LicenseHelper.IsUnlimited(LicenseHelper.GetLicenseCode()) Then
                ' This branch is reached only by a key that passed the sum test but is not
                ' unlimited. Such a key may run only when _allowFallback is set, and then only
                ' under the vertex cap; without the field set, the run is refused with message
                ' 11692.
                If _allowFallback Then
                    Dim iNodeCount As Integer
                    iNodeCount = saTinHelper.Vertices.Count
                    ' The cap is exclusive: a TIN whose vertex count equals
                    ' ProcessingLimits.TinNodeLimit still runs. If the limit were 5000, a TIN of
                    ' 5000 vertices passes and one of 5001 is refused, with the limit's text
                    ' placed between resources 13005 and 12058.
                    If iNodeCount > ProcessingLimits.TinNodeLimit Then
                        sMessage = EmbeddedResources.GetString(13005) & ProcessingLimits.TinNodeLimit.ToString & EmbeddedResources.GetString(12058)
                        bHasRunPermissions = False
                    Else
                        bHasRunPermissions = True
                    End If
                Else
                    sMessage = EmbeddedResources.GetString(11692)
                    bHasRunPermissions = False
                End If
            Else
                ' An unlimited license skips the vertex count entirely, so TIN size is never
                ' checked on this path.
                bHasRunPermissions = True
            End If

            If bHasRunPermissions Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11715), sTitleInfo, True)

                '//TIN Calculate real volume
                Dim tinVol As GeoTransform
                ' BuildTinVolumes returns its results packed into the six fields of a
                ' GeoTransform. A return of Nothing is the only failure signal here and leads to
                ' the failure branch below.
                tinVol = FeatureOutputWriter.BuildTinVolumes(saTinHelper, dLevel)
                If Not tinVol Is Nothing Then
                    '//Write to File
                    Dim oFileInfo As New FileInfo(sOutFName)
                    ' A new file receives the labelled block directly. An existing file receives a
                    ' separator line (resource 5411) first, so repeated runs pile up blocks in one
                    ' file rather than overwriting earlier results.
                    If Not oFileInfo.Exists Then
                        Using oWriter As StreamWriter = File.CreateText(sOutFName)
                            oWriter.WriteLine(EmbeddedResources.GetString(14113) & sInTinName)
                            oWriter.WriteLine(EmbeddedResources.GetString(14132) & CType(dLevel, String))
                            ' The GeoTransform fields are written in a fixed order: RotationX,
                            ' PixelWidth, OriginX, PixelHeight, RotationY, then OriginY, each
                            ' after its own label. The append branch repeats the same sequence, so
                            ' any change here must be mirrored there to keep the blocks alike.
                            oWriter.WriteLine(EmbeddedResources.GetString(14147) & CType(tinVol.RotationX, String))
                            oWriter.WriteLine(EmbeddedResources.GetString(14176) & CType(tinVol.PixelWidth, String))
                            oWriter.WriteLine(EmbeddedResources.GetString(14207) & CType(tinVol.OriginX, String))
                            oWriter.WriteLine(EmbeddedResources.GetString(14232) & CType(tinVol.PixelHeight, String))
                            oWriter.WriteLine(EmbeddedResources.GetString(14261) & CType(tinVol.RotationY, String))
                            oWriter.WriteLine(EmbeddedResources.GetString(14292) & CType(tinVol.OriginY, String))
                            ' The closing resource line ends each block and marks where the next
                            ' appended block's separator follows.
                            oWriter.WriteLine(EmbeddedResources.GetString(14317))
                            oWriter.Close()
                        End Using
                        oFileInfo = New FileInfo(sOutFName)
                    Else
                        Using oAppend As StreamWriter = File.AppendText(sOutFName)
                            ' The separator goes before, not after, each appended block, so the
                            ' first block in a file has none.
                            oAppend.WriteLine(EmbeddedResources.GetString(5411))
                            oAppend.WriteLine(EmbeddedResources.GetString(14113) & sInTinName)
                            oAppend.WriteLine(EmbeddedResources.GetString(14132) & CType(dLevel, String))
                            oAppend.WriteLine(EmbeddedResources.GetString(14147) & CType(tinVol.RotationX, String))
                            oAppend.WriteLine(EmbeddedResources.GetString(14176) & CType(tinVol.PixelWidth, String))
                            oAppend.WriteLine(EmbeddedResources.GetString(14207) & CType(tinVol.OriginX, String))
                            oAppend.WriteLine(EmbeddedResources.GetString(14232) & CType(tinVol.PixelHeight, String))
                            oAppend.WriteLine(EmbeddedResources.GetString(14261) & CType(tinVol.RotationY, String))
                            oAppend.WriteLine(EmbeddedResources.GetString(14292) & CType(tinVol.OriginY, String))
                            oAppend.WriteLine(EmbeddedResources.GetString(14317))
                            oAppend.Close()
                        End Using
                    End If
                    ' The history records the TIN as input, the text report as output and the
                    ' level alone as the parameter string. The last argument is empty because this
                    ' method has no second input.
                    Call WindowNative.WriteHistory(ssgp_, sInTinName, sOutFName, EmbeddedResources.GetString(11726), dLevel.ToString(), "")

                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11735), sTitleInfo, True)
                    ' Both success and failure paths end with the closing entry 11754, so the log
                    ' sequence differs only in the entry before it.
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else
                    'Create error message first... Something with TIN is wrong...
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                    ' This branch means the license allowed the run, so sMessage is still empty
                    ' and the entry shows only the 11845 prefix.
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If
            Else
                ' Refusal by the license gate: sMessage holds the specific reason set in whichever
                ' branch refused.
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception
            ' An exception from any step, including file creation or the builder, is logged with
            ' its message plus GetLastError. It returns 1000000 + 98 = 1000098, a code distinct
            ' from the 1 used by checked failures.
            Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetLastError(), sTitleInfo, False)
            Return 1000000 + 98
        Finally
            '//End timing and clean temp if neccesarily
            stpWatch.Stop()
            ' GC.Collect runs whether the method succeeded or not, forcing a collection of objects
            ' left from this run, such as the TriangulationModel.
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Builds the output layer sOutFeatureName from the input polygons, the TIN and a level,
    ''' through BuildBasePlanarFeatureByTinPolygon. Both sLevelField and dLevel are passed on
    ''' unchecked; how they combine is left to the builder. The checks run in this order: input
    ''' layer, TIN, projection, output clash, license.
    ''' </summary>
    Public Function PolygonVolumeTin(sInFeatureName As String, sOutFeatureName As String, sInTINName As String, sLevelField As String, Optional dLevel As Double = 0) As Integer

        Dim ssgp_ As String = EmbeddedResources.GetString(14378)
        Dim sTitleInfo As String = EmbeddedResources.GetString(14411)

        Dim sMessage As String = String.Empty
        Dim bHasRunPermissions As Boolean

        '//Start time
        Dim stpWatch As New Stopwatch()

        Try
            stpWatch.Reset()
            stpWatch.Start()

            '//Read Input File Name
            Dim cInputFeature As VectorSource = VectorSource.ReadFile(sInFeatureName, String.Empty, False)
            ' ReadFile signals an unreadable input by returning Nothing. An input that opens but
            ' reports zero features is refused next, so an empty layer never reaches the TIN load
            ' or the builder.
            If cInputFeature Is Nothing Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11441) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim iInputCount As Long
            iInputCount = cInputFeature.Layer.GetFeatureCount(1)
            If iInputCount = 0 Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11510) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If


            '//Load the TIN and check 
            Dim saTinHelper As New TriangulationModel()
            Dim bLoadTinSuccess As Boolean
            ' The TIN is loaded only after the input layer has passed its checks, so a bad feature
            ' file fails without the cost of reading the TIN.
            bLoadTinSuccess = saTinHelper.LoadTin(sInTINName)
            If Not bLoadTinSuccess Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11900) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim tinSpatialReference As SpatialReference
            tinSpatialReference = saTinHelper.Projection
            Dim iIsGeographic As Integer
            If Not tinSpatialReference Is Nothing Then
                iIsGeographic = tinSpatialReference.IsGeographic()
                If (iIsGeographic <> 0) Then
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(13903) & WindowNative.GetLastError(), ssgp_, False)
                    Return 1
                End If
            End If

            '//TEST TO SEE IF OUTPUT FILE EXISTS
            If VectorSource.IsFilePresent(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                ' Reached when sOutFeatureName already exists, checked together with resource
                ' 3602. This check comes before the license gate, so an output clash is reported
                ' even when the license would also refuse.
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11583) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If

            Dim bIsRealTime As Boolean
            LicenseChecker.ReadKey()
            ' Same gate as TinVolume, but a failed sum here sets message 12301.
            If 2 * LicenseState.KeyValues(5) + LicenseState.KeyValues(2) + LicenseState.KeyValues(9) <> 10 Then
                bIsRealTime = LicenseChecker.ProductIsRT(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(12301)
                bHasRunPermissions = False
            ElseIf Not LicenseHelper.IsUnlimited(LicenseHelper.GetLicenseCode()) Then
                '//Now check if a feature should be limited
                If _allowFallback Then
                    Dim iNodeCount As Integer
                    ' Only the TIN's vertex count is capped. The number of input polygons is not
                    ' checked against any limit.
                    iNodeCount = saTinHelper.Vertices.Count
                    If iNodeCount > ProcessingLimits.TinNodeLimit Then
                        sMessage = EmbeddedResources.GetString(13005) & ProcessingLimits.TinNodeLimit.ToString & EmbeddedResources.GetString(12058)
                        bHasRunPermissions = False
                    Else
                        bHasRunPermissions = True
                    End If
                Else
                    sMessage = EmbeddedResources.GetString(11692)
                    bHasRunPermissions = False
                End If
            Else
                bHasRunPermissions = True
            End If

            If bHasRunPermissions Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11715), sTitleInfo, True)

                '//TIN Calculate real volume
                Dim resultFeat As VectorSource = FeatureOutputWriter.BuildBasePlanarFeatureByTinPolygon(cInputFeature, sOutFeatureName, saTinHelper, sLevelField, dLevel)

                If Not resultFeat Is Nothing Then
                    ' The builder hands back its output still open. The layer is disposed before
                    ' the data source it came from, so both are let go before the history entry
                    ' names the output.
                    resultFeat.Layer.Dispose()
                    resultFeat.DataSource.Dispose()

                    ' The parameter string joins sLevelField and dLevel with resource 3260 between
                    ' them, and the TIN path fills the last argument. For example, field "Z" with
                    ' level 12.5 gives "Z", the separator, then "12.5".
                    Call WindowNative.WriteHistory(ssgp_, sInFeatureName, sOutFeatureName, EmbeddedResources.GetString(11726), sLevelField & EmbeddedResources.GetString(3260) & dLevel.ToString(), sInTINName)

                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11735), sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else
                    'Create error message first... Something with TIN is wrong...
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If
            Else
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If


        Catch ex As Exception
            ' Any exception, including one from the builder while writing the output layer,
            ' returns 1000098 rather than 1.
            Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetLastError(), sTitleInfo, False)
            Return 1000000 + 98
        Finally
            '//End timing and clean temp if neccesarily
            stpWatch.Stop()
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Follows PolygonVolumeTin step for step, with the same checks, messages and history layout.
    ''' It differs only in its resource pair and in calling BuildCutFillPlanarFeatureByTinPolygon,
    ''' so a fix to the shared pipeline must be repeated here.
    ''' </summary>
    Public Function PolygonCutFillTin(sInFeatureName As String, sOutFeatureName As String, sInTINName As String, sLevelField As String, Optional dLevel As Double = 0) As Integer

        Dim ssgp_ As String = EmbeddedResources.GetString(14448)
        Dim sTitleInfo As String = EmbeddedResources.GetString(14483)

        Dim sMessage As String = String.Empty
        Dim bHasRunPermissions As Boolean

        '//Start time
        Dim stpWatch As New Stopwatch()

        Try
            stpWatch.Reset()
            stpWatch.Start()

            '//Read Input File Name
            Dim cInputFeature As VectorSource = VectorSource.ReadFile(sInFeatureName, String.Empty, False)
            If cInputFeature Is Nothing Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11441) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim iInputCount As Long
            ' A count of 0 is the only layer-size test, so a single polygon is enough to proceed.
            iInputCount = cInputFeature.Layer.GetFeatureCount(1)
            If iInputCount = 0 Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11510) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If


            '//Load the TIN and check 
            Dim saTinHelper As New TriangulationModel()
            Dim bLoadTinSuccess As Boolean
            ' The same model load as the other methods; a False result ends the run before the
            ' output is checked.
            bLoadTinSuccess = saTinHelper.LoadTin(sInTINName)
            If Not bLoadTinSuccess Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11900) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim tinSpatialReference As SpatialReference
            tinSpatialReference = saTinHelper.Projection
            Dim iIsGeographic As Integer
            If Not tinSpatialReference Is Nothing Then
                ' The projection check runs on the TIN only, not on the input layer, so the
                ' layer's own spatial reference is not compared with the TIN's here.
                iIsGeographic = tinSpatialReference.IsGeographic()
                If (iIsGeographic <> 0) Then
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(13903) & WindowNative.GetLastError(), ssgp_, False)
                    Return 1
                End If
            End If

            '//TEST TO SEE IF OUTPUT FILE EXISTS
            If VectorSource.IsFilePresent(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                ' An existing output always stops the run; cut and fill results are never merged
                ' into a prior layer.
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11583) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If

            Dim bIsRealTime As Boolean
            LicenseChecker.ReadKey()
            ' A key that fails the sum is refused before the license code or the vertex count is
            ' consulted.
            If 2 * LicenseState.KeyValues(5) + LicenseState.KeyValues(2) + LicenseState.KeyValues(9) <> 10 Then
                bIsRealTime = LicenseChecker.ProductIsRT(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(12301)
                bHasRunPermissions = False
            ElseIf Not LicenseHelper.IsUnlimited(LicenseHelper.GetLicenseCode()) Then
                '//Now check if a feature should be limited
                If _allowFallback Then
                    Dim iNodeCount As Integer
                    ' The vertex count comes from the loaded model, which is why the license gate
                    ' can only run after LoadTin has succeeded.
                    iNodeCount = saTinHelper.Vertices.Count
                    If iNodeCount > ProcessingLimits.TinNodeLimit Then
                        sMessage = EmbeddedResources.GetString(13005) & ProcessingLimits.TinNodeLimit.ToString & EmbeddedResources.GetString(12058)
                        bHasRunPermissions = False
                    Else
                        bHasRunPermissions = True
                    End If
                Else
                    sMessage = EmbeddedResources.GetString(11692)
                    bHasRunPermissions = False
                End If
            Else
                bHasRunPermissions = True
            End If

            If bHasRunPermissions Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11715), sTitleInfo, True)

                '//TIN Calculate cut and fill
                Dim resultFeat As VectorSource = FeatureOutputWriter.BuildCutFillPlanarFeatureByTinPolygon(cInputFeature, sOutFeatureName, saTinHelper, sLevelField, dLevel)
                If Not resultFeat Is Nothing Then
                    ' Disposing the layer before its data source follows the same order as the
                    ' other feature-layer methods.
                    resultFeat.Layer.Dispose()
                    resultFeat.DataSource.Dispose()

                    ' The history parameters use the same level-field, separator and level layout
                    ' as PolygonVolumeTin, so both share one record format.
                    Call WindowNative.WriteHistory(ssgp_, sInFeatureName, sOutFeatureName, EmbeddedResources.GetString(11726), sLevelField & EmbeddedResources.GetString(3260) & dLevel.ToString(), sInTINName)

                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11735), sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else
                    'Create error message first... Something with TIN is wrong...
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If
            Else
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If


        Catch ex As Exception
            ' The exception text is logged under sTitleInfo, unlike the validation failures, which
            ' use ssgp_.
            Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetLastError(), sTitleInfo, False)
            Return 1000000 + 98
        Finally
            '//End timing and clean temp if neccesarily
            stpWatch.Stop()
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Reads an observer layer and a target layer, both of which must be non-empty, and passes them
    ''' with the TIN to ComputeTinVisibility, which writes sOutFeatureName. sObserverField,
    ''' sTargetField, bCurv, dRefraction and dRadio are all forwarded unchanged and are not checked
    ''' here.
    ''' </summary>
    Public Function TinVisibility(sObserverName As String, sTargetName As String, sInTINName As String, _
        sOutFeatureName As String, Optional sObserverField As String = "", Optional sTargetField As String = "", _
        Optional bCurv As Boolean = False, Optional dRefraction As Double = 0, Optional dRadio As Double = 1.0) As Integer
        'Determines visibility from observer points to target points
        'Points coordinates are defined by geometry (if no fields are set)
        'If fields are set coordinates are taken from fields

        Dim ssgp_ As String = EmbeddedResources.GetString(14524)
        ' Defaults leave the field names empty, bCurv False, dRefraction 0 and dRadio 1.0. The
        ' existing comment ties empty fields to coordinates taken from geometry.
        Dim sTitleInfo As String = EmbeddedResources.GetString(14551)

        Dim sMessage As String = String.Empty
        Dim bHasRunPermissions As Boolean

        '//Start time
        Dim stpWatch As New Stopwatch()

        Try
            stpWatch.Reset()
            stpWatch.Start()

            '//Read Input Observer File
            Dim cObserverFeature As VectorSource = VectorSource.ReadFile(sObserverName, String.Empty, False)
            ' Observers are read and counted before the target file is opened, so an observer
            ' problem is reported first and has its own message pair (14580 and 14655).
            If cObserverFeature Is Nothing Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(14580) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim iObserverCount As Long
            iObserverCount = cObserverFeature.Layer.GetFeatureCount(1)
            If iObserverCount = 0 Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(14655) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If

            '//Read Target File Name
            Dim cTargetFeature As VectorSource = VectorSource.ReadFile(sTargetName, String.Empty, False)
            ' Targets get their own messages (14734 and 14807), so the log tells which of the two
            ' layers failed.
            If cTargetFeature Is Nothing Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(14734) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim iTargetCount As Long
            iTargetCount = cTargetFeature.Layer.GetFeatureCount(1)
            If iTargetCount = 0 Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(14807) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If

            '//Load the TIN and check 
            Dim saTinHelper As New TriangulationModel()
            Dim bLoadTinSuccess As Boolean
            ' The TIN is loaded only once both point layers have been found non-empty.
            bLoadTinSuccess = saTinHelper.LoadTin(sInTINName)
            If Not bLoadTinSuccess Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11900) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim tinSpatialReference As SpatialReference
            tinSpatialReference = saTinHelper.Projection
            Dim iIsGeographic As Integer
            If Not tinSpatialReference Is Nothing Then
                iIsGeographic = tinSpatialReference.IsGeographic()
                If (iIsGeographic <> 0) Then
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(13903) & WindowNative.GetLastError(), ssgp_, False)
                    Return 1
                End If
            End If

            '//TEST TO SEE IF OUTPUT FILE EXISTS
            If VectorSource.IsFilePresent(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11583) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If

            Dim bIsRealTime As Boolean
            LicenseChecker.ReadKey()
            ' A failed sum here uses message 12301, as the polygon methods do.
            If 2 * LicenseState.KeyValues(5) + LicenseState.KeyValues(2) + LicenseState.KeyValues(9) <> 10 Then
                bIsRealTime = LicenseChecker.ProductIsRT(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(12301)
                bHasRunPermissions = False
            ElseIf Not LicenseHelper.IsUnlimited(LicenseHelper.GetLicenseCode()) Then
                '//Now check if a feature should be limited
                If _allowFallback Then
                    Dim iNodeCount As Integer
                    ' Neither the observer count nor the target count enters the cap; only the
                    ' TIN's vertices do.
                    iNodeCount = saTinHelper.Vertices.Count
                    If iNodeCount > ProcessingLimits.TinNodeLimit Then
                        sMessage = EmbeddedResources.GetString(13005) & ProcessingLimits.TinNodeLimit.ToString & EmbeddedResources.GetString(12058)
                        bHasRunPermissions = False
                    Else
                        bHasRunPermissions = True
                    End If
                Else
                    sMessage = EmbeddedResources.GetString(11692)
                    bHasRunPermissions = False
                End If
            Else
                bHasRunPermissions = True
            End If

            If bHasRunPermissions Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11715), sTitleInfo, True)

                '//TIN Calculate visibility
                Dim resultFeat As VectorSource = FeatureOutputWriter.ComputeTinVisibility(cObserverFeature, cTargetFeature, saTinHelper, sOutFeatureName, sObserverField, sTargetField, bCurv, dRefraction, dRadio)

                ' A Nothing result from ComputeTinVisibility is treated like any builder failure
                ' and returns 1.
                If Not resultFeat Is Nothing Then
                    resultFeat.Layer.Dispose()
                    resultFeat.DataSource.Dispose()

                    ' The history puts the TIN in the input slot and the observer file in the last
                    ' argument. The parameters are the target path, the observer field and the
                    ' target field, joined by resource 3260. With both fields empty, the string is
                    ' the target path followed by two separators.
                    Call WindowNative.WriteHistory(ssgp_, sInTINName, sOutFeatureName, EmbeddedResources.GetString(11726), _
                        sTargetName & EmbeddedResources.GetString(3260) & sObserverField & EmbeddedResources.GetString(3260) & sTargetField, sObserverName)

                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11735), sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else
                    'Create error message first... Something with TIN is wrong...
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If
            Else
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception
            ' An exception while reading either layer or computing visibility lands here with
            ' 1000098.
            Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetLastError(), sTitleInfo, False)
            Return 1000000 + 98
        Finally
            '//End timing and clean temp if neccesarily
            stpWatch.Stop()
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Produces a 3D copy of the input features with heights from the TIN through
    ''' CreateFeaturesTo3DLayer. bVertex is forwarded unchanged, and its existing comment describes
    ''' its effect.
    ''' </summary>
    Public Function FeaturesTo3DTin(sInFeatureName As String, sOutFeatureName As String, sInTINName As String, _
        Optional bVertex As Boolean = False) As Integer

        'Outputs point, line, or polygon feature class in 3D with z from features
        'bVetex - for polygon feature outputs vertices of polygon outline, for point keeps only points 
        'with z's within TIN range

        Dim ssgp_ As String = EmbeddedResources.GetString(14884)
        ' This method's resource pair (14884 and 14915) keeps its log entries apart from those of
        ' the other analyses.
        Dim sTitleInfo As String = EmbeddedResources.GetString(14915)

        Dim sMessage As String = String.Empty
        Dim bHasRunPermissions As Boolean

        '//Start time
        Dim stpWatch As New Stopwatch()

        Try
            stpWatch.Reset()
            stpWatch.Start()

            '//Read Input File Name
            Dim cInputFeature As VectorSource = VectorSource.ReadFile(sInFeatureName, String.Empty, False)
            ' The input may hold points, lines or polygons; no geometry type is checked here, only
            ' that the file opens and reports features.
            If cInputFeature Is Nothing Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11441) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim iInputCount As Long
            iInputCount = cInputFeature.Layer.GetFeatureCount(1)
            If iInputCount = 0 Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11510) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If


            '//Load the TIN and check 
            Dim saTinHelper As New TriangulationModel()
            Dim bLoadTinSuccess As Boolean
            ' The same TriangulationModel is later passed whole to CreateFeaturesTo3DLayer, so its
            ' load must succeed first.
            bLoadTinSuccess = saTinHelper.LoadTin(sInTINName)
            If Not bLoadTinSuccess Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11900) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim tinSpatialReference As SpatialReference
            tinSpatialReference = saTinHelper.Projection
            Dim iIsGeographic As Integer
            If Not tinSpatialReference Is Nothing Then
                iIsGeographic = tinSpatialReference.IsGeographic()
                If (iIsGeographic <> 0) Then
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(13903) & WindowNative.GetLastError(), ssgp_, False)
                    Return 1
                End If
            End If

            '//TEST TO SEE IF OUTPUT FILE EXISTS
            If VectorSource.IsFilePresent(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                ' As elsewhere, an existing output stops the run before any license work is done.
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11583) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If

            Dim bIsRealTime As Boolean
            LicenseChecker.ReadKey()
            ' A failed sum here uses message 12301.
            If 2 * LicenseState.KeyValues(5) + LicenseState.KeyValues(2) + LicenseState.KeyValues(9) <> 10 Then
                bIsRealTime = LicenseChecker.ProductIsRT(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(12301)
                bHasRunPermissions = False
            ElseIf Not LicenseHelper.IsUnlimited(LicenseHelper.GetLicenseCode()) Then
                '//Now check if a feature should be limited
                If _allowFallback Then
                    Dim iNodeCount As Integer
                    ' A large input layer does not trip the cap; only the TIN's vertex count is
                    ' compared with the limit.
                    iNodeCount = saTinHelper.Vertices.Count
                    If iNodeCount > ProcessingLimits.TinNodeLimit Then
                        sMessage = EmbeddedResources.GetString(13005) & ProcessingLimits.TinNodeLimit.ToString & EmbeddedResources.GetString(12058)
                        bHasRunPermissions = False
                    Else
                        bHasRunPermissions = True
                    End If
                Else
                    sMessage = EmbeddedResources.GetString(11692)
                    bHasRunPermissions = False
                End If
            Else
                bHasRunPermissions = True
            End If

            If bHasRunPermissions Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11715), sTitleInfo, True)

                '//TIN Calculate 3D features
                Dim resultFeat As VectorSource = FeatureOutputWriter.CreateFeaturesTo3DLayer(cInputFeature, sOutFeatureName, saTinHelper, bVertex)

                ' The output is written by the builder; this method only releases the returned
                ' layer and data source.
                If Not resultFeat Is Nothing Then
                    resultFeat.Layer.Dispose()
                    resultFeat.DataSource.Dispose()

                    ' bVertex.ToString() is the only parameter recorded, so the history shows
                    ' "True" or "False", with the TIN in the second-input slot.
                    Call WindowNative.WriteHistory(ssgp_, sInFeatureName, sOutFeatureName, EmbeddedResources.GetString(11726), bVertex.ToString(), sInTINName)

                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11735), sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else
                    'Create error message first... Something with TIN is wrong...
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If
            Else
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Any exception during draping returns 1000098, and whatever the builder wrote may
            ' remain.
            Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetLastError(), sTitleInfo, False)
            Return 1000000 + 98
        Finally
            '//End timing and clean temp if neccesarily
            stpWatch.Stop()
            ' Runs on every exit, including the early validation returns.
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Loads only the TIN, reads no input layer, and passes dBaseValue, dInterval, bZ and iSmooth
    ''' unchanged to DerivedContourFeature. None is range-checked here, so a zero or negative
    ''' dInterval reaches the builder as given.
    ''' </summary>
    Public Function InterplolateContoursTin(sInTINName As String, sOutFeatureName As String, dBaseValue As Double, _
        dInterval As Double, Optional bZ As Boolean = False, Optional iSmooth As Integer = 0) As Integer

        'Interpolates polyline contours from TIN
        'bZ - contour lines are in true 3D (with z)

        Dim ssgp_ As String = EmbeddedResources.GetString(14962)
        ' Uses the resource pair 14962 and 15009 for its log and history labels.
        Dim sTitleInfo As String = EmbeddedResources.GetString(15009)

        Dim sMessage As String = String.Empty
        Dim bHasRunPermissions As Boolean

        '//Start time
        Dim stpWatch As New Stopwatch()

        Try
            stpWatch.Reset()
            stpWatch.Start()


            '//Load the TIN and check 
            Dim saTinHelper As New TriangulationModel()
            Dim bLoadTinSuccess As Boolean
            bLoadTinSuccess = saTinHelper.LoadTin(sInTINName)
            ' With no input layer to read, a TIN load failure is the first possible refusal.
            If Not bLoadTinSuccess Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11900) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If
            Dim tinSpatialReference As SpatialReference
            tinSpatialReference = saTinHelper.Projection
            Dim iIsGeographic As Integer
            If Not tinSpatialReference Is Nothing Then
                iIsGeographic = tinSpatialReference.IsGeographic()
                If (iIsGeographic <> 0) Then
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(13903) & WindowNative.GetLastError(), ssgp_, False)
                    Return 1
                End If
            End If

            '//TEST TO SEE IF OUTPUT FILE EXISTS
            If VectorSource.IsFilePresent(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                ' An existing contour output is refused, never replaced.
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11583) & WindowNative.GetLastError(), ssgp_, False)
                Return 1
            End If

            Dim bIsRealTime As Boolean
            LicenseChecker.ReadKey()
            ' Like TinVolume, this method uses message 11651 when the sum test fails, not 12301.
            If 2 * LicenseState.KeyValues(5) + LicenseState.KeyValues(2) + LicenseState.KeyValues(9) <> 10 Then
                bIsRealTime = LicenseChecker.ProductIsRT(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(11651)
                bHasRunPermissions = False
            ElseIf Not LicenseHelper.IsUnlimited(LicenseHelper.GetLicenseCode()) Then
                '//Now check if a feature should be limited
                If _allowFallback Then
                    Dim iNodeCount As Integer
                    iNodeCount = saTinHelper.Vertices.Count
                    ' The cap depends on vertices alone, so a small TIN contoured at a very fine
                    ' interval still passes.
                    If iNodeCount > ProcessingLimits.TinNodeLimit Then
                        sMessage = EmbeddedResources.GetString(13005) & ProcessingLimits.TinNodeLimit.ToString & EmbeddedResources.GetString(12058)
                        bHasRunPermissions = False
                    Else
                        bHasRunPermissions = True
                    End If
                Else
                    sMessage = EmbeddedResources.GetString(11692)
                    bHasRunPermissions = False
                End If
            Else
                bHasRunPermissions = True
            End If

            If bHasRunPermissions Then
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11715), sTitleInfo, True)

                '//TIN Calculate contours
                Dim resultFeat As VectorSource = FeatureOutputWriter.DerivedContourFeature(saTinHelper, sOutFeatureName, _
                    dBaseValue, dInterval, bZ, iSmooth)

                ' Nothing from DerivedContourFeature means no contour layer was produced, and the
                ' method returns 1.
                If Not resultFeat Is Nothing Then
                    resultFeat.Layer.Dispose()
                    resultFeat.DataSource.Dispose()

                    ' The parameters are joined with resource 3260 in a fixed order: base,
                    ' interval, bZ, then iSmooth. Base 0, interval 10, bZ False and iSmooth 2 give
                    ' "0", sep, "10", sep, "False", sep, "2". The second-input argument is empty.
                    Call WindowNative.WriteHistory(ssgp_, sInTINName, sOutFeatureName, EmbeddedResources.GetString(11726), _
                        dBaseValue.ToString() & EmbeddedResources.GetString(3260) & dInterval.ToString() & EmbeddedResources.GetString(3260) & _
                        bZ.ToString() & EmbeddedResources.GetString(3260) & iSmooth.ToString(), "")

                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11735), sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else
                    'Create error message first... Something with TIN is wrong...
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                    Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If
            Else
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11845) & sMessage, sTitleInfo, True)
                Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(11754), "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions from contouring are logged with GetLastError appended and return 1000098.
            Call WindowNative.WriteLogEntry(EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetLastError(), sTitleInfo, False)
            Return 1000000 + 98
        Finally
            '//End timing and clean temp if neccesarily
            stpWatch.Stop()
            ' Forcing a collection here releases the TIN model whether or not contouring
            ' succeeded.
            System.GC.Collect()
        End Try
    End Function

End Class
End Namespace
