' Stand-in for the host's ESRI.ArcGIS.Desktop.AddIns library, written from this project's calls; not the real library.
' The host (stubs/ArcMap) creates the components and calls the Host* members below, which reach the protected overridables.
Namespace ESRI.ArcGIS.Desktop.AddIns
    Public Enum ExtensionState
        Disabled = 0
        Enabled = 1
    End Enum

    <AttributeUsage(AttributeTargets.Class)>
    Public Class StartupObjectAttribute : Inherits System.Attribute
    End Class

    Public MustInherit Class AddInEntryPoint
        Protected Overridable Function Initialize(hook As Object) As Boolean
            Return True
        End Function
        Protected Overridable Sub Shutdown()
        End Sub
        Public Function HostInitialize(hook As Object) As Boolean
            Return Initialize(hook)
        End Function
        Public Sub HostShutdown()
            Shutdown()
        End Sub
    End Class

    Public MustInherit Class Button
        Public Property Enabled As Boolean = True
        Protected Overridable Sub OnClick()
        End Sub
        Protected Overridable Sub OnUpdate()
        End Sub
        Public Sub HostClick()
            OnClick()
        End Sub
        Public Sub HostUpdate()
            OnUpdate()
        End Sub
    End Class

    Public MustInherit Class Tool
        Public Property Enabled As Boolean = True
        ''' <summary>
        ''' These arguments carry only the point; the library's Tool.MouseEventArgs also reports the
        ''' mouse button and the Shift state.
        ''' </summary>
        Public Class MouseEventArgs
            Public ReadOnly Property X As Integer
            Public ReadOnly Property Y As Integer
            Public Sub New(x As Integer, y As Integer)
                Me.X = x : Me.Y = y
            End Sub
        End Class
        Public Class KeyEventArgs
            Public ReadOnly Property KeyCode As System.Windows.Forms.Keys
            Public Sub New(keyCode As System.Windows.Forms.Keys)
                Me.KeyCode = keyCode
            End Sub
        End Class
        Protected Overridable Sub OnActivate()
        End Sub
        Protected Overridable Sub OnDoubleClick()
        End Sub
        Protected Overridable Sub OnKeyDown(arg As KeyEventArgs)
        End Sub
        Protected Overridable Sub OnMouseDown(arg As MouseEventArgs)
        End Sub
        Protected Overridable Sub OnMouseMove(arg As MouseEventArgs)
        End Sub
        Protected Overridable Sub OnMouseUp(arg As MouseEventArgs)
        End Sub
        Protected Overridable Sub OnUpdate()
        End Sub
        Public Sub HostActivate()
            OnActivate()
        End Sub
        Public Sub HostUpdate()
            OnUpdate()
        End Sub
        Public Sub HostDoubleClick()
            OnDoubleClick()
        End Sub
        Public Sub HostKeyDown(key As System.Windows.Forms.Keys)
            OnKeyDown(New KeyEventArgs(key))
        End Sub
        Public Sub HostMouseDown(x As Integer, y As Integer)
            Display.Tracking.Press(x, y)
            OnMouseDown(New MouseEventArgs(x, y))
        End Sub
        Public Sub HostMouseMove(x As Integer, y As Integer)
            OnMouseMove(New MouseEventArgs(x, y))
        End Sub
        Public Sub HostMouseUp(x As Integer, y As Integer)
            OnMouseUp(New MouseEventArgs(x, y))
        End Sub
    End Class

    Public MustInherit Class ComboBox
        Public Class Item
            Public ReadOnly Property Caption As String
            Public ReadOnly Property Cookie As Integer
            Public Sub New(caption As String, cookie As Integer)
                Me.Caption = caption : Me.Cookie = cookie
            End Sub
            Public Overrides Function ToString() As String
                Return Caption
            End Function
        End Class
        Private m_next As Integer
        Public Property Enabled As Boolean = True
        Public ReadOnly Property items As New List(Of Item)
        Public ReadOnly Property Selected As Integer = -1
        Public Function Add(caption As String) As Integer
            items.Add(New Item(caption, m_next))
            m_next += 1
            Return m_next - 1
        End Function
        Public Sub Clear()
            items.Clear()
            m_next = 0
            _Selected = -1
        End Sub
        Protected Overridable Sub OnSelChange(cookie As Integer)
        End Sub
        Protected Overridable Sub OnUpdate()
        End Sub
        Public Sub HostSelect(cookie As Integer)
            _Selected = cookie
            OnSelChange(cookie)
        End Sub
        Public Sub HostUpdate()
            OnUpdate()
        End Sub
    End Class

    Public MustInherit Class Extension
        Public Property State As ExtensionState = ExtensionState.Disabled
        Protected Overridable Function OnGetState() As ExtensionState
            Return State
        End Function
        Protected Overridable Function OnSetState(newState As ExtensionState) As Boolean
            State = newState
            Return True
        End Function
        Protected Overridable Sub OnStartup()
        End Sub
        Protected Overridable Sub OnShutdown()
        End Sub
        Public Sub HostStartup()
            OnStartup()
        End Sub
        Public Sub HostShutdown()
            OnShutdown()
        End Sub
        Public Function HostSetState(newState As ExtensionState) As Boolean
            Return OnSetState(newState)
        End Function
    End Class
End Namespace
