' Wraps seven raster tools in one pattern of checks, reporting and cleanup around
' ConstantRasterFactory calls: random and plane raster creation, envelope and polygon clip,
' polygon erase, smoothing and inversion. Each public function validates its inputs, refuses an
' existing output, runs the same weighted license test and then the
' OutputPathValidator.HasFreeSpace check before calling the factory. Messages go through
' WindowNative.ReportMessage, and successful runs are logged with WindowNative.UpdateHistory. Each
' function returns 0 on success, 1 on a handled failure or 1000098 on an exception.
' ProcessingLimits.UseFallback, set by the license test, makes the clip, erase, smooth and invert
' paths compress their output before releasing it.
Option Strict Off
Option Explicit On

Imports AppCore
Imports OSGeo.OSR
Imports System
Imports System.Diagnostics
Imports System.Runtime
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml.Serialization

Namespace PelmeVik
Partial Public Class ElmeRo
    'This class contains all BASIC methods

#Region " CreateRandomRaster "

    ''' <summary>
    ''' Builds a new raster of random values from minValue to maxValue at outCellSize. Its extent
    ''' comes either from a reference dataset or from the four envelope arguments. Steps run in a
    ''' fixed order: refuse an existing output, resolve the extent, pass the license test and the
    ''' free space check, call ConstantRasterFactory.CreateRandomRaster, then record the run in
    ''' history. For example, envXmin 0, envXmax 1000, envYmin 0 and envYmax 500 give a 1000 by 500
    ''' envelope that is passed to the factory as metaExtent.
    ''' </summary>
    Public Function CreateRandomRaster(ByVal sRasterOut As String, minValue As Integer, maxValue As Integer, outCellSize As Double, _
                                      bExtentsFromReference As Boolean, Optional ByVal sExtentDataset As String = "", _
                                      Optional ByVal envXmin As Double = 0.0, Optional ByVal envXmax As Double = 0.0, Optional ByVal envYmin As Double = 0.0, Optional ByVal envYmax As Double = 0.0) As Integer

        ' sFn captions the early validation messages, while toolName captions the progress and
        ' failure messages once the license and space checks have run, as well as the exception
        ' message.
        Dim sFn As String = "CreateRandomRaster"
        Dim swatch As New Stopwatch
        Dim msg As String
        Dim toolName As String = "Create Random Raster"
        ' sFunctionReturnValue gathers the reason text set by the license test and is handed to
        ' HasFreeSpace with the output path. It is appended to the failure message so the user
        ' sees why the run stopped.
        Dim sFunctionReturnValue As String = String.Empty
        ' bContinue carries the license outcome into the free space check; the factory is called
        ' only when both leave it True.
        Dim bContinue As Boolean
        Dim retValue As Integer
        Try
            swatch.Reset()
            swatch.Start()
            ' metaExtent and refName are the values the factory receives; refName stays empty when
            ' no reference dataset is named, and refData is only used to read them.
            Dim metaExtent As Envelope = Nothing
            Dim refName As String = String.Empty
            Dim refData As ExtentSource = Nothing

            'Check if dataset already exists.
            If RasterSource.Exists(sRasterOut) Then
                msg = EmbeddedResources.GetString(11583) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                ' Exit Try jumps to Finally, so the stopwatch is stopped and GC.Collect runs
                ' before retValue 1 is returned.
                Exit Try
            End If

            ' With bExtentsFromReference True, both the extent and the name come from the opened
            ' reference, and the four envelope arguments are ignored in this branch.
            If bExtentsFromReference Then
                If sExtentDataset <> String.Empty Then
                    refData = ExtentSource.Open(sExtentDataset)
                    ' A reference that Open returns as Nothing is reported with
                    ' gcsErrorUnableToFindRefExtent; an exception thrown by Open would reach Catch
                    ' instead.
                    If refData Is Nothing Then
                        msg = gcsErrorUnableToFindRefExtent & WindowNative.LineBreak()
                        WindowNative.ReportMessage(msg, sFn, False)
                        retValue = 1
                        Exit Try
                    End If
                    refName = refData.Name
                    metaExtent = refData.Extent
                Else
                    ' An empty sExtentDataset with bExtentsFromReference True is rejected rather
                    ' than falling back to the envelope arguments.
                    msg = "You have chosen to derive the output raster dataset extents from a reference layer, but have not specified a valid reference layer." & vbCrLf & "Pleaese specify a valid reference layer and run the operation again." & WindowNative.LineBreak()
                    WindowNative.ReportMessage(msg, sFn, False)
                    retValue = 1
                    Exit Try
                End If
            Else
                ' The first test catches the case where all four values are left at their 0.0
                ' defaults. The second rejects empty or inverted boxes: envXmin 10 with envXmax 10
                ' fails, while 10 and 20 pass. Both failures report the same resource message and
                ' return 1.
                If (envXmin = 0 And envXmax = 0 And envYmin = 0 And envYmax = 0) Then
                    msg = EmbeddedResources.GetString(15884) & WindowNative.LineBreak()
                    WindowNative.ReportMessage(msg, sFn, False)
                    retValue = 1
                    Exit Try
                ElseIf (envXmax <= envXmin Or envYmax <= envYmin) Then
                    'Check if the extent coordinates are valid
                    msg = EmbeddedResources.GetString(15884) & WindowNative.LineBreak()
                    WindowNative.ReportMessage(msg, sFn, False)
                    retValue = 1
                    Exit Try
                Else
                    'Prepare metadata extent object
                    metaExtent = New Envelope(envXmin, envXmax, envYmin, envYmax)
                    ' With typed coordinates, a named reference dataset is still opened, but only
                    ' its name is taken. The extent stays the one built from the four arguments.
                    If sExtentDataset <> String.Empty Then
                        refData = ExtentSource.Open(sExtentDataset)
                        If refData Is Nothing Then
                            msg = gcsErrorUnableToFindRefExtent & WindowNative.LineBreak()
                            WindowNative.ReportMessage(msg, sFn, False)
                            retValue = 1
                            Exit Try
                        End If
                        refName = refData.Name
                    End If
                End If
            End If
            'read XML file
            LicenseChecker.Refresh()
            ' The license test requires 2 × Flags(5) + Flags(2) + Flags(9) to total exactly 10. On
            ' any other total, ReadSettings is called with resource 11630, but bContinue is set to
            ' False right after, so the run stops whatever ReadSettings returns.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bContinue = LicenseChecker.ReadSettings(EmbeddedResources.GetString(11630))
                sFunctionReturnValue = EmbeddedResources.GetString(11651)
                bContinue = False
            ElseIf Not LicenseHelper.IsEnabled(LicenseHelper.GetFeature()) Then
                If _allowFallback Then
                    ProcessingLimits.UseFallback = True
                    bContinue = True
                Else
                    sFunctionReturnValue = "You checked Compress Datasets, but do not have datastore enabled. "
                    bContinue = False
                End If
            Else
                bContinue = True
            End If

            'check disk free space
            If bContinue Then
                ' The free space check runs only after a passing license test, so a license
                ' failure keeps its own reason text. HasFreeSpace gets the output path and the
                ' reason string.
                If OutputPathValidator.HasFreeSpace(sRasterOut, sFunctionReturnValue) Then
                    bContinue = True
                Else
                    bContinue = False
                End If
            End If

            If bContinue Then
                ' The progress message is shown under toolName with True, while validation errors
                ' above use sFn with False.
                msg = EmbeddedResources.GetString(11715)
                WindowNative.ReportMessage(msg, toolName, True)

                ' The factory builds the output at sRasterOut from the cell size, the value range,
                ' metaExtent and refName. A Nothing result counts as a handled failure with code
                ' 1.
                Dim outRaster As RasterSource = ConstantRasterFactory.CreateRandomRaster(sRasterOut, outCellSize, minValue, maxValue, metaExtent, refName)
                If Not outRaster Is Nothing Then
                    ' The new raster is released before the history entry is written. Unlike the
                    ' clip, erase, smooth and invert paths, no compression step follows here even
                    ' when UseFallback is set.
                    outRaster.Release()
                    ' Updating xml file with parameters
                    WindowNative.UpdateHistory(sFn, String.Empty, sRasterOut, EmbeddedResources.GetString(11726), minValue.ToString & EmbeddedResources.GetString(3260) & maxValue.ToString & EmbeddedResources.GetString(3260) & outCellSize.ToString & EmbeddedResources.GetString(3260) & bExtentsFromReference.ToString, sExtentDataset)

                    'Log command
                    msg = EmbeddedResources.GetString(11735)
                    ' The history entry above joins minValue, maxValue, outCellSize and
                    ' bExtentsFromReference with the separator from resource 3260, so 1, 9, 30 and
                    ' False are stored as four fields in that order, with sExtentDataset passed
                    ' separately.
                    WindowNative.ReportMessage(msg, toolName, True)
                    ' Resource 11754 is reported with an empty caption at the end of both the
                    ' success and failure paths that follow the license and space checks.
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)

                    ' By default 0 for successful completion.
                    retValue = 0
                Else
                    ' The license and space checks passed on this path, so the appended reason
                    ' holds only what sFunctionReturnValue had after HasFreeSpace.
                    msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    retValue = 1
                    ' Return value when failure
                End If
            Else
                ' Reached when either the license test or the free space check cleared bContinue;
                ' the reason text is appended to resource 11845.
                msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                WindowNative.ReportMessage(msg, toolName, True)
                msg = EmbeddedResources.GetString(11754)
                WindowNative.ReportMessage(msg, "", False)
                retValue = 1
                ' Return value when failure
            End If
        Catch ex As Exception
            ' Any exception lands here and returns 1000098; a reference dataset that opens as
            ' Nothing is reported above with 1, the code used for handled failures.
            msg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.LineBreak()
            WindowNative.ReportMessage(msg, toolName, False)
            retValue = 1000098

        Finally
            ' Finally runs on every exit: normal completion, any Exit Try from validation, and the
            ' Catch path. A full collection is forced each time.
            swatch.Stop()
            GC.Collect()
        End Try
        Return retValue
    End Function

#End Region

#Region " CreateRasterPlane "

    ''' <summary>
    ''' Builds a plane raster through ConstantRasterFactory.CreateRasterPlane from xCoor, yCoor,
    ''' zValue, dSlope and dAzimuth, over an extent resolved exactly as in CreateRandomRaster. The
    ''' validation order, license test, free space check, history entry and return codes 0, 1 and
    ''' 1000098 match that method; only the factory call and the recorded parameters differ.
    ''' </summary>
    Public Function CreateRasterPlane(ByVal sRasterOut As String, outCellSize As Double, _
                                      xCoor As Double, yCoor As Double, zValue As Double, dSlope As Double, dAzimuth As Double, _
                                      bExtentsFromReference As Boolean, Optional ByVal sExtentDataset As String = "", _
                                      Optional ByVal envXmin As Double = 0.0, Optional ByVal envXmax As Double = 0.0, Optional ByVal envYmin As Double = 0.0, Optional ByVal envYmax As Double = 0.0) As Integer

        Dim sFn As String = "CreateRasterPlane"
        Dim swatch As New Stopwatch
        Dim msg As String
        Dim toolName As String = "Create Raster Plane"
        Dim sFunctionReturnValue As String = String.Empty
        Dim bContinue As Boolean
        Dim retValue As Integer
        Try
            swatch.Reset()
            swatch.Start()
            Dim metaExtent As Envelope = Nothing
            Dim refName As String = String.Empty
            Dim refData As ExtentSource = Nothing

            'Check if dataset already exists.
            If RasterSource.Exists(sRasterOut) Then
                msg = EmbeddedResources.GetString(11583) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            ' The reference branch takes both extent and name from the opened dataset and ignores
            ' the envelope arguments, so stray typed values have no effect here.
            If bExtentsFromReference Then
                If sExtentDataset <> String.Empty Then
                    refData = ExtentSource.Open(sExtentDataset)
                    If refData Is Nothing Then
                        msg = gcsErrorUnableToFindRefExtent & WindowNative.LineBreak()
                        WindowNative.ReportMessage(msg, sFn, False)
                        retValue = 1
                        Exit Try
                    End If
                    refName = refData.Name
                    metaExtent = refData.Extent
                Else
                    msg = "You have chosen to derive the output raster dataset extents from a reference layer, but have not specified a valid reference layer." & vbCrLf & "Pleaese specify a valid reference layer and run the operation again." & WindowNative.LineBreak()
                    WindowNative.ReportMessage(msg, sFn, False)
                    retValue = 1
                    Exit Try
                End If
            Else
                ' All-zero arguments and boxes where a maximum does not exceed its minimum are
                ' both rejected; for example, envYmin 500 with envYmax 200 stops the run with 1.
                If (envXmin = 0 And envXmax = 0 And envYmin = 0 And envYmax = 0) Then
                    msg = EmbeddedResources.GetString(15884) & WindowNative.LineBreak()
                    WindowNative.ReportMessage(msg, sFn, False)
                    retValue = 1
                    Exit Try
                ElseIf (envXmax <= envXmin Or envYmax <= envYmin) Then
                    'Check if the extent coordinates are valid
                    msg = EmbeddedResources.GetString(15884) & WindowNative.LineBreak()
                    WindowNative.ReportMessage(msg, sFn, False)
                    retValue = 1
                    Exit Try
                Else
                    'Prepare metadata extent object
                    metaExtent = New Envelope(envXmin, envXmax, envYmin, envYmax)
                    ' A named reference here only supplies refName; the plane's extent stays the
                    ' typed envelope.
                    If sExtentDataset <> String.Empty Then
                        refData = ExtentSource.Open(sExtentDataset)
                        If refData Is Nothing Then
                            msg = gcsErrorUnableToFindRefExtent & WindowNative.LineBreak()
                            WindowNative.ReportMessage(msg, sFn, False)
                            retValue = 1
                            Exit Try
                        End If
                        refName = refData.Name
                    End If
                End If
            End If
            'read XML file
            LicenseChecker.Refresh()
            ' The same weighted flag total of 10 is required, and a failing total always stops the
            ' run after ReadSettings is called.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bContinue = LicenseChecker.ReadSettings(EmbeddedResources.GetString(11630))
                sFunctionReturnValue = EmbeddedResources.GetString(11651)
                bContinue = False
            ElseIf Not LicenseHelper.IsEnabled(LicenseHelper.GetFeature()) Then
                If _allowFallback Then
                    ProcessingLimits.UseFallback = True
                    bContinue = True
                Else
                    sFunctionReturnValue = "You checked Compress Datasets, but do not have datastore enabled. "
                    bContinue = False
                End If
            Else
                bContinue = True
            End If

            'check disk free space
            If bContinue Then
                ' HasFreeSpace is the last gate before the factory; a False result leaves
                ' bContinue False and routes to the failure report below.
                If OutputPathValidator.HasFreeSpace(sRasterOut, sFunctionReturnValue) Then
                    bContinue = True
                Else
                    bContinue = False
                End If
            End If

            If bContinue Then 'commented after 10.4.6 release to use the new method
                msg = EmbeddedResources.GetString(11715)
                WindowNative.ReportMessage(msg, toolName, True)
                ' The factory receives the point, value, slope, azimuth, cell size, metaExtent and
                ' refName; a Nothing return is reported as a failure with code 1.
                Dim outRaster As RasterSource = ConstantRasterFactory.CreateRasterPlane(sRasterOut, outCellSize, xCoor, yCoor, zValue, dSlope, dAzimuth, metaExtent, refName)

                If Not outRaster Is Nothing Then
                    ' The plane raster is released before logging, and, as in CreateRandomRaster,
                    ' no compression step follows.
                    Dim bSetDelete As Boolean = outRaster.Release()
                    ' Updating xml file with parameter metaExtent
                    WindowNative.UpdateHistory(sFn, String.Empty, sRasterOut, EmbeddedResources.GetString(11726), outCellSize.ToString & EmbeddedResources.GetString(3260) & xCoor.ToString & EmbeddedResources.GetString(3260) & yCoor.ToString & EmbeddedResources.GetString(3260) & zValue.ToString & EmbeddedResources.GetString(3260) & dSlope.ToString & EmbeddedResources.GetString(3260) & dAzimuth.ToString & EmbeddedResources.GetString(3260) & bExtentsFromReference.ToString, sExtentDataset)
                    ' The history entry above lists outCellSize, xCoor, yCoor, zValue, dSlope,
                    ' dAzimuth and bExtentsFromReference in that order, joined by the resource
                    ' 3260 separator, with sExtentDataset in its own argument even when empty.
                    msg = EmbeddedResources.GetString(11735)
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    ' By default 0 for successful completion.
                    retValue = 0
                Else
                    msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    retValue = 1
                    ' Return value when failure
                End If
            Else
                msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                WindowNative.ReportMessage(msg, toolName, True)
                msg = EmbeddedResources.GetString(11754)
                WindowNative.ReportMessage(msg, "", False)
                retValue = 1
                ' Return value when failure
            End If
        Catch ex As Exception
            ' Exceptions from opening the reference or from the factory land here; the message is
            ' resource 7154 followed by ex.Message, shown under toolName.
            msg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.LineBreak()
            WindowNative.ReportMessage(msg, toolName, False)
            retValue = 1000098

        Finally
            swatch.Stop()
            GC.Collect()
        End Try
        Return retValue
    End Function

#End Region

#Region " ClipRasterWithEnvelope "

    ''' <summary>
    ''' Cuts sRasterIn to a rectangle and writes the result to sRasterOut. The rectangle comes from
    ''' a reference dataset, reprojected into the raster's coordinate system when the two differ, or
    ''' from the four envelope arguments. The box passed to ConstantRasterFactory.ClipWithEnvelope
    ''' is that rectangle intersected with the raster's own extent. Here the license and space
    ''' checks run before the extent is resolved, but their failure is reported only once the extent
    ''' checks and the intersection have passed.
    ''' </summary>
    Public Function ClipRasterWithEnvelope(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal bExtentsFromReference As Boolean, Optional ByVal sExtentDataset As String = "", Optional ByVal envXmin As Double = 0.0, Optional ByVal envXmax As Double = 0.0, Optional ByVal envYmin As Double = 0.0, Optional ByVal envYmax As Double = 0.0) As Integer

        Dim sFn As String = "ClipRasterWithEnvelope"
        Dim swatch As New Stopwatch
        Dim msg As String
        Dim toolName As String = "Clip Raster with Envelope"
        Dim sFunctionReturnValue As String = String.Empty
        Dim bContinue As Boolean
        Dim retValue As Integer
        ' inRaster is declared outside Try so that Finally can release it on early exits and
        ' exceptions. Paths that release it themselves set it to Nothing to avoid a second
        ' Release.
        Dim inRaster As RasterSource = Nothing
        Try

            swatch.Reset()
            swatch.Start()
            ' The input is opened before the output existence check, so a problem with the input
            ' ends the run before the output path is looked at.
            inRaster = New RasterSource(sRasterIn)
            If inRaster Is Nothing Then
                msg = EmbeddedResources.GetString(16183) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'Check if dataset already exists
            If RasterSource.Exists(sRasterOut) Then
                msg = EmbeddedResources.GetString(11583) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'test for xml readability
            LicenseChecker.Refresh()
            ' Same weighted flag test as the creation tools, but the reason text for a failing
            ' total comes from resource 12301 instead of 11651.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bContinue = LicenseChecker.ReadSettings(EmbeddedResources.GetString(11630))
                sFunctionReturnValue = EmbeddedResources.GetString(12301)
                bContinue = False
            ElseIf Not LicenseHelper.IsEnabled(LicenseHelper.GetFeature()) Then
                If _allowFallback Then
                    ProcessingLimits.UseFallback = True
                    bContinue = True
                Else
                    sFunctionReturnValue = "You checked compress datasets, but do not have datastore enabled. "
                    bContinue = False
                End If
            Else
                bContinue = True
            End If

            'check disk free space
            If bContinue Then
                ' bContinue is only recorded here. A False result is acted on after the extent has
                ' been resolved and intersected, so extent errors take precedence in what the user
                ' sees.
                If OutputPathValidator.HasFreeSpace(sRasterOut, sFunctionReturnValue) Then
                    bContinue = True
                Else
                    bContinue = False
                End If
            End If

            ' exRect ends up as the reference extent, reprojected if needed, or as the typed box;
            ' every path that leaves it Nothing exits before the intersection.
            Dim exRect As Envelope = Nothing
            ' The reference path has no check for an empty sExtentDataset. ExtentSource.Open is
            ' called with whatever was passed, and a Nothing result is reported with
            ' gcsErrorUnableToFindRefExtent.
            If bExtentsFromReference Then
                'extents from reference layer
                Dim refData As ExtentSource = ExtentSource.Open(sExtentDataset)
                If Not refData Is Nothing Then
                    Dim srsIn As SpatialReference = refData.SpatialReference
                    Dim transform As CoordinateTransformation = Nothing
                    ' The reference's coordinate system is compared with the input raster's, and
                    ' transform is handed to the call. When the systems differ, the extent is
                    ' reprojected only if transform is no longer Nothing; otherwise the run stops
                    ' with 1.
                    Dim sameSpatialRef As Boolean = SpatialReferenceHelper.IsSameSpatialReference(srsIn, inRaster.SpatialReference, transform)
                    Dim refExtent As Envelope = refData.Extent

                    If Not sameSpatialRef Then
                        If transform Is Nothing Then
                            msg = "Extent reference and input raster dataset coordinate systems are not the same." & vbCrLf & "Cannot create the coordinate transformation." & vbCrLf & "Please check the Extent Coordinate System and the Input Raster Dataset Coordinate System then run the tool again." & WindowNative.LineBreak()
                            WindowNative.ReportMessage(msg, sFn, False)
                            retValue = 1
                            Exit Try
                        Else
                            ' Reprojecting before the intersection keeps both envelopes in
                            ' comparable coordinates; skipping it would intersect boxes measured
                            ' in different systems.
                            exRect = refExtent.Transform(transform)
                        End If
                    Else
                        ' With matching systems, the reference extent is used as it stands.
                        exRect = refExtent
                    End If
                Else
                    msg = gcsErrorUnableToFindRefExtent & WindowNative.LineBreak()
                    WindowNative.ReportMessage(msg, sFn, False)
                    retValue = 1
                    Exit Try
                End If
            Else
                'check environment settings in arcmap for extent
                If (envXmin = 0 And envXmax = 0 And envYmin = 0 And envYmax = 0) Then
                    ' All four values at their 0.0 default means no extent was entered, so the run
                    ' stops here with 1.
                    msg = EmbeddedResources.GetString(15884) & WindowNative.LineBreak()
                    WindowNative.ReportMessage(msg, sFn, False)
                    retValue = 1
                    Exit Try
                ElseIf (envXmax <= envXmin Or envYmax <= envYmin) Then
                    'Check if the extent coordinates are valid
                    msg = EmbeddedResources.GetString(15884) & WindowNative.LineBreak()
                    WindowNative.ReportMessage(msg, sFn, False)
                    retValue = 1
                    Exit Try
                Else 'create Envelope Polygon with coordinates entered by user
                    ' Typed coordinates are used without any reprojection, so they must already be
                    ' in the input raster's coordinate system.
                    exRect = New Envelope(envXmin, envXmax, envYmin, envYmax)
                End If
            End If

            'the operation is to succeed for clip to envelope extending beyond the raster (nulls in the NoData area of result)
            'but how to return a value then? If only part is outside the extent?
            'no value returned in the outside part, full value returned in part covered by raster
            Dim inExtRect As Envelope = inRaster.Extent()
            ' The clip box is the input raster's extent intersected with exRect. A Nothing result
            ' stops the run with 1 before any output is written.
            Dim exPoly As Envelope = inExtRect.Intersect(exRect)
            If exPoly Is Nothing Then
                'This shouldn't happen since inExtent should be from the input dataset.
                msg = "The extent to clip to is outside the extent of the input raster dataset or cannot be written properly." & vbCrLf & "Cannot create the output raster dataset." & vbCrLf & "Please check the input raster dataset extent or the extent coordinates." & vbCrLf & "Please run the operation again with a valid result" & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            Else
                ' The license or free space failure recorded earlier is reported only here. It
                ' still stops the run with 1 before the factory is called.
                If Not bContinue Then
                    msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    retValue = 1
                    Exit Try
                End If
            End If

            msg = EmbeddedResources.GetString(11715)
            WindowNative.ReportMessage(msg, toolName, True)
            ' ClipWithEnvelope receives the open input raster, the output path and the intersected
            ' box, not the raw exRect.
            Dim outRaster As RasterSource = ConstantRasterFactory.ClipWithEnvelope(inRaster, sRasterOut, exPoly)

            ' The input is released straight after the factory call, whether or not an output came
            ' back.
            Dim bSetDelete0 As Boolean = inRaster.Release()
            ' Clearing inRaster right after Release keeps Finally from releasing it a second time.
            inRaster = Nothing
            If outRaster IsNot Nothing Then
                ' When the license test took the fallback path, the clipped output goes through
                ' RasterPostProcessor.Compress before its own Release.
                If ProcessingLimits.UseFallback Then
                    Dim bHack As Boolean = RasterPostProcessor.Compress(outRaster)
                End If
                Dim bSetDelete As Boolean = outRaster.Release()
                'Pass the arguments in the following order and all should be of type String:
                ' Updating xml file with parameters
                WindowNative.UpdateHistory(sFn, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), bExtentsFromReference.ToString & EmbeddedResources.GetString(3260) & envXmin.ToString & EmbeddedResources.GetString(3260) & envXmax.ToString & EmbeddedResources.GetString(3260) & envYmin.ToString & EmbeddedResources.GetString(3260) & envYmax.ToString, sExtentDataset)
                ' The history entry above records bExtentsFromReference and the four envelope
                ' arguments as passed in, so with a reference dataset it logs whatever those
                ' arguments held, such as 0 for each when they were left at their defaults.
                msg = EmbeddedResources.GetString(11735)
                WindowNative.ReportMessage(msg, toolName, True)
                msg = EmbeddedResources.GetString(11754)
                WindowNative.ReportMessage(msg, "", False)
                ' By default 0 for successful completion.
                retValue = 0
            Else
                msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                WindowNative.ReportMessage(msg, toolName, True)
                msg = EmbeddedResources.GetString(11754)
                WindowNative.ReportMessage(msg, "", False)
                retValue = 1
                ' Return value when failure
            End If
        Catch ex As Exception
            msg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.LineBreak()
            WindowNative.ReportMessage(msg, toolName, False)
            retValue = 1000098

        Finally
            ' This Release only runs for early exits and for exceptions thrown before the input
            ' was released after the factory call.
            If inRaster IsNot Nothing Then
                inRaster.Release()
            End If
            swatch.Stop()
            GC.Collect()
        End Try
        Return retValue
    End Function

#End Region

#Region " ClipRasterWithPolygons "

    ''' <summary>
    ''' Clips sRasterIn to the vector layer named by clipLayerName through
    ''' ConstantRasterFactory.ClipWithPolygons and writes the result to sRasterOut. The input raster
    ''' and the clip layer are opened and checked first, followed by the output existence, license
    ''' and free space checks. The clip layer reaches the factory as the open VectorSource.
    ''' </summary>
    Public Function ClipRasterWithPolygons(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal clipLayerName As String) As Integer

        Dim sFn As String = "ClipRasterWithPolygons"
        Dim swatch As New Stopwatch
        Dim msg As String
        Dim toolName As String = "Clip Raster with Polygons"
        Dim sFunctionReturnValue As String = String.Empty
        Dim bContinue As Boolean
        Dim retValue As Integer
        Dim inRaster As RasterSource = Nothing
        Try

            swatch.Reset()
            swatch.Start()
            inRaster = New RasterSource(sRasterIn)
            ' The input raster is opened before the clip layer, so an input problem is reported
            ' first.
            If inRaster Is Nothing Then
                msg = EmbeddedResources.GetString(16183) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'Check clip Layer Name 
            Dim clipLayerData As VectorSource = VectorSource.Open(clipLayerName, "", False)
            ' VectorSource.Open is called with an empty second argument and False; a Nothing
            ' result is reported with resource 12175 and ends the run with 1.
            If clipLayerData Is Nothing Then
                msg = EmbeddedResources.GetString(12175) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'Check Geometry Type 
            If Not clipLayerData.LayerName = EmbeddedResources.GetString(3839) Then
                ' The layer passes only when its LayerName equals resource string 3839; any other
                ' value stops the run with 1 before the output path is checked.
                msg = "Only polygon geometry of the clip layer is supported as an input for Clip Raster with Polygons. " & vbCrLf & "Please try running the operation again with a valid input." & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'Check if dataset already exists
            If RasterSource.Exists(sRasterOut) Then
                msg = EmbeddedResources.GetString(11583) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'test for xml readability
            LicenseChecker.Refresh()
            ' The reason text for a failing flag total comes from resource 12301, as in
            ' ClipRasterWithEnvelope.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bContinue = LicenseChecker.ReadSettings(EmbeddedResources.GetString(11630))
                sFunctionReturnValue = EmbeddedResources.GetString(12301)
                bContinue = False
            ElseIf Not LicenseHelper.IsEnabled(LicenseHelper.GetFeature()) Then
                If _allowFallback Then
                    ProcessingLimits.UseFallback = True
                    bContinue = True
                Else
                    sFunctionReturnValue = "You checked compress datasets, but do not have datastore enabled. "
                    bContinue = False
                End If
            Else
                bContinue = True
            End If

            'check disk free space
            If bContinue Then
                ' HasFreeSpace runs only after a passing license test, using the same reason
                ' string.
                If OutputPathValidator.HasFreeSpace(sRasterOut, sFunctionReturnValue) Then
                    bContinue = True
                Else
                    bContinue = False
                End If
            End If

            ' A failed license or space check is reported straight away here, since no extent has
            ' to be resolved first.
            If bContinue Then 'commented after 10.4.6 release to use the new method
                msg = EmbeddedResources.GetString(11715)
                WindowNative.ReportMessage(msg, toolName, True)
                ' ClipWithPolygons takes the open input raster, the output path and the clip
                ' layer.
                Dim outRaster As RasterSource = ConstantRasterFactory.ClipWithPolygons(inRaster, sRasterOut, clipLayerData)
                ' As in the envelope clip, the input is released right after the factory call and
                ' the variable is cleared so Finally skips it.
                Dim bSetDelete0 As Boolean = inRaster.Release()
                inRaster = Nothing
                If outRaster IsNot Nothing Then
                    ' Compression runs only when the fallback flag is True. This file's code only
                    ' ever sets ProcessingLimits.UseFallback to True, so a flag set by an earlier
                    ' call also applies here.
                    If ProcessingLimits.UseFallback Then
                        Dim bHack As Boolean = RasterPostProcessor.Compress(outRaster)
                    End If
                    Dim bSetDelete As Boolean = outRaster.Release()
                    'Pass the arguments in the following order and all should be of type String:
                    ' Updating xml file with parameters
                    WindowNative.UpdateHistory(sFn, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), "", clipLayerName)
                    ' The history entry above passes an empty parameter string and clipLayerName
                    ' as its dataset argument.
                    msg = EmbeddedResources.GetString(11735)
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    ' By default 0 for successful completion.
                    retValue = 0
                Else
                    msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    retValue = 1
                    ' Return value when failure
                End If
            Else
                msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                WindowNative.ReportMessage(msg, toolName, True)
                msg = EmbeddedResources.GetString(11754)
                WindowNative.ReportMessage(msg, "", False)
                retValue = 1
                ' Return value when failure
            End If
        Catch ex As Exception
            ' Any exception, including one from opening the clip layer or from the factory, is
            ' reported as resource 7154 plus ex.Message.
            msg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.LineBreak()
            WindowNative.ReportMessage(msg, toolName, False)
            retValue = 1000098

        Finally
            If inRaster IsNot Nothing Then
                inRaster.Release()
            End If
            swatch.Stop()
            GC.Collect()
        End Try
        Return retValue
    End Function

#End Region

#Region " EraseRasterWithPolygons"

    ''' <summary>
    ''' Mirrors ClipRasterWithPolygons, but calls ConstantRasterFactory.EraseWithPolygons with the
    ''' layer named by eraseLayerName. The checks, their order, the fallback compression and the
    ''' release handling match the polygon clip. The resource reported for a layer that cannot be
    ''' opened and the fixed messages differ.
    ''' </summary>
    Public Function EraseRasterWithPolygons(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal eraseLayerName As String) As Integer


        Dim sFn As String = "EraseRasterWithPolygons"
        Dim swatch As New Stopwatch
        Dim msg As String
        Dim toolName As String = "Erase Raster with Polygons"
        Dim sFunctionReturnValue As String = String.Empty
        Dim bContinue As Boolean
        Dim retValue As Integer
        Dim inRaster As RasterSource = Nothing
        Try

            swatch.Reset()
            swatch.Start()
            inRaster = New RasterSource(sRasterIn)
            ' The input raster is opened first; the erase layer is looked up only after it.
            If inRaster Is Nothing Then
                msg = EmbeddedResources.GetString(16183) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'Check clip Layer Name 
            Dim eraseLayerData As VectorSource = VectorSource.Open(eraseLayerName, "", False)
            ' A layer that VectorSource.Open returns as Nothing is reported with resource 16553
            ' and ends the run with 1.
            If eraseLayerData Is Nothing Then
                msg = EmbeddedResources.GetString(16553) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'Check Geometry Type 
            If Not eraseLayerData.LayerName = EmbeddedResources.GetString(3839) Then
                ' The same LayerName test against resource 3839 that gates the clip layer gates
                ' the erase layer.
                msg = "Only polygon geometry of the erase layer is supported as an input for Erase Raster with Polygons. " & vbCrLf & "Please try running the operation again with a valid input." & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'Check if dataset already exists
            If RasterSource.Exists(sRasterOut) Then
                msg = EmbeddedResources.GetString(11583) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'test for xml readability
            LicenseChecker.Refresh()
            ' A failing flag total takes its reason text from resource 12301 and always stops the
            ' run.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bContinue = LicenseChecker.ReadSettings(EmbeddedResources.GetString(11630))
                sFunctionReturnValue = EmbeddedResources.GetString(12301)
                bContinue = False
            ElseIf Not LicenseHelper.IsEnabled(LicenseHelper.GetFeature()) Then
                If _allowFallback Then
                    ProcessingLimits.UseFallback = True
                    bContinue = True
                Else
                    sFunctionReturnValue = "You checked compress datasets, but do not have datastore enabled. "
                    bContinue = False
                End If
            Else
                bContinue = True
            End If

            'check disk free space
            If bContinue Then
                ' The free space check is skipped when the license test already failed, so that
                ' failure's reason stays in sFunctionReturnValue.
                If OutputPathValidator.HasFreeSpace(sRasterOut, sFunctionReturnValue) Then
                    bContinue = True
                Else
                    bContinue = False
                End If
            End If

            If bContinue Then 'commented after 10.4.6 release to use the new method
                msg = EmbeddedResources.GetString(11715)
                WindowNative.ReportMessage(msg, toolName, True)
                ' EraseWithPolygons gets the open input raster, the output path and the erase
                ' layer. The input is released right after, whether or not an output comes back.
                Dim outRaster As RasterSource = ConstantRasterFactory.EraseWithPolygons(inRaster, sRasterOut, eraseLayerData)
                Dim bSetDelete0 As Boolean = inRaster.Release()
                inRaster = Nothing
                If outRaster IsNot Nothing Then
                    ' The erased output is compressed only under the fallback flag, before it is
                    ' released.
                    If ProcessingLimits.UseFallback Then
                        Dim bHack As Boolean = RasterPostProcessor.Compress(outRaster)
                    End If
                    Dim bSetDelete As Boolean = outRaster.Release()
                    'Pass the arguments in the following order and all should be of type String:
                    ' Updating xml file with parameters
                    WindowNative.UpdateHistory(sFn, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), "", eraseLayerName)
                    ' The history entry above stores an empty parameter string and eraseLayerName
                    ' as its dataset argument.
                    msg = EmbeddedResources.GetString(11735)
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    ' By default 0 for successful completion.
                    retValue = 0
                Else
                    msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    retValue = 1
                    ' Return value when failure
                End If
            Else
                msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                WindowNative.ReportMessage(msg, toolName, True)
                msg = EmbeddedResources.GetString(11754)
                WindowNative.ReportMessage(msg, "", False)
                retValue = 1
                ' Return value when failure
            End If
        Catch ex As Exception
            ' The exception text follows resource 7154 and is shown under toolName.
            msg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.LineBreak()
            WindowNative.ReportMessage(msg, toolName, False)
            retValue = 1000098

        Finally
            If inRaster IsNot Nothing Then
                inRaster.Release()
            End If
            swatch.Stop()
            GC.Collect()
        End Try
        Return retValue
    End Function
#End Region

#Region " SmoothRaster "

    ''' <summary>
    ''' Runs ConstantRasterFactory.Smooth over sRasterIn with a filterSize of 3 or 5 and writes the
    ''' result to sRasterOut. Early validation failures use Return 1 directly instead of Exit Try.
    ''' Finally still runs before the value reaches the caller, so the input raster is released
    ''' either way.
    ''' </summary>
    Public Function SmoothRaster(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal filterSize As Integer) As Integer

        Dim sFn As String = "SmoothRaster"
        Dim swatch As New Stopwatch
        Dim msg As String
        Dim toolName As String = "Smooth Raster"
        Dim sFunctionReturnValue As String = String.Empty
        Dim bContinue As Boolean
        Dim retValue As Integer
        Dim inRaster As RasterSource = Nothing
        Try

            swatch.Reset()
            swatch.Start()

            ' The input is opened before the output and filter size checks, so those checks have a
            ' live inRaster that Finally will release.
            inRaster = New RasterSource(sRasterIn)
            If inRaster Is Nothing Then
                msg = EmbeddedResources.GetString(16183) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                ' Return inside Try still runs Finally, so the stopwatch, the Release of inRaster
                ' and GC.Collect all happen before 1 is returned.
                Return 1
            End If

            'Check if dataset already exists
            If RasterSource.Exists(sRasterOut) Then
                msg = EmbeddedResources.GetString(11583) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                Return 1
            End If

            'Check FilterSize
            If Not filterSize = 3 And Not filterSize = 5 Then
                ' Only 3 and 5 pass. For filterSize 4, Not (4 = 3) And Not (4 = 5) is True, so the
                ' run stops with 1. For 5, the second test is False and the run continues.
                msg = "The input filter size you have chosen is not valid, please choose either 3 or 5." & vbCrLf & "The tool is being run with default filter size 3." & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                Return 1
            End If

            'test for xml readability
            LicenseChecker.Refresh()
            ' A failing flag total takes its reason text from resource 11651, as in the creation
            ' tools.
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bContinue = LicenseChecker.ReadSettings(EmbeddedResources.GetString(11630))
                sFunctionReturnValue = EmbeddedResources.GetString(11651)
                bContinue = False
            ElseIf Not LicenseHelper.IsEnabled(LicenseHelper.GetFeature()) Then
                If _allowFallback Then
                    ProcessingLimits.UseFallback = True
                    bContinue = True
                Else
                    sFunctionReturnValue = "You checked Compress Datasets, but do not have datastore enabled. "
                    bContinue = False
                End If
            Else
                bContinue = True
            End If

            'check disk free space
            If bContinue Then
                ' HasFreeSpace gets the output path and the reason string only after a passing
                ' license test.
                If OutputPathValidator.HasFreeSpace(sRasterOut, sFunctionReturnValue) Then
                    bContinue = True
                Else
                    bContinue = False
                End If
            End If

            If bContinue Then
                msg = EmbeddedResources.GetString(11715)
                WindowNative.ReportMessage(msg, toolName, True)
                ' Smooth receives filterSize unchanged; the input is released immediately after
                ' the call and cleared so Finally skips it.
                Dim outRaster As RasterSource = ConstantRasterFactory.Smooth(inRaster, sRasterOut, filterSize)
                Dim bSetDelete0 As Boolean = inRaster.Release()
                inRaster = Nothing
                If outRaster IsNot Nothing Then
                    ' Fallback compression follows the same rule as the clip and erase tools.
                    If ProcessingLimits.UseFallback Then
                        RasterPostProcessor.Compress(outRaster)
                    End If
                    Dim bSetDelete As Boolean = outRaster.Release()
                    'Pass the arguments in the following order and all should be of type String
                    ' Updating xml file with parameters
                    WindowNative.UpdateHistory(sFn, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), filterSize.ToString(), "")
                    ' The history entry above records filterSize as its only parameter and passes
                    ' an empty dataset argument.
                    msg = EmbeddedResources.GetString(11735)
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    retValue = 0
                Else
                    msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                    ' Return value when failure
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    retValue = 1
                End If
            Else
                msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                WindowNative.ReportMessage(msg, toolName, True)
                msg = EmbeddedResources.GetString(11754)
                WindowNative.ReportMessage(msg, "", False)
                retValue = 1
            End If

        Catch ex As Exception
            ' Exceptions from opening the input or from Smooth give 1000098; the Return 1 exits
            ' above never reach this block.
            msg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.LineBreak()
            WindowNative.ReportMessage(msg, toolName, False)
            retValue = 1000098
        Finally
            If inRaster IsNot Nothing Then
                inRaster.Release()
            End If
            swatch.Stop()
            GC.Collect()
        End Try
        Return retValue
    End Function

#End Region

#Region " InvertRaster "

    ''' <summary>
    ''' Inverts sRasterIn through ConstantRasterFactory.Invert into sRasterOut and takes no
    ''' parameters beyond the two paths. It follows the Exit Try pattern of the clip tools: open the
    ''' input, check the output, run the license and free space checks, call the factory, compress
    ''' optionally, release, and write an empty-parameter history entry.
    ''' </summary>
    Public Function InvertRaster(ByVal sRasterIn As String, ByVal sRasterOut As String) As Integer

        Dim sFn As String = "InvertRaster"
        Dim swatch As New Stopwatch
        Dim msg As String
        Dim toolName As String = "Invert Raster"
        Dim sFunctionReturnValue As String = String.Empty
        Dim bContinue As Boolean
        Dim retValue As Integer
        Dim inRaster As RasterSource = Nothing
        Try

            swatch.Reset()
            swatch.Start()

            ' Opening the input first means a problem with the input is reported before an
            ' existing output.
            inRaster = New RasterSource(sRasterIn)
            If inRaster Is Nothing Then
                msg = EmbeddedResources.GetString(16183) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'Check if dataset already exists
            If RasterSource.Exists(sRasterOut) Then
                msg = EmbeddedResources.GetString(11583) & WindowNative.LineBreak()
                WindowNative.ReportMessage(msg, sFn, False)
                retValue = 1
                Exit Try
            End If

            'test for xml readability
            LicenseChecker.Refresh()
            If (2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9)) <> 10 Then
                bContinue = LicenseChecker.ReadSettings(EmbeddedResources.GetString(11630))
                sFunctionReturnValue = EmbeddedResources.GetString(11651)
                bContinue = False
            ElseIf Not LicenseHelper.IsEnabled(LicenseHelper.GetFeature()) Then
                If _allowFallback Then
                    ProcessingLimits.UseFallback = True
                    bContinue = True
                Else
                    sFunctionReturnValue = "You checked Compress Datasets, but do not have datastore enabled. "
                    bContinue = False
                End If
            Else
                bContinue = True
            End If

            'check disk free space
            If bContinue Then
                ' The free space check decides bContinue only when the license test passed.
                If OutputPathValidator.HasFreeSpace(sRasterOut, sFunctionReturnValue) Then
                    bContinue = True
                Else
                    bContinue = False
                End If
            End If

            If bContinue Then
                msg = EmbeddedResources.GetString(11715)
                WindowNative.ReportMessage(msg, toolName, True)
                ' Invert takes only the open input and the output path; the input is released
                ' straight after and cleared.
                Dim outRaster As RasterSource = ConstantRasterFactory.Invert(inRaster, sRasterOut)
                Dim bSetDelete0 As Boolean = inRaster.Release()
                inRaster = Nothing
                If outRaster IsNot Nothing Then
                    ' Compression applies only when UseFallback is True, as in the other transform
                    ' tools.
                    If ProcessingLimits.UseFallback Then
                        Dim bHack As Boolean = RasterPostProcessor.Compress(outRaster)
                    End If
                    Dim bSetDelete As Boolean = outRaster.Release()
                    'Pass the arguments in the following order and all should be of type String
                    ' Updating xml file with parameters
                    WindowNative.UpdateHistory(sFn, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), "", "")
                    ' The history entry above carries empty parameter and dataset strings, since
                    ' Invert takes no options.
                    msg = EmbeddedResources.GetString(11735)
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    retValue = 0
                Else
                    msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                    WindowNative.ReportMessage(msg, toolName, True)
                    msg = EmbeddedResources.GetString(11754)
                    WindowNative.ReportMessage(msg, "", False)
                    retValue = 1
                End If
            Else
                msg = EmbeddedResources.GetString(11845) & sFunctionReturnValue
                WindowNative.ReportMessage(msg, toolName, True)
                msg = EmbeddedResources.GetString(11754)
                WindowNative.ReportMessage(msg, "", False)
                retValue = 1
            End If
        Catch ex As Exception
            ' The exception text follows resource 7154 and is shown under toolName.
            msg = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.LineBreak()
            WindowNative.ReportMessage(msg, toolName, False)
            retValue = 1000098

        Finally
            ' Runs only with a live inRaster, on early exits or on exceptions thrown before the
            ' release that follows the factory call.
            If inRaster IsNot Nothing Then
                inRaster.Release()
            End If
            swatch.Stop()
            GC.Collect()
        End Try
        Return retValue
    End Function

#End Region

End Class

End Namespace
