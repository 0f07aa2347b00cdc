' Seven raster and vector tools share one pipeline, each returning 0 on success, 1 on a handled
' failure and 1000098 when an exception reaches the Catch. Each tool opens its inputs and runs its
' own checks. It then decides from license state and the instance flag _allowFallback whether to
' proceed, calls one ConstantRasterFactory operation and closes the input. It post-processes the
' output when ProcessingLimits.LimitedMode is set, closes the output, logs the command and shows
' completion messages. ProcessingLimits.LimitedMode is state outside the methods; they set it but
' never clear it. Each Finally stops the stopwatch, closes whatever input is still open and forces
' a garbage collection.
Option Strict Off
Option Explicit On

Imports AppCore
Imports System.Data.OleDb
Imports ETSCommonApp


Namespace PelmeVik
Partial Public Class ElmeRo

#Region "Data Preparation"
    ''' <summary>
    ''' Writes the result of ConstantRasterFactory.CleanBoundaries for an integer-typed input raster
    ''' to sRasterOut. Nothing is overwritten: an existing output ends the call with 1 before
    ''' licensing is consulted. A Nothing result from the factory returns 1. An exception anywhere,
    ''' including while opening the input, returns 1000098.
    ''' </summary>
    Public Function CleanRasterBoundaries(sRasterIn As String, ByVal sRasterOut As String) As Integer

        ' msTitle is the caption for the early validation messages. msStatusTitle, read from
        ' resources, is the caption for progress, outcome and exception messages.
        Dim msTitle As String = "Clean Raster Boundary"
        Dim msFinishText As String
        Dim msStatusTitle As String = EmbeddedResources.GetString(16927)
        Dim error_message As String = String.Empty
        Dim ss As New Stopwatch()
        ' Declared outside the Try so the Finally can still reach and close the input when an
        ' early Return or an exception leaves it open.
        Dim oiRaster As RasterSource = Nothing

        Try

            ss.Reset()
            ss.Start()

            ' The input is opened before any license test. If the constructor throws, control goes
            ' straight to the Catch and no license message is ever shown.
            oiRaster = New RasterSource(sRasterIn)

            If oiRaster Is Nothing Then
                msFinishText = "Problem reading Raster data." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            ' Only data types contained in ProcessingLimits.IntegerDataTypes pass. This type test
            ' appears only in this tool; the other tools accept any input data type.
            If Not ProcessingLimits.IntegerDataTypes.Contains(oiRaster.DataType) Then
                msFinishText = "Wrong input data type. A raster with integer data type is required." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            ' This check comes before licensing, so a name clash is reported with its own message
            ' and return code 1. License state is not refreshed in that case.
            If RasterSource.Exists(sRasterOut) Then
                msFinishText = "Output raster already exists." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            Dim gdal_enabled As Boolean
            Dim valid_license As Boolean

            'Check if GDAL is enabled
            LicenseChecker.Refresh()
            ' The license gate has three outcomes. When the weighted sum of the three LicenseState
            ' codes differs from 10, the run is refused and resource 11651 becomes the error text.
            ' Otherwise the license object decides. A valid license proceeds normally; an invalid
            ' one proceeds only under fallback.
            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                gdal_enabled = LicenseChecker.CheckFeature(EmbeddedResources.GetString(11630))
                error_message = EmbeddedResources.GetString(11651)
                valid_license = False
            ElseIf Not LicenseHelper.IsValid(LicenseHelper.GetLicense()) Then
                If Me._allowFallback Then
                    ' LimitedMode lives outside this method and none of these tools sets it back
                    ' to False. A value left by an earlier call therefore also sends this call's
                    ' output through RasterPostProcessor.Apply.
                    ProcessingLimits.LimitedMode = True
                    valid_license = True
                Else
                    error_message = EmbeddedResources.GetString(13304)
                    valid_license = False
                End If
            Else
                valid_license = True
            End If

            ' Output path validation runs only after the license passed, so a license refusal
            ' keeps its own error text. The validator is handed error_message, and a False result
            ' refuses the run with whatever error_message holds afterwards.
            If valid_license = True Then
                If OutputPathValidator.Validate(sRasterOut, error_message) Then
                    valid_license = True
                Else
                    valid_license = False
                End If
            End If

            If valid_license Then

                ' The start message uses msStatusTitle and the flag True, as do the outcome
                ' messages that follow. The early validation and exception messages pass False.
                msFinishText = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                ' The input stays open while the factory runs. It is closed only after the factory
                ' returns, whatever the result.
                Dim oRaster As RasterSource = ConstantRasterFactory.CleanBoundaries(oiRaster, sRasterOut)

                Dim iReturn = oiRaster.Close()
                ' Setting the reference to Nothing right after Close lets the Finally skip this
                ' input, so it is not closed a second time.
                oiRaster = Nothing

                ' A Nothing result counts as failure. The message is resource 11845 followed by
                ' error_message, which on this path contains only what the output path validator
                ' left in it.
                If oRaster Is Nothing Then
                    msFinishText = EmbeddedResources.GetString(11845) & error_message
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                    ' Each run that gets past the checks ends with resource 11754, shown with an
                    ' empty caption and flag False, on both success and failure. The early
                    ' validation returns do not show it.
                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)
                    Return 1
                Else

                    If ProcessingLimits.LimitedMode Then
                        ' Post-processing works on the output while it is still open, which is why
                        ' Apply comes before the Close below.
                        RasterPostProcessor.Apply(oRaster)
                    End If

                    'Return code
                    iReturn = oRaster.Close()

                    ' Only successful runs are logged. The arguments are title, input, output,
                    ' resource 11726 and two extra slots, which this tool leaves empty.
                    WindowNative.LogCommand(msTitle, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), "", "")


                    msFinishText = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)

                    ' 0 is the only success code; callers can tell a handled failure (1) from an
                    ' exception (1000098).
                    Return 0

                End If
            Else
                ' A license or output-path refusal shows the same two-message ending as a factory
                ' failure. Here error_message carries the reason for the refusal.
                msFinishText = EmbeddedResources.GetString(11845) & error_message
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                msFinishText = EmbeddedResources.GetString(11754)
                WindowNative.ShowMessage(msFinishText, "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions from opening the input, from the license calls or from the factory all
            ' land here. The message is resource 7154 followed by ex.Message, and the distinct
            ' code 1000098 is returned.
            msFinishText = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(msFinishText, msStatusTitle, False)
            Return 1000098
        Finally

            ss.Stop()

            ' Finally runs on every exit, including the early Return 1 paths. Each time it stops
            ' the stopwatch, closes an input still open, and forces a full collection.
            If oiRaster IsNot Nothing Then oiRaster.Close()
            GC.Collect()

        End Try

    End Function

    'Raster Type conversion tool command line
    Public Function ChangeRasterType(sRasterIn As String, ByVal sRasterOut As String, sType As String) As Integer

        ' Same pipeline as CleanRasterBoundaries, without the integer data type check. sType is
        ' not validated here; it goes to ConstantRasterFactory.ChangeType exactly as given, so an
        ' unusable type shows up only as a Nothing result or an exception.
        Dim msTitle As String = "Change Raster Type"
        Dim msFinishText As String
        Dim msStatusTitle As String = EmbeddedResources.GetString(17090)
        Dim error_message As String = String.Empty
        Dim ss As New Stopwatch()
        ' Kept outside the Try for the same reason as in the other tools: the Finally closes the
        ' input when a path leaves it open.
        Dim oiRaster As RasterSource = Nothing

        Try

            ss.Reset()
            ss.Start()

            oiRaster = New RasterSource(sRasterIn)

            If oiRaster Is Nothing Then
                msFinishText = "Problem reading Raster data." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            If RasterSource.Exists(sRasterOut) Then
                msFinishText = "Output raster already exists." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            Dim gdal_enabled As Boolean
            Dim valid_license As Boolean

            'Check if GDAL is enabled
            LicenseChecker.Refresh()
            ' The refusals in this tool use resources 12301 and 11692. CleanRasterBoundaries,
            ' ResampleRaster, ReclassifyRaster and RasterSlope use 11651 and 13304 instead;
            ' ProjectRaster and ExtractRasterValues share this tool's pair.
            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                gdal_enabled = LicenseChecker.CheckFeature(EmbeddedResources.GetString(11630))
                error_message = EmbeddedResources.GetString(12301)
                valid_license = False
            ElseIf Not LicenseHelper.IsValid(LicenseHelper.GetLicense()) Then
                ' As in the other raster tools, the fallback turns on the shared LimitedMode
                ' instead of refusing the run.
                If Me._allowFallback Then
                    ProcessingLimits.LimitedMode = True
                    valid_license = True
                Else
                    error_message = EmbeddedResources.GetString(11692)
                    valid_license = False
                End If
            Else
                valid_license = True
            End If

            If valid_license = True Then
                If OutputPathValidator.Validate(sRasterOut, error_message) Then
                    valid_license = True
                Else
                    valid_license = False
                End If
            End If

            If valid_license Then

                msFinishText = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                ' Input and requested type are handed to the factory together. The returned source
                ' is the only sign of success, since no status code comes back.
                Dim oRaster As RasterSource = ConstantRasterFactory.ChangeType(oiRaster, sRasterOut, sType)

                Dim iReturn = oiRaster.Close()
                ' Once cleared, the input is no longer the Finally's job; only the output still
                ' needs the explicit Close below.
                oiRaster = Nothing

                If oRaster Is Nothing Then
                    msFinishText = EmbeddedResources.GetString(11845) & error_message
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)
                    Return 1
                Else
                    If ProcessingLimits.LimitedMode Then
                        RasterPostProcessor.Apply(oRaster)
                    End If

                    'Return code
                    iReturn = oRaster.Close()

                    ' The requested type is recorded in the first extra log slot, so the logged
                    ' command can be repeated with the same type.
                    WindowNative.LogCommand(msTitle, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), sType.ToString, "")

                    msFinishText = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)

                    Return 0

                End If
            Else
                msFinishText = EmbeddedResources.GetString(11845) & error_message
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                msFinishText = EmbeddedResources.GetString(11754)
                WindowNative.ShowMessage(msFinishText, "", False)
                Return 1
            End If

        Catch ex As Exception
            msFinishText = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(msFinishText, msStatusTitle, False)
            Return 1000098
        Finally

            ss.Stop()

            ' On the success and factory-failure paths the input is already Nothing here, so only
            ' the collection runs.
            If oiRaster IsNot Nothing Then oiRaster.Close()
            GC.Collect()

        End Try

    End Function

    ''' <summary>
    ''' Reprojects the input into the coordinate system of the dataset named by sRefLayerName and
    ''' writes the result to sRasterOut. The order is: open the input, reject an existing output,
    ''' open the reference and require its extent, then check licensing. The reference's spatial
    ''' reference and WKT go to ConstantRasterFactory.Project.
    ''' </summary>
    Public Function ProjectRaster(sRasterIn As String, sRasterOut As String, sRefLayerName As String) As Integer

        Dim msTitle As String = "Project Raster"
        Dim msFinishText As String
        Dim msStatusTitle As String = EmbeddedResources.GetString(17154)
        Dim error_message As String = String.Empty
        Dim ss As New Stopwatch()
        Dim oiRaster As RasterSource = Nothing

        Try

            ss.Reset()
            ss.Start()

            oiRaster = New RasterSource(sRasterIn)

            If oiRaster Is Nothing Then
                msFinishText = "Problem reading Raster data." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            If RasterSource.Exists(sRasterOut) Then
                msFinishText = "Output raster already exists." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            ' If Open returns Nothing, refExtent stays Nothing and the message below is shown.
            Dim AOIFull As ExtentSource = ExtentSource.Open(sRefLayerName)

            Dim refExtent As Envelope = Nothing
            ' The gate is the extent, not only a successful Open. A reference that opens but
            ' reports a Nothing Extent is rejected with the same message.
            If AOIFull IsNot Nothing Then refExtent = AOIFull.Extent
            If refExtent Is Nothing Then
                msFinishText = "No Defined reference Raster layer " & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            ' Both forms of the target coordinate system come from the same reference and travel
            ' to the factory together. The reference extent is only checked for presence; it is
            ' not passed on.
            Dim outSpatialRef As OSGeo.OSR.SpatialReference = AOIFull.SpatialReference
            Dim srsWKT As String = AOIFull.Wkt

            Dim gdal_enabled As Boolean
            Dim valid_license As Boolean

            'Check if GDAL is enabled
            LicenseChecker.Refresh()
            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                gdal_enabled = LicenseChecker.CheckFeature(EmbeddedResources.GetString(11630))
                error_message = EmbeddedResources.GetString(12301)
                valid_license = False
            ElseIf Not LicenseHelper.IsValid(LicenseHelper.GetLicense()) Then
                ' The fallback here also sets the shared LimitedMode, so a reprojected output made
                ' under an invalid license is post-processed.
                If Me._allowFallback Then
                    ProcessingLimits.LimitedMode = True
                    valid_license = True
                Else
                    error_message = EmbeddedResources.GetString(11692)
                    valid_license = False
                End If
            Else
                valid_license = True
            End If

            If valid_license = True Then
                If OutputPathValidator.Validate(sRasterOut, error_message) Then
                    valid_license = True
                Else
                    valid_license = False
                End If
            End If

            If valid_license Then

                msFinishText = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                ' The input is read in full by the factory before the Close that follows. The
                ' output is written to sRasterOut using the reference's coordinate system.
                Dim oRaster As RasterSource = ConstantRasterFactory.Project(oiRaster, sRasterOut, outSpatialRef, srsWKT)

                Dim iReturn = oiRaster.Close()
                oiRaster = Nothing

                If oRaster Is Nothing Then
                    msFinishText = EmbeddedResources.GetString(11845) & error_message
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)
                    Return 1
                Else
                    If ProcessingLimits.LimitedMode Then
                        RasterPostProcessor.Apply(oRaster)
                    End If

                    'Return code
                    iReturn = oRaster.Close()

                    ' The reference dataset name goes in the second extra log slot; the first slot
                    ' is left empty.
                    WindowNative.LogCommand(msTitle, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), "", sRefLayerName)


                    msFinishText = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)

                    Return 0

                End If
            Else
                msFinishText = EmbeddedResources.GetString(11845) & error_message
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                msFinishText = EmbeddedResources.GetString(11754)
                WindowNative.ShowMessage(msFinishText, "", False)
                Return 1
            End If

        Catch ex As Exception
            msFinishText = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(msFinishText, msStatusTitle, False)
            Return 1000098
        Finally

            ss.Stop()

            ' This is reached only when an early check or an exception left the input open, for
            ' example when the reference extent was missing.
            If oiRaster IsNot Nothing Then oiRaster.Close()
            GC.Collect()

        End Try
    End Function

    ''' <summary>
    ''' Resamples the input to outCellSize over an extent chosen by the first letter of
    ''' parExtentFrom, case-insensitive. I, the default when empty, uses the input raster's
    ''' envelope. D uses the extent of sExtentDataset, transformed when its coordinate system
    ''' differs from the input's. U uses the four env* values. For example, "dataset" selects D and
    ''' "User" selects U.
    ''' </summary>
    Public Function ResampleRaster(sRasterIn As String, sRasterOut As String, outCellSize As Double, Optional parExtentFrom As String = "", Optional ByVal sExtentDataset As String = "", Optional envXmin As Double = 0, Optional envXmax As Double = 0, Optional envYmin As Double = 0, Optional envYmax As Double = 0) As Integer

        Dim msTitle As String = "Resample Raster"
        Dim msFinishText As String
        Dim msStatusTitle As String = EmbeddedResources.GetString(17273)
        Dim error_message As String = String.Empty
        Dim ss As New Stopwatch()
        Dim oiRaster As RasterSource = Nothing

        Try

            ss.Reset()
            ss.Start()

            oiRaster = New RasterSource(sRasterIn)

            If oiRaster Is Nothing Then
                msFinishText = "Problem reading Raster data." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            If RasterSource.Exists(sRasterOut) Then
                msFinishText = "Output raster already exists." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            Dim gdal_enabled As Boolean
            Dim valid_license As Boolean

            'Check if GDAL is enabled
            LicenseChecker.Refresh()
            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                gdal_enabled = LicenseChecker.CheckFeature(EmbeddedResources.GetString(11630))
                error_message = EmbeddedResources.GetString(11651)
                valid_license = False
            ElseIf Not LicenseHelper.IsValid(LicenseHelper.GetLicense()) Then
                If Me._allowFallback Then
                    ProcessingLimits.LimitedMode = True
                    valid_license = True
                Else
                    error_message = EmbeddedResources.GetString(13304)
                    valid_license = False
                End If
            Else
                valid_license = True
            End If

            If valid_license = True Then
                If OutputPathValidator.Validate(sRasterOut, error_message) Then
                    valid_license = True
                Else
                    valid_license = False
                End If
            End If


            ' The input's own envelope is read up front and used only when the mode resolves to I.
            Dim envRaster As Envelope = oiRaster.GetEnvelope()
            Dim envInput As Envelope = Nothing
            ' The first character is upper-cased, so "i", "I" and "input" all behave alike. The If
            ' below substitutes "I" for an empty argument, making the input extent the default.
            Dim parIn = Left(parExtentFrom, 1).ToUpper

            If parExtentFrom <> String.Empty Then
                parIn = Left(parExtentFrom, 1).ToUpper
            Else
                parIn = "I"
            End If

            ' A first letter other than I, D or U matches no Case. envInput then stays Nothing and
            ' is handed to Resample as it is.
            Select Case parIn
                Case "I"
                    envInput = envRaster
                Case "D"

                    ' When Open returns Nothing, this branch shows no message and envInput stays
                    ' Nothing.
                    Dim AOIFull As ExtentSource = ExtentSource.Open(sExtentDataset)

                    If AOIFull IsNot Nothing Then
                        envInput = AOIFull.Extent
                        Dim reference_spatial_ref As OSGeo.OSR.SpatialReference = AOIFull.SpatialReference
                        Dim transformation As OSGeo.OSR.CoordinateTransformation = Nothing
                        ' AreEqual reports whether the reference and the input share a coordinate
                        ' system and can hand back a transformation. The code treats False
                        ' together with a Nothing transformation as missing projection information
                        ' and stops with 1.
                        Dim equal_coord_systems As Boolean = SpatialReferenceHelper.AreEqual(reference_spatial_ref, oiRaster.SpatialReference, transformation)

                        If Not equal_coord_systems Then
                            If transformation Is Nothing Then
                                'Issue with coordinate definition
                                msFinishText = "Spatial reference object for Raster was not created. Make sure projection information is available in the input raster and try again." & WindowNative.GetMessageSuffix()
                                WindowNative.ShowMessage(msFinishText, msTitle, False)
                                Return 1
                            Else
                                ' The dataset extent is converted with the returned transformation
                                ' before it reaches Resample, so it is compared against the input
                                ' in matching coordinates.
                                envInput = envInput.Transform(transformation)
                            End If

                        End If
                    End If

                Case "U"

                    ' Four zeros, the Optional defaults, mean no envelope was supplied. For
                    ' example, a call that sets only envXmax = 100 passes this test. It then fails
                    ' the next one, because envYmax 0 is not greater than envYmin 0.
                    If envXmin = 0 And envXmax = 0 And envYmin = 0 And envYmax = 0 Then
                        msFinishText = "Envelope coordinates are not defined." & WindowNative.GetMessageSuffix()
                        WindowNative.ShowMessage(msFinishText, msTitle, False)
                        Return 1
                    ElseIf envXmax <= envXmin Or envYmax <= envYmin Then
                        msFinishText = "Envelope coordinates are not defined." & WindowNative.GetMessageSuffix()
                        WindowNative.ShowMessage(msFinishText, msTitle, False)
                        Return 1
                    End If

                    ' The constructor takes xmin, xmax, ymin, ymax in that order, the same order
                    ' as the method's parameters.
                    envInput = New Envelope(envXmin, envXmax, envYmin, envYmax)

            End Select

            ' The extent checks above run even after a license refusal. An invalid extent
            ' therefore returns 1 with its own message, and the refusal message is never shown.
            If valid_license Then

                msFinishText = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                Dim oRaster As RasterSource = ConstantRasterFactory.Resample(oiRaster, sRasterOut, outCellSize, envInput)

                Dim iReturn = oiRaster.Close()
                oiRaster = Nothing

                If oRaster Is Nothing Then
                    msFinishText = EmbeddedResources.GetString(11845) & error_message
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)
                    Return 1
                Else
                    If ProcessingLimits.LimitedMode Then
                        RasterPostProcessor.Apply(oRaster)
                    End If

                    'Return code
                    iReturn = oRaster.Close()

                    ' Cell size and the raw parExtentFrom are joined with a comma; for example, 30
                    ' and "User" are logged as "30,User". The extent dataset name goes in the last
                    ' slot.
                    WindowNative.LogCommand(msTitle, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), outCellSize.ToString & "," & parExtentFrom, sExtentDataset)

                    msFinishText = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)

                    Return 0

                End If

            Else
                msFinishText = EmbeddedResources.GetString(11845) & error_message
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                msFinishText = EmbeddedResources.GetString(11754)
                WindowNative.ShowMessage(msFinishText, "", False)
                Return 1
            End If

        Catch ex As Exception
            msFinishText = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(msFinishText, msStatusTitle, False)
            Return 1000098
        Finally

            ss.Stop()

            If oiRaster IsNot Nothing Then oiRaster.Close()
            GC.Collect()

        End Try

    End Function

    ''' <summary>
    ''' Applies the reclassification rules in sReclassFile to the input and writes the result to
    ''' sRasterOut. bNoData is forwarded to the factory unchanged and recorded in the log.
    ''' </summary>
    Public Function ReclassifyRaster(sRasterIn As String, sRasterOut As String, sReclassFile As String, bNoData As Boolean) As Integer

        Dim msTitle As String = "Reclassify Raster"
        Dim msFinishText As String
        Dim msStatusTitle As String = EmbeddedResources.GetString(17346)
        Dim error_message As String = String.Empty
        Dim ss As New Stopwatch()
        Dim oiRaster As RasterSource = Nothing

        Try

            ss.Reset()
            ss.Start()

            oiRaster = New RasterSource(sRasterIn)

            If oiRaster Is Nothing Then
                msFinishText = "Problem reading Raster data." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            If RasterSource.Exists(sRasterOut) Then
                msFinishText = "Output raster already exists." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            ' Only the first band's NoData value is read and used to seed the rule set; the NoData
            ' values of any other bands are not consulted here.
            Dim refValue As Double = oiRaster.Bands(0).NoDataValue

            Dim reclass As EdgeGroup = New EdgeGroup(refValue)

            ' The rules are loaded before licensing. If loading throws, the Catch returns 1000098
            ' and no license message appears.
            reclass.LoadFromFile(sReclassFile)

            Dim gdal_enabled As Boolean
            Dim valid_license As Boolean

            'Check if GDAL is enabled
            LicenseChecker.Refresh()
            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                gdal_enabled = LicenseChecker.CheckFeature(EmbeddedResources.GetString(11630))
                error_message = EmbeddedResources.GetString(11651)
                valid_license = False
            ElseIf Not LicenseHelper.IsValid(LicenseHelper.GetLicense()) Then
                If Me._allowFallback Then
                    ProcessingLimits.LimitedMode = True
                    valid_license = True
                Else
                    error_message = EmbeddedResources.GetString(13304)
                    valid_license = False
                End If
            Else
                valid_license = True
            End If

            If valid_license = True Then
                If OutputPathValidator.Validate(sRasterOut, error_message) Then
                    valid_license = True
                Else
                    valid_license = False
                End If
            End If

            If valid_license Then

                msFinishText = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                ' The rule set built above travels with the input into the factory, so its
                ' contents decide the output values.
                Dim oRaster As RasterSource = ConstantRasterFactory.Reclassify(oiRaster, sRasterOut, reclass, bNoData)

                Dim iReturn = oiRaster.Close()
                oiRaster = Nothing

                If oRaster Is Nothing Then
                    msFinishText = EmbeddedResources.GetString(11845) & error_message
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)
                    Return 1
                Else
                    If ProcessingLimits.LimitedMode Then
                        RasterPostProcessor.Apply(oRaster)
                    End If

                    'Return code
                    iReturn = oRaster.Close()

                    ' The log records the rule file path and the flag, for example
                    ' "rules.txt,True".
                    WindowNative.LogCommand(msTitle, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), sReclassFile.ToString & "," & bNoData.ToString, "")


                    msFinishText = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)

                    Return 0

                End If

            Else
                msFinishText = EmbeddedResources.GetString(11845) & error_message
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                msFinishText = EmbeddedResources.GetString(11754)
                WindowNative.ShowMessage(msFinishText, "", False)
                Return 1
            End If

        Catch ex As Exception
            msFinishText = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(msFinishText, msStatusTitle, False)
            Return 1000098
        Finally

            ss.Stop()

            ' Reached with an open input only when an early check failed or an exception occurred
            ' after the input was opened.
            If oiRaster IsNot Nothing Then oiRaster.Close()
            GC.Collect()

        End Try


    End Function

    ''' <summary>
    ''' Unlike the raster tools, this one creates no output raster. It passes the vector layer
    ''' sLayerIn, the raster sRasterIn and the field name sFieldName to
    ''' ConstantRasterFactory.ExtractValues and takes its Boolean result as success. It has no
    ''' output existence or path checks. Under fallback it caps the feature count instead of setting
    ''' LimitedMode.
    ''' </summary>
    Public Function ExtractRasterValues(sLayerIn As String, sRasterIn As String, sFieldName As String) As Integer

        Dim msTitle As String = "Extract Values to Points"
        Dim msFinishText As String
        Dim msStatusTitle As String = EmbeddedResources.GetString(17420)
        Dim error_message As String = String.Empty
        Dim ss As New Stopwatch()
        ' Both sources are declared outside the Try so the Finally can release whichever one a
        ' path leaves open.
        Dim oiLayer As VectorSource = Nothing
        Dim oiRaster As RasterSource = Nothing

        Try

            ss.Reset()
            ss.Start()

            ' The layer is opened and checked before the raster, so a missing or empty layer
            ' returns 1 without the raster ever being opened.
            oiLayer = VectorSource.Open(sLayerIn, String.Empty, True)
            If oiLayer Is Nothing Then
                msFinishText = EmbeddedResources.GetString(11441) & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            ' In OGR, GetFeatureCount with force 1 makes the driver compute an exact count; a
            ' layer with zero features is rejected.
            Dim nFeaturesTestLayer As Long = oiLayer.Layer.GetFeatureCount(1)
            If (nFeaturesTestLayer = 0) Then
                msFinishText = "Empty input layer." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            oiRaster = New RasterSource(sRasterIn)

            If oiRaster Is Nothing Then
                msFinishText = "Problem reading Raster data." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            Dim gdal_enabled As Boolean
            Dim valid_license As Boolean

            'Check if GDAL is enabled
            LicenseChecker.Refresh()
            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                gdal_enabled = LicenseChecker.CheckFeature(EmbeddedResources.GetString(11630))
                error_message = EmbeddedResources.GetString(12301)
                valid_license = False
            ElseIf Not LicenseHelper.IsValid(LicenseHelper.GetLicense()) Then
                If Me._allowFallback Then
                    ' Under fallback the count is read again with force 0. More than 100 features
                    ' refuses the run with resource 17463; for example, 100 features pass and 101
                    ' are refused. LimitedMode is not set on this path.
                    nFeaturesTestLayer = oiLayer.Layer.GetFeatureCount(0)
                    If nFeaturesTestLayer > 100 Then
                        error_message = EmbeddedResources.GetString(17463)
                        valid_license = False
                    Else
                        valid_license = True
                    End If
                Else
                    error_message = EmbeddedResources.GetString(11692)
                    valid_license = False
                End If
            Else
                valid_license = True
            End If


            ' No output path validation happens here, since the tool has no output path.
            If valid_license Then

                msFinishText = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                ' The open layer and raster are both handed to the factory, and success depends
                ' only on the Boolean it returns.
                Dim blExtract As Boolean = ConstantRasterFactory.ExtractValues(oiLayer, oiRaster, sFieldName)

                If blExtract Then
                    ' The layer is released before the data source that owns it. On the other
                    ' branches Finally releases both.
                    oiLayer.Layer.Dispose()
                    oiLayer.DataSource.Dispose()
                    oiLayer = Nothing

                    ' The output slot of the log is empty. The field name and the raster path fill
                    ' the extra slots.
                    WindowNative.LogCommand(msTitle, sLayerIn, "", EmbeddedResources.GetString(11726), sFieldName, sRasterIn)


                    msFinishText = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)

                    Return 0
                Else
                    msFinishText = EmbeddedResources.GetString(11845) & error_message
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)
                    Return 1
                End If
            Else
                msFinishText = EmbeddedResources.GetString(11845) & error_message
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                msFinishText = EmbeddedResources.GetString(11754)
                WindowNative.ShowMessage(msFinishText, "", False)
                Return 1
            End If

        Catch ex As Exception
            msFinishText = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(msFinishText, msStatusTitle, False)
            Return 1000098
        Finally

            ss.Stop()

            ' The raster is never closed on the main path of this tool, so this line closes it on
            ' every exit, success included.
            If oiRaster IsNot Nothing Then oiRaster.Close()
            ' oiLayer is Nothing here only after the explicit disposal on the success path, or
            ' when Open returned Nothing.
            If oiLayer IsNot Nothing Then
                oiLayer.Layer.Dispose()
                oiLayer.DataSource.Dispose()
            End If
            GC.Collect()

        End Try


    End Function

    ''' <summary>
    ''' Computes slope with ConstantRasterFactory.Slope and writes it to sRasterOut; bDegrees is
    ''' forwarded and logged. An input whose spatial reference is geographic is refused. An input
    ''' with no spatial reference at all passes this check.
    ''' </summary>
    Public Function RasterSlope(sRasterIn As String, sRasterOut As String, bDegrees As Boolean) As Integer

        Dim msTitle As String = "Raster Slope"
        Dim msFinishText As String
        ' The caption is a literal here, not a resource lookup as in the other tools.
        Dim msStatusTitle As String = "Raster Slope"
        Dim error_message As String = String.Empty
        Dim ss As New Stopwatch()
        Dim oiRaster As RasterSource = Nothing

        Try

            ss.Reset()
            ss.Start()

            oiRaster = New RasterSource(sRasterIn)

            If oiRaster Is Nothing Then
                msFinishText = "Problem reading Raster data." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If


            Dim SpatialRef As OSGeo.OSR.SpatialReference = oiRaster.SpatialReference

            ' A Nothing spatial reference skips the test entirely. Only a reference that reports
            ' IsGeographic stops the run. With Option Strict Off, the integer result can be used
            ' directly as the condition.
            If SpatialRef IsNot Nothing Then
                If SpatialRef.IsGeographic Then
                    msFinishText = "Raster Slope analysis requires an input raster with a projected coordinate system." & WindowNative.GetMessageSuffix()
                    WindowNative.ShowMessage(msFinishText, msTitle, False)
                    Return 1
                End If
            End If

            ' The coordinate-system check comes first, so a geographic input with an existing
            ' output reports the projection problem.
            If RasterSource.Exists(sRasterOut) Then
                msFinishText = "Output raster already exists." & WindowNative.GetMessageSuffix()
                WindowNative.ShowMessage(msFinishText, msTitle, False)
                Return 1
            End If

            Dim gdal_enabled As Boolean
            Dim valid_license As Boolean

            'Check if GDAL is enabled
            LicenseChecker.Refresh()
            If 2 * LicenseState.Codes(5) + LicenseState.Codes(2) + LicenseState.Codes(9) <> 10 Then
                gdal_enabled = LicenseChecker.CheckFeature(EmbeddedResources.GetString(11630))
                error_message = EmbeddedResources.GetString(11651)
                valid_license = False
            ElseIf Not LicenseHelper.IsValid(LicenseHelper.GetLicense()) Then
                If Me._allowFallback Then
                    ' Under fallback the slope output is post-processed through the shared
                    ' LimitedMode, as in the other raster tools.
                    ProcessingLimits.LimitedMode = True
                    valid_license = True
                Else
                    error_message = EmbeddedResources.GetString(13304)
                    valid_license = False
                End If
            Else
                valid_license = True
            End If

            If valid_license = True Then
                If OutputPathValidator.Validate(sRasterOut, error_message) Then
                    valid_license = True
                Else
                    valid_license = False
                End If
            End If

            If valid_license Then

                msFinishText = EmbeddedResources.GetString(11715)
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                ' bDegrees is forwarded unchanged; how it is interpreted is decided inside the
                ' factory.
                Dim oRaster As RasterSource = ConstantRasterFactory.Slope(oiRaster, sRasterOut, bDegrees)

                Dim iReturn = oiRaster.Close()
                oiRaster = Nothing

                If oRaster Is Nothing Then
                    msFinishText = EmbeddedResources.GetString(11845) & error_message
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)
                    Return 1
                Else
                    If ProcessingLimits.LimitedMode Then
                        RasterPostProcessor.Apply(oRaster)
                    End If

                    'Return code
                    iReturn = oRaster.Close()

                    ' The flag is logged as "True" or "False" in the first extra slot.
                    WindowNative.LogCommand(msTitle, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), bDegrees.ToString, "")

                    msFinishText = EmbeddedResources.GetString(11735)
                    WindowNative.ShowMessage(msFinishText, msStatusTitle, True)

                    msFinishText = EmbeddedResources.GetString(11754)
                    WindowNative.ShowMessage(msFinishText, "", False)

                    Return 0

                End If

            Else
                msFinishText = EmbeddedResources.GetString(11845) & error_message
                WindowNative.ShowMessage(msFinishText, msStatusTitle, True)
                msFinishText = EmbeddedResources.GetString(11754)
                WindowNative.ShowMessage(msFinishText, "", False)
                Return 1
            End If

        Catch ex As Exception
            msFinishText = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.GetMessageSuffix()
            WindowNative.ShowMessage(msFinishText, msStatusTitle, False)
            Return 1000098
        Finally

            ss.Stop()

            ' Besides the early returns, this also covers an exception thrown by the factory
            ' before the input was closed.
            If oiRaster IsNot Nothing Then oiRaster.Close()
            GC.Collect()

        End Try


    End Function


#End Region

End Class
End Namespace
