' Wraps a set of hydrology and raster tools behind file-name arguments. Each opens its inputs,
' runs early checks, decides through a shared license gate whether to run, calls a worker in
' BitTables or RasterCalculatorOperations, and reports through WindowNative logging. Every
' function returns 0 on success, 1 on a validation, license or processing failure, and 1000098
' when an exception is caught. The instance field _allowFallback and the
' ProcessingLimits.gbPitRemove_RunMultithread flag carry state between calls. FlowTrace and
' PointWatershed set the field to True, several raster tools set the flag, later raster tools crop
' their output when it is set, and nothing here resets either value.
Imports System.IO
Imports System.Threading
Imports OSGeo.OGR
Imports OSGeo.GDAL
Imports OSGeo.OSR

Imports ETParser64
Imports ETSCommonApp
Imports System.Management
Imports AppCore

Namespace PelmeVik
Partial Public Class ElmeRo

    ''' <summary>
    ''' Converts stream raster network to features (arcs and nodes).
    ''' </summary>
    ''' <param name="streamRasterIn">INPUT: The name of the stream grid to be converted to a vector network and file type extension of the input file name eg "string.tif"</param>
    ''' <param name="dirRasterIn">INPUT: Name of a gid containing direction of flow in the grid cell.  Must be aligned to streamRaster grid.  Must contain file type extension, eg "string.tif"</param>
    ''' <param name="sStreamOut">OUTPUT: The name of the shape file containing the stream reach network and respective attributes eg "string.shp"</param>
    ''' <param name="sNodeOut">OUTPUT: [optional] The name of the resulting network nodes file. Contains file type extension (eg "string.shp")</param>
    ''' <returns>INT Success of Stream Network Raster to Feature function
    '''   0 = Success
    '''   1 = Failure
    '''   1000098 = Exception</returns>
    Public Function StreamRasterToFeatures(ByVal streamRasterIn As String, ByVal dirRasterIn As String, ByVal sStreamOut As String, Optional ByVal sNodeOut As String = "") As Integer
        ' strTool names the tool in the early validation messages and in the run-status record,
        ' while sDescription is the text attached to the run, success and exception log lines.
        Dim strTool As String = PrivoViaTools.StreamRasterToFeatures
        Dim sDescription As String = "The Stream Network Raster to Feature tool is used to convert the stream network's raster to the vector network that it represents. Each stream segment is assigned a unique identifier referred to as the link number. The term distance downstream (DSContArea) measures the total upstream area draining to the stream segment. For a more detailed explanation on this tool see the ETS help document. "
        Dim sMessage As String = String.Empty

        Dim watch As New Stopwatch()

        Try
            watch.Reset()
            watch.Start()

            ' Both rasters stay open until StreamToFeature returns; they are disposed only on the
            ' run path below, right after the worker call.
            Dim pRasterStream As New RasterSource(streamRasterIn)
            If pRasterStream Is Nothing Then
                Dim msg As String = cINVALID_RASTER_INPUT_STREAM + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            Dim pRasterDirection As New RasterSource(dirRasterIn)
            If pRasterDirection Is Nothing Then
                Dim msg As String = cINVALID_RASTER_INPUT_DIR + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            Dim pSpatialRefStream As OSGeo.OSR.SpatialReference = pRasterStream.SpatialReference
            Dim pSpatialRefDir As OSGeo.OSR.SpatialReference = pRasterDirection.SpatialReference

            Dim pOutputToInputTransform As CoordinateTransformation = Nothing
            ' AreSpatialRefEqual may also fill pOutputToInputTransform, but only its Boolean
            ' result is used, so rasters in different coordinate systems stop the tool with 1
            ' rather than being reprojected.
            Dim bSameCoordSys As Boolean = SpatialReferenceHelper.AreSpatialRefEqual(pSpatialRefStream, pSpatialRefDir, pOutputToInputTransform)

            If Not bSameCoordSys Then
                Dim msg As String = cOUTPUT_RASTERS_NOT_SAME_COORD_SYS + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            ' Alignment is tested by pixel width alone: a 30-unit stream grid against a 10-unit
            ' direction grid fails here, while pixel height and origin are not compared in this
            ' method.
            If pRasterStream.PixelWidth <> pRasterDirection.PixelWidth Then
                Dim msg As String = cGRIDS_NOT_CELL_ALIGNED + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            'Check for shape file name extension
            If VectorSource.CheckFileExt(sStreamOut, cSHP_FILE_EXT) Then
                Dim msg As String = cWRONG_SHP_FILE_NAME_EXT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            Dim bRunTool As Boolean
            ' License gate repeated in every tool of this file: CheckComponentLicenseStatus is
            ' called before LicenseState.Flags is read, and the run needs the weighted sum of
            ' three flags to equal 10 plus either a valid license id or an accepted fallback.
            LicenseChecker.CheckComponentLicenseStatus()
            ' Worked case: flags of 4, 1 and 1 give 2*4+1+1 = 10 and move on to the license id
            ' test; any other total takes this branch.
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                'The informix SQL license test failed ...
                Dim bSQLtest As Boolean
                bSQLtest = LicenseChecker.TestInformixConnection(cLICENSE_CONNECTION)
                ' This branch refuses the run whatever the connection test returns; sMessage is
                ' appended to the cDoesNotExecute log line further down.
                sMessage = cLICENSE_NOT_VALID
                bRunTool = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetLicenseId()) Then
                ' With no valid license id, _allowFallback decides: when True the tool may still
                ' run on a small enough stream raster, when False the unlicensed message is logged
                ' and 1 returned.
                If _allowFallback Then
                    'we need to determine if the raster is under cell limit or not
                    Dim numCells As Integer
                    ' The cell count uses the stream raster only; for example 4000 columns by 3000
                    ' rows gives 12,000,000 cells, which is refused whenever
                    ' gMaxCellForForceSingleThread is smaller.
                    numCells = pRasterStream.Width * pRasterStream.Height

                    If numCells > ProcessingLimits.gMaxCellForForceSingleThread Then

                        ' The limit value is written into the message so the log shows which
                        ' threshold was exceeded.
                        sMessage = "Input raster is greater than Maximum Cell Limit (" + ProcessingLimits.gMaxCellForForceSingleThread.ToString + ")"
                        bRunTool = False
                    Else
                        bRunTool = True
                    End If
                Else
                    sMessage = csMultithreadToolNotLicensed
                    bRunTool = False
                End If
            Else
                bRunTool = True
            End If

            If bRunTool = True Then
                Dim msg As String = cRUN
                WindowNative.LogMsg(msg, sDescription, True)

                ' StreamToFeature receives both open rasters and both output names, including an
                ' empty sNodeOut when no node file was requested; a Nothing result is treated as
                ' failure.
                Dim featureSet As VectorSource = BitTables.StreamToFeature(pRasterStream, pRasterDirection, sStreamOut, sNodeOut)

                ' The inputs are released straight after the worker call, on both the success and
                ' failure branches; the early returns above leave them to the collection forced in
                ' Finally.
                pRasterStream.Dispose()
                pRasterDirection.Dispose()

                If featureSet IsNot Nothing Then
                    ' The layer is disposed before the OGR data source that owns it, so its handle
                    ' is not touched after the data source closes.
                    featureSet.Layer.Dispose()
                    featureSet.DataSource.Dispose()

                    ' Run record: stream raster as input, stream shapefile as output, empty
                    ' options slot, and the direction raster in the extra input slot.
                    WindowNative.LogToolRunStatus(strTool, streamRasterIn, sStreamOut, cOUTPUT_FEATURE, "", dirRasterIn)

                    msg = cTOOL_SUCCESSFUL
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 0
                Else
                    ' On this path sMessage is still empty, since it is filled only when the
                    ' license gate refuses, so the log line holds cDoesNotExecute alone.
                    msg = cDoesNotExecute + sMessage
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 1
                End If
            Else
                Dim msg As String = cDoesNotExecute + sMessage
                WindowNative.LogMsg(msg, sDescription, True)
                msg = cRESULTS
                WindowNative.LogMsg(msg, "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Any exception from opening, checking or processing ends here and yields 1000098,
            ' kept distinct from the 1 used for validation and license failures.
            Dim msg As String = cEXCEPTION_ERROR + ex.Message + WindowNative.ReturnLineNumberandFile()
            WindowNative.LogMsg(msg, sDescription, False)
            Return 1000098
        Finally
            watch.Stop()
            ' The collection is forced on every exit path, including the early validation returns
            ' where opened rasters are left undisposed.
            System.GC.Collect()
            'GC cleans up the finalized objects on the thread which calls GC.
        End Try

    End Function

    ''' <summary>
    ''' Snaps each point of sInFeatureName using the raster sInRasterName, sOption and dDistance,
    ''' writing sOutFeatureName, with the same check, license, run and log sequence as
    ''' StreamRasterToFeatures.
    ''' </summary>
    Public Function SnapPourPoints(ByVal sInFeatureName As String, ByVal sOutFeatureName As String, ByVal sInRasterName As String, ByVal sOption As String, ByVal dDistance As Double) As Integer
        Dim strTool As String = PrivoViaTools.SnapPourPoints
        Dim sDescription As String = "SnapPourPoints finds the highest flow accumulation cell within a specified snap distance and snaps the location of a point feature to that cell."
        Dim sMessage As String = String.Empty

        Dim watch As New Stopwatch()

        Try
            watch.Reset()
            watch.Start()

            ' The input shapefile is opened with an empty field name and False as the last
            ' argument; a Nothing result means it could not be opened.
            Dim pFeatureIn As VectorSource = VectorSource.OpenShapeFile(sInFeatureName, String.Empty, False)
            If pFeatureIn Is Nothing Then
                Dim msg As String = cINVALID_FEATURE + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            Dim numFeatures As Long
            ' GetFeatureCount(1) asks OGR for an exact count even if the layer must be scanned; an
            ' empty layer returns 1 because there is nothing to snap.
            numFeatures = pFeatureIn.Layer.GetFeatureCount(1)
            If numFeatures = 0 Then
                Dim msg As String = cNO_FEATURES + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            'Check for file name extension
            If VectorSource.CheckFileExt(sOutFeatureName, cSHP_FILE_EXT) Then
                Dim msg As String = cWRONG_SHP_FILE_NAME_EXT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            ' The raster is opened only after the vector checks pass; it serves both the
            ' cell-limit test below and the snapping worker.
            Dim pRasterStream As New RasterSource(sInRasterName)

            Dim bRunTool As Boolean
            LicenseChecker.CheckComponentLicenseStatus()
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                'The informix SQL license test failed ...
                Dim bSQLtest As Boolean
                bSQLtest = LicenseChecker.TestInformixConnection(cLICENSE_CONNECTION)
                sMessage = cLICENSE_NOT_VALID
                bRunTool = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetLicenseId()) Then
                If _allowFallback Then
                    'we need to determine if the raster is under cell limit or not
                    Dim numCells As Integer
                    ' Same fallback cell limit as the stream conversion, measured on the snap
                    ' raster.
                    numCells = pRasterStream.Width * pRasterStream.Height

                    If numCells > ProcessingLimits.gMaxCellForForceSingleThread Then

                        sMessage = "Input raster is greater than Maximum Cell Limit (" + ProcessingLimits.gMaxCellForForceSingleThread.ToString + ")"
                        bRunTool = False
                    Else
                        bRunTool = True
                    End If
                Else
                    sMessage = csMultithreadToolNotLicensed
                    bRunTool = False
                End If
            Else
                bRunTool = True
            End If

            If bRunTool = True Then
                Dim msg As String = cRUN
                WindowNative.LogMsg(msg, sDescription, True)

                ' The open feature source and raster go to the worker with sOption and dDistance
                ' as given; no range check on the distance is made here, so zero or negative
                ' values reach the worker unchanged.
                Dim featureSet As VectorSource = BitTables.SnapPourPoints(pFeatureIn, sOutFeatureName, pRasterStream, sOption, dDistance)

                If featureSet IsNot Nothing Then
                    featureSet.Layer.Dispose()
                    featureSet.DataSource.Dispose()

                    ' Option and distance are joined by a space into one options string, so a
                    ' distance of 30 is recorded as the option text followed by " 30".
                    WindowNative.LogToolRunStatus(strTool, sInFeatureName, sOutFeatureName, cOUTPUT_FEATURE,
                                               sOption + " " + dDistance.ToString, sInRasterName)
                    msg = cTOOL_SUCCESSFUL
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 0
                Else
                    msg = cDoesNotExecute + sMessage
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 1
                End If
            Else
                Dim msg As String = cDoesNotExecute + sMessage
                WindowNative.LogMsg(msg, sDescription, True)
                msg = cRESULTS
                WindowNative.LogMsg(msg, "", False)
                Return 1
            End If

        Catch ex As Exception
            Dim msg As String = cEXCEPTION_ERROR + ex.Message + WindowNative.ReturnLineNumberandFile()
            WindowNative.LogMsg(msg, sDescription, False)
            Return 1000098
        Finally
            watch.Stop()
            System.GC.Collect()
            'GC cleans up the finalized objects on the thread which calls GC.
        End Try

    End Function

    ''' <summary>
    ''' Builds sRasterOut from the flow-direction raster sRasterIn, using outlet features from
    ''' sOutletFeature when one is given; here sDescription is simply the tool name.
    ''' </summary>
    Public Function Watershed(ByVal sRasterIn As String, ByVal sRasterOut As String, Optional ByVal sOutletFeature As String = "", Optional ByVal sOutletFieldName As String = "") As Integer
        Dim strTool As String = PrivoViaTools.Watershed
        Dim sDescription As String = PrivoViaTools.Watershed
        Dim sMessage As String = String.Empty

        Dim watch As New Stopwatch()

        Try
            watch.Reset()
            watch.Start()

            Dim pDirectionRaster As New RasterSource(sRasterIn)
            If pDirectionRaster Is Nothing Then
                Dim msg As String = cINVALID_RASTER_INPUT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            Dim pFeatureIn As VectorSource = Nothing
            ' Outlets are optional: an empty sOutletFeature leaves pFeatureIn as Nothing for
            ' BitTables.Watershed, while a given name must open and hold at least one feature.
            If sOutletFeature <> String.Empty Then
                ' sOutletFieldName goes to OpenShapeFile as the field to use from the outlet layer
                ' and may itself be empty.
                pFeatureIn = VectorSource.OpenShapeFile(sOutletFeature, sOutletFieldName, False)
                If pFeatureIn Is Nothing Then
                    Dim msg As String = cINVALID_OUTLET_FEATURE + WindowNative.ReturnLineNumberandFile()
                    WindowNative.LogMsg(msg, strTool, False)
                    Return 1
                End If

                Dim numFeatures As Long
                numFeatures = pFeatureIn.Layer.GetFeatureCount(1)
                If numFeatures = 0 Then
                    Dim msg As String = cNO_OUTLET_FEATURES + WindowNative.ReturnLineNumberandFile()
                    WindowNative.LogMsg(msg, strTool, False)
                    Return 1
                End If
            End If

            ' An output raster that already exists stops the tool with 1, so an existing file is
            ' never overwritten; the caller must delete it or choose a new name.
            If RasterSource.DoesFileExist(sRasterOut) Then
                Dim msg As String = cWRONG_SHP_FILE_NAME_EXT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            Dim bRunTool As Boolean
            LicenseChecker.CheckComponentLicenseStatus()
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                'The informix SQL license test failed ...
                Dim bSQLtest As Boolean
                bSQLtest = LicenseChecker.TestInformixConnection(cLICENSE_CONNECTION)
                sMessage = cLICENSE_NOT_VALID
                bRunTool = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetLicenseId()) Then
                ' Unlike the stream tools, this fallback has no cell limit; it sets the shared
                ' gbPitRemove_RunMultithread flag, which later makes the output be cropped.
                If _allowFallback Then
                    ProcessingLimits.gbPitRemove_RunMultithread = True
                    bRunTool = True
                Else
                    sMessage = csMultithreadToolNotLicensed
                    bRunTool = False
                End If
            Else
                bRunTool = True
            End If

            If bRunTool = True Then
                ' Output path validation runs only after the license gate passed; sMessage is
                ' handed to it so that any text it leaves there reaches the cDoesNotExecute log
                ' line.
                If OutputPathValidator.ValidateOutputPath(sRasterOut, sMessage) Then
                    bRunTool = True
                Else
                    bRunTool = False
                End If
            End If

            If bRunTool = True Then
                Dim msg As String = cRUN
                WindowNative.LogMsg(msg, sDescription, True)

                ' The worker returns an open RasterSource for the written output, or Nothing on
                ' failure.
                Dim watershedraster As RasterSource = BitTables.Watershed(pDirectionRaster, sRasterOut, pFeatureIn)

                ' The direction raster is released as soon as the worker returns, before the
                ' output is cropped or checked.
                Dim bReturn As Boolean = pDirectionRaster.Dispose()

                If watershedraster IsNot Nothing Then
                    'Output the Result
                    If ProcessingLimits.gbPitRemove_RunMultithread = True Then
                        bReturn = RasterPostProcessor.CropRaster(watershedraster)
                    End If

                    bReturn = watershedraster.Dispose()

                    ' The outlet field name fills the options slot and the outlet file the extra
                    ' input slot; both are empty strings when no outlets were given.
                    WindowNative.LogToolRunStatus(strTool, sRasterIn, sRasterOut, cOUTPUT_FEATURE,
                                               sOutletFieldName, sOutletFeature)
                    msg = cTOOL_SUCCESSFUL
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 0
                Else
                    msg = cDoesNotExecute + sMessage
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 1
                End If

            Else
                Dim msg As String = cDoesNotExecute + sMessage
                WindowNative.LogMsg(msg, sDescription, True)
                msg = cRESULTS
                WindowNative.LogMsg(msg, "", False)
                Return 1
            End If

        Catch ex As Exception
            Dim msg As String = cEXCEPTION_ERROR + ex.Message + WindowNative.ReturnLineNumberandFile()
            WindowNative.LogMsg(msg, sDescription, False)
            Return 1000098
        Finally
            watch.Stop()
            System.GC.Collect()
            'GC cleans up the finalized objects on the thread which calls GC.
        End Try

    End Function

    ''' <summary>
    ''' Traces flow from the map coordinate (xCoor, yCoor) over the direction raster into
    ''' sRasterOut; apart from the early checks and the exception handler it writes no log lines and
    ''' reports only through its return value.
    ''' </summary>
    Public Function FlowTrace(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal xCoor As Double, ByVal yCoor As Double) As Integer
        Dim strTool As String = PrivoViaTools.FlowTrace
        Dim sDescription As String = PrivoViaTools.FlowTrace
        Dim sMessage As String = String.Empty

        Dim watch As New Stopwatch()

        Try
            watch.Reset()
            watch.Start()

            Dim pDirectionRaster As New RasterSource(sRasterIn)
            If pDirectionRaster Is Nothing Then
                Dim msg As String = cINVALID_RASTER_INPUT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            If RasterSource.DoesFileExist(sRasterOut) Then
                Dim msg As String = cWRONG_SHP_FILE_NAME_EXT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            ' _allowFallback is forced to True before the license gate, so an invalid license id
            ' never blocks this tool, and the field stays True for every later call on this
            ' instance.
            _allowFallback = True

            Dim bRunTool As Boolean
            LicenseChecker.CheckComponentLicenseStatus()
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                'The informix SQL license test failed ...
                Dim bSQLtest As Boolean
                bSQLtest = LicenseChecker.TestInformixConnection(cLICENSE_CONNECTION)
                sMessage = cLICENSE_NOT_VALID
                bRunTool = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetLicenseId()) Then
                If _allowFallback Then
                    ' The shared flag is set here even though FlowTrace does not crop its own
                    ' output; later raster tools on the class will crop because of it.
                    ProcessingLimits.gbPitRemove_RunMultithread = True
                    bRunTool = True
                Else
                    sMessage = csMultithreadToolNotLicensed
                    bRunTool = False
                End If
            Else
                bRunTool = True
            End If

            If bRunTool = True Then
                If OutputPathValidator.ValidateOutputPath(sRasterOut, sMessage) Then
                    bRunTool = True
                Else
                    bRunTool = False
                End If
            End If

            ' Only the two rasters and the coordinates reach BitTables.FlowTrace; no bounds check
            ' on xCoor or yCoor is made in this method.
            If bRunTool = True Then
                'call to FlowTrace
                Dim watershedraster As RasterSource = BitTables.FlowTrace(pDirectionRaster, sRasterOut, xCoor, yCoor)

                pDirectionRaster.Dispose()

                If watershedraster IsNot Nothing Then
                    ' Success means only that the worker returned a raster; it is closed and 0
                    ' returned without a run-status record.
                    Dim bReturn As Boolean = watershedraster.Dispose()
                    Return 0
                Else
                    Return 1
                End If

            Else
                Return 1
            End If

        Catch ex As Exception
            Dim msg As String = cEXCEPTION_ERROR + ex.Message + WindowNative.ReturnLineNumberandFile()
            WindowNative.LogMsg(msg, sDescription, False)
            Return 1000098
        Finally
            watch.Stop()
            System.GC.Collect()
            'GC cleans up the finalized objects on the thread which calls GC.
        End Try

    End Function

    ''' <summary>
    ''' Same sequence as FlowTrace, but calls BitTables.PointWatershed to delineate from the single
    ''' point (xCoor, yCoor) rather than from outlet features.
    ''' </summary>
    Public Function PointWatershed(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal xCoor As Double, ByVal yCoor As Double) As Integer
        Dim strTool As String = PrivoViaTools.PointWatershed
        Dim sDescription As String = PrivoViaTools.PointWatershed
        Dim sMessage As String = String.Empty

        Dim watch As New Stopwatch()

        Try
            watch.Reset()
            watch.Start()

            Dim pDirectionRaster As New RasterSource(sRasterIn)
            If pDirectionRaster Is Nothing Then
                Dim msg As String = cINVALID_RASTER_INPUT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            If RasterSource.DoesFileExist(sRasterOut) Then
                Dim msg As String = cWRONG_SHP_FILE_NAME_EXT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            ' As in FlowTrace, forcing the fallback on means only the flag-sum test can refuse
            ' this tool, and the change persists for later calls.
            _allowFallback = True

            Dim bRunTool As Boolean
            LicenseChecker.CheckComponentLicenseStatus()
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                'The informix SQL license test failed ...
                Dim bSQLtest As Boolean
                bSQLtest = LicenseChecker.TestInformixConnection(cLICENSE_CONNECTION)
                sMessage = cLICENSE_NOT_VALID
                bRunTool = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetLicenseId()) Then
                If _allowFallback Then
                    ProcessingLimits.gbPitRemove_RunMultithread = True
                    bRunTool = True
                Else
                    sMessage = csMultithreadToolNotLicensed
                    bRunTool = False
                End If
            Else
                bRunTool = True
            End If

            If bRunTool = True Then
                If OutputPathValidator.ValidateOutputPath(sRasterOut, sMessage) Then
                    bRunTool = True
                Else
                    bRunTool = False
                End If
            End If

            If bRunTool = True Then
                'call to the point watershed function
                Dim watershedraster As RasterSource = BitTables.PointWatershed(pDirectionRaster, sRasterOut, xCoor, yCoor)

                ' The direction raster is closed before the result is examined; a Nothing result
                ' returns 1 with no log line.
                Dim bReturn As Boolean = pDirectionRaster.Dispose()

                If watershedraster IsNot Nothing Then
                    watershedraster.Dispose()
                    Return 0
                Else
                    Return 1
                End If

            Else
                Return 1
            End If


        Catch ex As Exception
            Dim msg As String = cEXCEPTION_ERROR + ex.Message + WindowNative.ReturnLineNumberandFile()
            WindowNative.LogMsg(msg, sDescription, False)
            Return 1000098
        Finally
            watch.Stop()
            System.GC.Collect()
            'GC cleans up the finalized objects on the thread which calls GC.
        End Try

    End Function

    ''' <summary>
    ''' Runs the combined stream and watershed process from one raster: sOption and dThreshhold go
    ''' to ActiveDrainageAndStreams with the stream output name and the optional node and watershed
    ''' names, which are empty when not requested.
    ''' </summary>
    Public Function StreamsAndWatershed(ByVal sRasterIn As String, ByVal sOutStream As String, ByVal sOption As String, ByVal dThreshhold As Double,
                                        Optional ByVal sOutNode As String = "", Optional ByVal sWatershedRaster As String = "") As Integer

        Dim strTool As String = PrivoViaTools.StreamsAndWatershed
        Dim sDescription As String = "The Watershed and Stream tool is used to cascade through the different processes involved in creating the stream network, watershed features,  and link numbering of the network. A detailed description is provided in the ETS documentation."
        Dim sMessage As String = String.Empty

        Dim watch As New Stopwatch()

        Try
            watch.Reset()
            watch.Start()

            ' This raster is the only input opened; no existence or extension check is made on the
            ' output names before the worker runs.
            Dim pRasterStream As New RasterSource(sRasterIn)
            If pRasterStream Is Nothing Then
                Dim msg As String = cINVALID_RASTER_INPUT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            'pass the Active Drain... function the following parameters:
            'sOption - which is either drain area (da) or streamorder (so)
            'dThreshhold
            Dim pfeatureset As VectorSource = Nothing

            Dim bRunTool As Boolean
            LicenseChecker.CheckComponentLicenseStatus()
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                'The informix SQL license test failed ...
                Dim bSQLtest As Boolean
                bSQLtest = LicenseChecker.TestInformixConnection(cLICENSE_CONNECTION)
                sMessage = cLICENSE_NOT_VALID
                bRunTool = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetLicenseId()) Then
                If _allowFallback Then
                    'we need to determine if the raster is under cell limit or not
                    Dim numCells As Integer
                    ' The fallback here uses the same cell limit as the other vector-producing
                    ' tools, measured on this single input raster.
                    numCells = pRasterStream.Width * pRasterStream.Height

                    If numCells > ProcessingLimits.gMaxCellForForceSingleThread Then

                        sMessage = "Input raster is greater than Maximum Cell Limit (" + ProcessingLimits.gMaxCellForForceSingleThread.ToString + ")"
                        bRunTool = False
                    Else
                        bRunTool = True
                    End If
                Else
                    sMessage = csMultithreadToolNotLicensed
                    bRunTool = False
                End If
            Else
                bRunTool = True
            End If

            If bRunTool = True Then
                Dim msg As String = cRUN
                WindowNative.LogMsg(msg, sDescription, True)

                ' A Nothing result from the worker is the only failure signal after the license
                ' gate.
                pfeatureset = BitTables.ActiveDrainageAndStreams(pRasterStream, sOutStream, sOption, dThreshhold, sOutNode, sWatershedRaster)

                Dim bReturn As Boolean = pRasterStream.Dispose()

                If pfeatureset IsNot Nothing Then
                    'Output the Result
                    pfeatureset.Layer.Dispose()
                    pfeatureset.DataSource.Dispose()

                    ' The options record joins option, threshold, node name and watershed name
                    ' with spaces, so option "da", threshold 500, node "n.shp" and no watershed
                    ' give "da 500 n.shp " with a trailing space.
                    WindowNative.LogToolRunStatus(strTool, sRasterIn, sOutStream, cOUTPUT_FEATURE,
                                               sOption + " " + dThreshhold.ToString + " " + sOutNode + " " + sWatershedRaster, "")
                    msg = cTOOL_SUCCESSFUL
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 0
                Else
                    msg = cDoesNotExecute + sMessage
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 1
                End If

            Else
                Dim msg As String = cDoesNotExecute + sMessage
                WindowNative.LogMsg(msg, sDescription, True)
                msg = cRESULTS
                WindowNative.LogMsg(msg, "", False)
                Return 1
            End If

        Catch ex As Exception
            Dim msg As String = cEXCEPTION_ERROR + ex.Message + WindowNative.ReturnLineNumberandFile()
            WindowNative.LogMsg(msg, sDescription, False)
            Return 1000098
        Finally
            watch.Stop()
            System.GC.Collect()
            'GC cleans up the finalized objects on the thread which calls GC.
        End Try

    End Function

    'Raster Calculator function
    Public Function RasterCalculator(ByVal sRasNameA As String, ByVal sRasNameB As String, ByVal sRasNameC As String, ByVal sRasNameD As String,
                                     ByVal sOutRasterName As String, ByVal sExpression As String) As Integer

        ' Evaluates sExpression over up to four input rasters into sOutRasterName through
        ' CreateRasterFromCalcExpression.
        Dim strTool As String = PrivoViaTools.RasterCalculator
        Dim sDescription As String = "The raster calculator creates a new grid as specified by the equation input by the user.  Grid A is the base grid, and grids B, C, and D are optional grids.  The raster calculator is a basic tool that be used to cascade several raster combination equations together or reclassify raster values."
        Dim sMessage As String = String.Empty

        Dim watch As New Stopwatch()

        Try
            watch.Reset()
            watch.Start()

            ' Each slot is opened only when its name is non-empty; an empty name leaves the slot
            ' Nothing and that Nothing is passed as is to the expression routine, slot A included.
            Dim pRasterA As RasterSource = Nothing
            If sRasNameA <> String.Empty Then
                pRasterA = New RasterSource(sRasNameA)
            End If

            Dim pRasterB As RasterSource = Nothing
            If sRasNameB <> String.Empty Then
                pRasterB = New RasterSource(sRasNameB)
            End If

            Dim pRasterC As RasterSource = Nothing
            If sRasNameC <> String.Empty Then
                pRasterC = New RasterSource(sRasNameC)
            End If

            Dim pRasterD As RasterSource = Nothing
            If sRasNameD <> String.Empty Then
                pRasterD = New RasterSource(sRasNameD)
            End If

            If RasterSource.DoesFileExist(sOutRasterName) Then
                Dim msg As String = cWRONG_SHP_FILE_NAME_EXT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            Dim bRunTool As Boolean
            LicenseChecker.CheckComponentLicenseStatus()
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                'The informix SQL license test failed ...
                Dim bSQLtest As Boolean
                bSQLtest = LicenseChecker.TestInformixConnection(cLICENSE_CONNECTION)
                ' Raster tools log their own license messages, cLICENSE_NOT_VALID_RASTER here and
                ' csRasterToolNotLicensed below, instead of the stream tool constants.
                sMessage = cLICENSE_NOT_VALID_RASTER
                bRunTool = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetLicenseId()) Then
                ' As in Watershed, this fallback has no cell limit and sets the shared flag that
                ' makes the output be cropped below.
                If _allowFallback Then
                    ProcessingLimits.gbPitRemove_RunMultithread = True
                    bRunTool = True
                Else
                    sMessage = csRasterToolNotLicensed
                    bRunTool = False
                End If
            Else
                bRunTool = True
            End If

            If bRunTool = True Then
                If OutputPathValidator.ValidateOutputPath(sOutRasterName, sMessage) Then
                    bRunTool = True
                Else
                    bRunTool = False
                End If
            End If

            If bRunTool = True Then
                Dim msg As String = cRUN
                WindowNative.LogMsg(msg, sDescription, True)
                'Create the raster from the expression
                Dim pRasterOut As RasterSource = RasterCalculatorOperations.CreateRasterFromCalcExpression(sOutRasterName, pRasterA, pRasterB, pRasterC, pRasterD, sExpression)
                ' A Nothing result from the expression routine returns 1; sMessage is empty on
                ' this path, so the log line carries no reason.
                If pRasterOut IsNot Nothing Then
                    'Output the Result
                    If ProcessingLimits.gbPitRemove_RunMultithread = True Then
                        Dim bCropped As Boolean = RasterPostProcessor.CropRaster(pRasterOut)
                    End If

                    Dim bReturn As Boolean = pRasterOut.Dispose()

                    ' Run record: A is the input, B the extra input, and C, D and the expression
                    ' share the options string, so C "c.tif", an empty D and expression "A+B" give
                    ' "c.tif  A+B" with two spaces.
                    WindowNative.LogToolRunStatus(strTool, sRasNameA, sOutRasterName, cOUTPUT_FEATURE,
                                           sRasNameC + " " + sRasNameD + " " + sExpression, sRasNameB)
                    msg = cTOOL_SUCCESSFUL
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 0
                Else
                    msg = cDoesNotExecute + sMessage
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 1
                End If

            Else
                Dim msg As String = cDoesNotExecute + sMessage
                WindowNative.LogMsg(msg, sDescription, True)
                msg = cRESULTS
                WindowNative.LogMsg(msg, "", False)
                Return 1
            End If


        Catch ex As Exception
            Dim msg As String = cEXCEPTION_ERROR + ex.Message + WindowNative.ReturnLineNumberandFile()
            WindowNative.LogMsg(msg, sDescription, False)
            Return 1000098
        Finally
            watch.Stop()
            System.GC.Collect()
            'GC cleans up the finalized objects on the thread which calls GC.
        End Try

    End Function

    Public Function ReplaceNoData(ByVal sRasterIn As String, ByVal sOutRasterName As String, ByVal dValue As Double, Optional ByVal sReplaceRaster As String = "") As Integer

        ' Writes sOutRasterName by handing sRasterIn to the constant-value overload of
        ' RasterCalculatorOperations.ReplaceNoData, or to the raster overload when sReplaceRaster
        ' is given.
        Dim strTool As String = PrivoViaTools.ReplaceNoData
        Dim sDescription As String = "A model can be thought of as a recipe or a series of steps to do specific types of spatial and statistical analyses.  Each step in the modeling application is a tool.  A model is created through a compilation of tools."
        Dim sMessage As String = String.Empty

        Dim watch As New Stopwatch()

        Try
            watch.Reset()
            watch.Start()

            Dim pRasterIn As New RasterSource(sRasterIn)
            If pRasterIn Is Nothing Then
                Dim msg As String = cINVALID_RASTER_INPUT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            If RasterSource.DoesFileExist(sOutRasterName) Then
                Dim msg As String = cWRONG_SHP_FILE_NAME_EXT + WindowNative.ReturnLineNumberandFile()
                WindowNative.LogMsg(msg, strTool, False)
                Return 1
            End If

            'the replace raster is optional.  If the replace raster is an empty string, then it doesn't
            'exist and shouldn't be opened.
            Dim pRasterReplaceIn As RasterSource = Nothing
            ' The replacement raster is opened only when named; otherwise pRasterReplaceIn stays
            ' Nothing and the constant dValue path is taken below.
            If sReplaceRaster <> String.Empty Then
                pRasterReplaceIn = New RasterSource(sReplaceRaster)
                If pRasterReplaceIn Is Nothing Then
                    Dim msg As String = cINVALID_RASTER_INPUT_REPLACE + WindowNative.ReturnLineNumberandFile()
                    WindowNative.LogMsg(msg, strTool, False)
                    Return 1
                End If
            End If

            Dim bRunTool As Boolean
            LicenseChecker.CheckComponentLicenseStatus()
            If 2 * LicenseState.Flags(5) + LicenseState.Flags(2) + LicenseState.Flags(9) <> 10 Then
                'The informix SQL license test failed ...
                Dim bSQLtest As Boolean
                bSQLtest = LicenseChecker.TestInformixConnection(cLICENSE_CONNECTION)
                sMessage = cLICENSE_NOT_VALID_RASTER
                bRunTool = False
            ElseIf Not LicenseHelper.IsLicenseValid(LicenseHelper.GetLicenseId()) Then
                If _allowFallback Then
                    ProcessingLimits.gbPitRemove_RunMultithread = True
                    bRunTool = True
                Else
                    sMessage = csRasterToolNotLicensed
                    bRunTool = False
                End If
            Else
                bRunTool = True
            End If

            If bRunTool = True Then
                If OutputPathValidator.ValidateOutputPath(sOutRasterName, sMessage) Then
                    bRunTool = True
                Else
                    bRunTool = False
                End If
            End If

            If bRunTool = True Then
                Dim msg As String = cRUN
                WindowNative.LogMsg(msg, sDescription, True)

                Dim pRasterOut As RasterSource = Nothing


                'check to see if the insert is the constant value, or a raster
                If pRasterReplaceIn Is Nothing Then
                    pRasterOut = RasterCalculatorOperations.ReplaceNoData(pRasterIn, sOutRasterName, dValue)
                Else
                    pRasterOut = RasterCalculatorOperations.ReplaceNoData(pRasterIn, sOutRasterName, pRasterReplaceIn)
                End If

                If pRasterOut IsNot Nothing Then
                    'Output the Result
                    If ProcessingLimits.gbPitRemove_RunMultithread = True Then
                        ' Cropping again depends on the shared flag, which may have been set by an
                        ' earlier tool call rather than by this one.
                        Dim bCropped As Boolean = RasterPostProcessor.CropRaster(pRasterOut)
                    End If

                    Dim bReturn As Boolean = pRasterOut.Dispose()

                    ' The options record always begins with dValue: 0 with replace raster "r.tif"
                    ' becomes "0 r.tif", and 0 with no replace raster becomes "0 " with a trailing
                    ' space.
                    WindowNative.LogToolRunStatus(strTool, sRasterIn, sOutRasterName, cOUTPUT_FEATURE,
                                               dValue.ToString + " " + sReplaceRaster, "")
                    msg = cTOOL_SUCCESSFUL
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 0
                Else
                    msg = cDoesNotExecute + sMessage
                    WindowNative.LogMsg(msg, sDescription, True)
                    msg = cRESULTS
                    WindowNative.LogMsg(msg, "", False)
                    Return 1
                End If

            Else
                Dim msg As String = cDoesNotExecute + sMessage
                WindowNative.LogMsg(msg, sDescription, True)
                msg = cRESULTS
                WindowNative.LogMsg(msg, "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions from opening either raster or from the replacement routine all return
            ' 1000098 after logging the message text.
            Dim msg As String = cEXCEPTION_ERROR + ex.Message + WindowNative.ReturnLineNumberandFile()
            WindowNative.LogMsg(msg, sDescription, False)
            Return 1000098
        Finally
            watch.Stop()
            System.GC.Collect()
            'GC cleans up the finalized objects on the thread which calls GC.
        End Try

    End Function

End Class

End Namespace
