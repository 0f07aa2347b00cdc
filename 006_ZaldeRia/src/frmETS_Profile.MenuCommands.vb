' Menu command handlers for the profile form: saving and opening project files, adding surfaces
' and map layers to the chart, saving or exporting the profile, changing chart and sampling
' settings, and managing station labels. The handlers share the form's state: cControl holds the
' chart and its colNames list of layerDef entries, _polyline is the line being profiled,
' _displayType chooses between profile and line of sight behaviour, and _projectFileName is the
' current project path. Added data flows from map layers through ETSProfiles builders into
' addNewProfile, which puts it on the chart. Each handler catches its own exceptions and writes
' them to the ETLogs log file without showing the user an error.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports System.IO

Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves only when the dialog returns OK and a file name was chosen. On success the path
    ''' becomes the current project and the window title is rebuilt; on failure only a message is
    ''' shown.
    ''' </summary>
    Private Sub tsmSaveProjectAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSaveProjectAs.Click
        Try
            If sfdProject.ShowDialog() = DialogResult.OK Then  '.FileName returns a string containing the path and filename to the selected file
                If sfdProject.FileName <> String.Empty Then
                    ' ETS_SaveProject is given the path, the display type and the chart control,
                    ' and its Boolean result decides whether the form adopts the new name, so a
                    ' failed save leaves _projectFileName and the title unchanged.
                    If ETSProject.ETS_SaveProject(sfdProject.FileName, _displayType, cControl) Then
                        _projectFileName = sfdProject.FileName
                        ' Only the exact value "Visibility" gives the line of sight title; every
                        ' other display type gets the profile title. The open handler applies the
                        ' same rule, so the two must be kept in step.
                        If _displayType = "Visibility" Then
                            Me.Text = _projectFileName & " - " & "ETS Line of sight"
                        Else
                            Me.Text = _projectFileName & " - " & "ETS Profile"
                        End If
                    Else
                        MsgBox("Error saving the project. See Log file for details.")
                    End If
                End If
            End If
        Catch ex As Exception
            ' The exception message is logged with the version string and a form:handler tag; the
            ' user gets no message, so a failed save shows nothing on screen.
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmSaveProjectAs_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a project chosen in the open dialog, which is built with this form as its argument;
    ''' the path is read from the dialog's file name text box rather than from a file dialog result.
    ''' </summary>
    Private Sub tsmOpenProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmOpenProject.Click
        Try
            Dim diaOO As New frmETS_OpenProject(Me)
            Dim sFilename As String

            If diaOO.ShowDialog() = DialogResult.OK Then    'if the user selected the open button
                sFilename = diaOO.txtFileName.Text
                ' ETS_LoadProject fills cControl and _polyline from the file; only a successful
                ' load changes the current project name and the title.
                If ETSProject.ETS_LoadProject(sFilename, cControl, _polyline) Then
                    tlvTOC.Roots = cControl.colNames
                    _projectFileName = sFilename
                    If _displayType = "Visibility" Then
                        Me.Text = _projectFileName & " - " & "ETS Line of sight"
                    Else
                        Me.Text = _projectFileName & " - " & "ETS Profile"
                    End If
                End If
                ' The tree roots are assigned again whenever the dialog returned OK, even after a
                ' failed load, so the tree always shows whatever colNames holds after the attempt.
                tlvTOC.Roots = cControl.colNames
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmOpenProject_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Offers every map surface not yet on the chart, plus the polyline's own heights when it is Z
    ''' aware, and adds the chosen one as a new profile.
    ''' </summary>
    Private Sub tsmAddSurface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmAddSurface.Click
        Try
            Dim colSurfaces As Microsoft.VisualBasic.Collection = ETLayers.ET_GfenlaNiaLayers("RTETT", False, 0) ' Collect the surface layers in the map, don't want to add a surface that is already present
            Dim profNames As New List(Of String)   'Holds the names of the surface or PolylineZ to be added
            Dim proflayer As ZalsaZo.layerDef    'Loop variable
            Dim bFound As Boolean               'True if the surface is already present

            ' Nothing is tested before Count so a missing collection never reaches the Count call;
            ' both cases show the same message and stop.
            If colSurfaces Is Nothing Then
                MsgBox("There are no suitable surface layers in the map to be added. " & _
                    "A surface can only be present once.")
                Exit Sub
            ElseIf colSurfaces.Count = 0 Then
                MsgBox("There are no suitable surface layers in the map to be added. " & _
                    "A surface can only be present once.")
                Exit Sub
            End If

            ' The VB Collection is 1-based, hence 1 To Count. For example, map surfaces A and B
            ' with A already in colNames give profNames = [B].
            For i As Integer = 1 To colSurfaces.Count
                bFound = False
                For Each proflayer In cControl.colNames
                    ' Names are matched by exact, case-sensitive string comparison of the item's
                    ' ToString with pName.
                    If colSurfaces(i).ToString = proflayer.pName Then
                        bFound = True
                        Exit For
                    End If
                Next proflayer
                If bFound = False Then
                    profNames.Add(colSurfaces(i).ToString)
                End If
            Next i

            'Is the polyline zaware, if so then add the polylineZ as a possible profile
            Dim zAwareGeom As IZAware = _polyline
            ' "PolylineZ" is a reserved entry name for the polyline's own Z values; it is offered
            ' once, only when the geometry is Z aware, and not again once it is on the chart.
            If zAwareGeom.ZAware Then
                bFound = False
                For Each proflayer In cControl.colNames
                    If proflayer.pName = "PolylineZ" Then
                        bFound = True
                        Exit For
                    End If
                Next proflayer
                If bFound = False Then
                    profNames.Add("PolylineZ")
                End If
            End If

            ' The list is empty when every map surface is already charted and the PolylineZ entry
            ' is either unavailable or already present.
            If profNames.Count = 0 Then
                MsgBox("There are no suitable surface layers in the map to be added. " & _
                    "A surface can only be present once.")
                Exit Sub
            End If

            ' Display the Multi Line chart
            Dim surfaceName As String = String.Empty
            Dim diaAddSurface As New frmETS_AddSurface(Me)
            diaAddSurface.profNames = profNames
            ' The dialog opens 20 pixels right of and 40 below the form's corner, clamped to zero
            ' so it never gets negative coordinates; a form at (-50, 10) gives (0, 50).
            Dim thePoint As System.Drawing.Point = New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If thePoint.X < 0 Then thePoint.X = 0
            If thePoint.Y < 0 Then thePoint.Y = 0
            diaAddSurface.Location = thePoint

            If diaAddSurface.ShowDialog() = DialogResult.OK Then
                surfaceName = diaAddSurface.cmbSurface.Text
                Dim pProfile As ZalsaZo.Profile
                ' The chosen name picks the builder: "PolylineZ" reads heights from the polyline,
                ' any other name is passed as a surface name. A Nothing result is skipped without
                ' a message.
                If surfaceName = "PolylineZ" Then
                    pProfile = ETSProfiles.ETS_GetPolylineZProfile(_polyline)
                Else
                    pProfile = ETSProfiles.ETS_GzalsaZo(surfaceName, _polyline)
                End If
                If pProfile IsNot Nothing Then addNewProfile(pProfile)
            End If


        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmAddSurface_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a feature layer to the chart. Polygon and polyline layers become intersection entries
    ''' and point layers become point entries, each tied to a surface chosen from those already on
    ''' the chart.
    ''' </summary>
    Private Sub tsmAddLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmAddLayer.Click
        Try
            Dim colLayers As Microsoft.VisualBasic.Collection = ETLayers.ET_GetFeatureLayers("All", False) ' Collect the valid layers in the map
            If colLayers Is Nothing Then
                MsgBox("There are no suitable layers in the map to be added. " & _
                    "A layer can only be present once.")
                Exit Sub
            ElseIf colLayers.Count = 0 Then
                MsgBox("There are no suitable layers in the map to be added. " & _
                    "A layer can only be present once.")
                Exit Sub
            End If

            Dim surfaceLayers As New List(Of String)         'Holds the names of the surface layers already present
            Dim objectLayers As New List(Of String)          'Holds the names of the object layers already present
            Dim profNames As New List(Of String)             'Holds the names of the object and surface layers to be added
            Dim proflayer As ZalsaZo.layerDef              'Loop variable

            ' Existing entries are split by pType: "Surface" names become the surface choices in
            ' the dialog, and every other name blocks that layer from being offered again.
            For Each proflayer In cControl.colNames
                If proflayer.pType = "Surface" Then
                    surfaceLayers.Add(proflayer.pName)
                Else
                    objectLayers.Add(proflayer.pName)
                End If
            Next proflayer

            For i As Integer = 1 To colLayers.Count
                If Not objectLayers Is Nothing Then
                    ' Only object layer names exclude a layer, so a map layer whose name matches a
                    ' charted surface is still offered.
                    If Not objectLayers.Contains(colLayers(i).ToString) Then profNames.Add(colLayers(i).ToString)
                Else
                    profNames.Add(colLayers(i).ToString)
                End If
            Next i

            If profNames.Count = 0 Then
                MsgBox("There are no suitable layers in the map to be added. " & _
                    "A layer can only be present once.")
                Exit Sub
            End If

            Dim diaAddLayer As New frmETS_AddLayer
            diaAddLayer.profNames = surfaceLayers
            diaAddLayer.layerNames = profNames
            If diaAddLayer.ShowDialog() = DialogResult.OK Then
                Dim layerName As String = diaAddLayer.cmbLay.Text
                Dim surfaceName As String = diaAddLayer.cmbSurface.Text
                Dim attributeName As String = diaAddLayer.lstFields.Text
                Dim displayType As String = diaAddLayer.displayType
                Dim recordType As String = diaAddLayer.cmbRecordType.Text
                ' The buffer text is converted implicitly to Single; text that is not a number
                ' throws, and the handler ends in the log entry with nothing added.
                Dim buffer As Single = diaAddLayer.txtBuffer.Text
                Dim bStacked As Boolean = diaAddLayer.chkStacked.Checked
                Dim definitionList As List(Of ZalsaZo.graphDefinition) = diaAddLayer.defList

                Dim fLayer As IFeatureLayer = ETLayers.ET_getLayer(layerName)
                Dim fClass As IFeatureClass = fLayer.FeatureClass
                Dim dataset As IDataset = fClass
                Dim ws As IWorkspace = dataset.Workspace
                ' The source string joins the workspace path and the dataset's browse name with a
                ' backslash, and is stored on the new entry as the data origin.
                Dim source As String = ws.PathName & "\" & dataset.BrowseName

                ' Polygon layers are stored with type "Polyline" and polyline layers with type
                ' "Point", matching the shape a crossing with the profile line takes. Shape types
                ' other than polygon, polyline and point add nothing; the form is only refreshed.
                If fClass.ShapeType = esriGeometryType.esriGeometryPolygon Or fClass.ShapeType = esriGeometryType.esriGeometryPolyline Then    ' is the features a Polygon or Polyline
                    Dim lInters As List(Of ZalsaZo.sInter) = ETSProfiles.ETS_GetInterLayer(_polyline, layerName, attributeName)
                    Dim objPInter As New ZalsaZo.pInter(layerName)
                    objPInter.NameField = attributeName
                    If fClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        objPInter.Type = "Polyline"
                    ElseIf fClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        objPInter.Type = "Point"
                    End If
                    objPInter.Source = source
                    objPInter.Surface = surfaceName
                    objPInter.pointList = lInters
                    addNewProfile(objPInter)
                ElseIf fClass.ShapeType = esriGeometryType.esriGeometryPoint Then         'if the feature is a point then process it
                    ' The same settings passed to ETS_GetPointLayer (buffer, display type, record
                    ' type, stacked flag, definitions) are copied onto the entry so it records how
                    ' its points were built.
                    Dim lPoints As List(Of ZalsaZo.sPoint) = ETSProfiles.ETS_GetPointLayer(_polyline, layerName, surfaceName, attributeName, buffer, displayType, recordType, bStacked, definitionList)
                    Dim objPPoint As New ZalsaZo.pPoint(layerName)
                    objPPoint.NameField = attributeName
                    objPPoint.Type = displayType
                    objPPoint.Source = source
                    objPPoint.Surface = surfaceName
                    objPPoint.Buffer = buffer
                    objPPoint.definitionList = definitionList
                    objPPoint.elevationType = recordType
                    objPPoint.bStacked = bStacked

                    'Get the min and max heights from the built point list that's held by the layer
                    objPPoint.pointList = lPoints
                    ' The sentinels ±999999999 track the range. A point is skipped when either
                    ' height equals dNoData. If no point contributes, the sentinel stays and the
                    ' bound becomes dNoData. Example: points (b 10, p 14) and (b 12, p dNoData)
                    ' give Min 10 and Max 14.
                    Dim minHeight As Double = 999999999
                    Dim maxHeight As Double = -999999999
                    Dim tempMinHeight As Double
                    Dim tempMaxHeight As Double

                    If lPoints.Count > 0 Then
                        For Each aPoint As ZalsaZo.sPoint In lPoints
                            If aPoint.pHeight <> dNoData And aPoint.bHeight <> dNoData Then 'Make sure heights are not the no information value
                                ' Both the base and point heights count, so the range spans the
                                ' lower and upper value of every valid point.
                                tempMinHeight = Math.Min(aPoint.bHeight, aPoint.pHeight)
                                tempMaxHeight = Math.Max(aPoint.bHeight, aPoint.pHeight)
                                If tempMinHeight < minHeight Then minHeight = tempMinHeight
                                If tempMaxHeight > maxHeight Then maxHeight = tempMaxHeight
                            End If
                        Next
                        If minHeight <> 999999999 Then
                            objPPoint.MinHeight = minHeight
                        Else
                            objPPoint.MinHeight = dNoData
                        End If
                        If maxHeight <> -999999999 Then
                            objPPoint.MaxHeight = maxHeight
                        Else
                            objPPoint.MaxHeight = dNoData
                        End If
                    Else
                        objPPoint.MinHeight = dNoData
                        objPPoint.MaxHeight = dNoData
                    End If

                    addNewProfile(objPPoint)
                End If
                ' Redraws the form so the added entry is displayed.
                Me.Refresh()
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmAddLayer_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the save dialog only when ETS_IsSuitableAll_1 returns a feature layer for point or
    ''' polyline geometry; a Nothing result gives the editing-session hint instead.
    ''' </summary>
    Private Sub tsmSaveInCurrentLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSaveInCurrentLayer.Click
        Try
            Dim acceptableGeometry As New List(Of esriGeometryType) ' the saved object must be a PointZ or PolylineZ
            acceptableGeometry.Add(esriGeometryType.esriGeometryPoint)
            acceptableGeometry.Add(esriGeometryType.esriGeometryPolyline)
            Dim selectedLayer As IFeatureLayer = ETSProfiles.ETS_IsSuitableAll_1(acceptableGeometry, True, False)
            If Not selectedLayer Is Nothing Then
                Dim diaSaveInLayer As New frmETS_SaveInLayer(Me)
                diaSaveInLayer.labLayer.Text = selectedLayer.Name
                ' Only entries whose pType is "Surface" are offered as height sources; the next
                ' dialogs fill their surface lists the same way.
                For Each proflayer As ZalsaZo.layerDef In cControl.colNames
                    If proflayer.pType = "Surface" Then
                        diaSaveInLayer.cmbSurface.Items.Add(proflayer.pName)
                    End If
                Next proflayer
                diaSaveInLayer.pPolyline = _polyline
                diaSaveInLayer.ShowDialog()
            Else
                MsgBox("Start an editing session and set as a target layer in the editor a PointZ or PolylineZ layer")
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmSaveInCurrentLayer_Click", False)
        End Try
    End Sub


    ''' <summary>
    ''' Same setup as saving into the current layer, but with no target layer check; the dialog
    ''' receives the surface names and the polyline and handles the rest.
    ''' </summary>
    Private Sub tsmSaveInNewLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmSaveInNewLayer.Click    'New Layer
        Try
            Dim diaNewLayer As New frmETS_SaveNewLayer(Me)
            For Each proflayer As ZalsaZo.layerDef In cControl.colNames
                If proflayer.pType = "Surface" Then
                    diaNewLayer.cmbSurface.Items.Add(proflayer.pName)
                End If
            Next proflayer
            diaNewLayer.pPolyline = _polyline
            diaNewLayer.ShowDialog()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmSaveInNewLayer_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Export uses the same data form as viewing profile data, filled with the chart's surface
    ''' names and the polyline.
    ''' </summary>
    Private Sub tsmExportProfileAsTextFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmExportProfileAsTextFile.Click
        Try
            Dim diaSaveData As New frmETS_SaveData(Me)
            For Each proflayer As ZalsaZo.layerDef In cControl.colNames
                If proflayer.pType = "Surface" Then
                    diaSaveData.cmbSurface.Items.Add(proflayer.pName)
                End If
            Next proflayer
            diaSaveData.pPolyline = _polyline
            diaSaveData.ShowDialog()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmExportProfileAsTextFile_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Export uses the same statistics form as viewing profile statistics, filled the same way.
    ''' </summary>
    Private Sub tsmExportStatistics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmExportStatistics.Click
        Try
            Dim diaSaveStatistics As New frmETS_Stats(Me)
            For Each proflayer As ZalsaZo.layerDef In cControl.colNames
                If proflayer.pType = "Surface" Then
                    diaSaveStatistics.cmbSurface.Items.Add(proflayer.pName)
                End If
            Next proflayer
            diaSaveStatistics.pPolyline = _polyline
            diaSaveStatistics.ShowDialog()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmExportStatistics_Click", False)
        End Try
    End Sub

    Private Sub tsmSaveAsImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSaveAsImage.Click
        Try
            ' The chart pane rectangle is converted with CInt, which rounds to the nearest integer
            ' rather than truncating, to give whole-pixel bounds and the bitmap size.
            Dim theFChartInfo As New Rectangle
            theFChartInfo.X = CInt(cControl.controlPane.Rect.X)
            theFChartInfo.Y = CInt(cControl.controlPane.Rect.Y)
            theFChartInfo.Width = CInt(cControl.controlPane.Rect.Width)
            theFChartInfo.Height = CInt(cControl.controlPane.Rect.Height)
            ' Using disposes the bitmap on every exit path, including the early Exit Sub for an
            ' unknown extension.
            Using theTextureBrush As New Bitmap(theFChartInfo.Width, theFChartInfo.Height)
                cControl.DrawToBitmap(theTextureBrush, theFChartInfo)

                ' The format follows the extension, compared in lower case, so ".PNG" saves as PNG
                ' but ".jpeg" or ".tiff" are rejected because only the five listed spellings
                ' match.
                Dim myImageCodecInfo As Imaging.ImageFormat = Imaging.ImageFormat.Bmp
                dialogSaveAsImage.Filter = "Bitmap (*.bmp)|*.bmp|Gif (*.gif)|*.gif|Jpeg (*.jpg)|*.jpg|Png (*.png)|*.png|Tiff (*.tif)|*.tif|All image formats ((*.bmp;*.gif;*.jpg;*.png;*.tif)|*.bmp;*.gif;*.jpg;*.png;*.tif"
                If dialogSaveAsImage.ShowDialog = DialogResult.OK Then
                    Dim pInfo As New FileInfo(dialogSaveAsImage.FileName)
                    Dim strExtension As String = pInfo.Extension
                    Select Case strExtension.ToLower
                        Case ".bmp"
                            myImageCodecInfo = Imaging.ImageFormat.Bmp
                        Case ".gif"
                            myImageCodecInfo = Imaging.ImageFormat.Gif
                        Case ".jpg"
                            myImageCodecInfo = Imaging.ImageFormat.Jpeg
                        Case ".png"
                            myImageCodecInfo = Imaging.ImageFormat.Png
                        Case ".tif"
                            myImageCodecInfo = Imaging.ImageFormat.Tiff
                        Case Else
                            MsgBox("The file extension " & strExtension & " is invalid.  Image was not saved.")
                            Exit Sub
                    End Select
                    theTextureBrush.Save(dialogSaveAsImage.FileName, myImageCodecInfo)
                    MsgBox("Image exported to " & dialogSaveAsImage.FileName)
                End If
            End Using
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmSaveAsImage_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' initChartProperties must run before ShowDialog so the dialog opens with the chart's current
    ''' settings; on OK the form is refreshed to draw the changes.
    ''' </summary>
    Private Sub tsmProfileSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmProfileSettings.Click
        Try
            Dim diaOptions As frmETS_Options
            diaOptions = New frmETS_Options(Me)
            diaOptions.initChartProperties()
            Dim thePoint As System.Drawing.Point = New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If thePoint.X < 0 Then thePoint.X = 0
            If thePoint.Y < 0 Then thePoint.Y = 0
            diaOptions.Location = thePoint
            If diaOptions.ShowDialog() = DialogResult.OK Then
                Me.Refresh()
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmProfileSettings_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the profile settings for the line of sight options, filled by initProperties
    ''' before the dialog is shown.
    ''' </summary>
    Private Sub tsmLosSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmLosSettings.Click
        Try
            Dim diaOptions As frmETS_LosOptions
            diaOptions = New frmETS_LosOptions(Me)
            diaOptions.initProperties()
            Dim thePoint As System.Drawing.Point = New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If thePoint.X < 0 Then thePoint.X = 0
            If thePoint.Y < 0 Then thePoint.Y = 0
            diaOptions.Location = thePoint
            If diaOptions.ShowDialog() = DialogResult.OK Then
                Me.Refresh()
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmLosSettings_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the polyline length to two decimals for reference and prefills the stored sample
    ''' distance. The chart is rebuilt only when the value actually changes.
    ''' </summary>
    Private Sub tsmSampleDistance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSampleDistance.Click
        Try
            Dim diaNewOptions As New frmETS_SampleDistance
            diaNewOptions.labLength.Text = _polyline.Length.ToString("F2")
            diaNewOptions.txtValue.Text = My.Settings.SampleDistance.ToString
            Dim thePoint As System.Drawing.Point = New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If thePoint.X < 0 Then thePoint.X = 0
            If thePoint.Y < 0 Then thePoint.Y = 0
            diaNewOptions.Location = thePoint
            If diaNewOptions.ShowDialog() = DialogResult.OK Then 'Get a sample distance value
                ' The text converts implicitly to Double; text that is not a number throws and is
                ' logged, leaving the setting unchanged.
                Dim NewSampleDist As Double = diaNewOptions.txtValue.Text
                If NewSampleDist <> My.Settings.SampleDistance Then
                    My.Settings.SampleDistance = NewSampleDist  'Update the sample distance
                    ' A changed distance rebuilds the chart with the builder matching the display
                    ' type; for any other display type the setting is saved but nothing is
                    ' rebuilt.
                    If _displayType = "Profile" Then
                        newProfile(_polyline)
                    ElseIf _displayType = "Visibility" Then
                        newVisibilityProfile(_polyline)
                    End If
                End If
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmSampleDistance_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Viewing data uses the same form as the text export, so both show the same surface choices
    ''' and polyline.
    ''' </summary>
    Private Sub tsmViewProfileData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmViewProfileData.Click
        Try
            Dim frmData As New frmETS_SaveData(Me)
            For Each proflayer As ZalsaZo.layerDef In cControl.colNames
                If proflayer.pType = "Surface" Then
                    frmData.cmbSurface.Items.Add(proflayer.pName)
                End If
            Next proflayer
            frmData.pPolyline = _polyline
            frmData.ShowDialog()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmViewProfileData_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Viewing statistics uses the same form as the statistics export.
    ''' </summary>
    Private Sub tsmVeiwProfileStatistics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmVeiwProfileStatistics.Click
        Try
            Dim frmStats As New frmETS_Stats(Me)
            For Each proflayer As ZalsaZo.layerDef In cControl.colNames
                If proflayer.pType = "Surface" Then
                    frmStats.cmbSurface.Items.Add(proflayer.pName)
                End If
            Next proflayer
            frmStats.pPolyline = _polyline
            frmStats.ShowDialog()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmVeiwProfileStatistics_Click", False)
        End Try
    End Sub

    Private Sub tsmAddLabelAtStation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmAddLabelAtStation.Click
        Try
            Dim diaNewLabel As New frmETS_AddLabel
            diaNewLabel.labLength.Text = _polyline.Length.ToString("F2")
            If diaNewLabel.ShowDialog() = DialogResult.OK Then
                ' The typed station converts implicitly to Double; text that is not a number
                ' throws and is logged.
                Dim newStation As Double = diaNewLabel.txtValue.Text
                ' Bounds are inclusive and values outside are dropped without a message; with an x
                ' range of 0 to 1500, a station of 1500 is added and 1600 is ignored.
                If newStation >= cControl.chartPane.xMin And newStation <= cControl.chartPane.xMax Then    'Make sure the new label's station is within the chart
                    cControl.addLabels(newStation)
                End If
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmAddLabelAtStation_Click", False)
        End Try
    End Sub

    Private Sub tsmDeleteAllLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmDeleteAllLabels.Click
        Try
            ' Removes every label at once with no confirmation step.
            cControl.deleteAllLabels()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ETCommon.ET_GetVerString(), Me.Name & ":tsmDeleteAllLabels_Click", False)
        End Try
    End Sub
End Class
