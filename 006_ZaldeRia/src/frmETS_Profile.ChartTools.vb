' Toolbar and menu handlers for the profile chart form, all working on the chart control cControl.
' Tool buttons set cControl.Tool to a mode string, uncheck every toolbar button and then check
' their own, and swap the chart cursor. Other handlers zoom, toggle the table of contents panel
' and save the project. The public methods remove a profile layer with its dependent layers,
' refresh a layer's legend image, copy the user settings onto the chart's title, panes, line, fill
' and axes, and rerun the visibility calculation. Every method catches its own exceptions and
' writes them to the log.
Imports System.Drawing.Drawing2D
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ZaldeRia.ZalsaZo
Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Switches to pan mode. All ToolStripButtons are unchecked before tPan is checked, so only the
    ''' chosen tool shows as active; reversing these steps would leave no button checked.
    ''' </summary>
    Private Sub tPan_Click(sender As Object, e As System.EventArgs) Handles tPan.Click
        Try
            cControl.Tool = "Pan"
            Dim obj As Object
            For Each obj In mainToolbar.Items
                If TypeOf obj Is ToolStripButton Then
                    Dim tButton = CType(obj, ToolStripButton)
                    tButton.CheckState = CheckState.Unchecked
                End If
            Next
            tPan.CheckState = CheckState.Checked
            ' The measure readout is shown only while the Measure tool is active, so every other
            ' tool hides it.
            tsMeasureText.Visible = False
            cControl.Cursor = System.Windows.Forms.Cursors.Hand

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tPan_Click", False)
        End Try
    End Sub

    Private Sub tZoomAll_Click(sender As Object, e As System.EventArgs) Handles tZoomAll.Click
        Try
            ' Any failure inside zoomAll is caught below and logged, and the form stays open.
            cControl.zoomAll()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tZoomAll_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Zooms in one fixed step. The pane midpoint is passed as offsets from the left and bottom
    ''' pixel edges: with midX 400 and pxLeft 50 the x offset is 350. Both axes get the same factor.
    ''' </summary>
    Private Sub tZoomInFixed_Click(sender As Object, e As System.EventArgs) Handles tZoomInFixed.Click
        Try
            ' The y offset is taken from the bottom edge (pxBottom - midY) because screen y grows
            ' downward.
            cControl.recalcScales(cControl.chartPane.midX - cControl.chartPane.pxLeft, cControl.chartPane.pxBottom - cControl.chartPane.midY, 1.1F, 1.1F)
            Me.Refresh()

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tZoomInFixed_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Zooms out with the reciprocal factor, 1 / 1.1 ≈ 0.909, so one zoom in followed by one zoom
    ''' out gives factors whose product is 1.
    ''' </summary>
    Private Sub tZoomOutFixed_Click(sender As Object, e As System.EventArgs) Handles tZoomOutFixed.Click
        Try
            cControl.recalcScales(cControl.chartPane.midX - cControl.chartPane.pxLeft, cControl.chartPane.pxBottom - cControl.chartPane.midY, 1 / 1.1F, 1 / 1.1F)
            Me.Refresh()

        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tZoomOutFixed_Click", False)
        End Try
    End Sub


    ''' <summary>
    ''' Switches to identify mode, using the same uncheck-all-then-check pattern as the pan tool.
    ''' </summary>
    Private Sub tIdentify_Click(sender As Object, e As System.EventArgs) Handles tIdentify.Click
        Try
            cControl.Tool = "Identify"
            Dim obj As Object
            For Each obj In mainToolbar.Items
                If TypeOf obj Is ToolStripButton Then
                    Dim tButton = CType(obj, ToolStripButton)
                    tButton.CheckState = CheckState.Unchecked
                End If
            Next
            tIdentify.CheckState = CheckState.Checked
            tsMeasureText.Visible = False
            ' The cursor is built from embedded resource bytes through a MemoryStream, because
            ' Cursor can load from a stream but not from a raw byte array.
            Dim cursorStream = New System.IO.MemoryStream(My.Resources.cursorInfo)
            Dim identCursor = New Cursor(cursorStream)
            cControl.Cursor = identCursor


        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tIdentify_Click", False)
        End Try

    End Sub

    ''' <summary>
    ''' Measure mode is the only tool that shows tsMeasureText.
    ''' </summary>
    Private Sub tMeasure_Click(sender As Object, e As System.EventArgs) Handles tMeasure.Click
        Try
            cControl.Tool = "Measure"
            Dim obj As Object
            For Each obj In mainToolbar.Items
                If TypeOf obj Is ToolStripButton Then
                    Dim tButton = CType(obj, ToolStripButton)
                    tButton.CheckState = CheckState.Unchecked
                End If
            Next
            tMeasure.CheckState = CheckState.Checked
            tsMeasureText.Visible = True
            Dim cursorStream = New System.IO.MemoryStream(My.Resources.cursorMeasure)
            Dim identCursor = New Cursor(cursorStream)
            cControl.Cursor = identCursor
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tMeasure_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Label mode, with its own resource cursor.
    ''' </summary>
    Private Sub tLabel_Click(sender As Object, e As System.EventArgs) Handles tLabel.Click
        Try
            cControl.Tool = "Label"
            Dim obj As Object
            For Each obj In mainToolbar.Items
                If TypeOf obj Is ToolStripButton Then
                    Dim tButton = CType(obj, ToolStripButton)
                    tButton.CheckState = CheckState.Unchecked
                End If
            Next
            tLabel.CheckState = CheckState.Checked
            tsMeasureText.Visible = False
            Dim cursorStream = New System.IO.MemoryStream(My.Resources.cursorLabel)
            Dim identCursor = New Cursor(cursorStream)
            cControl.Cursor = identCursor
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tLabel_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Delete-label mode. Clicks on the chart are handled by cControl according to the Tool string
    ''' set here.
    ''' </summary>
    Private Sub tDeleteLabel_Click(sender As Object, e As System.EventArgs) Handles tDeleteLabel.Click
        Try
            cControl.Tool = "DeleteLabel"
            Dim obj As Object
            For Each obj In mainToolbar.Items
                If TypeOf obj Is ToolStripButton Then
                    Dim tButton = CType(obj, ToolStripButton)
                    tButton.CheckState = CheckState.Unchecked
                End If
            Next
            tDeleteLabel.CheckState = CheckState.Checked
            tsMeasureText.Visible = False
            Dim cursorStream = New System.IO.MemoryStream(My.Resources.cursorLabelDelete)
            Dim identCursor = New Cursor(cursorStream)
            cControl.Cursor = identCursor
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tDeleteLabel_Click", False)
        End Try

    End Sub


    ''' <summary>
    ''' Removes the layer named prName. Returns True once the removal has been passed to cControl.
    ''' Returns False when no layer has that name, when the user cancels, or when an exception is
    ''' logged. bMap True means the request came from the map side: confirmation prompts are skipped
    ''' and only a notice is shown.
    ''' </summary>
    Public Function removeProfile(prName As String, bMap As Boolean) As Boolean
        Try

            Dim layer As ZalsaZo.layerDef = Nothing
            Dim surfCount As Integer = 0
            ' One pass both counts the Surface layers and finds the target. There is no early
            ' exit, so if names repeat, the last match wins.
            For Each obj In cControl.colNames
                If obj.pType = "Surface" Then surfCount += 1
                If obj.pName = prName Then layer = obj
            Next
            If layer Is Nothing Then Return False
            Dim depNames As New List(Of String)
            ' Only a Surface can have dependants: pInter and pPoint entries in ColProfiles whose
            ' Surface equals prName. Other layer types are removed directly in the Else branch.
            If layer.pType = "Surface" Then

                Dim obj As Object
                For Each obj In cControl.ColProfiles
                    If TypeOf obj Is ZalsaZo.pInter Then
                        Dim tPr = CType(obj, ZalsaZo.pInter)
                        If tPr.Surface = prName Then
                            depNames.Add(tPr.name)
                        End If
                    ElseIf TypeOf obj Is ZalsaZo.pPoint Then
                        Dim tPr = CType(obj, ZalsaZo.pPoint)
                        If tPr.Surface = prName Then
                            depNames.Add(tPr.name)
                        End If
                    End If
                Next
                ' The dependent names are joined with commas for the prompt, for example
                ' "Int1,Pt2". When called from the map, removal goes ahead without asking.
                If depNames.Count > 0 Then
                    Dim Message As String = String.Empty
                    Message = Join(depNames.ToArray, ",")
                    If Not bMap Then
                        Dim userResp = MsgBox("The following dependant layers will also be deleted: " & vbNewLine &
                                              Message & vbNewLine &
                                              "Do you want to continue?", MsgBoxStyle.OkCancel)
                        If userResp = MsgBoxResult.Cancel Then Return False
                    End If

                End If
                ' If the target is the only Surface, the chart cannot exist without it, so the
                ' form closes instead of removing layers. Exit Function then returns the default
                ' False.
                If surfCount = 1 Then

                    If Not bMap Then
                        Dim userResp2 = MsgBox("At least one surface has to exist for the profile. If you continue the profile form will be closed", MsgBoxStyle.OkCancel)
                        If userResp2 <> MsgBoxResult.Cancel Then
                            Me.Close()
                            Exit Function
                        Else
                            Return False
                        End If
                    Else
                        MsgBox("The last surface in the Profile form has been removed from the Map.  The profile form will be closed.")
                        Me.Close()
                        Exit Function
                    End If
                Else
                    ' Dependants are removed before their surface, so that no pInter or pPoint is
                    ' left pointing at a missing surface. Example: surfaces A and B plus an
                    ' intersection on A. Removing A gives surfCount 2, so the intersection goes
                    ' first, then A.
                    If depNames.Count > 0 Then
                        For Each depName As String In depNames
                            cControl.removeProfile(depName)
                        Next
                    End If
                    cControl.removeProfile(prName)
                    Return True
                End If
            Else
                cControl.removeProfile(prName)
                Return True
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":removeProfile", False)
        End Try


    End Function

    ''' <summary>
    ''' Regenerates the legend image for prName and redraws its row in the table of contents. prName
    ''' must exist in colNames. Otherwise layer stays Nothing, the property access throws, and the
    ''' exception is logged.
    ''' </summary>
    Public Sub updateProfileSymbol(prName As String, Optional bExtent As Boolean = False)
        Try
            Dim layer As ZalsaZo.layerDef = Nothing
            For Each obj In cControl.colNames
                If obj.pName = prName Then
                    layer = obj
                    Exit For
                End If
            Next
            layer.pImage = cControl.createProfileImage(prName)
            tlvTOC.RefreshObject(layer)

            ' The extent is recalculated and reconfigured only on request, for changes that can
            ' move the data bounds. Symbol-only changes skip this.
            If bExtent = True Then
                cControl.calculateExtent()
                cControl.configExtent()
            End If
            cControl.Refresh()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":updateProfileSymbol", False)
        End Try

    End Sub

    ''' <summary>
    ''' Copies every chart appearance setting from My.Settings onto cControl. Settings stored as
    ''' codes go through the profileHelper converters to become fill, hatch, gradient and dash
    ''' styles. bReload rebuilds the whole profile from _polyline; otherwise only the extent is
    ''' reconfigured.
    ''' </summary>
    Public Sub updateChartSettings(bReload As Boolean)
        Try
            cControl.ChartTitle.Visible = My.Settings.TitleVisible

            cControl.ChartTitle.titleText = My.Settings.TitleText
            cControl.ChartTitle.displayBack = My.Settings.TitleBackDisplay
            cControl.ChartTitle.Fill.pColor = My.Settings.TitleBackColor
            cControl.ChartTitle.Border.color = My.Settings.TitleBackLineColor

            cControl.ChartTitle.titleColor = My.Settings.TitleColor
            cControl.ChartTitle.titleFont = My.Settings.TitleFont

            cControl.controlPane.Fill.pType = profileHelper.getFillStyle(My.Settings.ControlFillType)
            cControl.controlPane.Fill.pColor = My.Settings.ControlFillColor
            cControl.controlPane.Fill.pColor2 = My.Settings.ControlFillColor2
            cControl.controlPane.Fill.pHatch = profileHelper.getHatchStyle(My.Settings.ControlFillHatchStyle)
            cControl.controlPane.Fill.pGradientMode = profileHelper.getGradientStyle(My.Settings.ControlFillGradientStyle)

            cControl.chartLine.color = My.Settings.ChartLineColor
            cControl.chartLine.style = profileHelper.getDashStyle(My.Settings.ChartLineStyle)
            cControl.chartLine.width = My.Settings.ChartLineWidth

            cControl.chartFill.pColor = My.Settings.ChartFillColor
            cControl.chartFill.pColor2 = My.Settings.ChartFillColor2

            cControl.chartFill.pType = profileHelper.getFillStyle(My.Settings.ChartFillType)
            cControl.chartFill.pHatch = profileHelper.getHatchStyle(My.Settings.ChartFillHatchStyle)
            cControl.chartFill.pGradientMode = profileHelper.getGradientStyle(My.Settings.ChartFillGradientStyle)

            cControl.xAxis.axizFont = My.Settings.AxisXFont
            cControl.xAxis.tColor = My.Settings.AxisXFontColor

            cControl.xAxis.majorTick.color = My.Settings.XmajorTickColor
            ' Tick lines are always drawn solid, whatever dash style is set for the grids.
            cControl.xAxis.majorTick.style = DashStyle.Solid
            cControl.xAxis.majorTick.width = My.Settings.XmajorTickWidth
            cControl.xAxis.majorTickLength = My.Settings.XmajorTickLength
            cControl.xAxis.majorTick.visible = My.Settings.XmajorTickVisible

            cControl.xAxis.minorTick.color = My.Settings.XminorTickColor
            cControl.xAxis.minorTick.style = DashStyle.Solid
            cControl.xAxis.minorTick.width = My.Settings.XminorTickWidth
            cControl.xAxis.minorTickLength = My.Settings.XminorTickLength
            cControl.xAxis.minorTick.visible = My.Settings.XminorTickVisible

            cControl.xAxis.majorGrid.color = My.Settings.XmajorGridColor
            cControl.xAxis.majorGrid.style = profileHelper.getDashStyle(My.Settings.XmajorGridStyle)
            cControl.xAxis.majorGrid.width = My.Settings.XmajorGridWidth
            cControl.xAxis.majorGrid.visible = My.Settings.XmajorGridVisible

            cControl.xAxis.minorGrid.color = My.Settings.XminorGridColor
            cControl.xAxis.minorGrid.style = profileHelper.getDashStyle(My.Settings.XminorGridStyle)
            cControl.xAxis.minorGrid.width = My.Settings.XminorGridWidth
            cControl.xAxis.minorGrid.visible = My.Settings.XminorGridVisible


            cControl.yAxis.axizFont = My.Settings.AxisYFont
            cControl.yAxis.tColor = My.Settings.AxisYFontColor

            cControl.yAxis.majorTick.color = My.Settings.YmajorTickColor
            cControl.yAxis.majorTick.style = DashStyle.Solid
            cControl.yAxis.majorTick.width = My.Settings.YmajorTickWidth
            cControl.yAxis.majorTickLength = My.Settings.YmajorTickLength
            cControl.yAxis.majorTick.visible = My.Settings.YmajorTickVisible

            cControl.yAxis.minorTick.color = My.Settings.YminorTickColor
            cControl.yAxis.minorTick.style = DashStyle.Solid
            cControl.yAxis.minorTick.width = My.Settings.YminorTickWidth
            cControl.yAxis.minorTickLength = My.Settings.YminorTickLength
            cControl.yAxis.minorTick.visible = My.Settings.YminorTickVisible

            cControl.yAxis.majorGrid.color = My.Settings.YmajorGridColor
            cControl.yAxis.majorGrid.style = profileHelper.getDashStyle(My.Settings.YmajorGridStyle)
            cControl.yAxis.majorGrid.width = My.Settings.YmajorGridWidth
            cControl.yAxis.majorGrid.visible = My.Settings.YmajorGridVisible

            cControl.yAxis.minorGrid.color = My.Settings.YminorGridColor
            cControl.yAxis.minorGrid.style = profileHelper.getDashStyle(My.Settings.YminorGridStyle)
            cControl.yAxis.minorGrid.width = My.Settings.YminorGridWidth
            cControl.yAxis.minorGrid.visible = My.Settings.YminorGridVisible

            ' chartPane is read into a local, changed, and assigned back. If chartDetails is a
            ' value type, edits made through the property would otherwise change only a copy.
            Dim cPane As ZalsaZo.chartDetails = cControl.chartPane
            cPane.zScaleAuto = My.Settings.ZScaleAuto
            cPane.userZScale = My.Settings.UserZScale
            cPane.chartBase = My.Settings.ChartBase
            cControl.chartPane = cPane
            ' A reload recomputes the data for the current display mode. A _displayType other than
            ' "Profile" or "Visibility" rebuilds nothing, and no extent is reconfigured here.
            If bReload Then

                If _displayType = "Profile" Then
                    newProfile(_polyline)
                ElseIf _displayType = "Visibility" Then
                    newVisibilityProfile(_polyline)
                End If

            Else
                cControl.configExtent()
            End If

            Me.Refresh()
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":updateChartSettings", False)
        End Try
    End Sub

    Public Sub updateVisibility()
        Try
            ' Only acts when the item at index 1 of ColProfiles is an ZalsaZo.Profile. Otherwise
            ' nothing is recalculated and nothing is drawn on the map.
            Dim pr As Object = cControl.ColProfiles(1)
            If TypeOf pr Is ZalsaZo.Profile Then
                Dim gr = CType(pr, ZalsaZo.Profile)
                ' The order matters: the chart is configured, visibility is calculated, the extent
                ' is set, and then cControl.visCollection is drawn on the map along _polyline.
                cControl.configChart()
                cControl.calculateVisibility(gr)
                cControl.configExtent()
                Call ETS_DrawVisibilityOnMap(_polyline, cControl.visCollection)
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":updateVisibility", False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the table of contents by shifting the layout 200 pixels. The form's left edge
    ''' and width move in opposite directions, so its right edge stays put. Example: Left 100 and
    ''' Width 1000 become 300 and 800, right edge still at 1100.
    ''' </summary>
    Private Sub tsmLegend_Click(sender As Object, e As System.EventArgs) Handles tsmLegend.Click

        Try
            ' When hiding, the chart and toolbars move 200 left inside the form, which keeps their
            ' screen position as the form's left edge moves right. The Else branch is the exact
            ' inverse, and _tocVisible records which state is current.
            If _tocVisible = True Then
                tlvTOC.Visible = False
                Me.Left += 200
                Me.Width -= 200
                cControl.Left -= 200
                cControl.Width = cControl.Width + 200
                mainMenu.Left -= 200
                mainToolbar.Left -= 200
                visToolbar.Left -= 200
                aniToolbar.Left -= 200
                tsmLegend.Text = "Show Table of contents"
                _tocVisible = False
            Else
                tlvTOC.Visible = True
                Me.Left -= 200
                Me.Width += 200
                cControl.Left += 200
                cControl.Width = cControl.Width - 200
                mainMenu.Left += 200
                mainToolbar.Left += 200
                visToolbar.Left += 200
                aniToolbar.Left += 200
                tsmLegend.Text = "Hide Table of contents"
                _tocVisible = True
            End If
            Exit Sub
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tsmLegend_Click", False)
        End Try
    End Sub


    ''' <summary>
    ''' The first save asks for a file through sfdProject and records _projectFileName only if
    ''' ETS_SaveProject succeeds, so a failed first save prompts again next time. Later saves
    ''' overwrite that file without a dialog. Cancelling the dialog does nothing.
    ''' </summary>
    Private Sub tsmSaveProject_Click(sender As Object, e As System.EventArgs) Handles tsmSaveProject.Click
        Try
            If _projectFileName = String.Empty Then
                If sfdProject.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Dim bRes As Boolean = ETS_SaveProject(sfdProject.FileName, _displayType, cControl)
                    If bRes = True Then
                        _projectFileName = sfdProject.FileName
                        ' The title shows the file name followed by the mode, "Line of sight" for
                        ' Visibility and "Profile" for any other display type.
                        If _displayType = "Visibility" Then
                            Me.Text = _projectFileName & " - ETS Line of sight"
                        Else
                            Me.Text = _projectFileName & " - ETS Profile"
                        End If
                    Else
                        MsgBox("Error saving the project. See Log file for details.")
                    End If
                End If
            Else
                Dim bRes As Boolean = ETS_SaveProject(_projectFileName, _displayType, cControl)
                If bRes = False Then
                    MsgBox("Error saving the project. See Log file for details.")
                End If
            End If


        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(ex.Message & ET_GetVerString(), Me.Name & ":tsmSaveProject_Click", False)
        End Try

    End Sub


End Class
