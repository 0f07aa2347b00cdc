Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Desktop.AddIns

Namespace My
''' <summary>
''' Helper module for convenient access to commonly used ArcMap objects.
''' </summary>
''' <remarks></remarks>
Module ArcMap
    ''' <summary>
    ''' Filled on first use of Application and then kept for the module's lifetime; Shutdown in
    ''' AddInStartupObject does not clear it.
    ''' </summary>
    Private s_app As IApplication
    Private s_docEvent As IDocumentEvents_Event

    ''' <summary>
    ''' Convenient access to the IApplication interface for this ArcMap session.
    ''' </summary>
    ''' <value>Reference to an IApplication</value>
    ''' <returns>Reference to an IApplication</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Application() As IApplication
        Get
            If s_app Is Nothing Then
                ' Obtain the hook from the Internal.AddInStartupObject object
                ' This assumes there is only one AddIn in this assembly, otherwise 
                ' you may need to discriminate the hook object.
                s_app = TryCast(Internal.AddInStartupObject.GetHook(Of IMxApplication)(), IApplication)

                ' Try an alternative method for retrieving the application object.
                If s_app Is Nothing Then
                    ' If the IMxApplication hook is absent, the Parent of an IEditor hook supplies
                    ' the application instead.
                    Dim editor As IEditor = Internal.AddInStartupObject.GetHook(Of IEditor)()
                    If editor IsNot Nothing Then
                        s_app = editor.Parent
                    End If
                End If
            End If
            ' Only a non-Nothing value is cached, so if neither hook is found, the lookup is
            ' retried on the next access.
            Return s_app
        End Get
    End Property

    ''' <summary>
    ''' Convenient access to the current IMxDocument.
    ''' </summary>
    ''' <value>Reference to an IMxDocument</value>
    ''' <returns>Reference to an IMxDocument</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Document() As IMxDocument
        Get
            ' Document, ThisApplication and DockableWindowManager return Nothing, not an error,
            ' when Application is Nothing or does not implement the interface.
            Return If(Application IsNot Nothing, TryCast(Application.Document, IMxDocument), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Convenient access to the IMxApplication interface. 
    ''' </summary>
    ''' <value>Reference to an IMxApplication</value>
    ''' <returns>Reference to an IMxApplication</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ThisApplication() As IMxApplication
        Get
            Return TryCast(Application, IMxApplication)
        End Get
    End Property

    ''' <summary>
    ''' Convenient access to the IDockableWindowManager interface for this ArcMap session.
    ''' </summary>
    ''' <value>Reference to an IDockableWindowManager</value>
    ''' <returns>Reference to an IDockableWindowManager</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DockableWindowManager() As IDockableWindowManager
        Get
            Return TryCast(Application, IDockableWindowManager)
        End Get
    End Property

    ''' <summary>
    ''' Convenient access to the IDocumentEvents Events interface for ArcMap.
    ''' </summary>
    ''' <value>Reference to an IDocumentEvents_Event</value>
    ''' <returns>Reference to an IDocumentEvents_Event</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Events() As IDocumentEvents_Event
        Get
            ' The document is read again on every access, so the field reflects the current
            ' document rather than the one present at the first call.
            s_docEvent = TryCast(Document, IDocumentEvents_Event)
            Return s_docEvent
        End Get
    End Property

    ''' <summary>
    ''' Convenient access to the IEditor interface for this ArcMap session.
    ''' </summary>
    ''' <value>Reference to an IEditor</value>
    ''' <returns>Reference to an IEditor</returns>
    ''' <remarks>If the ESRI Editor Extension is not licensed IEditor
    ''' will be nothing</remarks>
    Public ReadOnly Property Editor() As IEditor
        Get
            ' A new UID is built on each call, and the ProgID string names the Editor extension
            ' passed to FindExtensionByCLSID.
            Dim uidEditor As UID = New UIDClass()
            uidEditor.Value = "esriEditor.Editor"
            Return TryCast(Application.FindExtensionByCLSID(uidEditor), IEditor)
        End Get
    End Property
End Module
End Namespace
