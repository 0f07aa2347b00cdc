' Drives a tree-style table of contents (an ObjectListView TreeListView, tlvTOC) that lists the
' profiles held by cControl and lets the user show, hide, reorder, inspect and remove them. The
' roots come from cControl.colNames. Each root expands to one child row, built on the fly, that
' carries the same name, an empty pType and the legend picture. The getters below are callbacks
' the list calls for each row. The event handlers change the profile's entry in
' cControl.ColSymbology or the order of colNames, then refresh the list and cControl. Every
' handler catches its own exceptions, logs them under "FormName:method" and returns a neutral
' value, so a failure never reaches the list control.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Image callback: only child rows (empty pType) show the legend picture; root rows get no
    ''' image.
    ''' </summary>
    Private Function tlvTocImageGetter(ByVal rowObject As Object) As Object
        Try
            ' The implicit cast assumes every row model is a layerDef; any other object throws and
            ' is logged in the Catch.
            Dim ldef As ZalsaZo.layerDef = rowObject
            If ldef.pType = String.Empty Then
                Return ldef.pImage
            End If
            Return Nothing
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvTocImageGetter", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Check-box state for a row, read from the profile's symbology entry, which is looked up by
    ''' the row's name.
    ''' </summary>
    Private Function tlvTocCheckStateGetter(ByVal rowObject As Object) _
                                            As CheckState
        Try
            Dim ldef As ZalsaZo.layerDef = rowObject
            ' Child legend rows report Indeterminate, so their box never shows a plain on or off
            ' state for the profile.
            If ldef.pType = String.Empty Then
                Return CheckState.Indeterminate
            End If
            Dim sym As ZalsaZo.profileSymbology
            sym = cControl.ColSymbology.Item(ldef.pName)
            If sym.visible = True Then
                Return CheckState.Checked
            Else
                Return CheckState.Unchecked
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvTocCheckStateGetter", False)
            Return CheckState.Unchecked
        End Try
    End Function

    ''' <summary>
    ''' Runs when the user clicks a check box. It ignores newState and toggles sym.visible instead,
    ''' returning the state that now matches the flag. The box therefore stays in step with the
    ''' symbology even if the two ever differ.
    ''' </summary>
    Private Function tlvTocCheckStatePutter(ByVal rowObject As Object,
                                            ByVal newState As CheckState) As CheckState
        Try
            Dim ldef As ZalsaZo.layerDef = rowObject
            ' Legend child rows are not toggled; returning Indeterminate leaves them in that
            ' state.
            If ldef.pType = String.Empty Then
                Return CheckState.Indeterminate
            End If
            Dim sym As ZalsaZo.profileSymbology
            sym = cControl.ColSymbology.Item(ldef.pName)
            If sym.visible = True Then
                sym.visible = False
                Return CheckState.Unchecked
            Else
                sym.visible = True
                Return CheckState.Checked
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(),
                             Name + ":tlvTocCheckStatePutter", False)
            Return CheckState.Unchecked
        End Try
    End Function

    ''' <summary>
    ''' Tooltip callback. The text depends on pType: surface rows show the profile's Type, and point
    ''' or intersection rows show how many entries their pointList holds, e.g. "Well A - 12
    ''' records". Any other pType, including the empty one on child rows, shows just the name.
    ''' </summary>
    Private Function tlvTocTooltipGetter(ByVal col As BrightIdeasSoftware.OLVColumn,
                                         ByVal modelObject As Object) As String
        Try
            Dim ldef As ZalsaZo.layerDef = modelObject
            If ldef.pType = "Surface" Then
                Dim prf As ZalsaZo.Profile
                ' Each branch casts the same ColProfiles entry to the type its pType implies. A
                ' mismatch throws, and the Catch then returns an empty tooltip.
                prf = cControl.ColProfiles.Item(ldef.pName)
                Return ldef.pName + " - Surface(" + prf.Type + ")"
            ElseIf ldef.pType = "Point" Then
                Dim prf As ZalsaZo.pPoint
                prf = cControl.ColProfiles.Item(ldef.pName)
                Dim n = prf.pointList.Count
                Return ldef.pName + " - " + n.ToString + " records"
            ElseIf ldef.pType = "Inter" Then
                Dim prf As ZalsaZo.pInter
                prf = cControl.ColProfiles.Item(ldef.pName)
                Dim n = prf.pointList.Count
                Return ldef.pName + " - " + n.ToString + " records"
            Else
                Return ldef.pName
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvTocTooltipGetter", False)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Only root rows (non-empty pType) can expand. This keeps the tree two levels deep, because
    ''' tlvExpand's children have an empty pType.
    ''' </summary>
    Private Function tlvCanExpand(ByVal rowObject As Object) As Boolean
        Try
            Dim ldef As ZalsaZo.layerDef = rowObject
            If ldef.pType <> String.Empty Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvCanExpand", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A profile row has one child row: the legend picture of the profile (a layerDef with the same
    ''' name and an empty pType).
    ''' </summary>
    Private Function tlvExpand(ByVal rowObject As Object) As IEnumerable
        Try
            Dim ldef As ZalsaZo.layerDef = rowObject
            ' A new child layerDef is created on every expand, so the child rows are not stored in
            ' colNames and are never equal by reference to the roots.
            Return New List(Of ZalsaZo.layerDef) From {New ZalsaZo.layerDef(ldef.pName, String.Empty, ldef.pImage)}
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvExpand", False)
            Return New List(Of ZalsaZo.layerDef)
        End Try
    End Function

    ''' <summary>
    ''' Adds decorations to each row as the list formats it. The active profile gets a rounded,
    ''' half-transparent border, and a LabelPoint icon is added on the right when label points are
    ''' on.
    ''' </summary>
    Private Sub tlvTOC_FormatRow(sender As Object, e As BrightIdeasSoftware.FormatRowEventArgs) Handles tlvTOC.FormatRow
        Try
            Dim ldef As ZalsaZo.layerDef = e.Model
            ' When activeProfile is empty, existing decorations are left as they are rather than
            ' cleared.
            If Not cControl.activeProfile = String.Empty Then
                ' The match is by name, so the profile's legend child row, which shares the name,
                ' gets the border too.
                If ldef.pName = cControl.activeProfile Then
                    Dim borderDecoration As New BrightIdeasSoftware.RowBorderDecoration
                    ' Alpha 128 makes the border colour half transparent. The negative padding of
                    ' (-1, -3) draws the border slightly inside the row bounds.
                    borderDecoration.BorderPen = New Pen(Color.FromArgb(128, Color.Firebrick))
                    borderDecoration.BorderPen.Width = 3
                    borderDecoration.BoundsPadding = New Size(-1, -3)
                    Dim b As New SolidBrush(Color.Transparent)
                    borderDecoration.FillBrush = b
                    borderDecoration.CornerRounding = 5.0F
                    e.Item.Decoration = borderDecoration
                Else
                    e.Item.Decoration = Nothing
                End If
            End If
            ' Contains is checked first because child and other rows may have no symbology entry,
            ' and Item would throw for a missing key.
            If cControl.ColSymbology.Contains(ldef.pName) Then
                Dim sym As ZalsaZo.profileSymbology
                sym = cControl.ColSymbology.Item(ldef.pName)
                If sym.labelPoints = True Then
                    e.Item.Decorations.Add _
                        (New BrightIdeasSoftware.ImageDecoration(My.Resources.LabelPoint,
                                                                 ContentAlignment.MiddleRight))
                End If
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvTOC_FormatRow", False)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a drop is allowed. A drag whose first dragged row is a legend child is
    ''' refused, and so is a drop with no target row. Any other drop is a Move, handled by
    ''' tlvTOC_ModelDropped.
    ''' </summary>
    Private Sub tlvToc_ModelCanDrop(sender As Object, e As BrightIdeasSoftware.ModelDropEventArgs) Handles tlvTOC.ModelCanDrop
        Try
            Dim ldef As ZalsaZo.layerDef
            ' Only the first dragged model is checked; the other selected models are not looked at
            ' here.
            ldef = e.SourceModels(0)
            If Not ldef Is Nothing Then
                If ldef.pType = String.Empty Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
            End If
            ldef = e.TargetModel
            If ldef Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            Else
                e.Effect = DragDropEffects.Move
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvToc_ModelCanDrop", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reorders cControl.colNames so the dragged profile lands next to the drop target, then
    ''' reloads the list from colNames and redraws cControl. Dropping onto a legend child row uses
    ''' the position of its parent profile.
    ''' </summary>
    Private Sub tlvTOC_ModelDropped(sender As Object,
                                    e As BrightIdeasSoftware.ModelDropEventArgs) _
                                    Handles tlvTOC.ModelDropped
        Try
            If e.TargetModel Is Nothing Then Exit Sub
            Dim dropSink As ZalsaZo.layerDef
            dropSink = e.SourceModels(0)
            Dim source As Integer
            ' IndexOf finds the dragged object by equality within colNames. The target position
            ' below is found by matching names instead.
            source = cControl.colNames.IndexOf(dropSink)
            Dim target As Integer
            Dim targetItem As BrightIdeasSoftware.OLVListItem
            targetItem = e.DropTargetItem
            Dim modelObject = targetItem.RowObject
            Dim parentObject = tlvTOC.GetParent(modelObject)
            ' A root row is its own target. For a child row, the parent's name is what appears in
            ' colNames.
            If parentObject Is Nothing Then
                Dim tdef As ZalsaZo.layerDef
                tdef = modelObject
                Dim lpos As Integer
                lpos = 0
                Dim dcheck As ZalsaZo.layerDef
                ' The loop keeps the last index with a matching name. If no name matches, target
                ' stays at its default of 0.
                For Each dcheck In cControl.colNames
                    If tdef.pName = dcheck.pName Then
                        target = lpos
                    End If
                    lpos = lpos + 1
                Next
            Else
                Dim lpos As Integer
                lpos = 0
                Dim tdef As ZalsaZo.layerDef
                tdef = parentObject
                Dim dcheck As ZalsaZo.layerDef
                For Each dcheck In cControl.colNames
                    If tdef.pName = dcheck.pName Then
                        target = lpos
                    End If
                    lpos = lpos + 1
                Next
            End If
            ' Dropping a row onto its own position changes nothing and skips the reload.
            If Not target = source Then
                ' Moving downward inserts first and then removes the old slot, which lies before
                ' the new one so the insert index still holds. Example with [A,B,C,D], dragging A
                ' (0) above D (3): insert at 3 gives [A,B,C,A,D], RemoveAt(0) gives [B,C,A,D].
                ' Below D: insert at 4, then remove, gives [B,C,D,A].
                If target > source Then
                    If e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.AboveItem Then
                        ' Dropping above the very next row would leave the order unchanged, so it
                        ' is skipped. A drop directly on the item, neither above nor below, also
                        ' leaves the order as it is.
                        If Not target = source + 1 Then
                            cControl.colNames.Insert(target, dropSink)
                            cControl.colNames.RemoveAt(source)
                        End If
                    ElseIf e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.BelowItem Then
                        cControl.colNames.Insert(target + 1, dropSink)
                        cControl.colNames.RemoveAt(source)
                    End If
                Else
                    ' When moving upward the row lands before the target, or just after it when
                    ' dropped below the row. Removing first is fine here because target < source, so
                    ' the target index does not shift.
                    cControl.colNames.RemoveAt(source)
                    ' Example with [A,B,C,D], dragging D (3) to B (1): after the removal the list
                    ' is [A,B,C]. Above gives [A,D,B,C]; below inserts at 2 and gives [A,B,D,C].
                    If e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.BelowItem Then target += 1
                    cControl.colNames.Insert(target, dropSink)
                End If
                ' SetObjects reloads the roots from the reordered list, so the tree shows the new
                ' order. cControl.Refresh redraws the display that uses that order.
                tlvTOC.SetObjects(cControl.colNames)
                tlvTOC.Refresh()
                cControl.Refresh()
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvTOC_ModelDropped", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the drag source when a drag starts. Only root rows get a SimpleDragSource, so legend
    ''' child rows cannot be dragged. The value stays set until the next drag starts.
    ''' </summary>
    Private Sub tlvTOC_ItemDrag(sender As Object,
                                e As System.Windows.Forms.ItemDragEventArgs) _
                                Handles tlvTOC.ItemDrag
        Try
            Dim dragItem As Object
            dragItem = e.Item
            If TypeOf dragItem Is BrightIdeasSoftware.OLVListItem Then
                Dim target As BrightIdeasSoftware.OLVListItem
                target = dragItem
                Dim modelObject = target.RowObject
                Dim parentObject = tlvTOC.GetParent(modelObject)
                If parentObject Is Nothing Then
                    tlvTOC.DragSource = New BrightIdeasSoftware.SimpleDragSource
                Else
                    tlvTOC.DragSource = Nothing
                End If
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvTOC_ItemDrag", False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the row's check state onto the visible flag of every symbology entry whose Name
    ''' equals the row text, then repaints the form.
    ''' </summary>
    Private Sub tlvTOC_ItemChecked(sender As Object,
                                   e As System.Windows.Forms.ItemCheckedEventArgs) _
                                   Handles tlvTOC.ItemChecked
        Try
            Dim lname As String
            lname = e.Item.Text
            Dim lsym As ZalsaZo.profileSymbology
            Dim sym As ZalsaZo.profileSymbology
            For Each sym In cControl.ColSymbology
                lsym = sym
                If lsym.Name = lname Then
                    lsym.visible = e.Item.Checked
                End If
            Next
            Me.Refresh()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvTOC_ItemChecked", False)
        End Try
    End Sub

    ''' <summary>
    ''' On a double click of a profile row, opens that profile's property page. Legend child rows,
    ''' whose parent is a layerDef, are ignored.
    ''' </summary>
    Private Sub tlvTOC_CellClick(sender As Object, e As BrightIdeasSoftware.CellClickEventArgs) Handles tlvTOC.CellClick
        Try
            ' And does not short-circuit, but the separate Nothing test on row below keeps the
            ' body safe.
            If e.ClickCount = 2 And Not e.Item Is Nothing Then
                Dim row As BrightIdeasSoftware.OLVListItem
                row = e.Item
                If Not row Is Nothing Then
                    Dim dataObject As Object = row.RowObject
                    Dim parentObject = tlvTOC.GetParent(dataObject)
                    If TypeOf parentObject Is ZalsaZo.layerDef Then Exit Sub
                    Dim dataObjx As Object = row.RowObject
                    If TypeOf dataObjx Is ZalsaZo.layerDef Then
                        Dim ldef As ZalsaZo.layerDef
                        ldef = dataObjx
                        Dim nm As String
                        nm = ldef.pName
                        openPropertyPage(nm)
                    End If
                End If
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvTOC_CellClick", False)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the context menu for a right-clicked profile row. Legend child rows exit before
    ''' MenuStrip is set, so they get no menu.
    ''' </summary>
    Private Sub tlvTOC_CellRightClick(sender As Object,
                                      e As BrightIdeasSoftware.CellRightClickEventArgs) _
                                      Handles tlvTOC.CellRightClick
        Try
            Dim row As BrightIdeasSoftware.OLVListItem
            row = e.Item
            If Not row Is Nothing Then
                Dim dataObject As Object = row.RowObject
                Dim parentObject = tlvTOC.GetParent(dataObject)
                If TypeOf parentObject Is ZalsaZo.layerDef Then Exit Sub
                Dim dataObjx As Object = row.RowObject
                If TypeOf dataObjx Is ZalsaZo.layerDef Then
                    Dim ldef As ZalsaZo.layerDef
                    ldef = dataObjx
                    Dim nm As String
                    nm = ldef.pName
                    Dim pof As Object
                    pof = cControl.ColProfiles(nm)
                    ' Data points, activation and labels apply only to surface profiles (Profile).
                    ' For those, the check marks are synced from the symbology entry so the menu
                    ' shows the current settings. For other profile types these items are
                    ' disabled.
                    If TypeOf pof Is ZalsaZo.Profile Then
                        miShowDataPoints.Enabled = True
                        miActivateProfile.Enabled = True
                        miCreateProfileLabels.Enabled = True
                        Dim sym As ZalsaZo.profileSymbology
                        sym = cControl.ColSymbology(nm)
                        miShowDataPoints.Checked = sym.symbol.visible
                        miCreateProfileLabels.Checked = sym.labelPoints
                    Else
                        miShowDataPoints.Enabled = False
                        miActivateProfile.Enabled = False
                        miCreateProfileLabels.Enabled = False
                    End If
                End If
                ' Assigning MenuStrip makes the list show profileMenu for this row. The mi*
                ' handlers below read the profile name from the selected row's text.
                e.MenuStrip = profileMenu
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":tlvTOC_CellRightClick", False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the options dialog that matches the selected profile's type, placed 20 by 40 pixels
    ''' from the form's corner and kept on screen at 0 or above. Intersection profiles choose a
    ''' dialog by their Type, "Point" or "Polyline".
    ''' </summary>
    Private Sub miProfileProperties_Click(sender As System.Object, e As System.EventArgs) Handles miProfileProperties.Click
        Try
            Dim nm As String
            nm = tlvTOC.Items(tlvTOC.SelectedIndex).Text
            Dim loc As System.Drawing.Point
            loc.X = Me.Location.X + 20
            loc.Y = Me.Location.Y + 40
            If loc.X < 0 Then loc.X = 0
            If loc.Y < 0 Then loc.Y = 0
            ' The dialogs receive the symbology entry itself, so changes they make are visible
            ' here. The form repaints only when the user confirms with OK.
            If TypeOf cControl.ColSymbology(nm) Is ZalsaZo.profileSymbology Then
                Dim sym As ZalsaZo.profileSymbology
                sym = cControl.ColSymbology(nm)
                If TypeOf cControl.ColProfiles(nm) Is ZalsaZo.Profile Then
                    Dim pFrm As New frmETS_ProfileOptions(Me)
                    pFrm.initProfileProperties(sym)
                    pFrm.Location = loc
                    If pFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Me.Refresh()
                    End If
                ElseIf TypeOf cControl.ColProfiles(nm) Is ZalsaZo.pInter Then
                    Dim pint As ZalsaZo.pInter
                    pint = cControl.ColProfiles(nm)
                    If pint.Type = "Point" Then
                        Dim pFrm As New frmETS_InterPointOptions(Me)
                        pFrm.initInterPointProperties(sym)
                        pFrm.Location = loc
                        If pFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Me.Refresh()
                        End If
                    ElseIf pint.Type = "Polyline" Then
                        Dim pFrm As New frmETS_InterLineOptions(Me)
                        pFrm.initInterLineProperties(sym)
                        pFrm.Location = loc
                        If pFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Me.Refresh()
                        End If
                    End If
                ElseIf TypeOf cControl.ColProfiles(nm) Is ZalsaZo.pPoint Then
                    Dim pnt As ZalsaZo.pPoint
                    pnt = cControl.ColProfiles(nm)
                    ' The point-profile dialog takes the profile name instead of the symbology,
                    ' and the form is not repainted after it closes.
                    Dim pFrm As New frmETS_PointPointOptions(Me, nm)
                    pFrm.Location = loc
                    pFrm.ShowDialog()
                End If
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":miProfileProperties_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets whether the selected profile's data points are drawn from the menu item's check state.
    ''' It then redraws that row, the list and cControl.
    ''' </summary>
    Private Sub miShowDataPoints_Click(ByVal sender As System.Object,
                                       ByVal e As System.EventArgs) _
                                       Handles miShowDataPoints.Click
        Try
            Dim nm As String
            nm = tlvTOC.Items(tlvTOC.SelectedIndex).Text
            Dim sym As ZalsaZo.profileSymbology
            sym = cControl.ColSymbology(nm)
            If miShowDataPoints.Checked = True Then
                sym.symbol.visible = True
            Else
                sym.symbol.visible = False
            End If
            tlvTOC.RefreshItem(tlvTOC.Items(tlvTOC.SelectedIndex))
            tlvTOC.Invalidate()
            cControl.Refresh()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":miShowDataPoints_Click", False)
        End Try
    End Sub

    Private Sub miActivateProfile_Click(ByVal sender As System.Object,
                                        ByVal e As System.EventArgs) _
                                        Handles miActivateProfile.Click
        Try
            ' Only this handler guards against no selection. The other menu handlers rely on the
            ' right-click having selected a row.
            If tlvTOC.SelectedIndex >= 0 Then
                Dim currentProfile As String
                currentProfile = tlvTOC.Items(tlvTOC.SelectedIndex).Text
                ' tlvTOC_FormatRow draws the border around the row whose name equals
                ' activeProfile. The row is refreshed and the list invalidated so the border
                ' appears.
                cControl.activeProfile = currentProfile
                tlvTOC.RefreshItem(tlvTOC.Items(tlvTOC.SelectedIndex))
                tlvTOC.Invalidate()
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":miActivateProfile_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the LabelPoint marker for the selected profile on or off to match the menu check.
    ''' tlvTOC_FormatRow reads labelPoints when it redraws the row.
    ''' </summary>
    Private Sub miCreateProfileLabels_Click(ByVal sender As System.Object,
                                            ByVal e As System.EventArgs) _
                                            Handles miCreateProfileLabels.Click
        Try
            Dim nm As String
            nm = tlvTOC.Items(tlvTOC.SelectedIndex).Text
            Dim sym As ZalsaZo.profileSymbology
            sym = cControl.ColSymbology(nm)
            If miCreateProfileLabels.Checked = True Then
                sym.labelPoints = True
            Else
                sym.labelPoints = False
            End If
            tlvTOC.RefreshItem(tlvTOC.Items(tlvTOC.SelectedIndex))
            tlvTOC.Invalidate()
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":miCreateProfileLabels_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected profile through removeProfile. Only when that call returns True are the
    ''' roots reset from colNames, so the list drops the row.
    ''' </summary>
    Private Sub miRemove_Click(sender As System.Object, e As System.EventArgs) Handles miRemove.Click
        Try
            Dim nm As String
            nm = tlvTOC.Items(tlvTOC.SelectedIndex).Text
            If removeProfile(nm, False) Then
                tlvTOC.Roots = cControl.colNames
                tlvTOC.Invalidate()
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message + ET_GetVerString(), Name + ":miRemove_Click", False)
        End Try
    End Sub

End Class
