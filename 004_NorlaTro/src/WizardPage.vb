#Region " Imports "

Imports System.Math

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.CodeDom

Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

#End Region

#Region " TabItemDesigner "

''' <summary>
''' Designer for Wizard. It supplies Add and Remove page verbs and repaints the wizard when the
''' page selection changes.
''' </summary>
Public Class WizardDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

#Region " Private Members "

    Private m_Wizard As Wizard = Nothing
    Private m_Verbs As DesignerVerbCollection = Nothing
    'used to remember whether a page is selected or not
    Private m_bWasPageSelected As Boolean
#End Region ' Private Members

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
        ' A single verb collection is created here. The Verbs property always returns this
        ' same instance and only updates the Remove verb's Enabled flag.
        m_Verbs = New DesignerVerbCollection
    End Sub

    Public Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)

        MyBase.Initialize(component)

        Try
            'Connect to the required service to see control selection changes
            Dim selectionService As System.ComponentModel.Design.ISelectionService = DirectCast(MyBase.GetService(GetType(ISelectionService)), ISelectionService)
            ' If the selection service is not available this throws, the catch swallows it,
            ' and m_Wizard and the verbs are never set.
            AddHandler selectionService.SelectionChanged, AddressOf OnServiceSelectionChange
            m_Wizard = DirectCast(component, Wizard)
            ' Add a context menu item
            Verbs.Add(New System.ComponentModel.Design.DesignerVerb("&Add Wizard Page", AddressOf OnAddCommand))
            Verbs.Add(New System.ComponentModel.Design.DesignerVerb("&Remove Selected Wizard Page", AddressOf OnRemoveCommand))
        Catch e As Exception
        End Try

    End Sub

    Protected Overrides Function GetHitTest(ByVal point As System.Drawing.Point) As Boolean
        ' The designer passes screen coordinates, so they are converted to pnlNav client
        ' coordinates first. Returning True lets a mouse click reach the navigation buttons at
        ' design time instead of being taken by the designer.
        Dim ctl As Button = DirectCast(m_Wizard.pnlNav.GetChildAtPoint(m_Wizard.pnlNav.PointToClient(point)), Button)
        If Not ctl Is Nothing Then
            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' Called on every designer selection change, including changes that have nothing to do
    ''' with the wizard.
    ''' </summary>
    Private Sub OnServiceSelectionChange(ByVal sender As Object, ByVal e As EventArgs)

        Try

            'event handler for selection change
            Dim selectionService As ISelectionService = DirectCast(MyBase.GetService(GetType(ISelectionService)), ISelectionService)
            'reset bPageSelected
            Dim bPageSelected As Boolean = False

            'if the service is not available, no changes are needed
            If selectionService Is Nothing Then

                Exit Sub
            End If

            ' Check to see if a page is selected
            For Each oPage As WizardPage In m_Wizard.Pages
                ' The loop does not stop at the first match; bPageSelected is True if any page is
                ' selected.
                If selectionService.GetComponentSelected(oPage) Then
                    bPageSelected = True
                End If
            Next

            ' Repaint on every change while a page is selected, not only on a change of state,
            ' so moving the selection from one page to another still redraws. With no page
            ' selected, repaint only once, when the state drops from selected to not selected.
            If bPageSelected <> m_bWasPageSelected OrElse bPageSelected = True Then
                m_bWasPageSelected = bPageSelected
                'changes need to be made
                m_Wizard.Invalidate()
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Friend Sub OnAddCommand(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim designerHost As IDesignerHost = _
                     DirectCast(MyBase.GetService(GetType(IDesignerHost)), IDesignerHost)

            'component change service
            Dim memberChange As IComponentChangeService = _
                         DirectCast(MyBase.GetService(GetType(IComponentChangeService)), IComponentChangeService)
            ' The transaction groups the changing/changed notifications and the page creation
            ' into one undo step. OnComponentChanging must come before Pages is modified, and
            ' OnComponentChanged must come before Commit.
            Dim transaction As DesignerTransaction = designerHost.CreateTransaction("Add Item")

            'Notify Environment of change to the TabItemCollection
            memberChange.OnComponentChanging(m_Wizard, Nothing)
            'Create new TabItem
            Dim newPage As WizardPage = DirectCast(designerHost.CreateComponent(GetType(WizardPage)), WizardPage)

            'Find a New text for the Item
            Dim baseText As String = "New Tab Item "
            Dim i As Integer = 1
            While ContainsWizardPage(baseText + i.ToString)
                System.Math.Min(System.Threading.Interlocked.Increment(i), i - 1)
            End While

            newPage.Text = ""

            'add it to collection
            m_Wizard.Pages.Add(newPage)

            'notify Environment of change succeeded
            memberChange.OnComponentChanged(m_Wizard, Nothing, Nothing, Nothing)
            transaction.Commit()
            m_Wizard.Invalidate(True)

            'add the control on the designer immediately, or it is actually added when another //
            'control on the designer is clicked
            m_Wizard.UpdateDesignTimeComponents()

        Catch e1 As Exception
            Throw e1
        End Try

    End Sub

    Friend Sub OnRemoveCommand(ByVal sender As Object, ByVal e As EventArgs)


        Try

            Dim designerHost As IDesignerHost = _
                     DirectCast(MyBase.GetService(GetType(IDesignerHost)), IDesignerHost)

            'component change service
            Dim memberChange As IComponentChangeService = _
                       DirectCast(MyBase.GetService(GetType(IComponentChangeService)), IComponentChangeService)
            Dim selectionService As System.ComponentModel.Design.ISelectionService = DirectCast(MyBase.GetService(GetType(ISelectionService)), ISelectionService)

            'Selected TabPage
            Dim oPage As WizardPage = m_Wizard.SelectedPage
            ' This exits before a transaction is created, so no transaction is left open when
            ' nothing is selected.
            If oPage Is Nothing Then
                'no page is currently selected so exit
                MsgBox("WizardTemplate: OnRemoveCommand: Nothing")
                Exit Sub
            End If

            'create new transaction for the deletion
            Dim transaction As DesignerTransaction = designerHost.CreateTransaction("Delete Item")

            'notify Environment of change to the TabItemCollection
            memberChange.OnComponentChanging(m_Wizard, Nothing)
            'remove the selected tab
            m_Wizard.Pages.Remove(oPage)
            'remove the control from the form
            designerHost.DestroyComponent(oPage)
            'notify Environment of change succeeded
            memberChange.OnComponentChanged(m_Wizard, Nothing, Nothing, Nothing)

            ' Commit only after OnComponentChanged, so the removal and the destroyed component
            ' are recorded together.
            transaction.Commit()

            'Reset display to handle Item removal
            If m_Wizard.Pages.Count > 0 Then
                ' DisplayCurrentPage is only called while pages remain; after the last one is
                ' removed nothing is shown.
                m_Wizard.DisplayCurrentPage()
            End If

        Catch e1 As Exception
            ' The message depends on the page count at the moment of failure. If no pages are
            ' left, any error is reported as having nothing to remove.
            If m_Wizard.Pages.Count > 0 Then
                MsgBox(e1.Message, MsgBoxStyle.Information, Application.ProductName)
            Else
                MsgBox("There are no Pages to remove!", MsgBoxStyle.Information, Application.ProductName)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns False until Initialize has set m_Wizard. Only page Text is compared, not the
    ''' component name.
    ''' </summary>
    Public Function ContainsWizardPage(ByVal name As String) As Boolean
        ' Make sure the collection is not null for recursive calls
        'the first time, remember tabs is nothing
        If m_Wizard Is Nothing Then
            Return False
        End If

        For Each oPage As WizardPage In m_Wizard.Pages
            If oPage.Text = name Then
                Return True
            End If
        Next oPage

        ' No match found, return false.
        Return False
    End Function

#End Region

#Region " Public Properties "

    Public Overrides ReadOnly Property AssociatedComponents() As System.Collections.ICollection
        Get
            ' The pages are returned as associated components, so designer copy operations on
            ' the wizard include its pages.
            Return m_Wizard.Pages
        End Get
    End Property

    <ComVisible(True)> _
    Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
        Get
            Try
                'Enable Remove Button based on whether we have any Pages
                If m_Wizard.Pages.Count = 0 Then
                    ' Index 1 is the Remove verb because of the order the verbs are added in
                    ' Initialize. During Initialize the collection holds fewer than two verbs,
                    ' so this throws and the catch ignores it.
                    m_Verbs(1).Enabled = False
                Else
                    m_Verbs(1).Enabled = True
                End If

            Catch ex As Exception
            End Try

            Return m_Verbs
        End Get
    End Property


#End Region ' Public Properties
End Class


#End Region ' TabItemDesigner

#Region " TabItem "
<ToolboxBitmap(GetType(WizardPage)), Serializable()> _
Partial Public Class WizardPage

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Private Members "

    Private m_bSelected As Boolean = False
    Private m_bVisible As Boolean = False

    ''' <summary>
    ''' This default is the help text shown until HelpText is set.
    ''' </summary>
    Private m_sText As String = "Page help text"

    Private m_bNext As Boolean = False
    Private m_bBack As Boolean = False
    Private m_bFinish As Boolean = False


#End Region ' Private Members

#Region " Public Properties "

    <Description("Help text for the page")> _
    Public Property HelpText() As String
        Get
            Return Me.m_sText
        End Get
        Set(ByVal Value As String)
            m_sText = Value
            ' ItemChanged is raised on every assignment, even when the value is unchanged.
            OnItemChanged(Me, New EventArgs)
        End Set
    End Property

    <Description("Next button is enabled")> _
    Public Property NextEnabled() As Boolean
        Get
            Return Me.m_bNext
        End Get
        Set(ByVal Value As Boolean)
            m_bNext = Value
            ' Handlers receive the new state directly, so they do not need to read NextEnabled
            ' back. The event fires even if the value is the same.
            OnNextButtonStateChange(Me, Value)
        End Set
    End Property

    <Description("Back button is enabled")> _
    Public Property BackEnabled() As Boolean
        Get
            Return Me.m_bBack
        End Get
        Set(ByVal Value As Boolean)
            m_bBack = Value
            OnBackButtonStateChange(Me, Value)
        End Set
    End Property

    <Description("Finish button is enabled")> _
    Public Property FinishEnabled() As Boolean
        Get
            Return Me.m_bFinish
        End Get
        Set(ByVal Value As Boolean)
            m_bFinish = Value
            OnFinishButtonStateChange(Me, Value)
        End Set
    End Property


#End Region ' Public Properties

#Region " Events "
    Public Delegate Sub ItemChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Public Event ItemChanged As ItemChangedEventHandler
    ''' <summary>
    ''' The sender is passed in explicitly. The property setters pass Me, so handlers see the
    ''' page that changed.
    ''' </summary>
    Protected Friend Sub OnItemChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ItemChanged(sender, e)
    End Sub

    Public Delegate Sub NextButtonStateChangeEventHandler(ByVal sender As Object, ByVal bEnabled As Boolean)

    Public Event NextButtonStateChange As NextButtonStateChangeEventHandler
    Protected Friend Sub OnNextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent NextButtonStateChange(sender, bEnabled)
    End Sub

    Public Delegate Sub BackButtonStateChangeEventHandler(ByVal sender As Object, ByVal bEnabled As Boolean)

    Public Event BackButtonStateChange As BackButtonStateChangeEventHandler
    Protected Friend Sub OnBackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent BackButtonStateChange(sender, bEnabled)
    End Sub

    Public Delegate Sub FinishButtonStateChangeEventHandler(ByVal sender As Object, ByVal bEnabled As Boolean)

    Public Event FinishButtonStateChange As FinishButtonStateChangeEventHandler
    Protected Friend Sub OnFinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent FinishButtonStateChange(sender, bEnabled)
    End Sub

#End Region 'Events

End Class
#End Region '  TabItem
