' Helper routines for an ArcMap add-in that ask the user for output locations and names through
' catalog dialogs, check that those outputs are writable and not already loaded in the map, and
' handle small file tasks such as copying files, deleting datasets and checking a tolerance. The
' dialog routines fill an FCdetails or FWdetails structure passed by reference. They trim the
' chosen location and classify it by suffix with ET_GetWorkSpaceType, test writability with
' ET_IsFolderWriteble and test existence, then set a valid flag that is also their return value.
' ET_IsItInTheMap and every dialog routine read the shared m_App, so it must be assigned before
' any of them runs. Most routines catch their own exceptions, log them through ET_WriteLogEntry
' with ET_GetVerString appended, and return False, an empty string or "Unknown" instead of
' rethrowing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports System.IO
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog

Module ETHelperFunctions
    ''' <summary>
    ''' Read as IApplication by ET_IsItInTheMap and the dialog routines, for the map document and
    ''' the owner window handle. While it is Nothing those calls throw inside their Try blocks and
    ''' end in each routine's failure result.
    ''' </summary>
    Public m_App As IMxApplication
    Friend m_SSL As String
    ''' <summary>
    ''' Output description filled by ET_GetUserFCName and ET_GetUserDBFName and read by
    ''' ET_CheckOutput and ET_IsItInTheMap. locationPath holds the containing folder or geodatabase
    ''' with no trailing backslash, baseName the name without extension, and fullName is
    ''' locationPath &amp; "\" &amp; className. classValid is the final verdict and is also what the
    ''' dialog routines return.
    ''' </summary>
    Public Structure FCdetails
        Dim className As String
        Dim baseName As String
        Dim fullName As String
        Dim locationPath As String
        Dim locationCategory As String
        Dim locationWritable As Boolean
        Dim classExists As Boolean
        Dim classReplace As Boolean
        Dim classValid As Boolean
    End Structure
    ''' <summary>
    ''' Workspace description filled by ET_GetUserWSName and ET_GetUserTinName. wsCategory is a
    ''' label from ET_GetWorkSpaceType, or "Unknown" after an unsupported choice. wsValid mirrors
    ''' the Boolean those routines return.
    ''' </summary>
    Public Structure FWdetails
        Dim wsName As String
        Dim wsCategory As String
        Dim wsValid As Boolean
    End Structure
    ''' <summary>
    ''' The surface and raster messages list three rejection conditions, while the feature and TIN
    ''' messages list two. vbNewLine breaks each message into one line per condition.
    ''' </summary>
    Public Const sInvalidSurefaceLayerMsg As String = "There is at least one surface layer with" + vbNewLine + _
                                                        " * Undefined Spatial Reference" + vbNewLine + _
                                                        " * Geographic Coordinate System" + vbNewLine + _
                                                        " * Unrecognized Pixel Type" + vbNewLine + _
                                                        " in the Map. Such layers will not be included in the selection."
    Public Const sInvalidRasterMsg As String = "There is at least one raster layer with" + vbNewLine + _
                                                " * Undefined Spatial Reference" + vbNewLine + _
                                                " * Geographic Coordinate System" + vbNewLine + _
                                                " * Unrecognized Pixel Type" + vbNewLine + _
                                                " in the Map. Such layers will not be included in the selection."
    Public Const sInvalidFeatureLayerMsg As String = "There is at least one feature layer with" + vbNewLine + _
                                                        " * Undefined Spatial Reference" + vbNewLine + _
                                                        " * Geographic Coordinate System" + vbNewLine + _
                                                        " in the Map. Such layers will not be included in the selection."
    Public Const sInvalidTINLayerMsg As String = "There is at least one TIN layer with" + vbNewLine + _
                                            " * Undefined Spatial Reference" + vbNewLine + _
                                            " * Geographic Coordinate System" + vbNewLine + _
                                            " in the Map. Such layers will not be included in the selection."


    ''' <summary>
    ''' Runs two checks in order, writability and then presence in the map, and stops at the first
    ''' failure. sMessage is written only when the result is False.
    ''' </summary>
    Public Function ET_CheckOutput(ByRef checkFC As FCdetails, ByRef sMessage As String) As Boolean
        Dim sCheckPath As String = checkFC.locationPath
        ' ET_IsFolderWriteble tests the parent of the path it gets. For a shapefile, fullName
        ' "C:\out\a.shp" leads to a test of "C:\out". For a geodatabase, locationPath
        ' "C:\out\x.gdb" also leads to a test of "C:\out".
        If checkFC.locationCategory = "Folder" Then sCheckPath = checkFC.fullName
        If ET_IsFolderWriteble(sCheckPath) = False Then
            sMessage = "The selected folder is read only!!!" & vbNewLine & "Select different folder and try again"
            Return False
            Exit Function
        End If

        'Check if the output is already in the map. 
        If ET_IsItInTheMap(checkFC) = True Then
            sMessage = "There is a layer in the map with a source:" & vbNewLine & checkFC.fullName & " !!!" & vbNewLine & "Select different file name and try again"
            Return False
            Exit Function
        End If
        Return True
    End Function
    ''' <summary>
    ''' Takes everything before the first ".shp" as the stem, so "C:\out\roads.shp" and
    ''' "C:\out\roads" both give the stem "C:\out\roads".
    ''' </summary>
    Public Function ET_DoesShapeFileExist(ByRef pPath As String) As Boolean
        Try
            Dim sFileName As String
            If InStr(1, pPath, ".shp") > 0 Then
                sFileName = Left(pPath, InStr(1, pPath, ".shp") - 1)
            Else
                sFileName = pPath
            End If
            ' Any one of the three component files is enough, so a leftover roads.dbf alone
            ' reports the shapefile as existing. The caller uses this result for
            ' FCdetails.classExists.
            If My.Computer.FileSystem.FileExists(sFileName & ".shp") Or _
                My.Computer.FileSystem.FileExists(sFileName & ".dbf") Or _
                My.Computer.FileSystem.FileExists(sFileName & ".shx") Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ' No Return follows in this handler, so the function ends with the default value False
            ' after logging.
            Dim sMsg As String = Err.Description & ET_GetVerString()
            Dim sProc As String = "ET_DoesShapeFileExist"
            ET_WriteLogEntry(sMsg, sProc, False)
        End Try

    End Function
    ''' <summary>
    ''' Matches on workspace path and dataset browse name, both compared case-insensitively against
    ''' locationPath and baseName. A layer or table that cannot be read is skipped; any other
    ''' exception returns False.
    ''' </summary>
    Public Function ET_IsItInTheMap(ByVal checkFC As FCdetails) As Boolean
        Try
            Dim pDataSet As IDataset
            Dim pWorkspace As IWorkspace
            Dim i As Integer
            Dim pFColl As IEnumLayer
            Dim pFeatLayer As IFeatureLayer
            Dim pApp As IApplication
            Dim pMxDoc As IMxDocument
            Dim pMap As IMap
            pApp = m_App
            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap
            ' An empty map returns False at once, so standalone tables are not examined in that
            ' case either.
            If pMap.LayerCount = 0 Then
                Return False
                Exit Function
            End If

            'Check layer by layer FCs
            Dim psUID As UID = New UIDClass

            ' The UID limits which layers the enumerator returns. The True argument asks for
            ' layers nested inside group layers as well.
            psUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pFColl = pMap.Layers(psUID, True)
            pFColl.Reset()
            pFeatLayer = pFColl.Next
            While Not pFeatLayer Is Nothing
                If TypeOf pFeatLayer Is IFeatureLayer Then
                    ' A layer whose dataset or workspace cannot be read throws here and is
                    ' skipped, so one broken layer does not stop the scan.
                    Try
                        pDataSet = pFeatLayer
                        pWorkspace = pDataSet.Workspace
                        If UCase(pWorkspace.PathName) = UCase(checkFC.locationPath) _
                            And UCase(pDataSet.BrowseName) = UCase(checkFC.baseName) Then
                            Return True
                            Exit Function
                        End If
                    Catch exLayer As Exception
                    End Try
                End If
                pFeatLayer = pFColl.Next
            End While

            'Check  StandaloneTables
            Dim pTable As IStandaloneTable
            Dim pTableCollection As IStandaloneTableCollection
            ' The map object is queried for its standalone table interface. Tables are checked by
            ' index with the same path and name test used for layers.
            pTableCollection = pMap

            For i = 0 To pTableCollection.StandaloneTableCount - 1
                Try
                    pTable = pTableCollection.StandaloneTable(i)
                    pDataSet = pTable
                    pWorkspace = pDataSet.Workspace
                    If UCase(pWorkspace.PathName) = UCase(checkFC.locationPath) _
                        And UCase(pDataSet.BrowseName) = UCase(checkFC.baseName) Then
                        Return True
                        Exit Function
                    End If
                Catch exTable As Exception
                End Try
            Next
            Return False

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Tests the ReadOnly attribute of the parent directory, not of pPath itself. Callers therefore
    ''' pass a path inside the folder to be checked. For example, "C:\out\roads.shp" tests "C:\out".
    ''' </summary>
    Public Function ET_IsFolderWriteble(ByVal pPath As String) As Boolean
        Try
            Dim pDirInfo As DirectoryInfo
            Dim sName As String
            Dim pParentDirInfo As DirectoryInfo
            Dim sParentName As String
            pDirInfo = My.Computer.FileSystem.GetDirectoryInfo(pPath)
            sName = pDirInfo.Name
            pParentDirInfo = pDirInfo.Parent
            ' A root path such as "C:\" has no parent, so Parent is Nothing and this line throws.
            ' The handler then shows a message, logs it and returns False.
            sParentName = pDirInfo.Parent.FullName
            If (pParentDirInfo.Attributes And FileAttributes.ReadOnly) > 0 Then
                Return False
                Exit Function
            End If
            Return True
        Catch ex As Exception
            MsgBox("Error checking path" & pPath & _
                                 " Error:" & ex.Message)
            Dim sMsg As String = Err.Description & ET_GetVerString()
            Dim sProc As String = "ET_IsFolderWriteble1"
            ET_WriteLogEntry(sMsg, sProc, False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Shows a save dialog for a feature class and validates the choice into outputFC. Both the
    ''' field values and the Boolean result tell the caller whether the output can be used. Values
    ''' such as classReplace are written only on the paths that reach them.
    ''' </summary>
    Friend Function ET_GetUserFCName(ByRef sTitle As String, ByRef outputFC As FCdetails, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As Boolean
        Dim pApp As IApplication
        Dim pDlg As IGxDialog
        Dim pFilter As IGxObjectFilter
        Dim pInitialLocation As IGxObject = Nothing

        Dim pFWSpace As IFeatureWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory = Nothing
        Dim pWorkspace As IWorkspace
        Dim bFClassExist As Boolean = False
        Dim iStyle As Integer = MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation
        Dim sFGDBNameAlreadyExist As String = "The output feature class already exists. Do you want to replace it?"
        Dim sInvalidNameMessage As String = "Cannot use the name specified. Please set a different name for the output."
        Dim sMsg As String
        Dim sTitle2 As String = "ET Surface"
        Dim iStyleS As MsgBoxStyle = MsgBoxStyle.OkOnly
        Dim sInvalidNameFile As String
        Const sGet As String = "ET_GetUserFCName"

        pApp = m_App
        pDlg = New GxDialogClass
        pFilter = New GxFilterFeatureClassesClass
        Dim bAns As Boolean = False
        Try
            pDlg.ObjectFilter = pFilter
            pDlg.Title = sTitle

            'Activate dialog
            If pForm Is Nothing OrElse IsNothing(pForm.Controls) Then
                bAns = pDlg.DoModalSave(pApp.hWnd)
            Else
                bAns = pDlg.DoModalSave(pForm.Handle.ToInt32)
            End If
            If bAns Then
                pInitialLocation = pDlg.FinalLocation
                'Assign output to outputFC structure
                outputFC.locationPath = pInitialLocation.FullName
                ' The trailing backslash is removed first because ET_GetWorkSpaceType returns
                ' "Unknown" for paths that end in "\". For example, "C:\out\" becomes "C:\out".
                If Right(outputFC.locationPath, 1) = "\" Then outputFC.locationPath = Left(outputFC.locationPath, Len(outputFC.locationPath) - 1)
                outputFC.className = pDlg.Name
                outputFC.locationCategory = ET_GetWorkSpaceType(outputFC.locationPath)

                'Validate selected output
                If outputFC.locationCategory = "Folder" Then
                    'Output is  Shapefile
                    Dim anObj As Object = CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory")
                    pWorkspaceFactory = anObj
                    pWorkspace = pWorkspaceFactory.OpenFromFile(outputFC.locationPath, 0)
                    pFWSpace = pWorkspace
                    If InStr(1, outputFC.className, ".shp") > 0 Then
                        outputFC.baseName = Replace(outputFC.className, ".shp", "")
                    Else
                        outputFC.baseName = outputFC.className
                    End If

                    outputFC.baseName = ET_ValidateFCName(outputFC.baseName, pFWSpace)
                    outputFC.className = outputFC.baseName & ".shp"
                    outputFC.fullName = outputFC.locationPath & "\" & outputFC.className
                    outputFC.classExists = ET_DoesShapeFileExist(outputFC.fullName)
                    outputFC.locationWritable = ET_IsFolderWriteble(outputFC.fullName)
                    ' Setting the flag here sends an existing shapefile to the replace prompt
                    ' below rather than to the invalid-name message.
                    bFClassExist = True
                ElseIf outputFC.locationCategory = "File Geodatabase" Or outputFC.locationCategory = "Personal Geodatabase" Then
                    'Output is GDB Feature class
                    'Get the feature workspace
                    If outputFC.locationCategory = "File Geodatabase" Then
                        Dim anObj As Object = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")
                        pWorkspaceFactory = anObj
                    ElseIf outputFC.locationCategory = "Personal Geodatabase" Then
                        Dim anObj As Object = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
                        pWorkspaceFactory = anObj
                    End If
                    pWorkspace = pWorkspaceFactory.OpenFromFile(outputFC.locationPath, 0)
                    pFWSpace = pWorkspace
                    ' Geodatabase classes carry no extension, so className and baseName end up the
                    ' same validated name.
                    outputFC.className = ET_ValidateFCName(outputFC.className, pFWSpace)
                    outputFC.baseName = outputFC.className
                    outputFC.fullName = outputFC.locationPath & "\" & outputFC.className
                    ' bFClassExist is passed by reference, so the call can set it. The later
                    ' choice between the replace prompt and the invalid-name message depends on
                    ' its value.
                    outputFC.classExists = ET_DoesPGDBFeatureClassExist(outputFC.fullName, bFClassExist) 'If output already exists 
                    outputFC.fullName = outputFC.locationPath & "\" & outputFC.className
                    If outputFC.locationCategory = "File Geodatabase" Then
                        ' File geodatabases are marked writable without a check.
                        outputFC.locationWritable = True
                    ElseIf outputFC.locationCategory = "Personal Geodatabase" Then
                        ' For a personal geodatabase, fullName is "C:\out\x.mdb\roads", so
                        ' ET_IsFolderWriteble tests the ReadOnly attribute of "C:\out\x.mdb"
                        ' itself.
                        outputFC.locationWritable = ET_IsFolderWriteble(outputFC.fullName)
                    End If

                Else
                    MsgBox("Unsupported output type", vbCritical, "ET GeoWizards")
                    outputFC.className = String.Empty
                    outputFC.classValid = False
                    Return False
                    Exit Function
                End If
                ' Decision order: a read-only location rejects first. An existing output is then
                ' rejected if it is loaded in the map, offered for replacement when bFClassExist
                ' is set, and otherwise rejected as an invalid name. Only a new output in a
                ' writable place is accepted without asking.
                If outputFC.locationWritable = False Then
                    MsgBox("Output location is read-only. Please select a different location", vbCritical, "ET GeoWizards")
                    outputFC.classValid = False
                ElseIf outputFC.classExists = True Then
                    'If output already exists 
                    If ET_IsItInTheMap(outputFC) = True Then
                        sInvalidNameFile = "There is a layer in the map with a source:" & vbNewLine & outputFC.fullName & " !!!" & vbNewLine & "Please select different output name."
                        MsgBox(sInvalidNameFile, iStyleS, sTitle2)
                        outputFC.className = String.Empty
                        outputFC.classValid = False

                    ElseIf outputFC.locationWritable = False Then
                        MsgBox("Output location is read-only. Please select a different location", vbCritical, "ET GeoWizards")
                        outputFC.classValid = False

                    ElseIf bFClassExist Then
                        ' Answering Yes marks the output for replacement and accepts it. Answering
                        ' No clears className and rejects it.
                        If MsgBox(sFGDBNameAlreadyExist, iStyle, sTitle2) = MsgBoxResult.Yes Then
                            outputFC.classReplace = True
                            outputFC.classValid = True
                        Else
                            outputFC.className = String.Empty
                            outputFC.classValid = False
                        End If
                    Else
                        MsgBox(sInvalidNameMessage, iStyleS, sTitle2)
                        outputFC.className = String.Empty
                        outputFC.classValid = False
                    End If
                Else
                    'If output is clear
                    outputFC.classValid = True
                End If
            Else
                'If dialog was cancelled
                outputFC.classValid = False
            End If
            ' A cancelled dialog reaches this line with classValid False, so cancelling and
            ' rejecting look the same to the caller.
            Return outputFC.classValid
        Catch ex As Exception
            sMsg = Err.Description & ET_GetVerString()
            ET_WriteLogEntry(sMsg, sGet, False)
            Return False
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Shows an open dialog for choosing a folder or geodatabase. The basic types filter is the
    ''' default and the workspace filter is the alternative. The choice is validated into outputFW.
    ''' </summary>
    Friend Function ET_GetUserWSName(ByRef sTitle As String, ByRef outputFW As FWdetails, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As Boolean
        Const sGet As String = "ET_GetUserWSName"
        Try
            Dim pApp As IApplication = m_App

            Dim pDlg As IGxDialog = Nothing
            Dim pFilterF As IGxObjectFilter = Nothing
            Dim pFilterWS As IGxObjectFilter = Nothing
            Dim pFilterCol As IGxObjectFilterCollection = Nothing
            Dim pObj As IGxObject = Nothing

            Dim bAns As Boolean
            Dim GxEnumObj As IEnumGxObject = Nothing

            pDlg = New GxDialogClass
            pFilterWS = New GxFilterWorkspacesClass
            pFilterF = New GxFilterBasicTypesClass
            pDlg = New GxDialogClass
            ' The dialog object also implements the filter collection interface, and adding
            ' filters through it replaces the single ObjectFilter used elsewhere.
            pFilterCol = pDlg
            pFilterCol.AddFilter(pFilterF, True)
            pFilterCol.AddFilter(pFilterWS, False)
            pDlg.Title = sTitle
            'select file
            Dim pPDirInfo As DirectoryInfo
            If pForm Is Nothing Then
                bAns = pDlg.DoModalOpen(pApp.hWnd, GxEnumObj)
            Else
                bAns = pDlg.DoModalOpen(pForm.Handle, GxEnumObj)
            End If
            If bAns Then
                ' Only the first selected object is used.
                pObj = GxEnumObj.Next
                outputFW.wsName = pObj.FullName
                outputFW.wsCategory = ET_GetWorkSpaceType(outputFW.wsName)
                outputFW.wsValid = pObj.IsValid
                ' Unlike ET_IsFolderWriteble, this tests the chosen folder's own ReadOnly
                ' attribute. When that test passes, wsValid keeps the value from pObj.IsValid.
                If outputFW.wsCategory = "Folder" Then
                    pPDirInfo = My.Computer.FileSystem.GetDirectoryInfo(outputFW.wsName)
                    If (pPDirInfo.Attributes And FileAttributes.ReadOnly) > 0 Then
                        MsgBox("Output location is read-only. Please select a different location", vbCritical, "ET Surface")
                        outputFW.wsValid = False
                        Return False
                        Exit Function
                    End If
                ElseIf outputFW.wsCategory = "File Geodatabase" Then
                    outputFW.wsValid = True
                ElseIf outputFW.wsCategory = "Personal Geodatabase" Then
                    ' For a personal geodatabase the ReadOnly attribute is read from the .mdb path
                    ' itself.
                    pPDirInfo = My.Computer.FileSystem.GetDirectoryInfo(outputFW.wsName)
                    If (pPDirInfo.Attributes And FileAttributes.ReadOnly) > 0 Then
                        MsgBox("Output location is read-only. Please select a different location", vbCritical, "ET Surface")
                        outputFW.wsValid = False
                        Return False
                        Exit Function
                    End If
                Else
                    MsgBox("Unsupported output type", vbCritical, "ET Surface")
                    outputFW.wsCategory = "Unknown"
                    outputFW.wsValid = False
                    Return False
                    Exit Function
                End If
            Else
                outputFW.wsValid = False
            End If


            Return outputFW.wsValid
        Catch ex As Exception
            ' This handler has no Return, so after logging the function returns the default False.
            Dim sMsg As String = Err.Description & ET_GetVerString()
            ET_WriteLogEntry(sMsg, sGet, False)
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Asks for a location and name for a new TIN. It rejects a name that is already a TIN and
    ''' accepts only a plain folder location.
    ''' </summary>
    Friend Function ET_GetUserTinName(ByRef sTitle As String, ByRef outputFW As FWdetails, ByRef outTinWS As String, ByRef outTinName As String, _
                                     Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As Boolean
        Const sGet As String = "ET_GetUserWSName"
        Try
            Dim pApp As IApplication = m_App

            Dim pDlg As IGxDialog = Nothing
            Dim pFilterF As IGxObjectFilter = Nothing
            Dim pFilterWS As IGxObjectFilter = Nothing
            Dim pFilterCol As IGxObjectFilterCollection = Nothing
            Dim pObj As IGxObject = Nothing

            Dim bAns As Boolean
            Dim GxEnumObj As IEnumGxObject = Nothing

            pDlg = New GxDialogClass
            pFilterWS = New GxFilterTINDatasetsClass
            pFilterF = New GxFilterBasicTypesClass
            pDlg = New GxDialogClass
            pFilterCol = pDlg
            'Set the TIN Filter
            pFilterCol.AddFilter(pFilterWS, True)
            pDlg.Title = sTitle
            'select file
            Dim pPDirInfo As DirectoryInfo

            If pForm Is Nothing Then
                bAns = pDlg.DoModalSave(pApp.hWnd)
            Else
                bAns = pDlg.DoModalSave(pForm.Handle)
            End If
            If bAns Then
                Dim pGxOBJ As IGxObject
                pGxOBJ = pDlg.InternalCatalog.SelectedObject
                Dim sCategory As String
                sCategory = pGxOBJ.Category
                Dim clasID As String
                clasID = pGxOBJ.ClassID.Value.ToString
                ' outTinWS and outTinName are set before any check, so these ByRef outputs hold
                ' the dialog's choice even when the routine then returns False.
                outTinWS = pDlg.FinalLocation.FullName
                outTinName = pDlg.Name

                'Check if the tin datasource is proper one
                Dim anObj As Object = CreateObject("esriDataSourcesFile.TinWorkspaceFactory")
                Dim pFact As IWorkspaceFactory = anObj
                Dim pTinWS As ITinWorkspace = pFact.OpenFromFile(outTinWS, 0)
                Dim bIsTin As Boolean = pTinWS.IsTin(outTinName)
                If bIsTin = True Then
                    Dim App As MsgBoxResult = MsgBox("Tin exists. Please select a different location")
                    outputFW.wsValid = False
                    Return False
                    Exit Function
                End If


                ' The target is location\name, for example "C:\tins\dem". It counts as "Folder"
                ' unless it ends in .mdb, .gdb or .sde.
                outputFW.wsName = pDlg.FinalLocation.FullName & "\" & pDlg.Name
                outputFW.wsCategory = ET_GetWorkSpaceType(outputFW.wsName)
                If outputFW.wsCategory = "Folder" Then
                    Dim pPDir As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(outputFW.wsName)
                    ' A directory that does not exist yet is accepted, because there is no
                    ' attribute to test. An existing one must not be read-only.
                    If pPDir.Exists Then
                        If (pPDir.Attributes And FileAttributes.ReadOnly) > 0 Then
                            MsgBox("Output location is read-only. Please select a different location", vbCritical, "ET Surface")
                            outputFW.wsValid = False
                            Return False
                            Exit Function
                        Else
                            outputFW.wsValid = True
                        End If
                    Else
                        outputFW.wsValid = True
                    End If

                Else
                    MsgBox("Unsupported output type", vbCritical, "ET Surface")
                    outputFW.wsCategory = "Unknown"
                    outputFW.wsValid = False
                    Return False
                    Exit Function
                End If
            Else
                outputFW.wsValid = False
            End If

            Return outputFW.wsValid
        Catch ex As Exception
            ' On error the message is shown, then logged, and the function returns the default
            ' False.
            MsgBox(ex.Message)
            Dim sMsg As String = String.Concat(ex.Message, ET_GetVerString())
            Dim sMod As String = "ET_GetUserWSName"
            ET_WriteLogEntry(sMsg, sMod, False)
        Finally

        End Try
    End Function
    Public Function ET_CopyFile(ByVal sSourceName As String, ByVal sDestName As String) As Boolean
        Try
            ' CopyFile is called without the overwrite flag, so an existing destination throws.
            ' That case goes to the handler and returns False after a message box.
            My.Computer.FileSystem.CopyFile(sSourceName, sDestName)
            Return True
            Exit Function
        Catch ex As Exception
            MsgBox("Could not copy file:" & sSourceName & _
                     " Error:" & ex.Message)
            Dim sMsg As String = Err.Description & ET_GetVerString()
            Dim sProc As String = "ET_CopyFile"
            ET_WriteLogEntry(sMsg, sProc, False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Deletes the first dataset of any type whose name equals sName from the workspace at sPath.
    ''' The category picks the workspace factory ProgID. For example, ("C:\out.gdb", "roads", "File
    ''' Geodatabase") opens the file geodatabase and deletes "roads".
    ''' </summary>
    Public Function ET_DeleteFC(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean
        Try
            Dim bAns As Boolean = False
            Dim pDataset As IDatasetName
            Dim pEnumDS As IEnumDatasetName
            Dim pFWSManage As IFeatureWorkspaceManage
            Dim pPropSet As IPropertySet = New PropertySet
            Dim pWSName As IWorkspaceName
            ' The workspace is opened from a DATABASE connection property, so sPath must be the
            ' folder or geodatabase path itself.
            pPropSet.SetProperty("DATABASE", sPath)
            pWSName = New WorkspaceName
            pWSName.ConnectionProperties = pPropSet
            If sCategory = "Folder" Then
                pWSName.WorkspaceFactoryProgID = "esriDataSourcesFile.shapefileWorkspaceFactory"
            ElseIf sCategory = "File Geodatabase" Then
                pWSName.WorkspaceFactoryProgID = "esriDataSourcesGDB.FileGDBWorkspaceFactory"
            ElseIf sCategory = "Personal Geodatabase" Then
                pWSName.WorkspaceFactoryProgID = "esriDataSourcesGDB.AccessWorkspaceFactory"
            End If
            Dim pWS As IWorkspace
            pWS = pWSName.WorkspaceFactory.Open(pPropSet, 0)
            pEnumDS = pWS.DatasetNames(esriDatasetType.esriDTAny)
            pDataset = pEnumDS.Next
            pFWSManage = pWS
            While Not pDataset Is Nothing
                ' The name is compared exactly as the workspace lists it. A shapefile may be
                ' listed without its extension, so sName should match that form.
                If pDataset.Name = sName Then
                    ' A dataset that cannot be deleted returns False without trying.
                    If pFWSManage.CanDelete(pDataset) Then
                        pFWSManage.DeleteByName(pDataset)
                        Return True
                    Else
                        Return False
                    End If
                End If
                pDataset = pEnumDS.Next
            End While
            ' No matching dataset counts as success, because there is nothing left to delete.
            Return True
        Catch ex As Exception
            MsgBox("Error deleting " & sPath & "\" & sName & _
                  " Error:" & ex.Message)
            Dim sMsg As String = Err.Description & ET_GetVerString()
            Dim sProc As String = "ET_DeleteFC"
            ET_WriteLogEntry(sMsg, sProc, False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Compares a user tolerance with one computed from the layer's feature class. It returns False
    ''' only when the value is far too big or an error occurs. Milder warnings come back in sMessage
    ''' while the result stays True.
    ''' </summary>
    Public Function validateFuzzy(ByRef sLayer As String, ByRef sFuzzy As String, ByRef sMessage As String) As Boolean

        Dim w As Long
        Try
            Dim pTol As Double
            ' w records the last step reached so the error box can show where a failure happened.
            ' For example, non-numeric sFuzzy fails in CType and shows "w=2".
            w = 1
            ' With an empty layer name pTol stays 0. Then any positive tolerance exceeds 0 *
            ' 100000 and is rejected as far too big, while 0 passes with an empty message.
            If sLayer <> "" Then
                Dim pFC As IFeatureClass
                Dim pFLayer As IFeatureLayer
                pFLayer = ET_getLayer(sLayer)
                pFC = pFLayer.FeatureClass
                pTol = ET_CalcFuzzyToleranceFC2(pFC)
            End If
            w = 2
            Dim pAssignedTol As Double
            ' An empty sFuzzy becomes 0, which is below pTol / 100 whenever pTol is positive and
            ' so triggers the too-small warning.
            If Len(sFuzzy) > 0 Then
                pAssignedTol = CType(sFuzzy, Double)
            Else
                pAssignedTol = 0
            End If
            w = 3
            'Check the tolerence for 100000 times smaller of the original tolerance
            If pAssignedTol > (pTol * 100000) Then
                sMessage = "The assigned tolerance is far too big." & vbNewLine & vbNewLine & _
                            "Please reset the value !!!"
                Return False
                Exit Function
            End If
            w = 4
            If pAssignedTol < (pTol / 100) Then
                sMessage = "The assigned tolerance is too small." & vbNewLine & vbNewLine & _
                    "Some of the problems might not be solved"
            ElseIf pAssignedTol > (pTol * 1000) Then
                sMessage = "The assigned tolerance is too big." & vbNewLine & vbNewLine & _
                    "This might result in some unwanted aproximations of the input shapes "
            Else
                sMessage = ""
            End If
            w = 5
            validateFuzzy = True
        Catch ex As Exception
            ' No value is assigned in this handler, so the function returns the default False.
            MsgBox(Err.Description & " w=" & CType(w, String))

        End Try
    End Function
    ''' <summary>
    ''' Save dialog for a dBASE table that is accepted only in a folder location. It fills outputFC
    ''' like ET_GetUserFCName, with the ".dbf" extension.
    ''' </summary>
    Friend Function ET_GetUserDBFName(ByRef sTitle As String, ByRef outputFC As FCdetails, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As Boolean

        Dim pApp As IApplication
        Dim pDlg As IGxDialog
        Dim pFilter As IGxObjectFilter
        Dim pInitialLocation As IGxObject = Nothing

        Dim pFWSpace As IFeatureWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory = Nothing
        Dim pWorkspace As IWorkspace
        Dim iStyle As Integer = MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation
        Dim sFGDBNameAlreadyExist As String = "The output table already exists. Do you want to replace it?"
        Dim sMsg As String
        Dim sTitle2 As String = "ET Surface"
        Dim iStyleS As MsgBoxStyle = MsgBoxStyle.OkOnly
        Const sGet As String = "ET_GetUserDBFName"

        pApp = m_App
        pDlg = New GxDialogClass
        pFilter = New GxFilterdBASEFilesClass
        Dim bAns As Boolean
        Try
            pDlg.ObjectFilter = pFilter
            pDlg.Title = sTitle

            'Activate dialog
            If pForm Is Nothing OrElse IsNothing(pForm.Controls) Then
                bAns = pDlg.DoModalSave(pApp.hWnd)
            Else
                bAns = pDlg.DoModalSave(pForm.Handle.ToInt32)
            End If
            If bAns Then
                pInitialLocation = pDlg.FinalLocation
                'Assign output to outputFC structure
                outputFC.locationPath = pInitialLocation.FullName
                If Right(outputFC.locationPath, 1) = "\" Then outputFC.locationPath = Left(outputFC.locationPath, Len(outputFC.locationPath) - 1)
                outputFC.className = pDlg.Name
                outputFC.locationCategory = ET_GetWorkSpaceType(outputFC.locationPath)

                'Validate selected output
                If outputFC.locationCategory = "Folder" Then
                    'Output is  Shapefile
                    Dim anObj As Object = CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory")
                    pWorkspaceFactory = anObj
                    pWorkspace = pWorkspaceFactory.OpenFromFile(outputFC.locationPath, 0)
                    pFWSpace = pWorkspace

                    ' Only the first ".dbf" text is removed, so "stats.dbf" gives baseName
                    ' "stats".
                    If InStr(1, outputFC.className, ".dbf") > 0 Then
                        outputFC.baseName = Replace(outputFC.className, ".dbf", "")
                    Else
                        outputFC.baseName = outputFC.className
                    End If
                    ' A table named like an existing shapefile would overwrite that shapefile's
                    ' attribute file. For example, "roads.dbf" is refused when "roads.shp" is in
                    ' the folder. The routine returns False without setting classValid.
                    If My.Computer.FileSystem.FileExists(outputFC.locationPath & "\" & outputFC.baseName & ".shp") = True Then
                        MsgBox("The selected output name participates in existing shapefile. Replacing it will corrupt the shapefile. Sellect a different output name.", vbOKOnly, "ET Surface")
                        Return False
                        Exit Function
                    End If
                    outputFC.baseName = ET_ValidateFCName(outputFC.baseName, pFWSpace)
                    outputFC.className = outputFC.baseName & ".dbf"
                    outputFC.fullName = outputFC.locationPath & "\" & outputFC.className
                    outputFC.classExists = My.Computer.FileSystem.FileExists(outputFC.fullName)
                    ' Passing the table's full path makes ET_IsFolderWriteble test the containing
                    ' folder.
                    outputFC.locationWritable = ET_IsFolderWriteble(outputFC.fullName)
                Else
                    MsgBox("Unsupported output type", vbCritical, "ET Surface")
                    outputFC.className = String.Empty
                    outputFC.classValid = False
                    Return False
                    Exit Function
                End If

                'If output  exists 
                If outputFC.locationWritable = False Then
                    MsgBox("Output location is read-only. Please select a different location", vbCritical, "ET Surface")
                    outputFC.classValid = False
                ElseIf outputFC.classExists Then

                    If outputFC.locationWritable = False Then
                        MsgBox("Output location is read-only. Please select a different location", vbCritical, "ET Surface")
                        outputFC.classValid = False
                    ElseIf MsgBox(sFGDBNameAlreadyExist, iStyle, sTitle2) = MsgBoxResult.Yes Then
                        outputFC.classReplace = True
                        outputFC.classValid = True
                    Else
                        outputFC.className = String.Empty
                        outputFC.classValid = False
                    End If
                Else
                    outputFC.classValid = True
                End If
            Else
                'If dialog was cancelled
                outputFC.classValid = False
            End If
            Return outputFC.classValid
        Catch ex As Exception
            sMsg = Err.Description & ET_GetVerString()
            ET_WriteLogEntry(sMsg, sGet, False)
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Asks for a text file name and returns its full path, or String.Empty on cancel or error. Any
    ''' existing file at that path is deleted first, so the caller gets a path that is free to
    ''' create.
    ''' </summary>
    Public Function ET_CreateTextFile(ByVal sTitle As String, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As String
        Dim pApp As IApplication = m_App
        Dim pDlg As IGxDialog = New GxDialogClass
        Dim pFilter As IGxObjectFilter = New GxFilterTextFilesClass
        Dim pInitialLocation As IGxObject = Nothing
        Dim bAns As Boolean
        Try
            pDlg.ObjectFilter = pFilter
            pDlg.Title = sTitle

            'Activate dialog
            If pForm Is Nothing OrElse IsNothing(pForm.Controls) Then
                bAns = pDlg.DoModalSave(pApp.hWnd)
            Else
                bAns = pDlg.DoModalSave(pForm.Handle.ToInt32)
            End If
            If bAns Then
                pInitialLocation = pDlg.FinalLocation
                Dim sName As String
                'Check name has proper extension
                If InStr(1, pDlg.Name, ".txt") > 0 Or InStr(1, pDlg.Name, ".asc") > 0 Or InStr(1, pDlg.Name, ".csv") > 0 Then
                    ' The location may or may not end in "\", for example at a drive root. A
                    ' separator is added only when it is missing.
                    If Right(pInitialLocation.FullName, 1) = "\" Then
                        sName = pInitialLocation.FullName & pDlg.Name
                    Else
                        sName = pInitialLocation.FullName & "\" & pDlg.Name
                    End If
                Else
                    If Right(pInitialLocation.FullName, 1) = "\" Then
                        sName = pInitialLocation.FullName & pDlg.Name & ".txt"
                    Else
                        sName = pInitialLocation.FullName & "\" & pDlg.Name & ".txt"
                    End If
                End If

                'Delete if exists
                If Len(Dir(sName)) > 0 Then Kill(sName)
                Return sName
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Dim sMsg As String = Err.Description & ET_GetVerString()
            Dim sProc As String = "ET_CreateTextFile"
            ET_WriteLogEntry(sMsg, sProc, False)
            Return String.Empty
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Open dialog for one text file. It returns the full path of the selected object, or
    ''' String.Empty on cancel or error.
    ''' </summary>
    Public Function ET_GetUserFileName(ByVal sTitle As String, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As String
        Dim pApp As IApplication = m_App
        Dim pDlg As IGxDialog = New GxDialogClass
        Dim pFilter As IGxObjectFilter = New GxFilterTextFilesClass
        Dim pInitialLocation As IGxObject = Nothing
        Dim bAns As Boolean
        Dim GxEnumObj As IEnumGxObject = Nothing
        Dim pn As IName
        Dim pObj As IGxObject = Nothing

        Try
            pDlg.ObjectFilter = pFilter
            pDlg.Title = sTitle
            ' Multi-select is off, so reading only the first enumerated object covers the whole
            ' selection.
            pDlg.AllowMultiSelect = False

            'Activate dialog
            If pForm Is Nothing OrElse IsNothing(pForm.Controls) Then
                bAns = pDlg.DoModalOpen(pApp.hWnd, GxEnumObj)
            Else
                bAns = pDlg.DoModalOpen(pForm.Handle.ToInt32, GxEnumObj)
            End If
            If bAns Then
                pInitialLocation = pDlg.FinalLocation
                GxEnumObj.Reset()
                pObj = GxEnumObj.Next
                pn = pObj.InternalObjectName
                Return pObj.FullName
            Else
                Return (String.Empty)
            End If
        Catch ex As Exception
            Dim sMsg As String = Err.Description & ET_GetVerString()
            Dim sProc As String = "ET_GetUserFileName"
            ET_WriteLogEntry(sMsg, sProc, False)
            Return String.Empty
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Classifies a path by its last four characters, ignoring case. "C:\d\a.mdb" gives "Personal
    ''' Geodatabase", "C:\d\a.gdb" gives "File Geodatabase", "C:\d\a.sde" gives "SDE Geodatabase",
    ''' and anything else, such as "C:\d", gives "Folder".
    ''' </summary>
    Private Function ET_GetWorkSpaceType(ByVal sPath As String) As String
        Try
            ' Callers trim the trailing "\" first, because a path like "C:\out\" is logged and
            ' classed "Unknown" rather than "Folder".
            If Right(sPath, 1) = "\" Then
                Dim sMsg As String = "The path should not finish with '\'"
                Dim sProc As String = "ET_GetWorkSpaceType"
                ET_WriteLogEntry(sMsg, sProc, False)
                Return "Unknown"
            ElseIf UCase(Right(sPath, 4)) = ".MDB" Then
                Return "Personal Geodatabase"
                Exit Function
            ElseIf UCase(Right(sPath, 4)) = ".GDB" Then
                Return "File Geodatabase"
                Exit Function
            ElseIf UCase(Right(sPath, 4)) = ".SDE" Then
                Return "SDE Geodatabase"
                Exit Function
            Else
                Return "Folder"
                Exit Function
            End If
        Catch ex As Exception
            Dim sMsg As String = Err.Description & ET_GetVerString()
            Dim sProc As String = "ET_GetWorkSpaceType"
            ET_WriteLogEntry(sMsg, sProc, False)
            Return "Unknown"
        End Try

    End Function
    ''' <summary>
    ''' Returns True only for a Nothing reference or when the type test throws. Projected and all
    ''' other coordinate systems both return False, so geographic references count as known here.
    ''' </summary>
    Public Function ET_IsSpatRefUnknown(ByVal inSref As ISpatialReference) As Boolean
        Try
            If inSref Is Nothing Then
                'Spatial reference is undefined
                Return True
                Exit Function
            ElseIf TypeOf (inSref) Is IProjectedCoordinateSystem Then
                Return False
            Else
                Return False
            End If
        Catch ex As Exception
            'If spat ref is undefined
            Return True
        End Try
    End Function
End Module
