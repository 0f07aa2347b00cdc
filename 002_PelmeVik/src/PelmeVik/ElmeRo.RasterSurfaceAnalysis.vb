Imports AppCore
Imports OSGeo.OSR

Namespace PelmeVik
Partial Public Class ElmeRo

#Region "ETS Part"


    ''' <summary>
    ''' Raster Aspect return a GeoTiff filled with Aspect from an input Raster. Values represent degrees, beginning with 0 at north and increasing clockwise, so that due east has a value of 90, due south a value of 180, and due west a value of 270. The aspect value is given for every cell based on its orientation to its neighbor cells. Cells on the edge of the extent have no data as the aspect cannot be determined.
    ''' </summary>
    ''' <param name="sRasterIn">Input Raster</param>
    ''' <param name="sRasterOut">GeoTiff Raster</param>
    ''' <returns>0-1000098</returns>
    ''' 
    Public Function RasterAspect(ByVal sRasterIn As String, ByVal sRasterOut As String) As Integer
        ' RasterAspect returns 0 on success, 1 when an input check, the licence, the target
        ' format, the output extension or the analysis fails, and 1000098 when an exception is
        ' caught. The checks run in a fixed order: open input, projection, output existence,
        ' licence, format, extension. The analysis starts only after all of them pass.
        Dim sFIDS As String = EmbeddedResources.GetString(17735)
        Dim oRasterFrom As RasterSource = Nothing
        Dim sMessage As String
        Dim sLogProcess As String = EmbeddedResources.GetString(17760)
        sMessage = String.Empty
        Dim sw As Stopwatch = New Stopwatch()
        Dim bCopyResult As Boolean

        Try

            sw.Reset()
            sw.Start()

            oRasterFrom = New RasterSource(sRasterIn)
            If oRasterFrom Is Nothing Then
                sMessage = EmbeddedResources.GetString(16183) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            Dim oSRSB As SpatialReference = oRasterFrom.SpatialReference
            If Not (oSRSB Is Nothing) Then
                ' IsGeographic returns nonzero for a latitude/longitude system, where cell sizes
                ' are in degrees and not comparable to elevation units, so such rasters are
                ' rejected. A raster with no spatial reference skips this test and is processed.
                If oSRSB.IsGeographic() <> 0 Then
                    sMessage = EmbeddedResources.GetString(17599) & WindowNative.NewLine()
                    WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                    Return 1
                End If
            End If

            'output raster check
            If RasterSource.bDoesRasterExist(sRasterOut) Then
                ' An existing output is never overwritten. This test comes before the licence
                ' check, so a name clash is reported even when the licence would fail.
                sMessage = EmbeddedResources.GetString(11583) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            'Environment Settings
            LicenseChecker.SetEnvNull()

            Dim bValidProcess As Boolean
            ' Licence gate: the weighted sum 2 * gENV_ARY(5) + gENV_ARY(2) + gENV_ARY(9) must
            ' equal exactly 10. For example, 3, 2 and 2 give 6 + 2 + 2 = 10 and pass, while 3, 2
            ' and 3 give 11 and fail. Any other total refuses the run with message 11651, and no
            ' analysis is started.
            If 2 * LicenseState.gENV_ARY(5) + LicenseState.gENV_ARY(2) + LicenseState.gENV_ARY(9) <> 10 Then
                bValidProcess = LicenseChecker.bValidProcessType(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(11651)
                bCopyResult = False
            ElseIf Not LicenseHelper.bValidTargetFileFormat(LicenseHelper.GetTargetFileFormat()) Then
                If _allowFallback Then
                    ' gbIsGeotiff is shared across runs, and this code only ever sets it to True.
                    ' After one fallback, later runs in the process also apply
                    ' UpdateDatasetNameGeoTiff unless the flag is cleared elsewhere.
                    ProcessingLimits.gbIsGeotiff = True
                    bCopyResult = True
                Else
                    sMessage = EmbeddedResources.GetString(13304)
                    bCopyResult = False
                End If
            Else
                bCopyResult = True
            End If
            ' The extension check runs only when the licence and format checks passed. It receives
            ' sMessage, and any False result goes to the failure branch, which logs sMessage.
            If bCopyResult Then bCopyResult = OutputPathValidator.bCheckPrivoViaFileExt(sRasterOut, sMessage)

            If bCopyResult Then
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11715), sLogProcess, True)

                'Raster Aspect
                Dim oResult As RasterSource = ConstantRasterFactory.GAspect(oRasterFrom, sRasterOut)
                ' The input is released right after the factory call and before the result is
                ' tested, so it is closed on both the success and the Nothing path.
                oRasterFrom.Dispose()
                oRasterFrom = Nothing
                If Not (oResult Is Nothing) Then
                    ' The flag is read after this call's format decision, so a fallback taken
                    ' above applies the dataset-name update to this result.
                    If ProcessingLimits.gbIsGeotiff Then
                        RasterPostProcessor.UpdateDatasetNameGeoTiff(oResult)
                    End If
                    oResult.Dispose()

                    ' Aspect has no parameters, so that log column is empty. The other runs join
                    ' their parameters with separator 3260.
                    WindowNative.bWriteEndLn(sFIDS, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), "", "")

                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11735), sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 0
                Else
                    ' A Nothing result means the analysis produced no output. sMessage holds only
                    ' what the earlier checks left in it and may be an empty string.
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 1
                End If
            Else
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                Return 1
            End If

        Catch ex As Exception

            sMessage = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.NewLine()
            WindowNative.bWriteLogLn(sMessage, sLogProcess, False)

            ' This code is distinct from 1, so callers can tell a caught exception apart from a
            ' rejected input or a failed analysis.
            Return 1000098
        Finally
            ' Finally runs on every exit: the early Return 1 rejections, both failure branches,
            ' success and the exception path. The stopwatch is stopped and a full collection is
            ' forced each time, after the return value is already fixed.
            sw.Stop()
            If Not (oRasterFrom Is Nothing) Then oRasterFrom.Dispose()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' RasterHillshade creates a shaded relief from a surface raster by considering the illumination source angle and shadows. This function is similar to shading the surface, with a hypothetical illumination source placed in the sky. The illumination value for each cell is calculated using the illumination angle, the slope, and the aspect at each cell.
    ''' </summary>
    ''' <param name="sRasterIn">Input Raster</param>
    ''' <param name="sRasterOut">GeoTiff Raster</param>
    ''' <param name="dAz">The Azimuth angle of the the source of the illumination defined as mathematical azimuth in degrees.</param>
    ''' <param name="dAlt">The altitude angle of the source of the illumination defined as degrees from 0 to 90 degrees. 0 degrees is at the horizon, and 90 degrees is directly overhead.</param>
    ''' <returns>0-1000098</returns>
    ''' 
    Public Function RasterHillshade(ByVal sRasterIn As String, ByVal sRasterOut As String, _
                                    ByVal dAz As Double, ByVal dAlt As Double) As Integer
        ' RasterHillshade follows the same check sequence and return codes as RasterAspect. dAz
        ' and dAlt are passed to GHillshade unchanged, with no range check here.
        Dim sFIDS As String = EmbeddedResources.GetString(17787)
        Dim oRasterFrom As RasterSource = Nothing
        Dim sMessage As String
        Dim sLogProcess As String = EmbeddedResources.GetString(17818)
        sMessage = String.Empty
        Dim sw As Stopwatch = New Stopwatch()
        Dim bCopyResult As Boolean

        Try

            sw.Reset()
            sw.Start()

            oRasterFrom = New RasterSource(sRasterIn)
            If oRasterFrom Is Nothing Then
                sMessage = EmbeddedResources.GetString(16183) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            Dim oSRSB As SpatialReference = oRasterFrom.SpatialReference
            If Not (oSRSB Is Nothing) Then
                If oSRSB.IsGeographic() <> 0 Then
                    sMessage = EmbeddedResources.GetString(17599) & WindowNative.NewLine()
                    WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                    Return 1
                End If
            End If

            'output raster check
            If RasterSource.bDoesRasterExist(sRasterOut) Then
                sMessage = EmbeddedResources.GetString(11583) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            'Environment Settings
            LicenseChecker.SetEnvNull()

            Dim bValidProcess As Boolean
            If 2 * LicenseState.gENV_ARY(5) + LicenseState.gENV_ARY(2) + LicenseState.gENV_ARY(9) <> 10 Then
                bValidProcess = LicenseChecker.bValidProcessType(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(11651)
                bCopyResult = False
            ElseIf Not LicenseHelper.bValidTargetFileFormat(LicenseHelper.GetTargetFileFormat()) Then
                If _allowFallback Then
                    ProcessingLimits.gbIsGeotiff = True
                    bCopyResult = True
                Else
                    sMessage = EmbeddedResources.GetString(13304)
                    bCopyResult = False
                End If
            Else
                bCopyResult = True
            End If
            If bCopyResult Then bCopyResult = OutputPathValidator.bCheckPrivoViaFileExt(sRasterOut, sMessage)

            If bCopyResult Then
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11715), sLogProcess, True)

                'RasterHillshade
                Dim oResult As RasterSource = ConstantRasterFactory.GHillshade(oRasterFrom, sRasterOut, dAz, dAlt)
                oRasterFrom.Dispose()
                oRasterFrom = Nothing
                If Not (oResult Is Nothing) Then

                    If ProcessingLimits.gbIsGeotiff Then
                        RasterPostProcessor.UpdateDatasetNameGeoTiff(oResult)
                    End If
                    oResult.Dispose()

                    ' The parameters are logged as dAz, separator 3260, dAlt. Double.ToString uses
                    ' the current culture, so 45.5 may appear as "45,5".
                    WindowNative.bWriteEndLn(sFIDS, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), dAz.ToString & EmbeddedResources.GetString(3260) & dAlt.ToString, "")

                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11735), sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 0
                Else
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 1
                End If
            Else
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                Return 1
            End If

        Catch ex As Exception

            sMessage = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.NewLine()
            WindowNative.bWriteLogLn(sMessage, sLogProcess, False)

            Return 1000098
        Finally
            sw.Stop()
            If Not (oRasterFrom Is Nothing) Then oRasterFrom.Dispose()
            GC.Collect()
        End Try

    End Function
    ''' <summary>
    ''' RasterVolume calculates the volume of a three-dimensional mass displayed as a Raster Grid. Optionally the volume of the grid can be calculated above or below a given base level.
    ''' </summary>
    ''' <param name="sRasterIn">Input Raster extent</param>
    ''' <param name="sRasterOut">Output GeoTiff Raster</param>
    ''' <param name="dLevel">Base Level defined for calculating the volume.</param>
    ''' <param name="sOption">Either ABOVE or BELOW base level.</param>
    ''' <param name="sAfterRaster">Optional Input Raster extent Projection should be same defined to calculate Level.</param>
    ''' <returns>0-1000098</returns>
    ''' 
    Public Function RasterVolume(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal dLevel As Double, _
        Optional ByVal sOption As String = "", Optional ByVal sAfterRaster As String = "") As Integer
        ' RasterVolume uses the same check sequence as RasterAspect, with one extra step: an
        ' optional second raster is checked after the output test and before the licence test.
        Dim sFIDS As String = EmbeddedResources.GetString(17851)
        Dim oRasterFrom As RasterSource = Nothing
        Dim oAfterRaster As RasterSource = Nothing
        Dim sMessage As String
        Dim sLogProcess As String = EmbeddedResources.GetString(17876)
        sMessage = String.Empty
        Dim sw As Stopwatch = New Stopwatch()
        Dim bCopyResult As Boolean

        Try

            sw.Reset()
            sw.Start()

            oRasterFrom = New RasterSource(sRasterIn)
            If oRasterFrom Is Nothing Then
                sMessage = EmbeddedResources.GetString(16183) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            Dim oSRSB As SpatialReference = oRasterFrom.SpatialReference
            If Not (oSRSB Is Nothing) Then
                If oSRSB.IsGeographic() <> 0 Then
                    sMessage = EmbeddedResources.GetString(17599) & WindowNative.NewLine()
                    WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                    Return 1
                End If
            End If

            'output raster check
            If RasterSource.bDoesRasterExist(sRasterOut) Then
                sMessage = EmbeddedResources.GetString(11583) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            oAfterRaster = Nothing
            ' An empty sAfterRaster leaves oAfterRaster as Nothing, and GVolume receives Nothing.
            ' The default empty sOption is passed through as is.
            If sAfterRaster <> String.Empty Then
                oAfterRaster = New RasterSource(sAfterRaster)
                Dim oSRSA As SpatialReference = oAfterRaster.SpatialReference
                Dim oTransform As CoordinateTransformation = Nothing
                ' The second raster must share the input's spatial reference, and a mismatch
                ' rejects the run before any licence check. oTransform is only an output of the
                ' comparison and is not used here.
                If Not SpatialReferenceHelper.bIsSameSpatialReference(oSRSB, oSRSA, oTransform) Then
                    sMessage = EmbeddedResources.GetString(17903) & WindowNative.NewLine()
                    WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                    Return 1
                End If
            End If

            'Environment Settings
            LicenseChecker.SetEnvNull()

            Dim bValidProcess As Boolean
            If 2 * LicenseState.gENV_ARY(5) + LicenseState.gENV_ARY(2) + LicenseState.gENV_ARY(9) <> 10 Then
                bValidProcess = LicenseChecker.bValidProcessType(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(11651)
                bCopyResult = False
            ElseIf Not LicenseHelper.bValidTargetFileFormat(LicenseHelper.GetTargetFileFormat()) Then
                If _allowFallback Then
                    ProcessingLimits.gbIsGeotiff = True
                    bCopyResult = True
                Else
                    sMessage = EmbeddedResources.GetString(13304)
                    bCopyResult = False
                End If
            Else
                bCopyResult = True
            End If
            If bCopyResult Then bCopyResult = OutputPathValidator.bCheckPrivoViaFileExt(sRasterOut, sMessage)

            If bCopyResult Then
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11715), sLogProcess, True)

                'RasterVolume
                Dim oResult As RasterSource = ConstantRasterFactory.GVolume(oRasterFrom, sRasterOut, sOption, dLevel, oAfterRaster)
                oRasterFrom.Dispose()
                oRasterFrom = Nothing
                If Not (oResult Is Nothing) Then

                    If ProcessingLimits.gbIsGeotiff Then
                        RasterPostProcessor.UpdateDatasetNameGeoTiff(oResult)
                    End If

                    oResult.Dispose()

                    ' With the defaults, the log ends in empty fields. dLevel 100 with option
                    ' ABOVE and no second raster is logged as "100", separator, "ABOVE",
                    ' separator, then nothing.
                    WindowNative.bWriteEndLn(sFIDS, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), dLevel.ToString & EmbeddedResources.GetString(3260) & sOption.ToString & EmbeddedResources.GetString(3260) & sAfterRaster, "")

                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11735), sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 0
                Else
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 1
                End If
            Else
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                Return 1
            End If

        Catch ex As Exception

            sMessage = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.NewLine()
            WindowNative.bWriteLogLn(sMessage, sLogProcess, False)

            Return 1000098
        Finally
            sw.Stop()
            If Not (oRasterFrom Is Nothing) Then oRasterFrom.Dispose()
            If Not (oAfterRaster Is Nothing) Then oAfterRaster.Dispose()
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' RasterCutFill computes the cut and fill areas and volumes for two Rasters. Areas and volumes are calculated for the following change classes: cut, fill, no change, no data.
    ''' "Change in elevation = (filled elevation(Layer Elevation)) - (cut elevation(Input Raster)) 
    ''' The Layer elevation attribute table will be calculated to the change values for individual defined elevation Values. Raster value will be used for calculating the volume. So maximum volume and mean volume calculates. Because of the raster is not 1m square generally.
    ''' </summary>
    ''' <param name="sRasterIn">Input Raster</param>
    ''' <param name="sRasterOut">Layer Elevation Raster</param>
    ''' <param name="sLayerIn">Input Layer. The dataset must be a file data source.</param>
    ''' <param name="sElField">The field column of the input layer holding elevation values</param>
    ''' <returns>0-1000098</returns>
    ''' 
    Public Function RasterCutFill(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal sLayerIn As String, _
        ByVal sElField As String) As Integer
        ' RasterCutFill validates the vector layer before opening the raster. The layer must open
        ' with sElField, its name must match resource 3839, its source path must differ from
        ' resource 3875, and it must hold at least one feature.
        Dim sFIDS As String = EmbeddedResources.GetString(18079)
        Dim oRasterFrom As RasterSource = Nothing
        Dim oLayerIn As VectorSource = Nothing
        Dim sMessage As String
        Dim sLogProcess As String = EmbeddedResources.GetString(18106)
        sMessage = String.Empty
        Dim sw As Stopwatch = New Stopwatch()
        Dim bCopyResult As Boolean

        Try

            sw.Reset()
            sw.Start()

            oLayerIn = VectorSource.Open(sLayerIn, sElField, False)
            If oLayerIn Is Nothing Then
                sMessage = EmbeddedResources.GetString(18137) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            If oLayerIn.LayerName <> EmbeddedResources.GetString(3839) Then
                sMessage = EmbeddedResources.GetString(18204)
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            ' Both sides are upper-cased, so the comparison ignores letter case: "abc" and "ABC"
            ' count as the same path.
            If oLayerIn.SourcePath.ToUpper() = EmbeddedResources.GetString(3875).ToUpper() Then
                sMessage = EmbeddedResources.GetString(18255)
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            ' GetFeatureCount(1) forces OGR to count features even when the driver cannot do it
            ' cheaply. An empty layer is therefore rejected here rather than inside GCutFill.
            Dim lInEFC As Long = oLayerIn.Layer.GetFeatureCount(1)
            If lInEFC = 0 Then
                sMessage = EmbeddedResources.GetString(18306) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            oRasterFrom = New RasterSource(sRasterIn)
            If oRasterFrom Is Nothing Then
                sMessage = EmbeddedResources.GetString(16183) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            Dim oSRSB As SpatialReference = oRasterFrom.SpatialReference
            If Not (oSRSB Is Nothing) Then
                If oSRSB.IsGeographic() <> 0 Then
                    sMessage = EmbeddedResources.GetString(17599) & WindowNative.NewLine()
                    WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                    Return 1
                End If
            End If

            'output raster check
            If RasterSource.bDoesRasterExist(sRasterOut) Then
                sMessage = EmbeddedResources.GetString(11583) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            'Environment Settings
            LicenseChecker.SetEnvNull()

            Dim bValidProcess As Boolean
            If 2 * LicenseState.gENV_ARY(5) + LicenseState.gENV_ARY(2) + LicenseState.gENV_ARY(9) <> 10 Then
                bValidProcess = LicenseChecker.bValidProcessType(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(11651)
                bCopyResult = False
            ElseIf Not LicenseHelper.bValidTargetFileFormat(LicenseHelper.GetTargetFileFormat()) Then
                If _allowFallback Then
                    ProcessingLimits.gbIsGeotiff = True
                    bCopyResult = True
                Else
                    sMessage = EmbeddedResources.GetString(13304)
                    bCopyResult = False
                End If
            Else
                bCopyResult = True
            End If
            If bCopyResult Then bCopyResult = OutputPathValidator.bCheckPrivoViaFileExt(sRasterOut, sMessage)

            If bCopyResult Then
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11715), sLogProcess, True)

                'Raster Cutfill
                Dim oResult As RasterSource = ConstantRasterFactory.GCutFill(oRasterFrom, sRasterOut, oLayerIn, sElField)
                oRasterFrom.Dispose()
                oRasterFrom = Nothing
                If Not (oResult Is Nothing) Then

                    oResult.Dispose()

                    ' sElField and sLayerIn go to separate log columns instead of being joined
                    ' with the separator.
                    WindowNative.bWriteEndLn(sFIDS, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), sElField, sLayerIn)

                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11735), sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 0
                Else
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 1
                End If
            Else
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                Return 1
            End If

        Catch ex As Exception

            sMessage = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.NewLine()
            WindowNative.bWriteLogLn(sMessage, sLogProcess, False)

            Return 1000098
        Finally
            sw.Stop()
            If Not (oRasterFrom Is Nothing) Then oRasterFrom.Dispose()
            If Not (oLayerIn Is Nothing) Then
                oLayerIn.Layer.Dispose()
                oLayerIn.DataSource.Dispose()
            End If
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' RasterViewshed determines which cells can be seen by an observer at a specified location or locations.
    ''' </summary>
    ''' <param name="sRasterIn">Input Raster. An Input Raster is created as an area of interest to the user. This element is expressed as a Z value, as an elevation value relative to sea level. The Z value is given in meters in the coordinate systems units. Projection must be defined for the input Raster</param>
    ''' <param name="sRasterOut">Viewshed Raster Result. The viewshed output is a GeoTiff Raster Grid.</param>
    ''' <param name="sLayerIn">Input Observer Features. The dataset must be a file data source. Its geometry must be a point and projection must be defined.</param>
    ''' <param name="sOffsetFieldName">Offset Field Column Name. This is the field column of the input observer locations holding offset heights.</param>
    ''' <param name="dOffB">Offset Values. The default is zero.</param>
    ''' <param name="dCutOff">Cutoff Point. This is the cutoff point from the observation location before the search for visible cells ends. The distance should be positive. The default cutoff distance is zero, meaning that the program calculates the visibility to the outer limit of the raster. This is a default value. This parameter is important for large input rasters where you want an upper limit on the visibility analysis. The value is given in the coordinate system's units. The default distance is zero, meaning no cells will be excluded.</param>
    ''' <param name="bCurv">Analysis Type. Select observer visibility or not</param>
    ''' <param name="dRefraction">Refraction Coefficient. Accounts for the typical effect of the atmosphere on the visibility of observations at a distance. Setting the refraction coefficient to 0 disables the correction.</param>
    ''' <param name="dRadio">A Radio variable can be used instead of the refraction coefficient. The two variables are complementary.</param>
    ''' <returns>0-1000098</returns>
    ''' 
    Public Function RasterViewshed(ByVal sRasterIn As String, ByVal sRasterOut As String, ByVal sLayerIn As String, _
        Optional ByVal sOffsetFieldName As String = "", Optional ByVal dOffB As Double = 0, _
        Optional ByVal dCutOff As Double = 0, Optional ByVal bCurv As Boolean = False, _
        Optional ByVal dRefraction As Double = 0, Optional ByVal dRadio As Double = 1) As Integer
        ' RasterViewshed validates the observer layer first. It is opened with sOffsetFieldName
        ' (empty by default), its name must match resource 3828, and it must hold at least one
        ' feature. With the defaults, the offset is 0, the cutoff is 0, curvature is off,
        ' refraction is 0 and dRadio is 1.
        Dim sFIDS As String = EmbeddedResources.GetString(18377)
        Dim oLayerIn As VectorSource = Nothing
        Dim oRasterFrom As RasterSource = Nothing
        Dim sMessage As String
        Dim sLogProcess As String = EmbeddedResources.GetString(18406)
        sMessage = String.Empty
        Dim sw As Stopwatch = New Stopwatch()
        Dim bCopyResult As Boolean

        Try

            sw.Reset()
            sw.Start()

            oLayerIn = VectorSource.Open(sLayerIn, sOffsetFieldName, False)
            If oLayerIn Is Nothing Then
                sMessage = EmbeddedResources.GetString(11441) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            If oLayerIn.LayerName <> EmbeddedResources.GetString(3828) Then
                sMessage = EmbeddedResources.GetString(18437)
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            Dim lInEFC As Long = oLayerIn.Layer.GetFeatureCount(1)
            If lInEFC = 0 Then
                sMessage = EmbeddedResources.GetString(11510) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            oRasterFrom = New RasterSource(sRasterIn)
            If oRasterFrom Is Nothing Then
                sMessage = EmbeddedResources.GetString(16183) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If
            'check spatial reference
            Dim oSRSB As SpatialReference = oRasterFrom.SpatialReference
            If Not (oSRSB Is Nothing) Then
                If oSRSB.IsGeographic() <> 0 Then
                    sMessage = EmbeddedResources.GetString(17599) & WindowNative.NewLine()
                    WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                    Return 1
                End If
            End If
            'output raster check
            If RasterSource.bDoesRasterExist(sRasterOut) Then
                sMessage = EmbeddedResources.GetString(11583) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            'Environment Settings
            LicenseChecker.SetEnvNull()

            Dim bValidProcess As Boolean
            If 2 * LicenseState.gENV_ARY(5) + LicenseState.gENV_ARY(2) + LicenseState.gENV_ARY(9) <> 10 Then
                bValidProcess = LicenseChecker.bValidProcessType(EmbeddedResources.GetString(11630))
                ' Viewshed and contour runs log messages 12301 and 11692 for licence and format
                ' failures, where the other runs use 11651 and 13304.
                sMessage = EmbeddedResources.GetString(12301)
                bCopyResult = False
            ElseIf Not LicenseHelper.bValidTargetFileFormat(LicenseHelper.GetTargetFileFormat()) Then
                If _allowFallback Then
                    ProcessingLimits.gbIsGeotiff = True
                    bCopyResult = True
                Else
                    sMessage = EmbeddedResources.GetString(11692)
                    bCopyResult = False
                End If
            Else
                bCopyResult = True
            End If

            ' This run goes straight from the licence and format decision to the analysis, without
            ' calling bCheckPrivoViaFileExt.
            If bCopyResult Then
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11715), sLogProcess, True)

                'RasterViewshed
                Dim oResult As RasterSource = ViewshedBuilder.GViewshed(oLayerIn, oRasterFrom, sRasterOut, dOffB, bCurv, dRefraction, dRadio, dCutOff)
                If Not (oResult Is Nothing) Then

                    If ProcessingLimits.gbIsGeotiff Then
                        RasterPostProcessor.UpdateDatasetNameGeoTiff(oResult)
                    End If
                    oResult.Dispose()

                    ' All six viewshed parameters are joined with separator 3260 in one column, in
                    ' declaration order, and sLayerIn goes to its own column. For example, an
                    ' empty field name with the other defaults logs as "", 0, 0, False, 0, 1.
                    WindowNative.bWriteEndLn(sFIDS, sRasterIn, sRasterOut, EmbeddedResources.GetString(11726), sOffsetFieldName & EmbeddedResources.GetString(3260) & dOffB.ToString & EmbeddedResources.GetString(3260) & dCutOff.ToString & EmbeddedResources.GetString(3260) & bCurv.ToString & EmbeddedResources.GetString(3260) & dRefraction.ToString & EmbeddedResources.GetString(3260) & dRadio.ToString, sLayerIn)

                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11735), sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)
                    Return 0
                Else
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)
                    Return 1
                End If
            Else
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                Return 1
            End If

        Catch ex As Exception

            sMessage = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.NewLine()
            WindowNative.bWriteLogLn(sMessage, sLogProcess, False)

            Return 1000098
        Finally
            sw.Stop()
            If Not (oRasterFrom Is Nothing) Then oRasterFrom.Dispose()
            If Not (oLayerIn Is Nothing) Then
                oLayerIn.Layer.Dispose()
                oLayerIn.DataSource.Dispose()
            End If
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Generates contour lines (also known as isolines) by interpolating a raster.
    ''' </summary>
    ''' <param name="sRasterIn">Input Raster. The input can be floating-point or integer raster dataset. Projection must be defined.</param>
    ''' <param name="sOutFeatureName">Output Feature Name. The output feature class, with all contours in a single feature class.</param>
    ''' <param name="dBaseValue">The starting point of the interpolation that defines the first contour line. The base contour is the first level to be contoured, regardless of value.</param>
    ''' <param name="dInterval">The vertical distance between contours. This distance is given in the vertical units of the surface.</param>
    ''' <param name="iSmooth">The degree to which jagged edges are smoothed in the resulting contour output. The value is a percentage, 0 to 100. 0 does not smooth at all, and 100 smooths the most. If you omit SMOOTH, So the default is 0.</param>
    ''' <param name="bZ">Create a 3D or z enabled output polyline feature class.</param>
    ''' <returns>0-1000098</returns>
    ''' 
    Public Function InterplolateContoursRaster(ByVal sRasterIn As String, ByVal sOutFeatureName As String, _
                                                ByVal dBaseValue As Double, ByVal dInterval As Double, _
                                                Optional ByVal iSmooth As Integer = 0, Optional ByVal bZ As Boolean = False) As Integer
        ' InterplolateContoursRaster writes a vector result, not a raster. The same projection,
        ' licence and format checks apply, and dBaseValue, dInterval, iSmooth and bZ are passed
        ' unchanged with no range check here.
        Dim sFIDS As String = EmbeddedResources.GetString(18484)
        Dim oRasterFrom As RasterSource = Nothing
        Dim sMessage As String
        Dim sLogProcess As String = EmbeddedResources.GetString(18537)
        sMessage = String.Empty
        Dim sw As Stopwatch = New Stopwatch()
        Dim bCopyResult As Boolean

        Try

            sw.Reset()
            sw.Start()

            oRasterFrom = New RasterSource(sRasterIn)
            If oRasterFrom Is Nothing Then
                sMessage = EmbeddedResources.GetString(16183) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            Dim oSRSB As SpatialReference = oRasterFrom.SpatialReference
            If Not (oSRSB Is Nothing) Then
                If oSRSB.IsGeographic() <> 0 Then
                    sMessage = EmbeddedResources.GetString(17599) & WindowNative.NewLine()
                    WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                    Return 1
                End If
            End If

            'output feature check
            If VectorSource.bDataSourceExists(sOutFeatureName, EmbeddedResources.GetString(3602)) Then
                ' The output is a vector data source, so its existence is tested with
                ' bDataSourceExists and format string 3602 rather than bDoesRasterExist. A name
                ' clash is still reported before the licence check.
                sMessage = EmbeddedResources.GetString(11583) & WindowNative.NewLine()
                WindowNative.bWriteLogLn(sMessage, sFIDS, False)
                Return 1
            End If

            'Environment Settings
            LicenseChecker.SetEnvNull()

            Dim bValidProcess As Boolean
            If 2 * LicenseState.gENV_ARY(5) + LicenseState.gENV_ARY(2) + LicenseState.gENV_ARY(9) <> 10 Then
                bValidProcess = LicenseChecker.bValidProcessType(EmbeddedResources.GetString(11630))
                sMessage = EmbeddedResources.GetString(12301)
                bCopyResult = False
            ElseIf Not LicenseHelper.bValidTargetFileFormat(LicenseHelper.GetTargetFileFormat()) Then
                If _allowFallback Then
                    ProcessingLimits.gbIsGeotiff = True
                    bCopyResult = True
                Else
                    sMessage = EmbeddedResources.GetString(11692)
                    bCopyResult = False
                End If
            Else
                bCopyResult = True
            End If

            If bCopyResult Then
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11715), sLogProcess, True)

                'Contour Interpolate Raster
                Dim oResult As VectorSource = BufferLimits.DataSourceContourLines_InterpolateRaster(oRasterFrom, sOutFeatureName, dBaseValue, dInterval, iSmooth, bZ)
                If Not (oResult Is Nothing) Then
                    ' The layer is disposed before its data source. In OGR a layer belongs to its
                    ' data source and must not be used once the data source is closed.
                    oResult.Layer.Dispose()
                    oResult.DataSource.Dispose()

                    ' The contour parameters are joined in declaration order, for example base 0,
                    ' interval 10, smooth 0, bZ False. Doubles and the Boolean use the current
                    ' culture's ToString.
                    WindowNative.bWriteEndLn(sFIDS, sRasterIn, sOutFeatureName, EmbeddedResources.GetString(11726), dBaseValue.ToString & EmbeddedResources.GetString(3260) & dInterval.ToString & EmbeddedResources.GetString(3260) & iSmooth.ToString & EmbeddedResources.GetString(3260) & bZ.ToString, "")

                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11735), sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 0
                Else
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                    WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                    Return 1
                End If
            Else
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11845) & sMessage, sLogProcess, True)
                WindowNative.bWriteLogLn(EmbeddedResources.GetString(11754), "", False)

                Return 1
            End If

        Catch ex As Exception

            sMessage = EmbeddedResources.GetString(7154) & ex.Message & WindowNative.NewLine()
            WindowNative.bWriteLogLn(sMessage, sLogProcess, False)

            Return 1000098
        Finally
            sw.Stop()
            If Not (oRasterFrom Is Nothing) Then oRasterFrom.Dispose()
            GC.Collect()
        End Try

    End Function

#End Region

End Class
End Namespace
