' Stand-in for the ObjectListView library's event arguments, written from this project's calls; not the real library.

Public Class CellClickEventArgs
    Inherits EventArgs
    Public ReadOnly Property ClickCount As Integer
    Public ReadOnly Property Item As OLVListItem
    Friend Sub New(clicks As Integer, item As OLVListItem)
        ClickCount = clicks : Me.Item = item
    End Sub
End Class

Public Class CellRightClickEventArgs
    Inherits EventArgs
    Public ReadOnly Property Item As OLVListItem
    ''' <summary>Set by a handler; the list shows it where the click was.</summary>
    Public Property MenuStrip As ContextMenuStrip
    Friend Sub New(item As OLVListItem)
        Me.Item = item
    End Sub
End Class

Public Class CellEditEventArgs
    Inherits EventArgs
    ''' <summary>True keeps the list's own text editor closed.</summary>
    Public Property Cancel As Boolean
    ''' <summary>The cell's rectangle in the list's client coordinates.</summary>
    Public ReadOnly Property CellBounds As Rectangle
    Public ReadOnly Property Column As OLVColumn
    Public ReadOnly Property ListViewItem As OLVListItem
    Friend Sub New(column As OLVColumn, item As OLVListItem, bounds As Rectangle)
        Me.Column = column : ListViewItem = item : CellBounds = bounds
    End Sub
End Class

Public Class FormatRowEventArgs
    Inherits EventArgs
    Public ReadOnly Property Item As OLVListItem
    Public ReadOnly Property Model As Object
    Friend Sub New(item As OLVListItem)
        Me.Item = item : Model = item.RowObject
    End Sub
End Class

Public Class FormatCellEventArgs
    Inherits EventArgs
    Public ReadOnly Property ColumnIndex As Integer
    Public ReadOnly Property Item As OLVListItem
    ''' <summary>The cell; its BackColor is what the owner-drawn list paints behind it.</summary>
    Public ReadOnly Property SubItem As ListViewItem.ListViewSubItem
    Friend Sub New(item As OLVListItem, column As Integer)
        Me.Item = item : ColumnIndex = column : SubItem = item.SubItems(column)
    End Sub
End Class

''' <summary>Where a drop lands next to the row under the mouse. 0 means on the background (no row).</summary>
Public Enum DropTargetLocation
    AboveItem = 1
    BelowItem = 2
End Enum

Public Class ModelDropEventArgs
    Inherits EventArgs
    Public ReadOnly Property SourceModels As IList
    Public ReadOnly Property DropTargetItem As OLVListItem
    Public ReadOnly Property DropTargetLocation As DropTargetLocation
    ''' <summary>Set by ModelCanDrop handlers; None refuses the drop.</summary>
    Public Property Effect As DragDropEffects

    Friend Sub New(models As IList, target As OLVListItem, location As DropTargetLocation)
        SourceModels = models : DropTargetItem = target : DropTargetLocation = location
    End Sub

    ''' <summary>The row's position in the list, -1 on the background.</summary>
    Public ReadOnly Property DropTargetIndex As Integer
        Get
            Return If(DropTargetItem Is Nothing, -1, DropTargetItem.Index)
        End Get
    End Property

    Public ReadOnly Property TargetModel As Object
        Get
            Return If(DropTargetItem Is Nothing, Nothing, DropTargetItem.RowObject)
        End Get
    End Property
End Class
