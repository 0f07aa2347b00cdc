' Stand-in for the host's ESRI.ArcGIS.ArcMapUI library, written from this project's calls; not the real library.
' MxApplication is what the host creates and hands to the add-in as its hook.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display

Namespace ESRI.ArcGIS.ArcMapUI
    Public Delegate Sub IDocumentEvents_Handler()
    Public Interface IDocumentEvents_Event
        Event NewDocument As IDocumentEvents_Handler
        Event OpenDocument As IDocumentEvents_Handler
        Event MapsChanged As IDocumentEvents_Handler
        Event ActiveViewChanged As IDocumentEvents_Handler
    End Interface
    Public Interface IMxApplication
        ReadOnly Property Document As IMxDocument
        ReadOnly Property hWnd As Integer
    End Interface
    Public Interface IMxDocument
        Property ActiveView As IActiveView
        ReadOnly Property FocusMap As IMap
        ReadOnly Property PageLayout As IPageLayout
        ReadOnly Property SearchTolerance As Double
    End Interface

    ''' <summary>The document: one map (the focus map) and a page layout holding its frame.</summary>
    Public Class MxDocument
        Implements IMxDocument, IDocumentEvents_Event, IBasicDocumentDefaultSymbols
        Public Event NewDocument As IDocumentEvents_Handler Implements IDocumentEvents_Event.NewDocument
        Public Event OpenDocument As IDocumentEvents_Handler Implements IDocumentEvents_Event.OpenDocument
        Public Event MapsChanged As IDocumentEvents_Handler Implements IDocumentEvents_Event.MapsChanged
        Public Event ActiveViewChanged As IDocumentEvents_Handler Implements IDocumentEvents_Event.ActiveViewChanged
        Public ReadOnly Property Map As New Map
        Public ReadOnly Property Layout As New PageLayout
        ''' <summary>The search tolerance in pixels.</summary>
        Public Property SearchTolerancePixels As Integer = 3
        Public Sub New()
            Layout.Maps.Add(Map)
            ActiveView = Map
        End Sub
        ''' <summary>
        ''' Setting the view raises no ActiveViewChanged here, and none of the four document events
        ''' above is ever raised, while ArcMap raises ActiveViewChanged whenever the active view
        ''' changes.
        ''' </summary>
        Public Property ActiveView As IActiveView Implements IMxDocument.ActiveView
        Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return Map
            End Get
        End Property
        Public ReadOnly Property PageLayout As IPageLayout Implements IMxDocument.PageLayout
            Get
                Return Layout
            End Get
        End Property
        ''' <summary>The pixel tolerance in map units of the focus map's display.</summary>
        Public ReadOnly Property SearchTolerance As Double Implements IMxDocument.SearchTolerance
            Get
                Return SearchTolerancePixels * Map.Transformation.MapUnitsPerPixel
            End Get
        End Property
        Public ReadOnly Property FillSymbol As ISymbol = New SimpleFillSymbol Implements IBasicDocumentDefaultSymbols.FillSymbol
        Public ReadOnly Property LineSymbol As ISymbol = New SimpleLineSymbol Implements IBasicDocumentDefaultSymbols.LineSymbol
        Public ReadOnly Property MarkerSymbol As ISymbol = New SimpleMarkerSymbol Implements IBasicDocumentDefaultSymbols.MarkerSymbol
    End Class

    ''' <summary>The application: document, status bar, current tool, and the extensions by id ("esriEditor.Editor" is the editor; the host adds the add-in's own).</summary>
    Public Class MxApplication
        Implements IMxApplication, Framework.IApplication, Framework.IDockableWindowManager
        Public ReadOnly Property Doc As New MxDocument
        Public ReadOnly Property Extensions As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Property hWnd As Integer Implements IMxApplication.hWnd, Framework.IApplication.hWnd
        Public Property CurrentTool As Object Implements Framework.IApplication.CurrentTool
        Public ReadOnly Property StatusBar As esriSystem.IStatusBar = New esriSystem.StatusBar Implements Framework.IApplication.StatusBar
        Public Sub New()
            Extensions("esriEditor.Editor") = New Editor.Editor(Me)
        End Sub
        Public ReadOnly Property Document As IMxDocument Implements IMxApplication.Document, Framework.IApplication.Document
            Get
                Return Doc
            End Get
        End Property
        Public Function FindExtensionByCLSID(uid As esriSystem.IUID) As Object Implements Framework.IApplication.FindExtensionByCLSID
            Dim e As Object = Nothing
            Extensions.TryGetValue(If(uid?.Value, ""), e)
            Return e
        End Function
    End Class
End Namespace
