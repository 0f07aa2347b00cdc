Option Strict Off
Option Explicit On

Imports System.IO
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display


''' <summary>
''' Raster output helpers. Names are checked by folder or geodatabase type, and temp names are
''' numbered in the temp folder.
''' </summary>
Module ETG_RasterFiles

    ''' <summary>
    ''' Returns "" when the user cancels, declines the overwrite or an error occurs. Cancel and
    ''' decline leave sMessage as "ok". Any other message is shown to the user before returning. An
    ''' exception leaves sMessage as it was.
    ''' </summary>
    Public Function ETG_GetUserRasterName(sTitle As String, ByRef sPath As String, ByRef sName As String, _
                                          ByRef sFormat As String, ByRef bExists As Boolean, ByRef sMessage As String, Optional ByVal pForm As Windows.Forms.Form = Nothing) As String


        ' This function brings the standard dialog for the user to define a new raster and 
        '   returns the full name for such raster

        Dim b As Boolean
        Dim bDeleted As Boolean ' returns true if an old output has been deleted successfully

        Dim sOut, sTmp1 As String ' temp name for output feature
        Dim sFLType As String ' type of location chosen
        Dim sFLName As String ' output feature class name
        Dim sFLPath As String ' output feature class path
        Dim pInRDS As IRasterDataset2
        Dim pNewRDS As IRasterDataset2

        Dim sFLGUIDGDB As String = "{BDBBB40D-D0B2-11D1-AED9-080009EC734B}" ' geodatabase workspace
        Dim sFLGUIDFL As String = "{BDBBB411-D0B2-11D1-AED9-080009EC734B}" ' feature dataset
        Dim sFLGUIDPGDB As String = "{BDBBB40D-D0B2-11D1-AED9-080009EC734B}" ' personal geodatabase

        Dim pMask As String = "The output feature class already exists. Do you want to replace it"
        Dim pWinname As String = "ET Surface"
        Dim mType As MsgBoxStyle
        Dim iRes As MsgBoxResult
        Dim IsInTheMap As Boolean
        Dim sMask As String
        Dim sCLSID As String

        Dim sFLGUIDIMG As String = "{A58934AD-0EC4-4B18-9AE3-DE3A7221302B}"
        ' Define the filter

        Dim pOutFilter As IGxObjectFilter
        ETG_GetUserRasterName = ""
        Try

            Dim pOutPutGxDlg As UID


            ' create the save dialog
            Dim pCurrentGxDialog As IGxDialog = New GxDialogClass
            pOutFilter = New GxFilterRasterDatasetsClass
            ' instantiates dlog
            pCurrentGxDialog = New GxDialogClass

            pCurrentGxDialog.ObjectFilter = pOutFilter

            ' Set the display location (location of the display) and the title of the dialog box
            Dim pApplication As IApplication
            pApplication = ETHelperFunctions.m_App
            pCurrentGxDialog.Title = sTitle

            ' If a form is provided, the function will run modal save, otherwise will not

            If pForm Is Nothing Then
                b = pCurrentGxDialog.DoModalSave(pApplication.hWnd)
            Else
                ' DoModalSave takes the owner window handle as an Integer.
                b = pCurrentGxDialog.DoModalSave(pForm.Handle.ToInt32)
            End If

            If b Then
                Dim pGxObject As IGxObject
                ' Get the final location of the dialog
                pGxObject = pCurrentGxDialog.FinalLocation
                ' next is to get workspace from selected item
                sOut = pCurrentGxDialog.Name

                Dim pGxObj As IGxObject

                sFLPath = pGxObject.FullName
                ' The ClassID of the chosen location picks the branch; only the three GUIDs in the
                ' first Case are accepted.
                sFLType = CType(pGxObject.ClassID, IUID).Value.ToString()

                ' default for length is NOT feature dataset
                Dim bFDS As Boolean = False

                Select Case sFLType

                    Case sFLGUIDFL, sFLGUIDGDB, sFLGUIDIMG

                        sTmp1 = sFLPath + "\" + sOut
                        sMessage = ETG_IsValidRasterName(sTmp1, sPath, sName, sFormat, bExists, bFDS)
                        If sMessage = "ok" Then
                            ' Rebuilt from the parsed folder and name rather than the dialog text.
                            ETG_GetUserRasterName = sPath + "\" + sName
                            Return ETG_GetUserRasterName
                        Else
                            If bExists Then
                                ' An output already loaded in the map is never offered for
                                ' overwrite.
                                IsInTheMap = ETG_IsRasterInTheMap(sTmp1)

                                If IsInTheMap Then
                                    sTmp1 = ""
                                    sMessage = "The output fraster dataset already exists and is loaded in the map"
                                Else
                                    ' this means it exists but is not in the map, ask to overwrite
                                    If bFDS = True Then
                                        mType = vbYesNo
                                        iRes = MsgBox(pMask, mType, pWinname)
                                        Select Case iRes
                                            Case vbYes

                                                'Delete old output - open dataset
                                                pInRDS = ETG_ReadWriteRasters.ETG_OpenRasterDataset(sPath, sName, sFormat)
                                                If pInRDS Is Nothing Then ' this mean it breaks
                                                    sMessage = "Could not delete " + sTmp1
                                                    sTmp1 = ""
                                                Else
                                                    bDeleted = ETG_DeleteTempRaster(pInRDS)
                                                    If Not bDeleted Then
                                                        sMessage = "Could not delete " + sTmp1
                                                        sTmp1 = ""
                                                    Else
                                                        ' The name as typed in the dialog (sTmp1) is
                                                        ' returned, not sPath\sName. bExists is reset so the
                                                        ' caller treats the output as new.
                                                        sMessage = "ok"
                                                        bExists = False
                                                    End If
                                                End If

                                            ' Declining returns an empty name with "ok", the same
                                            ' result as cancelling the dialog, so no message box
                                            ' follows.
                                            Case vbNo
                                                sMessage = "ok"
                                                sTmp1 = ""
                                        End Select
                                    Else
                                        ' cannot overwrite featureclasses
                                        sMessage = "Cannot use the specified file name. Please change the name of the output."
                                        sTmp1 = ""
                                    End If
                                End If
                            End If 'Exists
                        End If

                    Case Else
                        sMessage = "Unsupported output type"
                        sTmp1 = ""
                End Select
                ' The "ok" return above never reaches this point, so only failures and the
                ' overwrite outcomes are shown.
                If sMessage <> "ok" Then
                    MsgBox(sMessage)
                End If
                Return sTmp1
            Else
                ' The dialog was cancelled.
                sMessage = "ok"
                Return String.Empty
            End If

        Catch
            Return String.Empty
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Returns "ok" or a message for the user, and callers test for the literal "ok". Once the
    ''' format step is reached, sPath is the folder or geodatabase path, sName the dataset name
    ''' (with extension for folder rasters) and sFormat the format string.
    ''' </summary>
    Public Function ETG_IsValidRasterName(sFullName As String, ByRef sPath As String, ByRef sName As String, _
                                          ByRef sFormat As String, ByRef bExists As Boolean, _
                                          Optional ByRef bCanReplace As Boolean = True) As String

        ' This function analyzes the raster name, to be sure it can be used (what is allowed and whether it exists or not
        ' It is used to prevent name problems for raster creation
        '
        '   For PGDB/FGDB name cannot contain spaces or periods; any length is OK
        '   For GRID name cannot be longer than 13 characters and cannot contain spaces
        '   For IMG and TIFF the file extension defines the format.
        '
        ETG_IsValidRasterName = ""

        Dim sAux As String = String.Empty
        Try

            ' Without a backslash the folder/name split below has nothing to cut at.
            If InStr(sFullName, "\") = 0 Then
                ETG_IsValidRasterName = "Couldn't find folder in ==>" & sFullName
                Exit Function
            End If

            Dim sTmp, sRev As String
            Dim iPtr As Integer
            Dim sTryFolder, sTryFname, sExt As String
            Dim stry As String
            Dim saVals() As String

            sTryFolder = ""
            sTryFname = ""
            sExt = ""

            stry = sFullName
            sRev = StrReverse(sFullName)
            iPtr = InStr(sRev, "\")

            ' Splits at the last backslash. Example: "C:\data\dem.img" has length 15, and its
            ' reversed string has the first "\" at position 8, so the folder is Left(..., 7) =
            ' "C:\data".
            iPtr = Len(sFullName) - iPtr
            ' before extract Name it should extract de folder
            sTryFolder = Left(sFullName, iPtr)

            ' Determines which type of workspace
            Dim wt As String
            wt = ETS_Utils.ET_GetWSType(sTryFolder)

            sExt = ""
            sTryFname = ""
            ' Same example: 8 - 1 = 7 characters from the right give "dem.img".
            iPtr = InStr(sRev, "\") - 1

            Select Case wt

                Case "PGDB"
                    sTmp = Right(sFullName, iPtr)
                    sTryFname = sTmp

                Case "FGDB"
                    sTmp = Right(sFullName, iPtr)
                    sTryFname = sTmp

                Case "SDE"
                    ETG_IsValidRasterName = "Output location is not supported!!!"
                    Exit Function

                Case "FOLDER"
                    Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sTryFolder)
                    If (Not (di.Exists)) Then
                        ETG_IsValidRasterName = "Folder " & sTryFolder & " does not exist!!!"
                        Exit Function
                    End If
                    sTmp = Right(sFullName, iPtr)
                    saVals = Split(sTmp, ".")
                    ' Folder names may hold at most one period. "dem.img" splits into 2 parts;
                    ' "dem.v2.img" splits into 3 and is rejected.
                    If UBound(saVals) > 1 Then
                        ETG_IsValidRasterName = "Invalid raster name ==>" & sTmp
                        Exit Function
                    Else
                        If UBound(saVals) = 0 Then
                            sTryFname = sTmp
                            sExt = ""
                        Else
                            sTryFname = saVals(0)
                            sExt = saVals(1)
                        End If
                    End If

                Case Else
                    ETG_IsValidRasterName = "Output location is not supported!!!"
                    Exit Function

            End Select
            ' Upper-cased so "dem.Img" and "dem.IMG" pick the same format.
            sExt = UCase(sExt)

            If sExt = "" Then
                ' without extension: geodatabase raster or grid

                If wt = "PGDB" Then
                    ' don't accept spaces or '.'
                    sFormat = "PGDBR"
                    ' Geodatabase names are not split on ".", so a period is still in sTryFname
                    ' and is caught by this test.
                    If InStr(sTryFname, " ") > 0 Or InStr(sTryFname, ".") > 0 Then
                        ETG_IsValidRasterName = "Name contains invalid characters ==>" & sTmp
                        Exit Function
                    End If
                ElseIf wt = "FGDB" Then
                    ' don't accept spaces or '.'
                    sFormat = "FGDBR"
                    If InStr(sTryFname, " ") > 0 Or InStr(sTryFname, ".") > 0 Then
                        ETG_IsValidRasterName = "Name contains invalid characters ==>" & sTmp
                        Exit Function
                    End If
                ElseIf wt = "FOLDER" Then
                    ' no longer than 13 characters
                    sFormat = "GRID"
                    ' A 14-character name such as "abcdefghijklmn" is rejected; 13 characters
                    ' pass.
                    If Len(sTryFname) > 13 Then
                        ETG_IsValidRasterName = "Grid name longer than 13 characters ==>" & sTmp
                        Exit Function
                    ElseIf InStr(sTryFname, " ") > 0 Then
                        ETG_IsValidRasterName = "Grid name contains spaces ==>" & sTmp
                        Exit Function
                    End If
                End If

            Else

                If sExt = "IMG" Then
                    sFormat = "IMAGINE Image"
                ElseIf sExt = "TIF" Then
                    sFormat = "TIFF"
                ElseIf sExt = "BMP" Then
                    sFormat = "BMP"
                    ' BMP, JPG and PNG set a format yet are reported as invalid, so only IMG and
                    ' TIF folder outputs pass.
                    sAux = "Invalid file extension ==>" & sExt
                ElseIf sExt = "JPG" Then
                    sFormat = "JPG"
                    sAux = "Invalid file extension ==>" & sExt
                ElseIf sExt = "PNG" Then
                    sFormat = "PNG"
                    sAux = "Invalid file extension ==>" & sExt
                Else
                    ' An unknown extension is still reported as invalid, but the existence check
                    ' below runs against the same name with .img.
                    sAux = "Invalid file extension ==>" & sExt
                    sFormat = "IMAGINE Image"
                    sTmp = sTryFname + ".img"
                    stry = sTryFolder + "\" + sTmp
                End If
            End If

            ' if exists cannot write, return with error
            ' bCanReplace is true if it can be deleted
            If ETG_DoesRasterExist(sTryFolder, sTmp, sFormat, bCanReplace) Then
                ' bExists is only ever set True here, so callers must set it False before calling.
                bExists = True
                sAux = "Cannot use the specified file name. Please change the name of the output."
            End If

            sPath = sTryFolder
            sName = sTmp
            If Len(sAux) = 0 Then
                ETG_IsValidRasterName = "ok"
            Else
                ETG_IsValidRasterName = sAux
            End If

        Catch
            ' After an error sPath, sName and sFormat may be left unset; only this message is
            ' reliable.
            ETG_IsValidRasterName = "Cannot define the output raster type."
        End Try

    End Function


    ''' <summary>
    ''' Names start at 1 because j is incremented before the first test: etx_Temp1.img, then
    ''' etx_Temp2.img while the previous one exists. Nothing is created on disk, so two calls made
    ''' before the raster is written return the same name.
    ''' </summary>
    Public Function ETG_GetTempRasterName(sOutputType As String, sReserved As String) As String
        ' This function gets a valid temp name for a raster in the temp folder

        ' The sOutputType if supposed to be "TIFF", "IMAGINE Image"
        ' the sReserved is used to define the temp raster in the main() area, thus avoiding to
        ' ask for existence and return the name we already know will be used for the output by the main()

        Dim bTryOn As Boolean
        Try

            If sOutputType = "IMAGINE Image" Then
                Dim j As Long
                Dim sStart As String
                Dim sPath As String

                sPath = ETFiles.ET_GetTempPath()

                ' This is just along old name
                sStart = "etx_Temp"
                bTryOn = True
                j = 0

                Dim sName As String = sStart & j & ".img"
                While bTryOn
                    j = j + 1
                    sName = sStart & j & ".img"
                    ' sReserved is skipped case-insensitively even when no such file exists yet.
                    If UCase(sName) = UCase(sReserved) Then
                        bTryOn = True
                    Else
                        bTryOn = ETG_DoesRasterExist(sPath, sName, "IMAGINE Image")
                    End If
                End While
                ETG_GetTempRasterName = sName

            ElseIf sOutputType = "TIFF" Then
                Dim j As Long
                Dim sStart As String
                Dim sPath As String

                sPath = ETFiles.ET_GetTempPath()

                ' This is just along old name
                sStart = "etx_Temp"
                bTryOn = True
                j = 0

                Dim sName As String = sStart & j & ".tif"
                While bTryOn
                    j = j + 1
                    sName = sStart & j & ".tif"
                    If UCase(sName) = UCase(sReserved) Then
                        bTryOn = True
                    Else
                        bTryOn = ETG_DoesRasterExist(sPath, sName, "TIFF")
                    End If
                End While
                ETG_GetTempRasterName = sName
            Else
                ' Output types other than IMAGINE Image and TIFF get "".
                ETG_GetTempRasterName = String.Empty
            End If

        Catch
            ET_WriteLogEntry("Could not get temp name", "ETG_GetTempRasterName", False)
            ETG_GetTempRasterName = String.Empty
        End Try

    End Function

    Public Function ETG_GetTempRDS_IMG(ByRef inRDS As IRasterDataset2) As IRasterDataset2
        ' still doesn't work for FGDB raster; gives error complaining about doing so in the Catalog Tree
        ' This function get valid temp IMG for a RasterDataset object
        Dim tmpRDS As IRasterDataset2 = Nothing
        Try

            Dim sPath As String = ETFiles.ET_GetTempPath()
            ' An empty reserved name means only names already on disk are skipped.
            Dim sName As String = ETG_GetTempRasterName("IMAGINE Image", "")

            Dim pSaveAs As ISaveAs2 = inRDS
            ' When CanSaveAs is False, tmpRDS stays Nothing, the stats call throws and the catch
            ' returns Nothing.
            If pSaveAs.CanSaveAs("IMAGINE Image") = True Then
                Dim o As Object
                Dim t As System.Type
                Dim pWsFact As IWorkspaceFactory
                o = CreateObject("esriDataSourcesRaster.RasterWorkspaceFactory")
                pWsFact = CType(o, IWorkspaceFactory)
                Dim pws As IWorkspace = pWsFact.OpenFromFile(sPath, 0)

                tmpRDS = pSaveAs.SaveAs(sName, pws, "IMAGINE Image")
            End If

            ' compute stats
            Dim pRDSEdit As IRasterDatasetEdit2 = tmpRDS
            pRDSEdit.ComputeStats(0)
            ETG_GetTempRDS_IMG = tmpRDS

        Catch ex As Exception
            ET_WriteLogEntry("Error creating tempRaster", "ETG_GetTempRDS", False)
            ETG_GetTempRDS_IMG = Nothing
        End Try

    End Function

    Public Function ETG_GetFinalRDS(sRasterName As String, sOutFolder As String, sOutName As String, sOutFormat As String, sTit As String) As IRasterDataset2
        ' Gets the final raster dataset, from the actual location to the user-selected one
        ' For now this is not used for the FGDB/PDGB/GRID case, since the user select the location in creation 
        '   time and then we just need to duplicate.

        ' Anyway for now this is fine for asc/txt output
        Dim bres As Boolean
        Dim sOutName2, sPath2, sName2 As String
        Dim sMess As String
        Dim bPath2 As Boolean
        Dim pTmpRDS As IRasterDataset2 = Nothing
        Dim pNewRDS As IRasterDataset2 = Nothing

        Dim pProgDialog As IProgressDialog2 = Nothing
        Dim pStProgress As IStepProgressor = Nothing
        Dim pTrackC2 As ITrackCancel = Nothing


        Try

            sPath2 = String.Empty
            sName2 = String.Empty
            sOutName2 = String.Empty
            bPath2 = False
            ' bPath2 receives bExists, so nothing is copied unless the source raster exists. The
            ' validation message itself is not checked.
            sMess = ETG_IsValidRasterName(sRasterName, sPath2, sName2, sOutName2, bPath2)

            If bPath2 Then


                ' GETS the progress
                Dim pstepmax, cstep As Integer
                Dim sMsg As String
                pstepmax = 2
                cstep = 1
                sMsg = "Writing output..."
                bres = ETCommon.ET_GetProgressor(pProgDialog, pStProgress, pTrackC2, pstepmax, cstep, _
                                               sTit, sMsg, True)

                pStProgress.Step()

                ' This is an ASC file - we should get the RDS to save

                pTmpRDS = ETG_ReadWriteRasters.ETG_OpenRasterDataset(sPath2, sName2, sOutName2)

                Dim pSav As ISaveAs2
                pSav = pTmpRDS

                Dim pOutWksFact As IWorkspaceFactory
                Dim pOutWks As IWorkspace

                pOutWks = Nothing

                ' if Format is FGDBR I need to open the workspace
                If sOutFormat = "FGDBR" Then

                    Dim o As Object = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")

                    pOutWksFact = CType(o, IWorkspaceFactory)
                    pOutWks = pOutWksFact.OpenFromFile(sOutFolder, 0)

                    ' File and personal geodatabases both save with the "GDB" format. sOutFolder
                    ' must be the geodatabase path itself.
                    pNewRDS = pSav.SaveAs(sOutName, pOutWks, "GDB")

                ElseIf sOutFormat = "PGDBR" Then
                    Dim o As Object = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")

                    pOutWksFact = CType(o, IWorkspaceFactory)
                    pOutWks = pOutWksFact.OpenFromFile(sOutFolder, 0)

                    pNewRDS = pSav.SaveAs(sOutName, pOutWks, "GDB")

                ElseIf sOutFormat = "GRID" Then
                    Dim o As Object = CreateObject("esriDataSourcesRaster.RasterWorkspaceFactory")

                    pOutWksFact = CType(o, IWorkspaceFactory)
                    pOutWks = pOutWksFact.OpenFromFile(sOutFolder, 0)

                    pNewRDS = pSav.SaveAs(sOutName, pOutWks, "GRID")

                End If

            End If

            ' Nothing when the source was not found or sOutFormat is not FGDBR, PGDBR or GRID.
            ETG_GetFinalRDS = pNewRDS

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ETG_GetFinalRDS", False)
            ETG_GetFinalRDS = Nothing

        Finally

            ' to avoid locks    
            ' The source raster is deleted only once it was saved to the final location, so a
            ' failed SaveAs or an unknown sOutFormat keeps the computed result.
            If Not pTmpRDS Is Nothing And Not pNewRDS Is Nothing Then
                ETG_DeleteTempRaster(pTmpRDS)
            End If
            bres = ETCommon.ET_CleanProgressor(pProgDialog, pStProgress, pTrackC2)
        End Try

    End Function

    ''' <summary>
    ''' Same numbering as ETG_GetTempRasterName with prefix ETSCalculation, e.g.
    ''' ETSCalculation1.img. Only IMAGINE Image is handled; anything else returns "".
    ''' </summary>
    Public Function ETG_GetCalcRasterName(sOutputType As String, sReserved As String) As String
        ' This function get valid temp name for the calculation result
        Dim bTryOn As Boolean
        Try

            If sOutputType = "IMAGINE Image" Then
                Dim j As Long
                Dim sStart As String
                Dim sPath As String

                sPath = ETFiles.ET_GetTempPath()
                sStart = "ETSCalculation"
                bTryOn = True
                j = 0

                Dim sName As String = sStart & j & ".img"
                While bTryOn
                    j = j + 1
                    sName = sStart & j & ".img"
                    If UCase(sName) = UCase(sReserved) Then
                        bTryOn = True
                    Else
                        bTryOn = ETG_DoesRasterExist(sPath, sName, "IMAGINE Image")
                    End If
                End While
                ETG_GetCalcRasterName = sName
            Else
                ETG_GetCalcRasterName = String.Empty
            End If

        Catch
            ET_WriteLogEntry("Could not get temp name", "ETG_GetCalcRasterName", False)
            ETG_GetCalcRasterName = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Same numbering as ETG_GetTempRasterName with prefix ETSHydro, e.g. ETSHydro1.img. Only
    ''' IMAGINE Image is handled; anything else returns "".
    ''' </summary>
    Public Function ETG_GetHydroRasterName(sOutputType As String, sReserved As String) As String
        ' This function get valid temp name for hydro raster (flow path, flow direction, basin)

        Dim bTryOn As Boolean
        Try

            If sOutputType = "IMAGINE Image" Then
                Dim j As Long
                Dim sStart As String
                Dim sPath As String

                sPath = ETFiles.ET_GetTempPath()
                sStart = "ETSHydro"
                bTryOn = True
                j = 0

                Dim sName As String = sStart & j & ".img"
                While bTryOn
                    j = j + 1
                    sName = sStart & j & ".img"
                    If UCase(sName) = UCase(sReserved) Then
                        bTryOn = True
                    Else
                        bTryOn = ETG_DoesRasterExist(sPath, sName, "IMAGINE Image")
                    End If
                End While
                ETG_GetHydroRasterName = sName
            Else
                ETG_GetHydroRasterName = String.Empty
            End If

        Catch
            ET_WriteLogEntry("Could not get temp name", "ETG_GetHydroRasterName", False)
            ETG_GetHydroRasterName = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' bCanReplace is changed only when a raster is found, or by the geodatabase check; otherwise
    ''' the caller's value is kept.
    ''' </summary>
    Public Function ETG_DoesRasterExist(sPath As String, sName As String, sOutputType As String, _
                                        Optional ByRef bCanReplace As Boolean = True) As Boolean
        ' Checks if the user provided output raster already exists or not
        ' The sOutputType if supposed to be "TIFF", "IMAGINE Image"
        ' this is used when coming from the main forms to make sure we verify
        '   before allowing the use to instantiate the creation of the script
        Try

            If sOutputType = "IMAGINE Image" Then
                Dim sNameTmp As String
                Dim sStart As String
                Dim sFullName As String

                sFullName = sPath & "\" & sName
                ' Always use the .img as default extension
                If InStr(1, sFullName, ".img", CompareMethod.Text) > 0 Then
                    ' Example: "C:\t\dem.img" becomes "C:\t\dem", then dem.img, dem.rrd and
                    ' dem.ige are checked, and any one of them counts as an existing raster. The
                    ' search for ".img" ignores case, so "dem.IMG" is found too.
                    sStart = Left(sFullName, InStr(1, sFullName, ".img", CompareMethod.Text) - 1)
                Else
                    sStart = sFullName
                End If

                If My.Computer.FileSystem.FileExists(sStart & ".img") Or _
                   My.Computer.FileSystem.FileExists(sStart & ".rrd") Or _
                   My.Computer.FileSystem.FileExists(sStart & ".ige") Then
                    ETG_DoesRasterExist = True
                    ' this one can be replaced
                    bCanReplace = True
                Else
                    ETG_DoesRasterExist = False
                End If
            ElseIf sOutputType = "TIFF" Then
                Dim sNameTmp As String
                Dim sStart As String
                Dim sFullName As String

                sFullName = sPath & "\" & sName
                ' Always use the .tif as default extension
                If InStr(1, sFullName, ".tif", CompareMethod.Text) > 0 Then
                    ' Same as the IMAGINE case, with .tif, .rrd and .aux as the files that count.
                    sStart = Left(sFullName, InStr(1, sFullName, ".tif", CompareMethod.Text) - 1)
                Else
                    sStart = sFullName
                End If

                If My.Computer.FileSystem.FileExists(sStart & ".tif") Or _
                    My.Computer.FileSystem.FileExists(sStart & ".rrd") Or _
                    My.Computer.FileSystem.FileExists(sStart & ".aux") Then
                    ETG_DoesRasterExist = True
                    ' this one can be replaced
                    bCanReplace = True
                Else
                    ETG_DoesRasterExist = False
                End If
            ElseIf sOutputType = "GRID" Then
                Dim sStart As String
                sStart = sPath & "\" & sName
                ' A grid is stored as a folder, so its existence is a directory test.
                If My.Computer.FileSystem.DirectoryExists(sStart) Then
                    ETG_DoesRasterExist = True
                    bCanReplace = True
                Else
                    ETG_DoesRasterExist = False
                End If

            ElseIf sOutputType = "PGDBR" Or sOutputType = "FGDBR" Then
                ETG_DoesRasterExist = ETG_DoesGDBRasterExist(sPath, sName, sOutputType, bCanReplace)
            Else
                ' Unknown output types are reported as not existing.
                ETG_DoesRasterExist = False
            End If

        Catch
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ETG_DoesRasterExist", False)
            ' Any error is reported as "exists", so callers ask for another name rather than
            ' overwrite.
            ETG_DoesRasterExist = True
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the name is taken. bCanReplace True means a raster dataset holds it and
    ''' may be deleted; False means another dataset type holds it.
    ''' </summary>
    Public Function ETG_DoesGDBRasterExist(sPath As String, sName As String, sOutputType As String, _
                                           Optional ByRef bCanReplace As Boolean = True) As Boolean

        ' Works for Geodatabase rasters.  For example $/GeodatabaseMosaic and subfolders/GRID 
        ' (see demdata gdb) contains a raster dataset with 0 bands

        Dim pWsFactoryType As System.Type
        Dim pWsFact As IWorkspaceFactory = Nothing
        Dim o As Object
        Dim pws As IWorkspace2

        Dim pRDS As IRasterDataset
        Dim bTest As Boolean

        Dim sOutName2 As String = String.Empty
        Dim sPath2, sName2 As String
        ETG_DoesGDBRasterExist = False
        Try

            sPath2 = String.Empty
            sName2 = String.Empty

            If sOutputType = "PGDBR" Then
                o = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")

                pWsFact = CType(o, IWorkspaceFactory)

            ElseIf sOutputType = "FGDBR" Then
                o = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
                pWsFact = CType(o, IWorkspaceFactory)

            End If

            ' For types other than PGDBR or FGDBR, pWsFact is Nothing, so this throws and the
            ' catch reports the name as taken.
            pws = pWsFact.OpenFromFile(sPath, 0)

            bTest = pws.NameExists(esriDatasetType.esriDTRasterDataset, sName)
            If bTest Then
                bCanReplace = True
                Return True

            Else
                ' default true, so it can be deleted by someone else
                bCanReplace = True
                bTest = pws.NameExists(esriDatasetType.esriDTTin, sName)
                If bTest Then
                    bCanReplace = False
                End If
                bTest = pws.NameExists(esriDatasetType.esriDTRasterBand, sName)
                If bTest Then
                    bCanReplace = False
                End If
                bTest = pws.NameExists(esriDatasetType.esriDTFeatureDataset, sName)
                If bTest Then
                    bCanReplace = False
                End If

                bTest = pws.NameExists(esriDatasetType.esriDTFeatureClass, sName)
                If bTest Then
                    bCanReplace = False
                End If
                bTest = pws.NameExists(esriDatasetType.esriDTTable, sName)
                If bTest Then
                    bCanReplace = False
                End If
                bTest = pws.NameExists(esriDatasetType.esriDTRelationshipClass, sName)
                If bTest Then
                    bCanReplace = False
                End If
                bTest = pws.NameExists(esriDatasetType.esriDTTopology, sName)
                If bTest Then
                    bCanReplace = False
                End If

                bTest = pws.NameExists(esriDatasetType.esriDTCadDrawing, sName)
                If bTest Then
                    bCanReplace = False
                End If

                bTest = pws.NameExists(esriDatasetType.esriDTNetworkDataset, sName)
                If bTest Then
                    bCanReplace = False
                End If

                If bCanReplace Then
                    ETG_DoesGDBRasterExist = False
                Else
                    ETG_DoesGDBRasterExist = True
                End If

            End If

        Catch
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ETG_DoesGDBRasterExist", False)
            ' Errors count as taken. bCanReplace keeps whatever was set before the error.
            ETG_DoesGDBRasterExist = True
        End Try
    End Function

    ''' <summary>
    ''' Returns False for Nothing, when the workspace refuses deletion, or on error. The dataset is
    ''' deleted from its own workspace, wherever that is.
    ''' </summary>
    Public Function ETG_DeleteTempRaster(pRDS As IRasterDataset) As Boolean

        Try
            If pRDS Is Nothing Then Return False
            Dim pDs As IDataset = pRDS
            If pDs.CanDelete = True Then
                pDs.Delete()
                ETG_DeleteTempRaster = True
            Else
                ETG_DeleteTempRaster = False
            End If

        Catch
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ETG_DeleteTempRaster", False)
            ETG_DeleteTempRaster = False
        End Try
    End Function

    ''' <summary>
    ''' Only top-level layers of the focus map are visited. Group layers are not raster layers and
    ''' are skipped.
    ''' </summary>
    Public Function ETG_IsRasterInTheMap(pPath As String) As Boolean
        ' Looks in the map if the layer is already loaded
        Dim i As Integer
        Dim bExists As Boolean
        Dim pLyr As ILayer
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = Nothing
        Dim pData As IDataset
        Dim pWS As IWorkspace2

        Dim sTocPath As String
        Try

            Dim pApp As IApplication
            pApp = ETHelperFunctions.m_App
            pMxDoc = CType(pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            If pMap.LayerCount = 0 Then
                ETG_IsRasterInTheMap = False
                Exit Function
            End If

            bExists = False
            For i = 0 To pMap.LayerCount - 1
                pLyr = pMap.Layer(i)
                If TypeOf pLyr Is IRasterLayer Then
                    pData = pLyr
                    pWS = pData.Workspace
                    If pWS.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                        sTocPath = pWS.PathName & "\" & pData.BrowseName
                    ElseIf pWS.Type = esriWorkspaceType.esriFileSystemWorkspace Then
                        sTocPath = pWS.PathName & "\" & pData.BrowseName
                    Else
                        ' Other workspace types compare against "" and never match a non-empty
                        ' path.
                        sTocPath = String.Empty
                    End If
                    ' here it is case sensitive in the workspace
                    If UCase(pPath) = UCase(sTocPath) Then
                        bExists = True

                        Exit For
                    End If
                End If
            Next i

            ETG_IsRasterInTheMap = bExists
            Exit Function
        Catch
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ET_IsRasterInTheMap", False)
            ' Errors are reported as "not in the map".
            ETG_IsRasterInTheMap = False
        Finally
            ET_ReleaseObject(pMxDoc)
            pData = Nothing
            pWS = Nothing
            pMap = Nothing
            pLyr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns sFullName unchanged for empty input, errors and formats other than IMAGINE Image,
    ''' GRID and TIFF.
    ''' </summary>
    Public Function ETG_ChangeRasterFormat(sFullName As String, sFormat As String) As String

        ' This function changes the extension of sFullName according to the sFormat.
        ' The function will not change layers in geodatabase, only folder-file system formats
        ' The sFormat is the new format
        Dim sName2, sPath2, sTmp, sTmp2, sTmp3, sRev As String
        Dim iPtr As Integer
        Dim saVals() As String

        Try

            If Len(sFullName) < 1 Then
                ETG_ChangeRasterFormat = sFullName
                Exit Function
            End If

            sRev = StrReverse(sFullName)
            iPtr = InStr(sRev, "\")

            iPtr = Len(sFullName) - iPtr
            ' path
            sPath2 = Left(sFullName, iPtr)

            ' name
            iPtr = InStr(sRev, "\") - 1
            ' With no backslash iPtr is -1, Right throws and the catch returns the input
            ' unchanged.
            sTmp = Right(sFullName, iPtr)

            saVals = Split(sTmp, ".")
            If UBound(saVals) > 1 Then
                ' A name with more than one period yields this message instead of a path, so
                ' callers must not use the result as a path.
                ETG_ChangeRasterFormat = "Invalid raster name ==>" & sTmp
                Exit Function
            Else
                If UBound(saVals) = 0 Then
                    sTmp2 = sTmp
                    sTmp3 = ""
                Else
                    sTmp2 = saVals(0)
                    sTmp3 = saVals(1)
                End If
            End If

            ' Change the sTmp3 according to the Format

            If sFormat = "IMAGINE Image" Then
                sTmp3 = ".img"
                sName2 = sTmp2 & sTmp3
            ElseIf sFormat = "GRID" Then
                sName2 = sTmp2
            ElseIf sFormat = "TIFF" Then
                sTmp3 = ".tif"
                sName2 = sTmp2 & sTmp3
            Else
                ETG_ChangeRasterFormat = sFullName
                Exit Function
            End If

            ' Example: "C:\o\dem.tif" with "IMAGINE Image" gives "C:\o\dem.img"; with "GRID" it
            ' gives "C:\o\dem".
            ETG_ChangeRasterFormat = sPath2 & "\" & sName2

        Catch
            ETG_ChangeRasterFormat = sFullName
        End Try

    End Function

    ''' <summary>
    ''' Errors are only logged, never raised. The layer is named sName, not after the dataset.
    ''' </summary>
    Public Sub ET_AddRasterLayerToMap(sName As String, pRDS As IRasterDataset2, pMap As IMap)
        ' This function adds one RasterLayer to the given map

        Dim pActView As IActiveView
        Dim pRaster As IRaster
        Dim pRL As IRasterLayer
        Try

            pActView = pMap ' this should be outside the thread

            pRL = New RasterLayer
            pRL.CreateFromDataset(pRDS)

            pRL.Name = sName
            pMap.AddLayer(pRL)
            pActView.Refresh()

        Catch
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "ET_AddRasterLayerToMap", False)
        Finally
            pRaster = Nothing
            pActView = Nothing
            pRL = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as ET_AddRasterLayerToMap, but a message box appears before creating the layer,
    ''' after creating it and after adding it. Each one blocks until dismissed.
    ''' </summary>
    Friend Sub ETG_AddRasterLayerToMap(sName As String, pRDS As IRasterDataset2, pMap As IMap)
        ' This function adds one RasterLayer to the given map

        Dim pActView As IActiveView
        Dim pRaster As IRaster
        Dim pRL As IRasterLayer
        Try

            MsgBox("AddRaster:" + sName)

            pActView = pMap ' this should be outside the thread

            pRL = New RasterLayer
            pRL.CreateFromDataset(pRDS)
            MsgBox("CreateFromDataset:" + sName)

            pRL.Name = sName
            pMap.AddLayer(pRL)

            MsgBox("AddLayer:" + sName)
            pActView.Refresh()

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), "ETG_AddRasterLayerToMap", False)
        Finally
            pRaster = Nothing
            pActView = Nothing
            pRL = Nothing
        End Try
    End Sub

End Module
