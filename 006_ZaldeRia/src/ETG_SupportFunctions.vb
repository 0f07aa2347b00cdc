' Helper routines for raster grids in ArcObjects: they derive a default cell size from a feature
' class extent, read grid geometry, pixel type, NoData and statistics from rasters, judge whether
' a band's value range fits a requested output pixel type, and build classified renderers for
' slope and aspect layers. Most functions return results through ByRef parameters with a Boolean
' success flag, or a fallback value, and log failures through ETLogs.ET_WriteLogEntry instead of
' throwing. ETG_CanChangeType chains ETG_GetGridParamsFromRaster and ETG_GetRasterStats before its
' type checks. The aspect routine fills parallel break, symbol and label arrays and hands them to
' ETG_SetClassBreaksRaster. The renderer routines swallow errors silently.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display

Module ETG_SupportFunctions
    ''' <summary>
    ''' Picks a cell size that puts roughly 100,000 cells over the feature class extent, rounded to
    ''' a multiple of 10 and never below 10.
    ''' </summary>
    Public Function ETG_GetDefaultCellSize(ByVal pFC As IFeatureClass) As Double
        Try
            Dim pGDs As IGeoDataset = pFC
            Dim pEnv As IEnvelope = pGDs.Extent
            Dim dWidth As Double = pEnv.Width
            Dim dHeight As Double = pEnv.Height


            Dim dCell As Double
            ' An area under 1e7 would need a cell under 10 to reach 100,000 cells, so the size is
            ' held at 10 there.
            If dWidth * dHeight < 10000000 Then
                dCell = 10
            Else
                ' Example: a 20000 x 50000 extent gives 1e9 / 1e7 = 100, whose root is 10, so the
                ' cell is 100 and the grid has 1e9 / 100^2 = 100,000 cells. Math.Round uses
                ' banker's rounding, so a root of exactly 2.5 becomes 2.
                dCell = Math.Round(Math.Sqrt(dWidth * dHeight / 10000000), 0) * 10
            End If

            Return dCell
        Catch
            ' Any failure, such as pFC not being a geodataset, yields a fixed 1000 instead of an
            ' error.
            Return 1000

        End Try

    End Function
    ''' <summary>
    ''' Reads min and max for the band at index iBand, computing statistics first if the band has
    ''' none. Note the ByRef order is dMax then dMin.
    ''' </summary>
    Public Function ETG_GetRasterStats(ByVal pRaster As IRaster, ByVal iBand As Short, ByRef dMax As Double, ByRef dMin As Double) As Boolean
        Dim pRBC As IRasterBandCollection = pRaster
        Dim pRB As IRasterBand = pRBC.Item(iBand)
        Dim pRS As IRasterStatistics = pRB.Statistics
        Try
            If pRS Is Nothing Then
                ' Statistics are built on demand, then re-read and recalculated so Minimum and
                ' Maximum hold values.
                pRB.ComputeStatsAndHist()
                pRS = pRB.Statistics
                pRS.Recalculate()
            End If

            dMin = pRS.Minimum
            dMax = pRS.Maximum
            Return True
        Catch
            ETLogs.ET_WriteLogEntry(Err.Description, "ETG_GetRasterStats")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Retrieves basic information from the raster
    ''' </summary>
    ''' <param name="pRaster"></param>
    ''' <param name="ePixelType"></param>
    ''' <param name="dNodata"></param>
    ''' <param name="dCellSize"></param>
    ''' <param name="numCol"></param>
    ''' <param name="numRow"></param>
    ''' <param name="pEnv"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ETG_GetParamsFromRaster(ByVal pRaster As IRaster2, _
                                 ByRef ePixelType As rstPixelType, _
                                 ByRef dNodata As Double, _
                                 ByRef dCellSize As Double, _
                                 ByRef numCol As Integer, ByRef numRow As Integer, _
                                 ByRef pEnv As IEnvelope) As Boolean
        ' Fills the outputs from IRasterProps. NoData comes from band 0 through
        ' ETG_GetNoDataValue, so a failed read there gives -1000000000 rather than an error.
        Try
            Dim pRD As IRasterProps = pRaster
            dNodata = ETG_GetNoDataValue(pRaster)
            numCol = pRD.Width
            numRow = pRD.Height
            ePixelType = pRD.PixelType
            pEnv = pRD.Extent
            Dim dX As Double = pRD.MeanCellSize.X
            Dim dY As Double = pRD.MeanCellSize.Y
            ' A mismatch is only logged. The outputs are still filled and True is returned.
            If dX <> dY Then
                Call ETLogs.ET_WriteLogEntry("X & Y Cellsize is reported different!!" & vbCrLf & " Please check the spatial reference", _
                                           "ETG_GetGridParamsFromRaster")
            End If
            ' The cell size is the mean of X and Y, e.g. 30 and 30.5 give 30.25.
            dCellSize = (dX + dY) / 2.0#
            Return True
        Catch Err As Exception
            ' The log entry carries the exception message followed by the text from
            ' ETCommon.ET_GetVerString.
            ETLogs.ET_WriteLogEntry(Err.Message & ETCommon.ET_GetVerString, _
                                    "ETG_GetParamsFromRaster")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Return parameters of raster layer an layer envelope object
    ''' </summary>
    ''' <param name="pRaster"></param>
    ''' <param name="pSRef"></param>
    ''' <param name="ePixelType"></param>
    ''' <param name="dNodata"></param>
    ''' <param name="dCellSize"></param>
    ''' <param name="dLLX"></param>
    ''' <param name="dLLY"></param>
    ''' <param name="lCol"></param>
    ''' <param name="lRow"></param>
    ''' <param name="pEnv"></param>
    ''' <param name="iBand"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ETG_GetGridParamsFromRaster(ByVal pRaster As IRaster, _
                                ByRef pSRef As ISpatialReference2, _
                                ByRef ePixelType As rstPixelType, _
                                ByRef dNodata As Double, _
                                ByRef dCellSize As Double, _
                                ByRef dLLX As Double, ByRef dLLY As Double, _
                                ByRef lCol As Integer, ByRef lRow As Integer, _
                                ByRef pEnv As IEnvelope, Optional ByVal iBand As Short = 0) As Boolean

        ' Like ETG_GetParamsFromRaster, but also returns the spatial reference and the extent's
        ' lower-left corner, and reads NoData for the given band directly, so a NoData failure
        ' makes the whole call return False.
        Try
            Dim pRD As IRasterProps = pRaster
            lCol = pRD.Width
            lRow = pRD.Height
            pSRef = pRD.SpatialReference
            dNodata = pRD.NoDataValue(iBand)
            ePixelType = pRD.PixelType
            pEnv = pRD.Extent
            ' dLLX and dLLY are the extent's own corner, with no half-cell shift, unlike
            ' ETG_GetGridParamsFromEnvelope.
            dLLX = pEnv.LowerLeft.X
            dLLY = pEnv.LowerLeft.Y
            Dim dX As Double = pRD.MeanCellSize.X
            Dim dY As Double = pRD.MeanCellSize.Y

            If dX <> dY Then
                Call ETLogs.ET_WriteLogEntry("X & Y Cellsize is reported different!!" & vbCrLf & " Please check the spatial reference", "ETG_GetGridParamsFromRaster")
            End If
            dCellSize = (dX + dY) / 2.0#

            Return True
        Catch
            ETLogs.ET_WriteLogEntry(Err.Description, "ETG_GetGridParamsFromRaster")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Return Raster params from IEnvelope object
    ''' </summary>
    ''' <param name="pEnv"></param>
    ''' <param name="dCellSize"></param>
    ''' <param name="dLLX"></param>
    ''' <param name="dLLY"></param>
    ''' <param name="iWidth"></param>
    ''' <param name="iHeight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ETG_GetGridParamsFromEnvelope(ByVal pEnv As IEnvelope, _
                                        ByVal dCellSize As Double, _
                                        ByRef dLLX As Double, ByRef dLLY As Double, _
                                        ByRef iWidth As Integer, ByRef iHeight As Integer) As Boolean
        ' Moves the envelope's lower-left corner half a cell down and left and counts cells across
        ' the width and height. Example: corner (1000, 2000) with cell 30 gives (985, 1985).
        Try
            Dim dX As Double = pEnv.LowerLeft.X
            Dim dY As Double = pEnv.LowerLeft.Y

            dLLX = dX - dCellSize / 2.0#
            dLLY = dY - dCellSize / 2.0#

            Dim dWidth As Double = pEnv.Width
            Dim dHeight As Double = pEnv.Height

            ' CInt rounds to the nearest integer, so 1000 / 30 = 33.33 gives 33 columns and 1005 /
            ' 30 = 33.5 gives 34, because an exact half goes to the even number. A zero or
            ' negative cell size is not guarded against.
            iWidth = CInt(dWidth / dCellSize)
            iHeight = CInt(dHeight / dCellSize)
            Return True
        Catch
            Call ETLogs.ET_WriteLogEntry(Err.Description, "ETG_GetGridParamsFromEnvelope")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' NoData for one band of the raster. Any failure returns -1000000000, the same value
    ''' ETG_CanChangeType assigns as output NoData for Long, Single and Double.
    ''' </summary>
    Public Function ETG_GetNoDataValue(ByVal pRaster As IRaster, Optional ByVal iBand As Integer = 0) As Double
        Try
            Dim pRD As IRasterProps = pRaster
            Dim dNoData As Double = pRD.NoDataValue(iBand)

            Return dNoData
        Catch
            Return -1000000000.0#
        End Try
    End Function
    ''' <summary>
    ''' Decides whether band iBand's min and max fit the pixel type named by sOutType and sets the
    ''' NoData value for that output. dNodata is read for band 0, because no band is passed on,
    ''' while the statistics come from iBand.
    ''' </summary>
    Public Function ETG_CanChangeType(ByVal pRaster As IRaster, ByVal iBand As Short, ByVal sOutType As String, ByRef dNodata As Double, ByRef dNodataOut As Double) As Boolean
        Dim pSRef As ISpatialReference2 = Nothing
        Dim pEnv As IEnvelope = Nothing

        Dim dCell As Double
        Dim dLLX As Double
        Dim dLLY As Double
        Dim lCol As Integer
        Dim lRow As Integer
        Dim ePixelInType As rstPixelType
        Dim bRet As Boolean
        Dim dMin As Double
        Dim dMax As Double

        Try

            ' Supplies the input pixel type and the input NoData returned to the caller.
            bRet = ETG_GetGridParamsFromRaster(pRaster, pSRef, _
                            ePixelInType, dNodata, dCell, _
                                 dLLX, dLLY, lCol, lRow, pEnv)
            If Not bRet Then
                Return False
            End If

            ' Min and max for iBand drive every range test below.
            bRet = ETG_GetRasterStats(pRaster, iBand, dMax, dMin)
            If Not bRet Then
                Return False
            End If
            'Set output nodata based on the band type
            If sOutType = "Byte" Then
                ' Output NoData is chosen per type. A type name other than the five listed returns
                ' False before any range check.
                dNodataOut = 255
            ElseIf sOutType = "Short" Then
                dNodataOut = -32768
            ElseIf sOutType = "Long" Then
                dNodataOut = -1000000000
            ElseIf sOutType = "Single" Then
                dNodataOut = -1000000000
            ElseIf sOutType = "Double" Then
                dNodataOut = -1000000000
            Else
                Return False
            End If

            ' The 1-, 2-, 4- and 8-bit unsigned input types fit every supported output, so they
            ' pass without a range check.
            If ePixelInType = rstPixelType.PT_U1 Then
                Return True
            ElseIf ePixelInType = rstPixelType.PT_U2 Then
                Return True
            ElseIf ePixelInType = rstPixelType.PT_U4 Then
                Return True
            ElseIf ePixelInType = rstPixelType.PT_UCHAR Then
                Return True
            ElseIf ePixelInType = rstPixelType.PT_CHAR Then
                'Only conversions to unsigned integer are allowed
                If sOutType = "Byte" Then
                    ' Signed 8-bit data fits a Byte only when nothing is negative, e.g. min -5
                    ' gives False.
                    If (dMin < 0) Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If

            ElseIf ePixelInType = rstPixelType.PT_SHORT Then
                'S16
                If sOutType = "Byte" Then
                    ' A Short band fits a Byte only inside 0..255, e.g. min 0 and max 300 gives
                    ' False. Long, Single and Double always hold it.
                    If (dMin < 0) Or (dMax > 255) Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            ElseIf ePixelInType = rstPixelType.PT_USHORT Then
                ' UShort data is never negative. Against Byte the 0..255 range is still tested,
                ' and against Short only the upper bound.
                If sOutType = "Byte" Then
                    If (dMin < 0) Or (dMax > 255) Then
                        Return False
                    Else
                        Return True
                    End If
                ElseIf sOutType = "Short" Then
                    ' Example: max 40000 exceeds 32767, so the conversion is refused.
                    If (dMax > 32767) Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            ElseIf ePixelInType = rstPixelType.PT_LONG Then
                ' Long input is checked against the Byte and Short ranges. Long, Single and Double
                ' outputs are accepted.
                If sOutType = "Byte" Then
                    If (dMin < 0) Or (dMax > 255) Then
                        Return False
                    Else
                        Return True
                    End If
                ElseIf sOutType = "Short" Then
                    If (dMin < -32768) Or (dMax > (32767)) Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If

            ElseIf ePixelInType = rstPixelType.PT_ULONG Then
                ' ULong input is checked against Byte, Short and Long ranges in turn. Single and
                ' Double outputs fall to the final Else.
                If sOutType = "Byte" Then
                    If (dMin < 0) Or (dMax > 255) Then
                        Return False
                    Else
                        Return True
                    End If
                ElseIf sOutType = "Short" Then
                    If (dMin < -32768) Or (dMax > (32767)) Then
                        Return False
                    Else
                        Return True
                    End If
                ElseIf sOutType = "Long" Then
                    ' The Long ceiling is 2^31 - 1 = 2147483647, so a max of 3000000000 is
                    ' refused.
                    If (dMax > (2.0# ^ 31) - 1) Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    'Single can accomodate long
                    Return True
                End If
            ElseIf ePixelInType = rstPixelType.PT_FLOAT Then
                ' Float input may only stay Single or widen to Double. Every integer output is
                ' refused whatever the values.
                If sOutType = "Single" Then
                    Return True
                ElseIf sOutType = "Double" Then
                    Return True
                Else
                    Return False
                End If

            ElseIf ePixelInType = rstPixelType.PT_DOUBLE Then
                If sOutType = "Single" Then
                    ' A Double band fits Single only within ±3.4028235E+38, the largest finite
                    ' Single magnitude.
                    If (dMin < -3.4028235E+38) Or (dMax > 3.4028235E+38) Then
                        Return False
                    Else
                        Return True
                    End If
                ElseIf sOutType = "Double" Then
                    Return True
                Else
                    Return False
                End If
            End If
            ' Input pixel types not tested above end here and are refused.
            Return False
        Catch
            Call ETLogs.ET_WriteLogEntry(Err.Description, "ETG_CanChangeType")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Get cell size of the raster. If the X and Y cell sizes are different the average of them 
    ''' is returned. Maybe we should have better logic here. Standard theory says they should be 
    ''' the same, but looks like they might be different
    ''' </summary>
    ''' <param name="pRaster">The pRaster object</param>
    ''' <returns>Calculated cellsizes</returns>
    ''' <remarks></remarks>
    Public Function ETG_GetRasterCellSize(ByVal pRaster As IRaster) As Double
        ' Returns 0 on failure, so a caller can treat a zero cell size as an error.
        Try
            Dim pRD As IRasterProps = pRaster
            Dim dX As Double = pRD.MeanCellSize.X
            Dim dY As Double = pRD.MeanCellSize.Y
            If dX <> dY Then
                Call ETLogs.ET_WriteLogEntry("X & Y Cellsize is reported different!!" & vbCrLf & " Please check the spatial reference", _
                                           "ETG_GetGridParamsFromRaster")
            End If
            Return (dX + dY) / 2.0#

        Catch
            Call ETLogs.ET_WriteLogEntry(Err.Description, "ETG_GetRasterCellSize")
            Return 0

        End Try
    End Function

    ''' <summary>
    ''' Render slope raster with predefined color ramp
    ''' </summary>
    ''' <param name="pRLayer"></param>
    ''' <remarks></remarks>
    Public Sub ETG_RenderRasterSlope(ByVal pRLayer As IRasterLayer)
        ' Nine equal-count classes coloured along a ramp from RGB(56,168,0) to pure red. Any error
        ' is swallowed, and the layer keeps its previous renderer if the failure comes before the
        ' assignment at the end.
        Try
            'Define fix color ramp
            Dim iNumClasses As Integer = 9
            Dim iClass As Integer
            Dim pStClr As IColor = New RgbColor
            pStClr.RGB = RGB(56, 168, 0)
            Dim pEndClr As IColor = New RgbColor
            pEndClr.RGB = RGB(255, 0, 0)

            Dim pCRamp As IAlgorithmicColorRamp = New AlgorithmicColorRamp
            pCRamp.Size = iNumClasses
            pCRamp.FromColor = pStClr
            pCRamp.ToColor = pEndClr
            ' The ramp must be built before its colors are read in the loop below.
            pCRamp.CreateRamp(True)

            'Now classify the raster based on the color ramp object
            Dim pRCRR As IRasterClassifyColorRampRenderer = New RasterClassifyColorRampRenderer
            Dim pRR As IRasterRenderer = pRCRR
            pRR.Raster = pRLayer.Raster
            pRCRR.ClassCount = iNumClasses
            ' Raster and ClassCount are set before Update so the renderer computes its classes
            ' from the data. Only then can symbols be set per class index.
            pRR.Update()

            'Apply the colors from ramp to the render classes
            Dim pSFS As ISimpleFillSymbol = New SimpleFillSymbol
            For iClass = 0 To pRCRR.ClassCount - 1
                pSFS.Color = pCRamp.Color(iClass)
                pRCRR.Symbol(iClass) = pSFS
            Next
            ' The renderer takes effect on the layer only here, after every class has a symbol.
            pRLayer.Renderer = pRCRR
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Assign predefined colors to aspect classes and set break values accordingly
    ''' </summary>
    ''' <param name="pRLayer"></param>
    ''' <remarks></remarks>
    Public Sub ETG_GetClassBreaksRasterAspect(ByVal pRLayer As IRasterLayer)
        ' Ten aspect classes: class 0 is labelled Undefined, classes 1 to 8 cover compass sectors
        ' at 22.5 + 45k degrees, and class 9 repeats North for 337.5-360 using the same color
        ' value as class 1. Going by the labels, each break is the lower edge of its class.
        Dim sLables(9) As String
        Dim lBreaks(9) As Double
        Dim dSymbols(0 To 9) As ISimpleFillSymbol
        Dim pClr As IColor
        Dim pSymbol As ISimpleFillSymbol
        Try
            lBreaks(0) = -1.0#
            ' Sitting just below zero lets an aspect of exactly 0 land in North instead of in the
            ' Undefined class starting at -1.
            lBreaks(1) = -0.000001
            lBreaks(2) = 22.5
            lBreaks(3) = 67.5
            lBreaks(4) = 112.5
            lBreaks(5) = 157.5
            lBreaks(6) = 202.5
            lBreaks(7) = 247.5
            lBreaks(8) = 292.5
            lBreaks(9) = 337.5

            'Assign nice colors
            pSymbol = New SimpleFillSymbol
            ' Each class gets a fresh symbol and color object rather than one shared instance
            ' being changed.
            pClr = New RgbColor
            pClr.RGB = 45068207
            pSymbol.Color = pClr
            dSymbols(0) = pSymbol
            sLables(0) = "Undefined"

            pSymbol = New SimpleFillSymbol
            pClr = New RgbColor
            pClr.RGB = 33554687
            pSymbol.Color = pClr
            dSymbols(1) = pSymbol
            sLables(1) = "North (0-22.5)"

            pSymbol = New SimpleFillSymbol
            pClr = New RgbColor
            pClr.RGB = 33596927
            pSymbol.Color = pClr
            dSymbols(2) = pSymbol
            sLables(2) = "NorthEast (22.5-67.5)"

            pSymbol = New SimpleFillSymbol
            pClr = New RgbColor
            pClr.RGB = 33619967
            pSymbol.Color = pClr
            dSymbols(3) = pSymbol
            sLables(3) = "East (67.5-112.5)"

            pSymbol = New SimpleFillSymbol
            pClr = New RgbColor
            pClr.RGB = 33619712
            pSymbol.Color = pClr
            dSymbols(4) = pSymbol
            sLables(4) = "SouthEast (112.5-157.5)"

            pSymbol = New SimpleFillSymbol
            pClr = New RgbColor
            pClr.RGB = 50331392
            pSymbol.Color = pClr
            dSymbols(5) = pSymbol
            sLables(5) = "South (157.5-202.5)"

            pSymbol = New SimpleFillSymbol
            pClr = New RgbColor
            pClr.RGB = 50308352
            pSymbol.Color = pClr
            dSymbols(6) = pSymbol
            sLables(6) = "SouthWest (202.5-247.5)"

            pSymbol = New SimpleFillSymbol
            pClr = New RgbColor
            pClr.RGB = 50266112
            pSymbol.Color = pClr
            dSymbols(7) = pSymbol
            sLables(7) = "West (247.5-292.5)"

            pSymbol = New SimpleFillSymbol
            pClr = New RgbColor
            pClr.RGB = 50266367
            pSymbol.Color = pClr
            dSymbols(8) = pSymbol
            sLables(8) = "NorthWest (292.5-337.5)"

            pSymbol = New SimpleFillSymbol
            pClr = New RgbColor
            pClr.RGB = 33554687
            pSymbol.Color = pClr
            dSymbols(9) = pSymbol
            sLables(9) = "North (337.5-360.0)"

            ' All three arrays hold ten entries, indices 0 to 9, matching the class count
            ' ETG_SetClassBreaksRaster derives from the breaks.
            ETG_SetClassBreaksRaster(pRLayer, lBreaks, dSymbols, sLables)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Assigns break values and symbols to the layer according to those specified in array
    ''' </summary>
    ''' <param name="pRLayer">Layer containing raster to be symbolized</param>
    ''' <param name="dBreaks">Array of break values</param>
    ''' <param name="pSymbols">Array of symbols</param>
    ''' <param name="sLabels">Array of labels</param>
    ''' <remarks>Arrays should have identical sizes</remarks>
    Public Sub ETG_SetClassBreaksRaster(ByVal pRLayer As IRasterLayer, _
                                        ByVal dBreaks() As Double, _
                                        ByVal pSymbols() As ISimpleFillSymbol, _
                                        ByVal sLabels() As String)
        ' The class count comes from the breaks array, so the symbol and label arrays need at
        ' least as many entries. A shorter one throws inside the loop, the error is swallowed, and
        ' the layer keeps its old renderer.
        Try
            Dim pRCRR As IRasterClassifyColorRampRenderer
            pRCRR = New RasterClassifyColorRampRenderer
            Dim pRR As IRasterRenderer = pRCRR
            Dim i As Integer, iNumClasses As Integer

            iNumClasses = UBound(dBreaks) + 1
            pRR.Raster = pRLayer.Raster
            pRCRR.ClassCount = iNumClasses
            ' Update computes default classes from the raster first. The loop then overwrites each
            ' class's symbol, break and label by index.
            pRR.Update()
            'Assign symbols classes
            For i = 0 To pRCRR.ClassCount - 1
                pRCRR.Symbol(i) = pSymbols(i)
                pRCRR.Break(i) = dBreaks(i)
                pRCRR.Label(i) = sLabels(i)
            Next
            pRLayer.Renderer = pRCRR
        Catch

        End Try

    End Sub
    ''' <summary>
    ''' Counts whole cells in a distance, rounding to the nearest cell with an exact half rounding
    ''' down, and ignores the sign. With cell 30: 100 gives 3 (remainder 10), 110 gives 4 (remainder
    ''' 20 &gt; 15), 105 gives 3 (remainder 15 is not greater), and -95 gives 3.
    ''' </summary>
    Public Function ETG_GetOffset(ByVal dReal As Double, ByVal dCell As Double) As Integer
        dReal = Math.Abs(dReal)

        If dReal Mod dCell > dCell * 0.5 Then
            Return CInt(Math.Floor(dReal / dCell)) + 1
        Else
            Return CInt(Math.Floor(dReal / dCell))

        End If
    End Function
    ''' <summary>
    ''' Compares a value to NoData with a tolerance of 1e-10, relative when both are non-zero and
    ''' absolute when either is zero.
    ''' </summary>
    Public Function isNodata(ByVal dVal As Double, ByVal dNodata As Double) As Boolean
        Dim dEpsilon As Double = 0.0000000001
        Try
            Dim dRatio As Double
            ' A ratio cannot be formed against zero, so an absolute difference is used, e.g. 1e-11
            ' against NoData 0 counts as NoData.
            If dNodata = 0.0# Or dVal = 0.0# Then
                dRatio = Math.Abs(dVal - dNodata)
                If dRatio < dEpsilon Then
                    Return True
                Else
                    Return False
                End If
            End If
            ' Example: NoData -1e9 against -999999999 gives ratio 0.999999999, which is 1e-9 away
            ' from 1, so it is not NoData. A relative test keeps the tolerance meaningful for
            ' large NoData values.
            dRatio = dVal / dNodata
            If Math.Abs(1 - dRatio) < dEpsilon Then
                Return True

            Else
                Return False

            End If

        Catch
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Hoping there is a better way to checkup the flow direction type
    ''' </summary>
    ''' <param name="pRDS">The raster dataset to be accessed</param>
    ''' <returns>thinks not too inappropriate at this point</returns>
    ''' <remarks></remarks>
    Public Function ETG_IsFlowDirD8(ByRef pRDS As IRasterDataset2) As Boolean
        ' Treats band 0 as a D8-style direction grid when it is integer, its minimum is exactly 0
        ' and its maximum is at most 128. A band with values 0 to 128 passes, while one reaching
        ' 255 or starting at 1 does not.
        Try
            Dim pRBC As IRasterBandCollection = pRDS
            Dim pRB As IRasterBand = pRBC.Item(0)
            Dim pRP As IRasterProps = pRB
            'Need to have integer raster dataset
            If Not pRP.IsInteger Then Return False
            Dim pRS As IRasterStatistics = pRB.Statistics
            If pRS Is Nothing Then
                pRB.ComputeStatsAndHist()
                pRS = pRB.Statistics
            End If

            ' Statistics are recalculated whether or not they already existed. A failed
            ' recalculation is ignored, and min and max are still read.
            Dim bStats As Boolean = HandleRasterStats(pRS)
            Dim vImin As Double = pRS.Minimum

            If vImin <> 0 Then Return False

            Dim vImax As Double = pRS.Maximum
            'Take maximum of 128 as threshold here
            If vImax > 128 Then Return False

            'Consider it a dir and return True
            Return True
        Catch ex As Exception
            Call ETLogs.ET_WriteLogEntry(Err.Description, "ETG_IsFlowDirD8")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Hoping there is a better way to checkup the flow direction type
    ''' </summary>
    ''' <param name="pRDS">The raster dataset to be accessed</param>
    ''' <returns>thinks not too inappropriate at this point</returns>
    ''' <remarks></remarks>
    Public Function ETG_IsFlowDirDinf(ByRef pRDS As IRasterDataset2) As Boolean
        ' The same test for float or double rasters, with 360 as the upper limit, e.g. values from
        ' 0 to 359.9 pass and a minimum of -1 fails.
        Try
            Dim pRBC As IRasterBandCollection = pRDS
            Dim pRB As IRasterBand = pRBC.Item(0)
            Dim pRP As IRasterProps = pRB
            Dim ePT As rstPixelType = pRP.PixelType
            'Values for D-inf are floats or doubles
            If Not (ePT = rstPixelType.PT_DOUBLE Or ePT = rstPixelType.PT_FLOAT) Then Return False

            Dim pRS As IRasterStatistics = pRB.Statistics
            If pRS Is Nothing Then
                pRB.ComputeStatsAndHist()
                pRS = pRB.Statistics
            End If

            Dim bStats As Boolean = HandleRasterStats(pRS)
            Dim vImin As Double = pRS.Minimum

            If vImin <> 0 Then Return False

            Dim vImax As Double = pRS.Maximum
            'Take maximum of 360 as threshold here
            If vImax > 360 Then Return False

            'Consider it a dir and return True
            Return True
        Catch ex As Exception
            Call ETLogs.ET_WriteLogEntry(Err.Description, "ETG_IsFlowDirDinf")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Recalculates the statistics and turns any exception, including a Nothing pStats, into a
    ''' False result instead of letting it propagate.
    ''' </summary>
    Friend Function HandleRasterStats(ByRef pStats As IRasterStatistics) As Boolean

        Try
            pStats.Recalculate()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
