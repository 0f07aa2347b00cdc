' Stand-in for the host's ESRI.ArcGIS.Editor library, written from this project's calls; not the real library.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Editor
    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
    End Enum
    Public Delegate Sub IEditEvents_OnStartEditingEventHandler()
    Public Delegate Sub IEditEvents_OnStopEditingEventHandler(save As Boolean)
    Public Delegate Sub IEditEvents_OnCurrentLayerChangedEventHandler()
    Public Interface IEditEvents_Event
        Event OnStartEditing As IEditEvents_OnStartEditingEventHandler
        Event OnStopEditing As IEditEvents_OnStopEditingEventHandler
        Event OnCurrentLayerChanged As IEditEvents_OnCurrentLayerChangedEventHandler
    End Interface
    Public Interface IEditEvents2_Event
    End Interface
    Public Interface IEditEvents3_Event
    End Interface
    Public Interface IEditEvents4_Event
    End Interface
    Public Interface IEditTask
    End Interface
    Public Interface IEditLayers
        ReadOnly Property CurrentLayer As Carto.IFeatureLayer
    End Interface
    Public Interface IEditor
        ReadOnly Property CurrentTask As IEditTask
        ReadOnly Property Display As Display.IScreenDisplay
        ReadOnly Property EditState As esriEditState
        Sub InvertAgent(p1 As IPoint, p2 As Integer)
        ReadOnly Property Parent As Framework.IApplication
        Sub AbortOperation()
        Sub StartOperation()
        Sub StopOperation(p1 As String)
    End Interface
    Public Interface ISnapEnvironment
        Function SnapPoint(p1 As IPoint) As Boolean
    End Interface

    ''' <summary>The editor: the host starts and stops an edit session and sets its target layer; operations are recorded by name.</summary>
    Public Class Editor
        Implements IEditor, IEditLayers, ISnapEnvironment, IEditEvents_Event, IEditEvents2_Event, IEditEvents3_Event, IEditEvents4_Event
        Private ReadOnly m_app As Framework.IApplication
        Private m_inOperation As Boolean
        Public ReadOnly Property Operations As New List(Of String)
        Public Property EditState As esriEditState Implements IEditor.EditState
        Public Property CurrentLayer As Carto.IFeatureLayer Implements IEditLayers.CurrentLayer
        Public Property CurrentTask As IEditTask Implements IEditor.CurrentTask
        Public Sub New(app As Framework.IApplication)
            m_app = app
        End Sub
        Public Event OnStartEditing As IEditEvents_OnStartEditingEventHandler Implements IEditEvents_Event.OnStartEditing
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler Implements IEditEvents_Event.OnStopEditing
        Public Event OnCurrentLayerChanged As IEditEvents_OnCurrentLayerChangedEventHandler Implements IEditEvents_Event.OnCurrentLayerChanged
        ''' <summary>For the host: starts an edit session on the layer, as a user does in the editor.</summary>
        Public Sub StartEditing(layer As Carto.IFeatureLayer)
            EditState = esriEditState.esriStateEditing : CurrentLayer = layer
            RaiseEvent OnStartEditing()
            RaiseEvent OnCurrentLayerChanged()
        End Sub
        ''' <summary>For the host: makes the layer the target of the edit session, as a user does in the editor.</summary>
        Public Sub SetCurrentLayer(layer As Carto.IFeatureLayer)
            CurrentLayer = layer
            RaiseEvent OnCurrentLayerChanged()
        End Sub
        ''' <summary>For the host: ends the edit session.</summary>
        Public Sub StopEditing(save As Boolean)
            EditState = esriEditState.esriStateNotEditing
            RaiseEvent OnStopEditing(save)
        End Sub
        Public ReadOnly Property Parent As Framework.IApplication Implements IEditor.Parent
            Get
                Return m_app
            End Get
        End Property
        Public ReadOnly Property Display As Display.IScreenDisplay Implements IEditor.Display
            Get
                Return m_app.Document.ActiveView.ScreenDisplay
            End Get
        End Property
        ''' <summary>Draws the snapping agent; nothing to draw here.</summary>
        Public Sub InvertAgent(p As IPoint, hDC As Integer) Implements IEditor.InvertAgent
        End Sub
        ''' <summary>No snapping: the point stays where it is.</summary>
        Public Function SnapPoint(p As IPoint) As Boolean Implements ISnapEnvironment.SnapPoint
            Return False
        End Function
        Public Sub StartOperation() Implements IEditor.StartOperation
            If m_inOperation Then Throw New InvalidOperationException("An edit operation is already started.")
            m_inOperation = True
        End Sub
        ''' <summary>Ends the operation unrecorded; features already written stay in the file.</summary>
        Public Sub AbortOperation() Implements IEditor.AbortOperation
            m_inOperation = False
        End Sub
        Public Sub StopOperation(name As String) Implements IEditor.StopOperation
            m_inOperation = False
            Operations.Add(name)
        End Sub
    End Class
End Namespace
