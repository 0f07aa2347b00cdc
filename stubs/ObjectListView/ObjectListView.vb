' Stand-in for the ObjectListView library's list control, written from this project's calls; not the real library.
Imports System.ComponentModel

''' <summary>
''' A ListView whose rows are model objects: each row shows, per OLVColumn, the aspect its
''' AspectName names (read by reflection) and the image its ImageGetter/ImageAspectName gives.
''' When OwnerDraw is on, the list paints its cells itself (images in any column, FormatCell
''' colours, check boxes, decorations).
''' </summary>
Public Class ObjectListView
    Inherits ListView
    Implements ISupportInitialize

    ''' <summary>How a cell edit starts. The default (0) leaves cells to the code.</summary>
    Public Enum CellEditActivateMode
        ''' <summary>
        ''' Only SingleClick is defined in this stub; the library's enum also has DoubleClick and
        ''' F2Only modes.
        ''' </summary>
        SingleClick = 1
    End Enum

    Public Event CellClick As EventHandler(Of CellClickEventArgs)
    Public Event CellRightClick As EventHandler(Of CellRightClickEventArgs)
    Public Event CellEditStarting As EventHandler(Of CellEditEventArgs)
    Public Event FormatRow As EventHandler(Of FormatRowEventArgs)
    Public Event FormatCell As EventHandler(Of FormatCellEventArgs)
    Public Event ModelCanDrop As EventHandler(Of ModelDropEventArgs)
    Public Event ModelDropped As EventHandler(Of ModelDropEventArgs)

    Public ReadOnly Property AllColumns As New List(Of OLVColumn)
    Public Property CellEditActivation As CellEditActivateMode
    Public Property CellToolTipGetter As CellToolTipGetterDelegate
    Public Property DragSource As SimpleDragSource
    Public Property ModelFilter As IModelFilter
    Public Property UseFiltering As Boolean
    Public Property UseCellFormatEvents As Boolean
    ''' <summary>Kept; the rows take the height the font and SmallImageList give them.</summary>
    Public Property RowHeight As Integer = -1
    ''' <summary>Kept; in owner-drawn lists images show in every column anyway.</summary>
    Public Property ShowImagesOnSubItems As Boolean
    ''' <summary>Selected rows are tinted instead of filled (owner-drawn lists).</summary>
    Public Property UseTranslucentSelection As Boolean

    ''' <summary>The models SetObjects was given (the roots for a TreeListView).</summary>
    Protected RowSource As IEnumerable
    Protected Building As Boolean
    Private ReadOnly _tip As New ToolTip
    Private _tipText As String = ""
    Private _editor As TextBox, _editItem As OLVListItem, _editColumn As OLVColumn
    Private _feedbackY As Integer = -1
    Private Const ModelsFormat = "BrightIdeasSoftware.Models"

    Private _dropSink As SimpleDropSink
    Public Property DropSink As SimpleDropSink
        Get
            Return _dropSink
        End Get
        Set(value As SimpleDropSink)
            _dropSink = value
            AllowDrop = value IsNot Nothing
        End Set
    End Property

    Public Property IsSimpleDragSource As Boolean
        Get
            Return DragSource IsNot Nothing
        End Get
        Set(value As Boolean)
            DragSource = If(value, New SimpleDragSource, Nothing)
        End Set
    End Property

    Public Property IsSimpleDropSink As Boolean
        Get
            Return DropSink IsNot Nothing
        End Get
        Set(value As Boolean)
            DropSink = If(value, New SimpleDropSink, Nothing)
        End Set
    End Property

    ''' <summary>The first selected row's index, -1 when none is selected.</summary>
    Public ReadOnly Property SelectedIndex As Integer
        Get
            Return If(SelectedIndices.Count > 0, SelectedIndices(0), -1)
        End Get
    End Property

    ''' <summary>Shows these models as the rows (the list keeps the collection and rereads it on BuildList).</summary>
    Public Sub SetObjects(objects As IEnumerable)
        RowSource = objects
        BuildList()
    End Sub

    ''' <summary>Rebuilds all rows from the models, keeping the selection.</summary>
    Public Sub BuildList()
        EndEdit(False)
        Dim keep = SelectedItems.OfType(Of OLVListItem).Select(Function(i) i.RowObject).ToList()
        Dim rows As New List(Of OLVListItem)
        If RowSource IsNot Nothing Then AddRows(RowSource, 0, rows)
        Building = True
        BeginUpdate()
        Try
            Items.Clear()
            For Each r In rows
                Fill(r)
            Next
            Items.AddRange(rows.ToArray())
            For Each r In rows
                If keep.Contains(r.RowObject) Then r.Selected = True
            Next
        Finally
            EndUpdate()
            Building = False
        End Try
        FitColumns()
    End Sub

    Friend Overridable Sub AddRows(models As IEnumerable, depth As Integer, rows As List(Of OLVListItem))
        For Each m In models
            If UseFiltering AndAlso ModelFilter IsNot Nothing AndAlso Not ModelFilter.Filter(m) Then Continue For
            rows.Add(New OLVListItem(m, depth))
            AddChildren(m, depth, rows)
        Next
    End Sub

    Friend Overridable Sub AddChildren(model As Object, depth As Integer, rows As List(Of OLVListItem))
    End Sub

    ''' <summary>Rereads one row's cells from its model.</summary>
    Public Sub RefreshItem(item As ListViewItem)
        Dim it = TryCast(item, OLVListItem)
        If it Is Nothing Then Return
        Building = True
        Try
            Fill(it)
        Finally
            Building = False
        End Try
        If it.ListView Is Me Then Invalidate(it.Bounds)
    End Sub

    ''' <summary>Sets a row's texts, first-column image and check from its model, then raises FormatRow/FormatCell.</summary>
    Friend Overridable Sub Fill(item As OLVListItem)
        Dim m = item.RowObject
        item.UseItemStyleForSubItems = False
        For i = 0 To Columns.Count - 1
            Dim col = TryCast(Columns(i), OLVColumn)
            Dim text = If(col Is Nothing, "", col.GetText(m))
            If i = 0 Then
                item.Text = text
            ElseIf i < item.SubItems.Count Then
                item.SubItems(i).Text = text
            Else
                item.SubItems.Add(text)
            End If
            item.SubItems(i).BackColor = BackColor
        Next
        Dim first = If(Columns.Count > 0, TryCast(Columns(0), OLVColumn), Nothing)
        Dim img = If(first Is Nothing, Nothing, first.GetImage(m))
        If TypeOf img Is String Then
            item.ImageKey = img
        ElseIf TypeOf img Is Integer Then
            item.ImageIndex = img
        End If
        ' The check state comes from the row's own Checked flag rather than the model, unlike the
        ' library, which can read it from the model through CheckStateGetter or CheckedAspectName.
        item.State = If(item.Checked, CheckState.Checked, CheckState.Unchecked)
        item.Decorations.Clear()
        RaiseEvent FormatRow(Me, New FormatRowEventArgs(item))
        If UseCellFormatEvents Then
            For i = 0 To Columns.Count - 1
                RaiseEvent FormatCell(Me, New FormatCellEventArgs(item, i))
            Next
        End If
    End Sub

    ''' <summary>A FillsFreeSpace column takes the width the others leave.</summary>
    Private Sub FitColumns()
        ' Only the first FillsFreeSpace column gets the free width in this stub; the library
        ' divides the free space among all such columns by their FreeSpaceProportion.
        Dim fill = Columns.OfType(Of OLVColumn).FirstOrDefault(Function(c) c.FillsFreeSpace)
        If fill Is Nothing OrElse View <> View.Details Then Return
        Dim w = ClientSize.Width - Columns.Cast(Of ColumnHeader).Where(Function(c) c IsNot fill).Sum(Function(c) c.Width)
        If fill.MaximumWidth >= 0 Then w = Math.Min(w, fill.MaximumWidth)
        fill.Width = Math.Max(fill.MinimumWidth, w)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        FitColumns()
    End Sub

    Protected Overrides Sub OnColumnWidthChanging(e As ColumnWidthChangingEventArgs)
        MyBase.OnColumnWidthChanging(e)
        Dim c = TryCast(Columns(e.ColumnIndex), OLVColumn)
        If c Is Nothing Then Return
        Dim w = Math.Max(c.MinimumWidth, If(c.MaximumWidth < 0, e.NewWidth, Math.Min(c.MaximumWidth, e.NewWidth)))
        If w <> e.NewWidth Then e.NewWidth = c.Width : e.Cancel = True
    End Sub

    ''' <summary>The row whose band holds client y, or Nothing.</summary>
    Friend Function RowAt(y As Integer) As OLVListItem
        For Each it As ListViewItem In Items
            Dim b = it.Bounds
            If y >= b.Top AndAlso y < b.Bottom Then Return TryCast(it, OLVListItem)
        Next
        Return Nothing
    End Function

    ''' <summary>A cell's rectangle in client coordinates (columns in their index order).</summary>
    Friend Function CellBounds(item As ListViewItem, column As Integer) As Rectangle
        Dim b = item.Bounds, x = b.Left
        For i = 0 To column - 1
            x += Columns(i).Width
        Next
        Return New Rectangle(x, b.Top, Columns(column).Width, b.Height)
    End Function

    Friend Function ColumnAt(item As ListViewItem, x As Integer) As Integer
        For i = 0 To Columns.Count - 1
            Dim r = CellBounds(item, i)
            If x >= r.Left AndAlso x < r.Right Then Return i
        Next
        Return -1
    End Function

    ' ---- mouse: clicks, edits, tooltips

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim item = RowAt(e.Y)
        If e.Button = MouseButtons.Right Then
            Dim a As New CellRightClickEventArgs(item)
            RaiseEvent CellRightClick(Me, a)
            If a.MenuStrip IsNot Nothing Then a.MenuStrip.Show(Me, e.Location)
        ElseIf e.Button = MouseButtons.Left Then
            If item IsNot Nothing AndAlso ToggleAt(item, e.X) Then Return
            RaiseEvent CellClick(Me, New CellClickEventArgs(1, item))
            If item IsNot Nothing AndAlso CellEditActivation = CellEditActivateMode.SingleClick Then StartEdit(item, ColumnAt(item, e.X))
        End If
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        If e.Button = MouseButtons.Left Then RaiseEvent CellClick(Me, New CellClickEventArgs(2, RowAt(e.Y)))
    End Sub

    ''' <summary>A click at x on the row's own control (a tree's expand box) is handled there.</summary>
    Friend Overridable Function ToggleAt(item As OLVListItem, x As Integer) As Boolean
        Return False
    End Function

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If CellToolTipGetter Is Nothing Then Return
        Dim item = RowAt(e.Y), i = If(item Is Nothing, -1, ColumnAt(item, e.X))
        Dim tip = If(i < 0, "", CellToolTipGetter(TryCast(Columns(i), OLVColumn), item.RowObject))
        If tip Is Nothing Then tip = ""
        If tip <> _tipText Then
            _tipText = tip
            _tip.SetToolTip(Me, tip)
        End If
    End Sub

    ''' <summary>Raises CellEditStarting; unless cancelled, a text box over the cell edits the column's aspect.</summary>
    Private Sub StartEdit(item As OLVListItem, column As Integer)
        Dim col = If(column < 0, Nothing, TryCast(Columns(column), OLVColumn))
        If col Is Nothing OrElse Not col.IsEditable Then Return
        EndEdit(True)
        Dim a As New CellEditEventArgs(col, item, CellBounds(item, column))
        RaiseEvent CellEditStarting(Me, a)
        If a.Cancel OrElse String.IsNullOrEmpty(col.AspectName) Then Return
        _editItem = item : _editColumn = col
        ' Every edit here uses a plain TextBox, and its text goes back to PutAspect as a string;
        ' the library picks an editor by the aspect's type, such as a NumericUpDown for numbers or
        ' a check box for booleans.
        _editor = New TextBox With {.Bounds = a.CellBounds, .Text = item.SubItems(column).Text}
        AddHandler _editor.KeyDown, Sub(s, k)
                                        If k.KeyCode = Keys.Enter Then EndEdit(True)
                                        If k.KeyCode = Keys.Escape Then EndEdit(False)
                                    End Sub
        AddHandler _editor.LostFocus, Sub() EndEdit(True)
        Controls.Add(_editor)
        _editor.Focus()
    End Sub

    Private Sub EndEdit(commit As Boolean)
        If _editor Is Nothing Then Return
        Dim ed = _editor
        _editor = Nothing
        ' No CellEditValidating or CellEditFinishing event is raised before the aspect is written,
        ' and no CellEditFinished after it, unlike the library.
        If commit AndAlso ed.Text <> _editItem.SubItems(_editColumn.Index).Text Then
            _editColumn.PutAspect(_editItem.RowObject, ed.Text)
            RefreshItem(_editItem)
        End If
        Controls.Remove(ed)
        ed.Dispose()
    End Sub

    ' ---- check boxes

    Protected Overrides Sub OnItemCheck(e As ItemCheckEventArgs)
        Dim item = TryCast(Items(e.Index), OLVListItem)
        If item IsNot Nothing AndAlso Not Building Then
            item.State = PutCheck(item, e.NewValue)
            e.NewValue = If(item.State = CheckState.Checked, CheckState.Checked, CheckState.Unchecked)
            If OwnerDraw Then Invalidate(item.Bounds)
        End If
        MyBase.OnItemCheck(e)
    End Sub

    ''' <summary>The state a user's check click leaves the row in.</summary>
    Friend Overridable Function PutCheck(item As OLVListItem, newState As CheckState) As CheckState
        Return newState
    End Function

    ''' <summary>The state the row's box is drawn in.</summary>
    Friend Overridable Function DrawnState(item As OLVListItem) As CheckState
        Return item.State
    End Function

    ' ---- drag and drop

    Protected Overrides Sub OnItemDrag(e As ItemDragEventArgs)
        MyBase.OnItemDrag(e)
        Dim item = TryCast(e.Item, OLVListItem)
        If DragSource Is Nothing OrElse item Is Nothing Then Return
        Dim models As New ArrayList
        If item.Selected Then
            models.AddRange(SelectedItems.OfType(Of OLVListItem).Select(Function(i) i.RowObject).ToArray())
        Else
            models.Add(item.RowObject)
        End If
        DoDragDrop(New DataObject(ModelsFormat, models), DragDropEffects.Move Or DragDropEffects.Copy)
        ShowFeedback(-1)
    End Sub

    ''' <summary>The drop the mouse is over, after ModelCanDrop has set its Effect; Nothing if no models are dragged.</summary>
    Private Function DropAt(e As DragEventArgs) As ModelDropEventArgs
        Dim models = TryCast(e.Data.GetData(ModelsFormat), IList)
        If models Is Nothing OrElse DropSink Is Nothing Then Return Nothing
        Dim p = PointToClient(New Point(e.X, e.Y))
        Dim item = RowAt(p.Y)
        Dim where As DropTargetLocation = 0
        ' The row is only split into upper and lower halves, so a drop is never reported as
        ' landing on the row itself even when CanDropOnItem is set; the library's SimpleDropSink
        ' can report a drop onto the item.
        If item IsNot Nothing Then where = If(p.Y < item.Bounds.Top + item.Bounds.Height \ 2, DropTargetLocation.AboveItem, DropTargetLocation.BelowItem)
        Dim a As New ModelDropEventArgs(models, item, where)
        Dim allowed = If(item Is Nothing, DropSink.CanDropOnBackground, DropSink.CanDropBetween OrElse DropSink.CanDropOnItem)
        a.Effect = If(allowed, DragDropEffects.Move, DragDropEffects.None)
        RaiseEvent ModelCanDrop(Me, a)
        Return a
    End Function

    Private Sub DragOverAt(e As DragEventArgs)
        Dim a = DropAt(e)
        e.Effect = If(a Is Nothing, DragDropEffects.None, a.Effect And e.AllowedEffect)
        If e.Effect = DragDropEffects.None OrElse a.DropTargetItem Is Nothing Then
            ShowFeedback(-1)
        Else
            Dim b = a.DropTargetItem.Bounds
            ShowFeedback(If(a.DropTargetLocation = DropTargetLocation.AboveItem, b.Top, b.Bottom - 1))
        End If
    End Sub

    ''' <summary>Draws the drop line at client y in the sink's FeedbackColor (-1 clears it).</summary>
    Private Sub ShowFeedback(y As Integer)
        If y = _feedbackY Then Return
        _feedbackY = y
        Refresh()
        If y < 0 OrElse DropSink Is Nothing Then Return
        Using g = CreateGraphics(), pen As New Pen(DropSink.FeedbackColor, 2)
            g.DrawLine(pen, 0, y, ClientSize.Width, y)
        End Using
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        DragOverAt(e)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        DragOverAt(e)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ShowFeedback(-1)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        Dim a = DropAt(e)
        ShowFeedback(-1)
        If a IsNot Nothing AndAlso a.Effect <> DragDropEffects.None Then RaiseEvent ModelDropped(Me, a)
    End Sub

    ' ---- owner drawing

    Protected Overrides Sub OnDrawColumnHeader(e As DrawListViewColumnHeaderEventArgs)
        e.DrawDefault = True
        MyBase.OnDrawColumnHeader(e)
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawListViewItemEventArgs)
        e.DrawDefault = View <> View.Details
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnDrawSubItem(e As DrawListViewSubItemEventArgs)
        MyBase.OnDrawSubItem(e)
        Dim item = TryCast(e.Item, OLVListItem)
        If item Is Nothing Then e.DrawDefault = True : Return
        Dim g = e.Graphics, r = CellBounds(item, e.ColumnIndex)
        Dim selected = item.Selected AndAlso Not UseTranslucentSelection
        Using b As New SolidBrush(If(selected, SystemColors.Highlight, e.SubItem.BackColor))
            g.FillRectangle(b, r)
        End Using
        If item.Selected AndAlso UseTranslucentSelection Then
            Using b As New SolidBrush(Color.FromArgb(64, SystemColors.Highlight))
                g.FillRectangle(b, r)
            End Using
        End If
        Dim x = r.Left + 2
        If e.ColumnIndex = 0 Then
            If CheckBoxes Then
                Dim box As New Rectangle(x, r.Top + (r.Height - 13) \ 2, 13, 13)
                Select Case DrawnState(item)
                    Case CheckState.Checked : ControlPaint.DrawCheckBox(g, box, ButtonState.Checked Or ButtonState.Flat)
                    Case CheckState.Indeterminate : ControlPaint.DrawMixedCheckBox(g, box, ButtonState.Checked Or ButtonState.Flat)
                    Case Else : ControlPaint.DrawCheckBox(g, box, ButtonState.Normal Or ButtonState.Flat)
                End Select
                x += 16
            End If
            x = DrawTree(g, item, r, x)
        End If
        Dim col = TryCast(Columns(e.ColumnIndex), OLVColumn)
        Dim img = ImageOf(If(col Is Nothing, Nothing, col.GetImage(item.RowObject)))
        If img IsNot Nothing Then
            Dim h = Math.Min(img.Height, r.Height - 2), w = img.Width * h \ Math.Max(1, img.Height)
            g.DrawImage(img, x, r.Top + (r.Height - h) \ 2, w, h)
            x += w + 2
        End If
        Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix
        If e.Header.TextAlign = HorizontalAlignment.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
        If e.Header.TextAlign = HorizontalAlignment.Right Then flags = flags Or TextFormatFlags.Right
        TextRenderer.DrawText(g, e.SubItem.Text, Font, New Rectangle(x, r.Top, Math.Max(0, r.Right - x), r.Height),
                              If(selected, SystemColors.HighlightText, e.SubItem.ForeColor), flags)
        If e.ColumnIndex = Columns.Count - 1 Then
            Dim row = item.Bounds
            If item.Decoration IsNot Nothing Then item.Decoration.Draw(g, row)
            For Each d In item.Decorations.OfType(Of ImageDecoration)()
                d.Draw(g, row)
            Next
        End If
    End Sub

    ''' <summary>Draws a tree row's indent and expand box before the first cell's content; returns where the content starts.</summary>
    Friend Overridable Function DrawTree(g As Graphics, item As OLVListItem, r As Rectangle, x As Integer) As Integer
        Return x
    End Function

    ''' <summary>An image aspect as an Image: itself, or the SmallImageList entry its key or index names.</summary>
    Private Function ImageOf(aspect As Object) As Image
        If TypeOf aspect Is Image Then Return aspect
        If SmallImageList Is Nothing Then Return Nothing
        If TypeOf aspect Is String AndAlso SmallImageList.Images.ContainsKey(aspect) Then Return SmallImageList.Images(CStr(aspect))
        If TypeOf aspect Is Integer AndAlso aspect >= 0 AndAlso aspect < SmallImageList.Images.Count Then Return SmallImageList.Images(CInt(aspect))
        Return Nothing
    End Function

    Private Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Private Sub EndInit() Implements ISupportInitialize.EndInit
        FitColumns()
    End Sub
End Class
