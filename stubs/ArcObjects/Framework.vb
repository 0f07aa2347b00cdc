' Stand-in for the host's ESRI.ArcGIS.Framework library, written from this project's calls; not the real library.
Namespace ESRI.ArcGIS.Framework
    Public Interface IApplication
        Property CurrentTool As Object
        ReadOnly Property Document As ArcMapUI.IMxDocument
        Function FindExtensionByCLSID(p1 As esriSystem.IUID) As Object
        ReadOnly Property hWnd As Integer
        ReadOnly Property StatusBar As esriSystem.IStatusBar
    End Interface
    Public Interface IDockableWindowManager
    End Interface
    Public Interface IMouseCursor
        Sub SetCursor(p1 As Integer)
    End Interface
    Public Interface IProgressDialog2
        Property CancelEnabled As Boolean
        Property Title As String
        Sub ShowDialog()
        Sub HideDialog()
    End Interface
    Public Interface IProgressDialogFactory
        Function Create(p1 As esriSystem.ITrackCancel, p2 As Integer) As IProgressDialog2
    End Interface

    ''' <summary>Sets the cursor by number (2 is the wait cursor).</summary>
    Public Class MouseCursor
        Implements IMouseCursor
        Public Sub SetCursor(id As Integer) Implements IMouseCursor.SetCursor
            Windows.Forms.Cursor.Current = If(id = 2, Windows.Forms.Cursors.WaitCursor, Windows.Forms.Cursors.Default)
        End Sub
    End Class
    Public Class MouseCursorClass : Inherits MouseCursor
    End Class

    ''' <summary>A progress dialog: a step progressor with a title, shown by setting Visible (the host may draw it).</summary>
    Public Class ProgressDialog2
        Inherits esriSystem.StepProgressor
        Implements IProgressDialog2
        Public Property CancelEnabled As Boolean Implements IProgressDialog2.CancelEnabled
        Public Property Title As String Implements IProgressDialog2.Title
        Public Sub ShowDialog() Implements IProgressDialog2.ShowDialog
            Show()
        End Sub
        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
            Hide()
        End Sub
    End Class
    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory
        ''' <summary>
        ''' Both arguments are ignored here, so the dialog is not linked to the tracker or to an
        ''' owner window; in ArcObjects the factory ties the dialog's cancel button to the given
        ''' ITrackCancel.
        ''' </summary>
        Public Function Create(tracker As esriSystem.ITrackCancel, hWnd As Integer) As IProgressDialog2 Implements IProgressDialogFactory.Create
            Return New ProgressDialog2
        End Function
    End Class
End Namespace
