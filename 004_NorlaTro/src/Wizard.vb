' Windows Forms wizard control that shows one page at a time from a page collection and drives the
' Back, Next, Cancel, Help and Finish buttons. The index m_lCurrentItem is the shared state: the
' button handlers move it, DisplayCurrentPage shows only the page at that index, and
' CheckButtonState enables buttons from that index and the current page's flags. Collection events
' for added, removed and changed pages, and for per-page button state, lead back into the same
' display path. In design mode, changes are also reported to the designer's change and selection
' services.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Collections.ObjectModel
Imports System.ComponentModel.Design.Serialization

<Serializable(), ToolboxItem(True), Designer(GetType(WizardDesigner), GetType(IDesigner))> _
Public Class Wizard

    WithEvents m_colPages As New PageCollection 'Wizard pages
    ' Panel to hold the currently selected Page
    Private m_SelectedItem As WizardPage = Nothing
    ''' <summary>
    ''' Index into Pages of the page on show. The handlers clamp it to 0..Count-1, or to 0 when
    ''' there are no pages.
    ''' </summary>
    Private m_lCurrentItem As Integer 'Curent item
    Private m_lStartItem As Integer  'start item
    Private m_sHelpTitle As String

    'Define wizard events
    Public Event OnMoveNext(ByVal NextWizPanel As WizardPage)
    Public Event CancelClick()
    Public Event FinishClick()
    Public Event HelpClick()

    ''' <summary>
    ''' The setter clamps the value into the page range. With 5 pages, 9 becomes 4; with no pages,
    ''' Count-1 is -1, which then becomes 0. It also moves the current page to the start page, and
    ''' CheckButtonState uses it as the lowest page Back can reach.
    ''' </summary>
    <Description("Start page for the Wizard")> Public Property StartItemIndex() As Integer
        Get

            Return m_lStartItem

        End Get

        Set(ByVal Value As Integer)

            m_lStartItem = Value

            ' Check to see if property is above or below available pages
            If (m_lStartItem >= Pages.Count) Then
                m_lStartItem = Pages.Count - 1
            End If

            If m_lStartItem < 0 Then m_lStartItem = 0

            m_lCurrentItem = m_lStartItem
            DisplayCurrentPage()
            Invalidate()

        End Set

    End Property


    <Description("Wizard page collection"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> Public Property Pages() As PageCollection
        Get

            ' When the field is Nothing, a new empty collection is returned and not stored, so
            ' each call gets a different instance.
            Return IIf(m_colPages Is Nothing, New PageCollection(), m_colPages)
        End Get
        Set(ByVal Value As PageCollection)
            ' Assigning a WithEvents field moves the Handles bindings below to the new collection.
            m_colPages = Value
            Invalidate()
        End Set
    End Property

    <Description("Current page - read only")> Public ReadOnly Property CurrentPage() As WizardPage
        Get
            Return Pages.Item(m_lCurrentItem)
        End Get
    End Property

    <Description("Selected page")> Friend Property SelectedPage() As WizardPage
        Get
            ' Returns the page at the current index, the same page as CurrentPage.
            Return Pages.Item(m_lCurrentItem)
        End Get
        Set(ByVal Value As WizardPage)
            Try
                m_SelectedItem = Value
            Catch errAssign As Exception

            End Try

            Invalidate()
        End Set
    End Property
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' UserPaint, AllPaintingInWmPaint and DoubleBuffer cut flicker, ResizeRedraw repaints on
        ' resize, and ContainerControl lets the control host the page panels; UpdateStyles applies
        ' these flags.
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.UserMouse, True)
        SetStyle(ControlStyles.ContainerControl, True)
        SetStyle(ControlStyles.Selectable, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or _
                ControlStyles.UserPaint, True)
        UpdateStyles()

    End Sub
    <Description("Wizard page collection")> Public Property HelpTitle() As String
        Get
            Return m_sHelpTitle
        End Get
        Set(ByVal Value As String)
            m_sHelpTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Moves forward one page. Past the last page the index is put back: with 3 pages at index 2 it
    ''' becomes 3, is reset to 2, and no OnMoveNext is raised.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNext.Click
        'increament current item
        m_lCurrentItem += 1

        'if current item is less then total pages
        If m_lCurrentItem <= (Pages.Count - 1) Then

            'show current page           
            DisplayCurrentPage()

            ' Raised after the new page is shown, so handlers see the page that is now current.
            RaiseEvent OnMoveNext(Pages.Item(m_lCurrentItem))
            Invalidate()

        Else


            m_lCurrentItem = (Pages.Count - 1)
            Invalidate()

        End If

    End Sub

    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBack.Click

        ' Moves back one page, with the index never going below 0.
        m_lCurrentItem += -1

        If m_lCurrentItem < 0 Then m_lCurrentItem = 0

        CheckButtonState()
        DisplayCurrentPage()
        Invalidate()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        RaiseEvent CancelClick()
        Invalidate()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        RaiseEvent HelpClick()
        Invalidate()
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        RaiseEvent FinishClick()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Lays out every page at the same spot below the title area and makes visible only the page
    ''' whose index matches m_lCurrentItem, then shows the wizard title and the current page's help
    ''' text. Any exception is swallowed.
    ''' </summary>
    Friend Sub DisplayCurrentPage()

        Try
            Dim PnlTemp As WizardPage

            CheckButtonState()
            If Pages.Count > 0 Then

                For Each PnlTemp In Pages
                    PnlTemp.Location = New Point(0, 50)
                    PnlTemp.Size = New Size(285, 200)
                    PnlTemp.Visible = (m_lCurrentItem = Pages.IndexOf(PnlTemp))
                Next

                If Not CurrentPage Is Nothing Then

                    'use temporary panel 
                    PnlTemp = CurrentPage
                    'get the help text 
                    labTitle.Text = HelpTitle
                    labDescription.Text = PnlTemp.HelpText
                    labDescription.ForeColor = SystemColors.ControlText

                End If

            End If
        Catch err As Exception


        End Try

    End Sub

    ''' <summary>
    ''' In design mode only Back and Next work, so pages can be browsed in the designer. At run time
    ''' Back also needs the page's BackEnabled flag. Next needs a later page and NextEnabled. Finish
    ''' is only possible on the last page with FinishEnabled. When a page exists, Cancel and Help
    ''' are left as they are; otherwise every button is disabled.
    ''' </summary>
    Private Sub CheckButtonState()
        cmdBack.Enabled = m_lCurrentItem > 0

        If Me.DesignMode Then
            ' If inside design mode of IDE

            cmdNext.Enabled = m_lCurrentItem < (Pages.Count - 1)
            cmdBack.Enabled = m_lCurrentItem > 0
            cmdCancel.Enabled = False
            cmdFinish.Enabled = False
            cmdHelp.Enabled = False

            Return

        End If
        If Pages.Count > 0 Then
            If SelectedPage IsNot Nothing Then
                ' With a start page above 0, Back stops there: with start 2 and current 2, Back is
                ' disabled.
                If m_lStartItem > 0 Then
                    cmdBack.Enabled = (m_lCurrentItem > m_lStartItem) And SelectedPage.BackEnabled
                Else
                    cmdBack.Enabled = (m_lCurrentItem > 0) And SelectedPage.BackEnabled
                End If


                cmdNext.Enabled = (m_lCurrentItem < (Pages.Count - 1)) AndAlso _
                 SelectedPage.NextEnabled

                cmdFinish.Enabled = (m_lCurrentItem = (Pages.Count - 1)) AndAlso _
                    SelectedPage.FinishEnabled
            Else
                cmdFinish.Enabled = False
                cmdNext.Enabled = False
                cmdBack.Enabled = False
                cmdCancel.Enabled = False
                cmdHelp.Enabled = False
            End If
        Else
            cmdFinish.Enabled = False
            cmdNext.Enabled = False
            cmdBack.Enabled = False
            cmdCancel.Enabled = False
            cmdHelp.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Tells the designer the control changed so it can be saved, then selects the current page so
    ''' it shows in the property grid. Only runs in design mode.
    ''' </summary>
    Friend Sub UpdateDesignTimeComponents()
        If Me.DesignMode Then
            Dim changeService As IComponentChangeService = CType(GetService(GetType(IComponentChangeService)), IComponentChangeService)
            changeService.OnComponentChanged(Me, Nothing, Nothing, Nothing)
            changeService = Nothing
            If Me.SelectedPage IsNot Nothing Then
                Dim selectionService As ISelectionService = CType(GetService(GetType(ISelectionService)), ISelectionService)
                Dim selection As New ArrayList
                selection.Add(SelectedPage)
                selectionService.SetSelectedComponents(selection)
            End If
        End If
    End Sub

    Private Sub m_colPages_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_colPages.Changed
        Try
            DisplayCurrentPage()
            UpdateDesignTimeComponents()
            Invalidate()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The sender is the new page. It is added to Controls once; in the designer the wizard jumps
    ''' to it so it can be edited.
    ''' </summary>
    Private Sub m_colPages_Added(ByVal sender As Object) Handles m_colPages.Added
        Try
            If Not (sender Is Nothing) Then
                If Not (Me.Controls.Contains(sender)) Then
                    Me.Controls.Add(sender)
                End If
                If Me.DesignMode Then
                    m_lCurrentItem = Pages.IndexOf(sender)
                End If
                DisplayCurrentPage()
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
        Invalidate()
    End Sub

    ''' <summary>
    ''' Hides the removed page, takes it out of Controls, and pulls the index back into range. With
    ''' 3 pages at index 2, removing one leaves 2 pages and the index becomes 1.
    ''' </summary>
    Private Sub m_colPages_ItemRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles m_colPages.ItemRemoved
        Dim wp As WizardPage = CType(sender, WizardPage)

        Try
            If wp.Visible Then
                wp.Visible = False
            End If
            If Not (wp Is Nothing) Then
                Me.Controls.Remove(wp)
            End If
            If m_lCurrentItem > Pages.Count - 1 Then m_lCurrentItem = Pages.Count - 1
            If m_lCurrentItem < 0 Then m_lCurrentItem = 0
            DisplayCurrentPage()
            Me.Refresh()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Flag changes only touch the buttons when they come from the page on show; other pages' flags
    ''' are read by CheckButtonState when they become current.
    ''' </summary>
    Private Sub m_colPages_NextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean) Handles m_colPages.NextButtonStateChange

        If sender Is Me.CurrentPage Then

            Me.cmdNext.Enabled = bEnabled

        End If

        Invalidate()

    End Sub

    ''' <summary>
    ''' Same rule as for Next: only the current page's flag changes the Back button.
    ''' </summary>
    Private Sub m_colPages_BackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean) Handles m_colPages.BackButtonStateChange

        If sender Is Me.CurrentPage Then
            cmdBack.Enabled = bEnabled

        End If
        Invalidate()

    End Sub

    ''' <summary>
    ''' Same rule for Finish; the Finish flag of any other page takes effect only after that page
    ''' becomes current.
    ''' </summary>
    Private Sub m_colPages_FinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean) Handles m_colPages.FinishButtonStateChange

        If sender Is Me.CurrentPage Then
            cmdFinish.Enabled = bEnabled

        End If
        Invalidate()

    End Sub


End Class
