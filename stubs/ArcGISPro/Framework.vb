' Stand-in for the Pro host's ArcGIS.Desktop.Framework library, written from this project's calls; not the real library.
Imports System.Threading.Tasks

Namespace ArcGIS.Desktop.Framework
    Public Class FrameworkApplication
        ''' <summary>The add-in modules by their DAML id; the host fills it when it loads an add-in.</summary>
        Public Shared ReadOnly Modules As New Dictionary(Of String, Contracts.Module)

        Public Shared Function FindModule(id As String) As Contracts.Module
            Dim m As Contracts.Module = Nothing
            Modules.TryGetValue(id, m)
            Return m
        End Function
    End Class
End Namespace

Namespace ArcGIS.Desktop.Framework.Contracts
    Public MustInherit Class [Module]
        Protected Overridable Function CanUnload() As Boolean
            Return True
        End Function
    End Class

    Public MustInherit Class Button
        Protected Overridable Sub OnClick()
        End Sub
    End Class
End Namespace

Namespace ArcGIS.Desktop.Framework.Threading.Tasks
    ''' <summary>Runs the work on a worker thread, as the host runs it off the UI thread.</summary>
    Public Class QueuedTask
        Public Shared Function Run(action As Action) As Task
            Return Task.Run(action)
        End Function

        Public Shared Function Run(Of T)(func As Func(Of T)) As Task(Of T)
            Return Task.Run(func)
        End Function
    End Class
End Namespace
