' Stand-in for the ObjectListView library's tree control, written from this project's calls; not the real library.

''' <summary>
''' An ObjectListView whose rows are the roots and, under each expanded row, the children its
''' ChildrenGetter gives (indented). A row with CanExpandGetter True gets a +/- box in the first
''' column; clicking it expands or collapses the row. Check boxes come from CheckStateGetter and
''' a click on one goes through CheckStatePutter.
''' </summary>
Public Class TreeListView
    Inherits ObjectListView

    ''' <summary>How the tree column is drawn.</summary>
    Public Class TreeRenderer
        ''' <summary>Draws a line from a child row up to its parent's box.</summary>
        Public Property IsShowLines As Boolean = True
    End Class

    Private Const Indent = 16
    Private ReadOnly _expanded As New HashSet(Of Object)
    Private ReadOnly _parents As New Dictionary(Of Object, Object)

    Public Property CanExpandGetter As CanExpandGetterDelegate
    Public Property ChildrenGetter As ChildrenGetterDelegate
    Public Property CheckStateGetter As CheckStateGetterDelegate
    Public Property CheckStatePutter As CheckStatePutterDelegate
    Public Property TreeColumnRenderer As New TreeRenderer
    ''' <summary>Indeterminate is shown as such only when this is on; otherwise as unchecked.</summary>
    Public Property TriStateCheckBoxes As Boolean
    ''' <summary>Kept; there is no column-choice menu on the header.</summary>
    Public Property SelectColumnsOnRightClick As Boolean = True
    ''' <summary>Kept; the list does not sort.</summary>
    Public Property ShowSortIndicators As Boolean = True
    ''' <summary>Kept; the rows are real ListView items, not supplied on demand, so the ListView's own virtual mode stays off.</summary>
    Public Shadows Property VirtualMode As Boolean

    ''' <summary>The top-level models; setting them rebuilds the rows.</summary>
    Public Property Roots As IEnumerable
        Get
            Return RowSource
        End Get
        Set(value As IEnumerable)
            SetObjects(value)
        End Set
    End Property

    ''' <summary>The model whose expanded row a shown child row sits under; Nothing for a root.</summary>
    Public Function GetParent(model As Object) As Object
        Dim p As Object = Nothing
        If model IsNot Nothing Then _parents.TryGetValue(model, p)
        Return p
    End Function

    Public Sub RefreshObject(model As Object)
        RefreshObjects({model})
    End Sub

    ''' <summary>Rebuilds the rows from the roots: the models' children may have changed too.</summary>
    Public Sub RefreshObjects(models As IEnumerable)
        BuildList()
    End Sub

    Private Function CanExpand(model As Object) As Boolean
        Return ChildrenGetter IsNot Nothing AndAlso (CanExpandGetter Is Nothing OrElse CanExpandGetter(model))
    End Function

    Friend Overrides Sub AddRows(models As IEnumerable, depth As Integer, rows As List(Of OLVListItem))
        If depth = 0 Then _parents.Clear()
        MyBase.AddRows(models, depth, rows)
    End Sub

    Friend Overrides Sub AddChildren(model As Object, depth As Integer, rows As List(Of OLVListItem))
        If Not _expanded.Contains(model) OrElse Not CanExpand(model) Then Return
        Dim children = ChildrenGetter(model)
        If children Is Nothing Then Return
        For Each c In children
            _parents(c) = model
        Next
        AddRows(children, depth + 1, rows)
    End Sub

    Friend Overrides Sub Fill(item As OLVListItem)
        If CheckStateGetter IsNot Nothing Then
            Dim st = CheckStateGetter(item.RowObject)
            item.Checked = st = CheckState.Checked
            MyBase.Fill(item)
            item.State = st
        Else
            MyBase.Fill(item)
        End If
    End Sub

    Friend Overrides Function PutCheck(item As OLVListItem, newState As CheckState) As CheckState
        Return If(CheckStatePutter Is Nothing, newState, CheckStatePutter(item.RowObject, newState))
    End Function

    Friend Overrides Function DrawnState(item As OLVListItem) As CheckState
        Return If(item.State = CheckState.Indeterminate AndAlso Not TriStateCheckBoxes, CheckState.Unchecked, item.State)
    End Function

    ''' <summary>Left edge of the row's expand box.</summary>
    Private Function BoxLeft(item As OLVListItem) As Integer
        Return CellBounds(item, 0).Left + 2 + If(CheckBoxes, 16, 0) + item.Depth * Indent
    End Function

    Friend Overrides Function ToggleAt(item As OLVListItem, x As Integer) As Boolean
        Dim left = BoxLeft(item)
        If x < left OrElse x >= left + Indent OrElse Not CanExpand(item.RowObject) Then Return False
        If Not _expanded.Remove(item.RowObject) Then _expanded.Add(item.RowObject)
        BuildList()
        Return True
    End Function

    Friend Overrides Function DrawTree(g As Graphics, item As OLVListItem, r As Rectangle, x As Integer) As Integer
        x += item.Depth * Indent
        Dim mid = r.Top + r.Height \ 2
        If item.Depth > 0 AndAlso TreeColumnRenderer IsNot Nothing AndAlso TreeColumnRenderer.IsShowLines Then
            Using pen As New Pen(SystemColors.GrayText) With {.DashStyle = Drawing2D.DashStyle.Dot}
                g.DrawLine(pen, x - Indent \ 2, r.Top, x - Indent \ 2, mid)
                g.DrawLine(pen, x - Indent \ 2, mid, x + 2, mid)
            End Using
        End If
        If CanExpand(item.RowObject) Then
            Dim box As New Rectangle(x + 3, mid - 4, 8, 8)
            g.FillRectangle(SystemBrushes.Window, box)
            g.DrawRectangle(SystemPens.GrayText, box)
            g.DrawLine(SystemPens.WindowText, box.Left + 2, mid, box.Right - 2, mid)
            If Not _expanded.Contains(item.RowObject) Then g.DrawLine(SystemPens.WindowText, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2)
        End If
        Return x + Indent
    End Function
End Class
