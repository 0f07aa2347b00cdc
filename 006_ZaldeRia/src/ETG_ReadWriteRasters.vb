' Opens rasters and TINs through ArcGIS workspace factories chosen by a format string, turns
' raster layers back into datasets or full rasters, copies a dataset to a temporary TIFF, reports
' pixel types, and builds band statistics and pyramids. ETG_OpenRasterDataset is the shared
' opener: both layer functions split the layer's FilePath into directory, name and format with
' ETG_IsValidRasterName and pass those to it. Most failures are caught and logged through
' ET_WriteLogEntry and come back as Nothing (or "Unknown", or are only logged by the stats
' routines), so callers must test results rather than catch exceptions.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports System.IO


Module ETG_ReadWriteRasters

    ''' <summary>
    ''' The format string picks the factory: the six file formats share RasterWorkspaceFactory
    ''' opened on the folder, "FGDBR" uses the file geodatabase factory and "PGDBR" the Access one.
    ''' Matching is exact and case-sensitive, so "tiff" or an empty format falls through to Nothing
    ''' without any log entry.
    ''' </summary>
    Public Function ETG_OpenRasterDataset(ByVal sDir As String, ByVal sName As String, ByVal sFormat As String) As ESRI.ArcGIS.Geodatabase.IRasterDataset2
        Try
            'open a rasterdataset from a workspace
            If sFormat = "IMAGINE Image" Or sFormat = "TIFF" Or sFormat = "GRID" Or sFormat = "BMP" Or sFormat = "JPG" Or sFormat = "PNG" Then
                Dim obj As Object
                ' CreateObject late-binds the COM factory by ProgID; assigning it to
                ' IWorkspaceFactory is a cast that throws into the Catch if the interface is not
                ' there.
                obj = CreateObject("esriDataSourcesRaster.RasterWorkspaceFactory")
                Dim pWSFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory = obj
                Dim pRasterWS As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace
                pRasterWS = pWSFactory.OpenFromFile(sDir, 0)
                Return pRasterWS.OpenRasterDataset(sName)
            ElseIf sFormat = "FGDBR" Then
                Dim obj As Object
                obj = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
                Dim pWSFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory = obj
                Dim pRWEx As ESRI.ArcGIS.Geodatabase.IRasterWorkspaceEx
                Dim pWS As ESRI.ArcGIS.Geodatabase.IWorkspace
                pWS = pWSFactory.OpenFromFile(sDir, 0)
                ' Geodatabase workspaces are cast to IRasterWorkspaceEx because rasters inside a
                ' geodatabase are opened by dataset name within sDir, not as loose files.
                pRWEx = pWS
                'open raster
                Return pRWEx.OpenRasterDataset(sName)
            ElseIf sFormat = "PGDBR" Then
                Dim obj As Object
                obj = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
                Dim pWSFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory = obj
                Dim pRWEX As ESRI.ArcGIS.Geodatabase.IRasterWorkspaceEx
                Dim pWS As ESRI.ArcGIS.Geodatabase.IWorkspace
                pWS = pWSFactory.OpenFromFile(sDir, 0)
                pRWEX = pWS
                'open raster
                Return pRWEX.OpenRasterDataset(sName)
            End If
            ' Reached only when sFormat matched none of the branches above.
            Return Nothing
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(Err.Description, "ETG_OpenRasterDatasetNew", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Re-opens the layer's source from disk by its FilePath and returns a full raster from it; an
    ''' invalid path, an unopenable dataset or a failure each yield Nothing.
    ''' </summary>
    Public Function ETG_OpenRasterFromLayer(ByVal pRL As ESRI.ArcGIS.Carto.IRasterLayer) As ESRI.ArcGIS.Geodatabase.IRaster
        Dim sDir As String
        Dim ssDir As String = String.Empty
        Dim sName As String
        Dim ssName As String = String.Empty
        Dim sFormat As String = String.Empty
        Dim pRaster As ESRI.ArcGIS.Geodatabase.IRaster
        Dim pRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2
        Dim bIsValid As Boolean
        Dim sPath As String
        Dim bIsCustom As Boolean

        Try
            'get the directory and file name
            sPath = pRL.FilePath
            bIsCustom = True
            ' Only ssDir, ssName and sFormat (read after the call) and bIsValid are used; the
            ' returned string in sName is ignored.
            sName = ETG_RasterFiles.ETG_IsValidRasterName(sPath, ssDir, ssName, sFormat, bIsValid, bIsCustom)
            If Not (bIsValid) Then
                Return Nothing
            End If

            pRDS = ETG_OpenRasterDataset(ssDir, ssName, sFormat)
            If pRDS Is Nothing Then
                Return Nothing
            Else
                pRaster = pRDS.CreateFullRaster
                ' A Nothing raster is logged but still returned, so the caller sees Nothing either
                ' way.
                If pRaster Is Nothing Then
                    ETLogs.ET_WriteLogEntry("Could not open raster", "ETG_OpenRasterFromLayer", False)
                End If
                Return pRaster
            End If

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(Err.Description, "ETG_OpenRasterFromLayer", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same path parsing as ETG_OpenRasterFromLayer but stops at the dataset; only the invalid-name
    ''' case is logged here, while a Nothing from ETG_OpenRasterDataset is passed straight back.
    ''' </summary>
    Public Function ETG_RasterDatasetFromLayer(ByVal pRL As ESRI.ArcGIS.Carto.IRasterLayer) As ESRI.ArcGIS.Geodatabase.IRasterDataset2
        Dim sDir As String
        Dim ssDir As String = String.Empty
        Dim sName As String
        Dim ssName As String = String.Empty
        Dim sFormat As String = String.Empty
        Dim pRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2
        Dim bIsValid As Boolean
        Dim sPath As String
        Dim bIsCustom As Boolean

        Try
            'get the directory and file name
            sPath = pRL.FilePath
            bIsCustom = True
            sName = ETG_RasterFiles.ETG_IsValidRasterName(sPath, ssDir, ssName, sFormat, bIsValid, bIsCustom)
            If Not (bIsValid) Then
                ETLogs.ET_WriteLogEntry("Could not open raster", "ETG_OpenRasterFromLayer", False)
                Return Nothing
            End If

            pRDS = ETG_OpenRasterDataset(ssDir, ssName, sFormat)
            Return pRDS

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(Err.Description, "ETG_OpenRasterFromLayer", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Shows a progress dialog, writes each band's NoData value onto inRDS's band properties, saves
    ''' inRDS as a TIFF in the temp folder, then computes statistics on that copy. The Finally block
    ''' closes the progressor whether the copy succeeds or fails.
    ''' </summary>
    Friend Function ETG_GetTempRDS(ByRef inRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2, _
                                         ByVal sTit As String) As ESRI.ArcGIS.Geodatabase.IRasterDataset2
        '--------------------------------------------------------------------------------------
        'will copy and reprocess rasterdataset. Returns a new tiff raster object.
        '--------------------------------------------------------------------------------------
        Dim tRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2 = Nothing    'do no change input raster
        Dim pProgDlg As IProgressDialog2 = Nothing
        Dim pStepProg As IStepProgressor = Nothing
        Dim pTrackCancel As ITrackCancel = Nothing

        Try

            Dim iMin As Integer = 2
            Dim iMax As Integer = 1
            Dim sMsg As String = "Reading raster..."
            Dim bFlg As Boolean
            bFlg = ETCommon.ET_GetProgressor(pProgDlg, pStepProg, pTrackCancel, iMin, iMax, sTit, _
                                                        sMsg, True)
            pStepProg.Step()

            'use this to set the nodata values for each band
            Dim pRaster As ESRI.ArcGIS.Geodatabase.IRaster = inRDS.CreateFullRaster
            Dim pRBC As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection = inRDS
            Dim i As Integer
            Dim dND As Double
            ' Bands are zero-based; a dataset with no bands skips the loop and goes straight to
            ' the copy.
            For i = 0 To pRBC.Count - 1
                dND = ETG_SupportFunctions.ETG_GetNoDataValue(pRaster, i)
                Dim pNF As ESRI.ArcGIS.DataSourcesRaster.IRasterBand = pRBC.Item(i)
                Dim pRasProps As ESRI.ArcGIS.DataSourcesRaster.IRasterProps
                ' Each band is cast to IRasterProps because NoDataValue is set through that
                ' interface, not through IRasterBand.
                pRasProps = pNF
                pRasProps.NoDataValue = dND
            Next i

            '--Get Temp directory
            Dim sDir As String
            Dim sName As String
            sDir = ETFiles.ET_GetTempPath
            ' The temp name is requested for the "TIFF" format so it matches the SaveAs format
            ' below.
            sName = ETG_RasterFiles.ETG_GetTempRasterName("TIFF", "")

            'SaveAs Geodatabase
            Dim pSaveAs As ESRI.ArcGIS.Geodatabase.ISaveAs2 = inRDS
            ' If TIFF is not a valid target, tRDS stays Nothing, the cast and ComputeStats below
            ' raise, and the Catch logs and returns Nothing.
            If pSaveAs.CanSaveAs("TIFF") = True Then
                Dim obj As Object
                obj = CreateObject("esriDataSourcesRaster.RasterWorkspaceFactory")
                Dim pWSFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory = obj
                Dim pWS As ESRI.ArcGIS.Geodatabase.IWorkspace = pWSFactory.OpenFromFile(sDir, 0)
                tRDS = pSaveAs.SaveAs(sName, pWS, "TIFF")
            End If

            'build stats
            Dim pREdit As ESRI.ArcGIS.Geodatabase.IRasterDatasetEdit2 = tRDS
            ' Statistics are built on the new TIFF copy only.
            pREdit.ComputeStats(0)

            '---- Return ---------------------------------
            Return tRDS

        Catch ex As Exception
            ' The log entry appends ET_GetVerString to the exception message.
            ETLogs.ET_WriteLogEntry(ex.Message + ETCommon.ET_GetVerString(), "ETG_GetTempRDS", False)
            Return Nothing

        Finally
            Dim bFlg As Boolean
            ' Runs after both Return paths, so the progress dialog never outlives the call.
            bFlg = ETCommon.ET_CleanProgressor(pProgDlg, pStepProg, pTrackCancel)

        End Try
    End Function

    ''' <summary>
    ''' Maps the raster's rstPixelType to the numeric code listed in the header comment (returned
    ''' through ByRef iType) and to a readable label. For example PT_USHORT gives iType 7 and
    ''' "Unsigned Short". A Nothing raster, any type not in the chain, or an error gives 99 and
    ''' "Unknown".
    ''' </summary>
    Public Function ETG_GetPixelType(ByVal pRaster As ESRI.ArcGIS.Geodatabase.IRaster, _
                                              ByRef iType As Short) As String
        'to convert from Type
        '    1=Unsigned 1 bit, 2=Unsigned 2 Bit,
        '3=Unsigned 4 Bit, 4=Unsigned 8 Bit,
        '5=Signed 8 Bit, 6=Signed Short, 7=Unsigned Short,
        '8=Signed Long (32 bit), 9=Unsigned Long (32 bit)
        '10=Single, 11=Double

        Dim pRProp As ESRI.ArcGIS.DataSourcesRaster.IRasterProps
        Dim pPixType As ESRI.ArcGIS.Geodatabase.rstPixelType

        Try
            If pRaster Is Nothing Then
                iType = 99
                Return "Unknown"
            End If

            ' The pixel type is read through IRasterProps, so pRaster must implement it or the
            ' Catch returns 99.
            pRProp = pRaster
            pPixType = pRProp.PixelType

            '---uint 1---
            If pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_U1 Then
                iType = 1
                Return "Unsigned 1 Bit"
                '---uint 2---
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_U2 Then
                iType = 2
                Return "Unsigned 2 Bit"

                '---uint 4---
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_U4 Then
                iType = 3
                Return "Unsigned 4 Bit"

                '-- Uint 8---
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_UCHAR Then
                iType = 4
                Return "Unsigned 8 Bit"
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_CHAR Then
                iType = 5
                Return "Signed 8 Bit"

                '-----Short Int----
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_SHORT Then
                iType = 6
                Return "Signed Short"
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_USHORT Then
                iType = 7
                Return "Unsigned Short"

                '----- Long Int---
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_LONG Then
                iType = 8
                Return "Signed Long"
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_ULONG Then
                iType = 9
                Return "Unsigned Long"

                '---- Float Point -------
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_FLOAT Then
                iType = 10
                Return "Single"

                '-----double ------
            ElseIf pPixType = ESRI.ArcGIS.Geodatabase.rstPixelType.PT_DOUBLE Then
                iType = 11
                Return "Double"
            End If

            iType = 99
            Return "Unknown"

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(Err.Description, "ETG_GetPixelType", False)
            iType = 99
            Return "Unknown"
        End Try
    End Function

    ''' <summary>
    ''' band is the zero-based index used by IRasterBandCollection.Item; the band itself is returned
    ''' as IRawPixels through an implicit cast. An out-of-range index or a band without that
    ''' interface is logged and gives Nothing.
    ''' </summary>
    Public Function ETG_GetRawPixels(ByVal pRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset, _
                                           ByVal band As Integer) As ESRI.ArcGIS.DataSourcesRaster.IRawPixels

        'obtain raw pixels
        Dim pRBC As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection
        Dim pRB As ESRI.ArcGIS.DataSourcesRaster.IRasterBand

        Try
            pRBC = pRDS
            pRB = pRBC.Item(band)
            Return pRB

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(Err.Description, "ETG_GetRawPixels", False)
            Return Nothing
        Finally
            ' Clearing the locals only drops these references; the object already returned stays
            ' referenced by the caller.
            pRBC = Nothing
            pRB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads one pixel from a pixel block, treating an empty value or any failure as dNodata.
    ''' GetVal returns an Object: CStr(Nothing) is "", so a missing value has trimmed length 0 and
    ''' yields dNodata; otherwise GetVal is called again and converted to Double. An x or y outside
    ''' the block, or a value that will not convert, lands in the Catch and also returns dNodata,
    ''' without a log entry.
    ''' </summary>
    Public Function ETG_GetPBVal(ByVal dNodata As Double, _
                                       ByVal pPB As ESRI.ArcGIS.Geodatabase.IPixelBlock, _
                                       ByVal band As Short, _
                                       ByVal x As Integer, _
                                       ByVal y As Integer) As Double
        Dim dVal As Double
        Try
            If Len(Trim(CStr(pPB.GetVal(band, x, y)))) = 0 Then
                dVal = dNodata
            Else
                dVal = pPB.GetVal(band, x, y)
            End If
            Return dVal
        Catch        'in cases of overrun or NULL
            Return dNodata
        End Try
    End Function

    ''' <summary>
    ''' For each band, computes statistics and histogram first if the band has no statistics object,
    ''' then recalculates them. An exception on any band stops the loop, so later bands are left
    ''' untouched and one log entry is written.
    ''' </summary>
    Public Sub ETG_CalcStats(ByVal pRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2)
        'builds stats for raster dataset
        Try
            Dim pRBC As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection = pRDS
            Dim i As Integer

            For i = 0 To pRBC.Count - 1
                Dim pRB As ESRI.ArcGIS.DataSourcesRaster.IRasterBand
                Dim pRStats As ESRI.ArcGIS.DataSourcesRaster.IRasterStatistics

                pRB = pRBC.Item(i)
                pRStats = pRB.Statistics
                If pRStats Is Nothing Then
                    pRB.ComputeStatsAndHist()
                    pRStats = pRB.Statistics
                End If
                pRStats.Recalculate()
            Next i
        Catch
            ETLogs.ET_WriteLogEntry("Could not calculate stats!", "ETG_CalcStats", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same per-band statistics as ETG_CalcStats, then builds pyramids if none are present. A
    ''' version string whose first two characters are "10" selects IRasterPyramid2; any other string
    ''' uses IRasterPyramid. A failure in the statistics loop skips the pyramid step entirely.
    ''' </summary>
    Public Sub ETG_CalcStatsPyr(ByVal pRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2)
        'builds stats and pyramids for raster dataset
        Try
            Dim pRBC As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection = pRDS
            Dim i As Integer

            For i = 0 To pRBC.Count - 1
                Dim pRB As ESRI.ArcGIS.DataSourcesRaster.IRasterBand
                Dim pRStats As ESRI.ArcGIS.DataSourcesRaster.IRasterStatistics

                pRB = pRBC.Item(i)
                pRStats = pRB.Statistics
                If pRStats Is Nothing Then
                    pRB.ComputeStatsAndHist()
                    pRStats = pRB.Statistics
                End If
                pRStats.Recalculate()
            Next i

            If Left(ETCommon.ET_GetArcGISVersion(), 2) = "10" Then
                Dim pStatsPyr As ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid2
                pStatsPyr = pRDS
                If Not (pStatsPyr.Present) Then
                    pStatsPyr.Create()
                End If
            Else
                Dim pStatsPyr As ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid
                pStatsPyr = pRDS
                If Not (pStatsPyr.Present) Then
                    pStatsPyr.Create()
                End If
            End If

        Catch
            ETLogs.ET_WriteLogEntry("Could not calculate stats or build pyramids!", "ETG_CalcStats", False)
        End Try
    End Sub

    ''' <summary>
    ''' Splits sPath at its last backslash into a folder for the TIN workspace and a TIN name, and
    ''' returns the TIN only when IsTin confirms it. A path with no backslash returns Nothing before
    ''' any factory is created.
    ''' </summary>
    Public Function ETG_OpenTin(ByVal sPath As String) As ESRI.ArcGIS.Geodatabase.ITin
        'opens a Tin
        Dim pTin As ESRI.ArcGIS.Geodatabase.ITin
        Dim pFol As String
        Dim pValue As String
        Dim i As Integer

        Try
            i = InStrRev(sPath, "\")
            If i <= 0 Then Return Nothing

            ' For "C:\data\mytin", InStrRev gives 8, so pFol is the first 7 characters "C:\data"
            ' and pValue is "mytin"; a trailing backslash leaves pValue empty and IsTin decides.
            pFol = Left(sPath, i - 1)
            pValue = Mid(sPath, i + 1)

            Dim obj As Object
            obj = CreateObject("esriDataSourcesFile.TinWorkspaceFactory")
            Dim pWSFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory = obj
            Dim pTinWS As ESRI.ArcGIS.Geodatabase.ITinWorkspace
            pTinWS = pWSFactory.OpenFromFile(pFol, 0)
            If pTinWS.IsTin(pValue) Then
                pTin = pTinWS.OpenTin(pValue)
                Return pTin
            End If

            Return Nothing
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(Err.Description, "ETG_OpenTin", False)
            Return Nothing
        End Try
    End Function

End Module
