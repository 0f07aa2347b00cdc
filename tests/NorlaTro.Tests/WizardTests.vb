Imports NorlaTro

Public Class WizardTests

    ' Three pages set up the way 006's Add Layer wizard does: added first, then their flags.
    Private Shared Function MakeWizard(ByRef pages As WizardPage()) As Wizard
        ' Pages are added before their flags are set. Every page gets Back and Next, only the last
        ' gets Finish, and StartItemIndex 0 makes the first page current. The pages come back
        ' through ByRef for the asserts.
        Dim wizard As New Wizard
        pages = {New WizardPage, New WizardPage, New WizardPage}
        For Each page In pages
            wizard.Pages.Add(page)
            page.BackEnabled = True
            page.NextEnabled = True
        Next
        pages(2).FinishEnabled = True
        wizard.StartItemIndex = 0
        Return wizard
    End Function

    <Fact>
    Public Sub NextAndBackMoveThroughThePages()
        Dim pages As WizardPage() = Nothing
        Dim wizard = MakeWizard(pages)
        Dim moved As New List(Of WizardPage)
        AddHandler wizard.OnMoveNext, Sub(p) moved.Add(p)
        ' OnMoveNext passes the page moved to, so two clicks from page 0 record pages 1 and 2.
        wizard.cmdNext.PerformClick()
        wizard.cmdNext.PerformClick()
        Assert.Same(pages(2), wizard.CurrentPage)
        Assert.Equal({pages(1), pages(2)}, moved)
        Assert.True(wizard.cmdFinish.Enabled)
        ' The last page has NextEnabled set, yet Next is off: the wizard itself disables Next on
        ' its last page.
        Assert.False(wizard.cmdNext.Enabled)
        wizard.cmdBack.PerformClick()
        Assert.Same(pages(1), wizard.CurrentPage)
        ' Only the current page is visible.
        Assert.True(pages(1).Visible And Not pages(2).Visible)
    End Sub

    <Fact>
    Public Sub FinishCancelAndHelpRaiseTheirEvents()
        Dim pages As WizardPage() = Nothing
        Dim wizard = MakeWizard(pages)
        Dim raised As New List(Of String)
        AddHandler wizard.FinishClick, Sub() raised.Add("Finish")
        AddHandler wizard.CancelClick, Sub() raised.Add("Cancel")
        AddHandler wizard.HelpClick, Sub() raised.Add("Help")
        ' Finish is enabled on page 0 here so it can be pressed without moving. The events arrive
        ' in click order.
        pages(0).FinishEnabled = True
        wizard.cmdFinish.PerformClick()
        wizard.cmdCancel.PerformClick()
        wizard.cmdHelp.PerformClick()
        Assert.Equal({"Finish", "Cancel", "Help"}, raised)
    End Sub

    <Fact>
    Public Sub TheCurrentPageSwitchesItsButtonsAndHelpText()
        Dim pages As WizardPage() = Nothing
        Dim wizard = MakeWizard(pages)
        pages(0).NextEnabled = False
        ' Only the current page's flags drive the buttons, and a change to them shows at once.
        pages(1).NextEnabled = False   ' not the current page: no effect yet
        Assert.False(wizard.cmdNext.Enabled)
        pages(0).NextEnabled = True
        Assert.True(wizard.cmdNext.Enabled)
        pages(0).HelpText = "Pick a layer"
        Assert.Equal("Pick a layer", wizard.labDescription.Text)
    End Sub

    <Fact>
    Public Sub PagesAddedAndRemovedJoinAndLeaveTheControl()
        Dim pages As WizardPage() = Nothing
        Dim wizard = MakeWizard(pages)
        Assert.True(pages.All(Function(p) wizard.Controls.Contains(p)))
        wizard.Pages.Remove(pages(1))
        Assert.False(wizard.Controls.Contains(pages(1)))
        Assert.Equal(2, wizard.Pages.Count)
        ' After a removal, later pages move down one index. An index past the end gives Nothing
        ' rather than an exception.
        Assert.Equal(1, wizard.Pages.IndexOf(pages(2)))
        Assert.Null(wizard.Pages(5))
        ' Removing the shown last page shows the page before it.
        wizard.cmdNext.PerformClick()
        ' One Next from page 0 now reaches pages(2), which sits at index 1 after the removal.
        ' Removing it leaves pages(0) shown.
        wizard.Pages.Remove(pages(2))
        Assert.Same(pages(0), wizard.CurrentPage)
        Assert.True(pages(0).Visible)
    End Sub

End Class
