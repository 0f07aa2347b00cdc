' Runs as an ArcMap add-in extension that, when constructed, fetches the editor through
' My.ArcMap.Editor and caches it cast to its edit-events interface. The Events properties hand
' back that one cached object seen through each numbered edit-events interface, so all of them
' depend on the cast made in the constructor.
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto


Public Class AddInEditorExtension
    Inherits ESRI.ArcGIS.Desktop.AddIns.Extension
    Private m_editorEvent As IEditEvents_Event

    Public Sub New()
        ' TryCast gives Nothing when the editor lookup returns Nothing or the object lacks this
        ' interface, so m_editorEvent may stay Nothing.
        m_editorEvent = TryCast(My.ArcMap.Editor, IEditEvents_Event)
    End Sub
    Protected Overrides Sub OnStartup()
        ' This extension has one startup, namely, making the Editor available (Editor)
        Dim editor As IEditor = My.ArcMap.Editor
    End Sub

    Protected Overrides Sub OnShutdown()
        ' Any clean-up code (normally empty).
    End Sub

    Private ReadOnly Property Events() As IEditEvents_Event
        Get
            Return m_editorEvent
        End Get
    End Property

    Private ReadOnly Property Events2() As IEditEvents2_Event
        Get
            ' Recasts on every read and yields Nothing whenever the cached object is Nothing or
            ' lacks this interface.
            Return TryCast(m_editorEvent, IEditEvents2_Event)
        End Get
    End Property

    Private ReadOnly Property Events3() As IEditEvents3_Event
        Get
            Return TryCast(m_editorEvent, IEditEvents3_Event)
        End Get
    End Property

    Private ReadOnly Property Events4() As IEditEvents4_Event
        Get
            Return TryCast(m_editorEvent, IEditEvents4_Event)
        End Get
    End Property

    Public Sub OnCurrentTaskChangedEvent()
        Dim editor As IEditor = My.ArcMap.Editor
        Dim myCurrentTask As ESRI.ArcGIS.Editor.IEditTask = editor.CurrentTask
        Return
    End Sub

End Class
