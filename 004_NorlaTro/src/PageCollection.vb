''' <summary>
''' The wizard's pages, in order. Relays each page's events to the wizard.
''' </summary>
<Serializable()> _
Public Class PageCollection
    Inherits CollectionBase

    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Added(ByVal sender As Object)
    Public Event ItemRemoved(ByVal sender As Object, ByVal e As EventArgs)
    Public Event NextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event BackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event FinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)

    ''' <summary>Page at the index, or Nothing when the index is out of range.</summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As WizardPage
        Get
            ' An index below 0 or at or past Count gives Nothing instead of an exception, so a
            ' caller can probe one step past either end, for example index -1 before the first
            ' page or index Count after the last, and test the result for Nothing.
            If index < 0 OrElse index >= List.Count Then Return Nothing
            Return CType(List(index), WizardPage)
        End Get
    End Property

    Public Sub Add(ByVal page As WizardPage)
        List.Add(page)
    End Sub

    Public Sub Remove(ByVal page As WizardPage)
        List.Remove(page)
    End Sub

    Public Function IndexOf(ByVal page As WizardPage) As Integer
        Return List.IndexOf(page)
    End Function

    ''' <summary>
    ''' This runs after CollectionBase has stored the item, for Add and for inserts made through the
    ''' IList interface. Every insertion subscribes again, so a page added twice has each of its
    ''' events relayed twice until a removal takes one subscription away.
    ''' </summary>
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        Dim page As WizardPage = CType(value, WizardPage)
        AddHandler page.ItemChanged, AddressOf Page_ItemChanged
        AddHandler page.NextButtonStateChange, AddressOf Page_NextButtonStateChange
        AddHandler page.BackButtonStateChange, AddressOf Page_BackButtonStateChange
        AddHandler page.FinishButtonStateChange, AddressOf Page_FinishButtonStateChange
        RaiseEvent Added(page)
    End Sub

    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        Unhook(CType(value, WizardPage))
    End Sub

    ''' <summary>
    ''' OnClear runs before the list is emptied, so the pages can still be enumerated here for
    ''' unhooking. Each page raises its own ItemRemoved, just as a single Remove does through
    ''' OnRemoveComplete.
    ''' </summary>
    Protected Overrides Sub OnClear()
        For Each page As WizardPage In List
            Unhook(page)
        Next
    End Sub

    Private Sub Unhook(ByVal page As WizardPage)
        RemoveHandler page.ItemChanged, AddressOf Page_ItemChanged
        RemoveHandler page.NextButtonStateChange, AddressOf Page_NextButtonStateChange
        RemoveHandler page.BackButtonStateChange, AddressOf Page_BackButtonStateChange
        RemoveHandler page.FinishButtonStateChange, AddressOf Page_FinishButtonStateChange
        RaiseEvent ItemRemoved(page, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The four relay handlers pass the page's own sender through unchanged, so a listener on the
    ''' collection can tell which page raised the event.
    ''' </summary>
    Private Sub Page_ItemChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Changed(sender, e)
    End Sub

    Private Sub Page_NextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent NextButtonStateChange(sender, bEnabled)
    End Sub

    Private Sub Page_BackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent BackButtonStateChange(sender, bEnabled)
    End Sub

    Private Sub Page_FinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent FinishButtonStateChange(sender, bEnabled)
    End Sub

End Class
