''' <summary>
''' Edits the display settings of one named point profile: its graph type, buffer, surface,
''' stacking, label style and the ordered list of graph definitions. The constructor looks up the
''' profile's symbology and point object in the main form's collections, copies the point's
''' definitions into defList through Clone, and fills the controls. All later edits change only
''' defList and the controls, including drag-and-drop reordering and the floating lstSelect picker.
''' Apply runs updateSettings, which writes the label settings into the symbology, copies defList
''' back into the point, rebuilds its point list, recomputes height limits on a surface change and
''' asks the main form to redraw.
''' </summary>
Public Class frmETS_PointPointOptions
    ''' <summary>
    ''' Owner form whose cControl collections hold the symbology and point objects; several methods
    ''' look them up by profileName.
    ''' </summary>
    Private _mainForm As frmETS_Profile
    Private profileName As String
    Private pProfileSym As ZalsaZo.profileSymbology
    ''' <summary>
    ''' Working list of definitions, filled from Clone results; it is reordered and edited here and
    ''' copied back to the point only in updateSettings.
    ''' </summary>
    Private defList As New List(Of ZalsaZo.graphDefinition)
    ''' <summary>
    ''' Together with colIndex, records the row and column chosen in CellEditStarting;
    ''' lstSelect_Click reads both to know which property of which definition to set.
    ''' </summary>
    Private currentDef As ZalsaZo.graphDefinition
    Private colIndex As Int32
    ''' <summary>
    ''' Current graph type text; it comes from the point first, then from cmbGraphType, and is
    ''' written to point.Type on apply.
    ''' </summary>
    Private graphType As String

    Public Sub New(ByRef mainForm As frmETS_Profile, ByVal profName As String)
        InitializeComponent()
        _mainForm = mainForm
        Try
            profileName = profName
            ' The symbology is used as found, not cloned, so updateSettings writes the label
            ' settings straight into the object held by the collection.
            pProfileSym = CType(_mainForm.cControl.ColSymbology.Item(profileName), ZalsaZo.profileSymbology)
            Dim point As ZalsaZo.pPoint = CType(_mainForm.cControl.ColProfiles.Item(profileName), ZalsaZo.pPoint)
            graphType = point.Type
            For Each gDef As ZalsaZo.graphDefinition In point.definitionList
                ' Cloning each definition keeps dialog edits out of the point's own list until the
                ' user applies them.
                defList.Add(CType(gDef.Clone, ZalsaZo.graphDefinition))
            Next
            txtBuffer.Text = point.Buffer.ToString
            ' A column with width, minimum and maximum all 0 is hidden. Point shows the symbol and
            ' line-colour columns, Line shows only the line-type column, and Bar shows only the
            ' line-colour column; any other type text leaves the widths unchanged.
            If graphType = "Point" Then
                grpDataPoints.Text = "Point Settings"
                cSymbol.MinimumWidth = 60
                cSymbol.MaximumWidth = 60
                cSymbol.Width = 60
                cLineType.MinimumWidth = 0
                cLineType.MaximumWidth = 0
                cLineType.Width = 0
                cLineColor.MinimumWidth = 35
                cLineColor.MaximumWidth = 35
                cLineColor.Width = 35
                ' Stacking is hidden and cleared for points; for Line and Bar the box shows the
                ' stored bStacked.
                chkStacked.Visible = False
                chkStacked.Checked = False
            ElseIf graphType = "Line" Then
                grpDataPoints.Text = "Line Graph Settings"
                cSymbol.MinimumWidth = 0
                cSymbol.MaximumWidth = 0
                cSymbol.Width = 0
                cLineType.MinimumWidth = 50
                cLineType.MaximumWidth = 50
                cLineType.Width = 50
                cLineColor.MinimumWidth = 0
                cLineColor.MaximumWidth = 0
                cLineColor.Width = 0
                chkStacked.Visible = True
                chkStacked.Checked = point.bStacked
            ElseIf graphType = "Bar" Then
                grpDataPoints.Text = "Bar Graph Settings"
                cSymbol.MinimumWidth = 0
                cSymbol.MaximumWidth = 0
                cSymbol.Width = 0
                cLineType.MinimumWidth = 0
                cLineType.MaximumWidth = 0
                cLineType.Width = 0
                cLineColor.MinimumWidth = 35
                cLineColor.MaximumWidth = 35
                cLineColor.Width = 35
                chkStacked.Visible = True
                chkStacked.Checked = point.bStacked
            End If

            'Get all the surface names 
            For Each surf As ZalsaZo.layerDef In _mainForm.cControl.colNames
                If surf.pType = "Surface" Then
                    cmbSurface.Items.Add(surf.pName)
                End If
            Next

            cmbSurface.Text = point.Surface

            'Update the current layer properties
            initPointProperties(pProfileSym)

            ' When this changes the text, cmbGraphType_TextChanged runs: it stamps the type onto
            ' every definition, rebuilds their images and resets the column widths with its own
            ' values.
            cmbGraphType.Text = point.Type

        Catch ex As Exception
            ' A failure stops filling the form at that step; the message and version string are
            ' logged and the constructor still returns.
            Dim msg As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(msg, Me.Name & ":New", False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the layer name, definition list and label controls from the symbology, then reloads
    ''' the graph type choices; the constructor calls it with pProfileSym.
    ''' </summary>
    Public Sub initPointProperties(ByRef pProfileSym As ZalsaZo.profileSymbology)
        Try
            'Set the layer name
            txtLayerName.Text = pProfileSym.Name

            'Update the definition list
            initDefListView(defList)

            'Set label properties
            btnLabelFont.Font = pProfileSym.symbol.labelFont
            btnLabelFont.ForeColor = pProfileSym.symbol.labelColor
            chkLabelBack.Checked = pProfileSym.symbol.labelBackDisplay
            btnLabelBack.BackColor = pProfileSym.symbol.labelBackground
            btnLabelLine.BackColor = pProfileSym.symbol.labelBorder
            ' CBool checks the box for any nonzero labelVisible; updateSettings writes back only
            ' MinAndMaxPoint or None.
            chkLabels.Checked = CBool(pProfileSym.symbol.labelVisible)

            'From name
            If pProfileSym.symbol.labelFromName Then
                optName.Checked = True
            Else
                optCategory.Checked = True
            End If

            ' Positions 1 to 9 check the option with the same number, following the same
            ' row-by-row grid that updateSettings uses; any other value leaves all options as they
            ' were.
            If pProfileSym.symbol.labelPosition = 1 Then
                opt1.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 2 Then
                opt2.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 3 Then
                opt3.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 4 Then
                opt4.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 5 Then
                opt5.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 6 Then
                opt6.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 7 Then
                opt7.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 8 Then
                opt8.Checked = True
            ElseIf pProfileSym.symbol.labelPosition = 9 Then
                opt9.Checked = True
            End If

            'Add the graph types to the combobox
            cmbGraphType.Items.Clear()
            cmbGraphType.Items.Add("Point")
            cmbGraphType.Items.Add("Line")
            cmbGraphType.Items.Add("Bar")
        Catch ex As Exception
            Dim msg As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(msg, Me.Name & ":initPointProperties", False)
        End Try
    End Sub
    Private Sub btnLabelFont_Click(sender As System.Object, e As System.EventArgs) Handles btnLabelFont.Click
        Try
            ' The dialog opens on the current label font and colour; the button itself holds the
            ' choice until apply.
            FontDialog.Font = btnLabelFont.Font
            FontDialog.Color = btnLabelFont.ForeColor
            If FontDialog.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
                btnLabelFont.Font = FontDialog.Font
                btnLabelFont.ForeColor = FontDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnLabelBack_Click(sender As System.Object, e As System.EventArgs) Handles btnLabelBack.Click
        Try
            clrDialog.Color = btnLabelBack.BackColor
            If clrDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                btnLabelBack.BackColor = clrDialog.Color
                ' The font button also takes the background colour, so it previews the label text
                ' on that background.
                btnLabelFont.BackColor = clrDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnLabelLine_Click(sender As System.Object, e As System.EventArgs) Handles btnLabelLine.Click
        Try
            clrDialog.Color = btnLabelLine.BackColor
            If clrDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                btnLabelLine.BackColor = clrDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on both TextChanged and SelectedIndexChanged, so one pick from the list can run it
    ''' twice; each run gives the same result.
    ''' </summary>
    Private Sub cmbGraphType_TextChanged(sender As Object, e As System.EventArgs) Handles cmbGraphType.TextChanged, cmbGraphType.SelectedIndexChanged
        ' The point is read here only for its bStacked value when showing Line or Bar.
        Dim point As ZalsaZo.pPoint = CType(_mainForm.cControl.ColProfiles.Item(profileName), ZalsaZo.pPoint)
        graphType = cmbGraphType.Text
        For Each def As ZalsaZo.graphDefinition In defList
            ' Every definition gets the new type and a fresh image. This changes defList only; the
            ' point sees the change on apply.
            def.pType = graphType
            Dim symImage As Bitmap = def.GetImage()
            def.pImage = symImage
        Next
        ' Same show/hide scheme as the constructor, with these widths.
        If graphType = "Point" Then
            grpDataPoints.Text = "Point Settings"
            cSymbol.MinimumWidth = 40
            cSymbol.MaximumWidth = 60
            cSymbol.Width = 50
            cLineType.MinimumWidth = 0
            cLineType.MaximumWidth = 0
            cLineType.Width = 0
            cLineColor.MinimumWidth = 40
            cLineColor.MaximumWidth = 40
            cLineColor.Width = 40
            chkStacked.Visible = False
            chkStacked.Checked = False
        ElseIf graphType = "Line" Then
            grpDataPoints.Text = "Line Graph Settings"
            cSymbol.MinimumWidth = 0
            cSymbol.MaximumWidth = 0
            cSymbol.Width = 0
            cLineType.MinimumWidth = 40
            cLineType.MaximumWidth = 60
            cLineType.Width = 50
            cLineColor.MinimumWidth = 0
            cLineColor.MaximumWidth = 0
            cLineColor.Width = 0
            chkStacked.Visible = True
            chkStacked.Checked = point.bStacked
        ElseIf graphType = "Bar" Then
            grpDataPoints.Text = "Bar Graph Settings"
            cSymbol.MinimumWidth = 0
            cSymbol.MaximumWidth = 0
            cSymbol.Width = 0
            cLineType.MinimumWidth = 0
            cLineType.MaximumWidth = 0
            cLineType.Width = 0
            cLineColor.MinimumWidth = 40
            cLineColor.MaximumWidth = 40
            cLineColor.Width = 40
            chkStacked.Visible = True
            chkStacked.Checked = point.bStacked
        End If

        ' Reloading the list makes it redraw the new images and column layout.
        defListView.SetObjects(defList)

    End Sub

    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click
        Try
            ' Apply keeps the dialog open; updateSettings logs its own errors.
            updateSettings()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            ' Changes that were not applied exist only in defList and the controls, so closing
            ' drops them.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the controls back in order: label settings into the symbology, then definitions,
    ''' buffer, stacking, type and surface into the point, then rebuilds the point list and redraws.
    ''' Text that CSng cannot convert throws after the label settings and definitions are already
    ''' written; the remaining steps are skipped and the error is logged.
    ''' </summary>
    Private Sub updateSettings()
        Try
            pProfileSym.symbol.labelFont = btnLabelFont.Font
            pProfileSym.symbol.labelColor = btnLabelFont.ForeColor
            pProfileSym.symbol.labelBackDisplay = chkLabelBack.Checked
            pProfileSym.symbol.labelBackground = btnLabelBack.BackColor
            pProfileSym.symbol.labelBorder = btnLabelLine.BackColor
            If chkLabels.Checked Then
                pProfileSym.symbol.labelVisible = Label_Visible.MinAndMaxPoint
            Else
                pProfileSym.symbol.labelVisible = Label_Visible.None
            End If

            ' If optCategory is the checked option, this stores False.
            pProfileSym.symbol.labelFromName = optName.Checked

            ' The option grid is read row by row: opt1 to opt3 form the top row from left to
            ' right, opt4 to opt6 the middle row, and opt7 to opt9 the bottom row.
            If opt1.Checked Then
                pProfileSym.symbol.labelPosition = esriBasicNumericPosition.esriTopLeftCorner
            ElseIf opt2.Checked Then
                pProfileSym.symbol.labelPosition = esriBasicNumericPosition.esriTopMiddle
            ElseIf opt3.Checked Then
                pProfileSym.symbol.labelPosition = esriBasicNumericPosition.esriTopRightCorner
            ElseIf opt4.Checked Then
                pProfileSym.symbol.labelPosition = esriBasicNumericPosition.esriMiddleLeft
            ElseIf opt5.Checked Then
                pProfileSym.symbol.labelPosition = esriBasicNumericPosition.esriCenter
            ElseIf opt6.Checked Then
                pProfileSym.symbol.labelPosition = esriBasicNumericPosition.esriMiddleRight
            ElseIf opt7.Checked Then
                pProfileSym.symbol.labelPosition = esriBasicNumericPosition.esriBottomLeftCorner
            ElseIf opt8.Checked Then
                pProfileSym.symbol.labelPosition = esriBasicNumericPosition.esriBottomMiddle
            ElseIf opt9.Checked Then
                pProfileSym.symbol.labelPosition = esriBasicNumericPosition.esriBottomRightCorner
            End If

            'Update the profile layer
            Dim point As ZalsaZo.pPoint = CType(_mainForm.cControl.ColProfiles.Item(profileName), ZalsaZo.pPoint)

            ' The point's list is emptied and refilled with Clone results of defList in its
            ' current order, so any reordering done here carries over.
            point.definitionList.Clear()
            For Each gDef As ZalsaZo.graphDefinition In defList
                point.definitionList.Add(CType(gDef.Clone, ZalsaZo.graphDefinition))
            Next

            ' CSng throws on empty text, which sends control to the catch after the earlier
            ' writes.
            point.Buffer = CSng(txtBuffer.Text)
            point.bStacked = chkStacked.Checked
            point.Type = graphType
            Dim bNewSurface As Boolean = False
            ' bNewSurface records a surface change; the height limits are recomputed only in that
            ' case, and the flag is passed on to the main form.
            If point.Surface <> cmbSurface.Text Then
                point.Surface = cmbSurface.Text
                bNewSurface = True
            End If
            ' The point list is rebuilt on every apply, from the main form's polyline and the
            ' settings just stored.
            Dim pcSPointList As List(Of ZalsaZo.sPoint) = ETSProfiles.ETS_GetPointLayer(_mainForm.pPolyline, point.Name, point.Surface, point.NameField, point.Buffer, point.Type, point.elevationType, _
                                                                                           point.bStacked, point.definitionList)
            point.pointList = pcSPointList

            ' These start values remain only if no point had both heights; in that case dNoData is
            ' stored instead. Example: points with (bHeight, pHeight) of (10, 12) and (15, 8) give
            ' MinHeight 8 and MaxHeight 15.
            Dim minHeight As Double = 999999999.0
            Dim maxHeight As Double = -999999999.0
            Dim gMin, gMax As Double
            If bNewSurface Then
                If pcSPointList.Count > 0 Then
                    For Each sPt As ZalsaZo.sPoint In pcSPointList
                        ' A point counts only if both heights are set; the smaller of its two
                        ' heights feeds the minimum test and the larger feeds the maximum test.
                        If sPt.pHeight <> dNoData And sPt.bHeight <> dNoData Then
                            gMin = Math.Min(sPt.bHeight, sPt.pHeight)
                            gMax = Math.Max(sPt.bHeight, sPt.pHeight)
                            If gMin < minHeight Then minHeight = gMin
                            If gMax > maxHeight Then maxHeight = gMax
                        End If
                    Next
                    If minHeight <> 999999999.0 Then
                        point.MinHeight = minHeight
                    Else
                        point.MinHeight = dNoData
                    End If
                    If maxHeight <> -999999999.0 Then
                        point.MaxHeight = maxHeight
                    Else
                        point.MaxHeight = dNoData
                    End If
                Else
                    ' An empty point list stores dNoData for both limits.
                    point.MinHeight = dNoData
                    point.MaxHeight = dNoData
                End If
            End If

            'Update the axis and plot the profile
            _mainForm.updateProfileSymbol(profileName, bNewSurface)

        Catch ex As Exception
            Dim msg As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(msg, Me.Name & ":updateSettings", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up drag-and-drop reordering and the image list, then shows dList, which is defList, so
    ''' the rows follow that list's order.
    ''' </summary>
    Private Sub initDefListView(ByRef dList As List(Of ZalsaZo.graphDefinition))
        Try

            ' There are no default settings on the following controls
            ' so we have to set them to prepare the list for operations

            ' A SimpleDropSink can accept drops that are dragged from
            ' other lists. It does not cause a list to accept rearrangement
            ' drops - for most lists, that's what you want. If you do
            ' want a list to accept both drops from other lists and
            ' drag-and-drop rearrangement within itself, look at the
            ' code for a RearrangingDropSink.
            Dim dropSink As New BrightIdeasSoftware.SimpleDropSink()
            dropSink.CanDropBetween = True
            dropSink.CanDropOnItem = False
            dropSink.CanDropOnBackground = False
            defListView.DropSink = dropSink

            ' Enabling things like drop between requires SimpleDragSource
            ' which is a basic implementation of an IDragSource to
            ' get our drag moving.
            defListView.DragSource = New BrightIdeasSoftware.SimpleDragSource()

            ' The image list is only used to give index for images
            defListView.SmallImageList = defImageList

            ' Rows are shown through pointFilter; defList itself keeps every definition.
            defListView.ModelFilter = New pointFilter
            ' Put the definitions into the listview
            defListView.SetObjects(dList)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub defListView_Click(sender As Object, e As System.EventArgs) Handles defListView.CellClick
        ' Any cell click hides a picker left open from an earlier edit.
        lstSelect.Visible = False
    End Sub
    ''' <summary>
    ''' A drop is allowed only where there is a target row; without one, the cursor shows no drop.
    ''' </summary>
    Private Sub defListView_ModelCanDrop(sender As Object, e As BrightIdeasSoftware.ModelDropEventArgs) Handles defListView.ModelCanDrop
        Try
            Dim targetTag As ZalsaZo.graphDefinition = e.TargetModel
            If targetTag Is Nothing Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Move
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub defListView_ModelDropped(sender As Object, e As BrightIdeasSoftware.ModelDropEventArgs) Handles defListView.ModelDropped
        Try
            ' A drop with no target row does nothing.
            If e.TargetModel Is Nothing Then Return

            'Get the dragged-n-dropped item
            Dim dataSet As ZalsaZo.graphDefinition = CType(e.SourceModels(0), ZalsaZo.graphDefinition)
            Dim sourceIndex As Int32 = defList.IndexOf(dataSet)
            Dim targetIndex As Int32 = e.DropTargetIndex
            ' Dropping a row at its own index changes nothing.
            If targetIndex <> sourceIndex Then
                'Moving from top to bottom
                If targetIndex > sourceIndex Then
                    ' Moving down means insert first, then remove at sourceIndex, because
                    ' inserting further down does not shift that index. Example: in A,B,C,D,
                    ' dragging A above row 3 inserts at 3 (A,B,C,A,D), and removing index 0 gives
                    ' B,C,A,D.
                    If e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.AboveItem Then
                        ' Dropping above the next row puts the item where it already sits, so
                        ' nothing moves.
                        If targetIndex <> sourceIndex + 1 Then
                            defList.Insert(targetIndex, dataSet)
                            defList.RemoveAt(sourceIndex)
                        End If
                    ElseIf e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.BelowItem Then
                        ' Below the target means one slot further down: dragging A below row 2
                        ' inserts at 3, then removal gives B,C,A,D.
                        defList.Insert(targetIndex + 1, dataSet)
                        defList.RemoveAt(sourceIndex)
                    End If
                Else
                    ' When moving up, remove first. The target index is lower, so the removal does
                    ' not shift it. The item lands at the target index, or just after it when
                    ' dropped below the row. Example: in A,B,C,D, dropping D above 1 gives A,D,B,C.
                    defList.RemoveAt(sourceIndex)
                    If e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.BelowItem Then targetIndex += 1
                    defList.Insert(targetIndex, dataSet)
                End If

                'Update the list
                defListView.SetObjects(defList)
            End If

        Catch ex As Exception
            Dim msg As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(msg, Me.Name & ":defListView_ModelDropped", False)
        End Try
    End Sub

    ''' <summary>
    ''' Every column handled here cancels the built-in editor. The colour columns open the colour
    ''' dialog at once, while symbol, line type and size open the lstSelect picker over the cell and
    ''' finish in lstSelect_Click.
    ''' </summary>
    Private Sub defListView_CellEditStarting(sender As Object, e As BrightIdeasSoftware.CellEditEventArgs) Handles defListView.CellEditStarting
        Try
            ' Hides a picker still open from another cell.
            lstSelect.Visible = False
            Dim sItem As BrightIdeasSoftware.OLVListItem = e.ListViewItem
            If Not sItem Is Nothing Then
                Dim gDef As ZalsaZo.graphDefinition = CType(sItem.RowObject, ZalsaZo.graphDefinition)
                If e.Column.Index = cFillColor.Index Then
                    e.Cancel = True
                    clrDialog.Color = gDef.pColor
                    If clrDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                        ' Cancelling the dialog leaves the colour unchanged.
                        gDef.pColor = clrDialog.Color
                        gDef.GetImage()
                        defListView.SetObjects(defList)
                    End If
                ElseIf e.Column.Index = cLineColor.Index Then
                    e.Cancel = True
                    clrDialog.Color = gDef.pColor2
                    If clrDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                        gDef.pColor2 = clrDialog.Color
                        gDef.GetImage()
                        defListView.SetObjects(defList)
                    End If
                ElseIf e.Column.Index = cSymbol.Index Then 'Symbol
                    e.Cancel = True
                    lstSelect.Items.Clear()
                    lstSelect.Items.Add("Circle")
                    lstSelect.Items.Add("Diamond")
                    lstSelect.Items.Add("Square")
                    lstSelect.Items.Add("Triangle")
                    lstSelect.Items.Add("TriangleDown")
                    lstSelect.Items.Add("Plus")
                    lstSelect.Items.Add("Star")
                    lstSelect.Items.Add("XCross")
                    lstSelect.Text = gDef.pSymbol
                    ' Cell bounds are relative to the list view, so adding the list view and group
                    ' box offsets places the picker over the cell.
                    Dim MyLeft As Int32 = Me.grpDataPoints.Left + Me.defListView.Left + e.CellBounds.Left
                    Dim MyTop As Int32 = Me.grpDataPoints.Top + Me.defListView.Top + e.CellBounds.Top
                    lstSelect.Left = MyLeft
                    lstSelect.Top = MyTop
                    lstSelect.Width = cSymbol.Width
                    ' Each entry gets 15 pixels: 8 symbols give 120, 5 line types 75 and 11 sizes
                    ' 165.
                    lstSelect.Height = lstSelect.Items.Count * 15
                    ' IndexOf returns -1 when the stored value is not in the list, which leaves
                    ' nothing selected.
                    lstSelect.SelectedIndex = lstSelect.Items.IndexOf(gDef.pSymbol.ToString())
                    lstSelect.Visible = True
                    lstSelect.BringToFront()
                    ' Remembered for lstSelect_Click.
                    currentDef = gDef
                    colIndex = cSymbol.Index
                ElseIf e.Column.Index = cLineType.Index Then 'Line Type
                    e.Cancel = True
                    lstSelect.Items.Clear()
                    lstSelect.Items.Add("Solid")
                    lstSelect.Items.Add("Dash")
                    lstSelect.Items.Add("Dot")
                    lstSelect.Items.Add("DashDot")
                    lstSelect.Items.Add("DashDotDot")
                    lstSelect.Text = gDef.lineType
                    Dim MyLeft As Int32 = Me.grpDataPoints.Left + Me.defListView.Left + e.CellBounds.Left
                    Dim MyTop As Int32 = Me.grpDataPoints.Top + Me.defListView.Top + e.CellBounds.Top
                    lstSelect.Left = MyLeft + 1
                    lstSelect.Top = MyTop + 1
                    lstSelect.Width = cLineType.Width
                    lstSelect.Height = lstSelect.Items.Count * 15
                    lstSelect.SelectedIndex = lstSelect.Items.IndexOf(gDef.lineType.ToString())
                    lstSelect.Visible = True
                    lstSelect.BringToFront()
                    currentDef = gDef
                    colIndex = cLineType.Index
                ElseIf e.Column.Index = cSize.Index Then 'Size
                    e.Cancel = True
                    lstSelect.Items.Clear()
                    ' Sizes run from 0 to 10 inclusive, which gives 11 entries.
                    For j As Int32 = 0 To 10
                        lstSelect.Items.Add(j.ToString)
                    Next
                    lstSelect.Text = gDef.pSymbol
                    Dim MyLeft As Int32 = Me.grpDataPoints.Left + Me.defListView.Left + e.CellBounds.Left
                    Dim MyTop As Int32 = Me.grpDataPoints.Top + Me.defListView.Top + e.CellBounds.Top
                    lstSelect.Left = MyLeft
                    lstSelect.Top = MyTop
                    lstSelect.Width = cSize.Width
                    lstSelect.Height = lstSelect.Items.Count * 15
                    lstSelect.SelectedIndex = lstSelect.Items.IndexOf(gDef.pSize.ToString())
                    lstSelect.Visible = True
                    lstSelect.BringToFront()
                    currentDef = gDef
                    colIndex = cSize.Index
                End If
            End If
        Catch ex As Exception
            Dim msg As String = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(msg, Me.Name & ":defListView_CellEditStarting", False)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the two colour cells with the definition's colours, so each row shows its fill and
    ''' line colour.
    ''' </summary>
    Private Sub defListView_FormatCell(sender As Object, e As BrightIdeasSoftware.FormatCellEventArgs) Handles defListView.FormatCell
        Try
            If Not e.Item Is Nothing Then
                Dim sItem As BrightIdeasSoftware.OLVListItem = e.Item
                Dim gDef As ZalsaZo.graphDefinition = CType(sItem.RowObject, ZalsaZo.graphDefinition)
                If e.ColumnIndex = cFillColor.Index Then
                    Dim backClr As System.Drawing.Color = gDef.pColor
                    e.SubItem.BackColor = backClr
                ElseIf e.ColumnIndex = cLineColor.Index Then
                    Dim backClr As System.Drawing.Color = gDef.pColor2
                    e.SubItem.BackColor = backClr
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies the clicked entry to the remembered definition and column, then reloads the list; in
    ''' the size case the entries are the numbers 0 to 10, so CInt receives digits.
    ''' </summary>
    Private Sub lstSelect_Click(sender As System.Object, e As System.EventArgs) Handles lstSelect.Click
        Try
            'Get the symbols name
            lstSelect.Visible = False
            If colIndex = cSymbol.Index Then
                currentDef.pSymbol = CStr(lstSelect.Text)
                defListView.SetObjects(defList)
            ElseIf colIndex = cLineType.Index Then
                currentDef.lineType = CStr(lstSelect.Text)
                defListView.SetObjects(defList)
            ElseIf colIndex = cSize.Index Then
                currentDef.pSize = CInt(lstSelect.Text)
                defListView.SetObjects(defList)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBuffer_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtBuffer.KeyPress
        Try
            Dim txtBox As TextBox = CType(sender, System.Windows.Forms.TextBox)
            Dim inChar As Char = e.KeyChar
            ' When ET_CheckNumber returns True, the key is marked handled and does not reach the
            ' box.
            e.Handled = ET_CheckNumber(txtBox, inChar, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub defListView_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles defListView.ColumnClick
        ' Clicking a column header also hides any open picker.
        lstSelect.Visible = False
    End Sub
End Class
