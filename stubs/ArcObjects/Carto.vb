' Stand-in for the host's ESRI.ArcGIS.Carto library, written from this project's calls; not the real library.
' The map and page layout with their graphics containers, layers over the data objects, graphic elements and renderers.
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto
    Public Enum esriViewDrawPhase
        esriViewBackground = 1
        esriViewGraphics = 32
    End Enum

    Public Interface IActiveView
        ReadOnly Property Extent As IEnvelope
        Sub PartialRefresh(p1 As esriViewDrawPhase, p2 As Object, p3 As IEnvelope)
        Sub Refresh()
        ReadOnly Property ScreenDisplay As IScreenDisplay
    End Interface
    Public Interface IBasicDocumentDefaultSymbols
        ReadOnly Property FillSymbol As ISymbol
        ReadOnly Property LineSymbol As ISymbol
        ReadOnly Property MarkerSymbol As ISymbol
    End Interface
    Public Interface IElement
        Property Geometry As IGeometry
        Sub QueryBounds(p1 As IDisplay, p2 As IEnvelope)
    End Interface
    Public Interface IElementProperties
        Property Name As String
    End Interface
    Public Interface IElementProperties2 : Inherits IElementProperties
        Property CustomProperty As Object
    End Interface
    Public Interface ILineElement
        Property Symbol As ILineSymbol
    End Interface
    Public Interface IMarkerElement
        Property Symbol As IMarkerSymbol
    End Interface
    Public Interface IFillShapeElement
        Property Symbol As IFillSymbol
    End Interface
    Public Interface ITextElement
        Property Symbol As ITextSymbol
        Property Text As String
    End Interface
    Public Interface IGroupElement
        Sub AddElement(p1 As IElement)
    End Interface
    Public Interface IPolygonElement
    End Interface
    Public Interface ICircleElement
    End Interface
    Public Interface IEllipseElement
    End Interface
    Public Interface IRectangleElement
    End Interface
    Public Interface IPictureElement
    End Interface
    Public Interface IInkGraphic
    End Interface
    Public Interface IEnumElement
        Function [Next]() As IElement
        Sub Reset()
    End Interface
    Public Interface IEnumLayer
        Function [Next]() As ILayer
        Sub Reset()
    End Interface
    Public Interface IGraphicsContainer
        Sub AddElement(p1 As IElement, p2 As Integer)
        Sub DeleteElement(p1 As IElement)
        Function FindFrame(p1 As Object) As IMapFrame
        Function LocateElements(p1 As IPoint, p2 As Double) As IEnumElement
        Function [Next]() As IElement
        Sub Reset()
    End Interface
    Public Delegate Sub IGraphicsContainerEvents_Event_ElementDeletedEventHandler(Element As IElement)
    Public Delegate Sub IGraphicsContainerEvents_Event_ElementUpdatedEventHandler(Element As IElement)
    Public Interface IGraphicsContainerEvents_Event
        Event ElementDeleted As IGraphicsContainerEvents_Event_ElementDeletedEventHandler
        Event ElementUpdated As IGraphicsContainerEvents_Event_ElementUpdatedEventHandler
    End Interface
    Public Interface IGraphicsContainerSelect
        ReadOnly Property ElementSelectionCount As Integer
        Function SelectedElement(p1 As Integer) As IElement
        Sub SelectElement(p1 As IElement)
        Function SelectionBounds(p1 As IScreenDisplay) As IEnvelope
        Sub UnselectAllElements()
        Sub UnselectElement(p1 As IElement)
    End Interface
    Public Interface ILayer
        Property Name As String
        ReadOnly Property Valid As Boolean
        Property Visible As Boolean
    End Interface
    Public Interface IFeatureLayer : Inherits ILayer
        ReadOnly Property DataSourceType As String
        Property FeatureClass As IFeatureClass
    End Interface
    Public Interface IGeoFeatureLayer
        Property Renderer As IFeatureRenderer
    End Interface
    Public Interface IRasterLayer : Inherits ILayer
        ReadOnly Property AreaOfInterest As IEnvelope
        Sub CreateFromDataset(p1 As IRasterDataset2)
        ReadOnly Property FilePath As String
        ReadOnly Property Raster As DataSourcesRaster.IRaster2
        Property Renderer As IRasterClassifyColorRampRenderer
    End Interface
    Public Interface ITinLayer : Inherits ILayer
        Property Dataset As ITin
    End Interface
    Public Interface ITinLayer2
        ReadOnly Property Dataset As IDataset
    End Interface
    Public Interface IFeatureRenderer
    End Interface
    Public Interface ISimpleRenderer
        ReadOnly Property Symbol As ISymbol
    End Interface
    Public Interface IUniqueValueRenderer
        ReadOnly Property DefaultSymbol As ISymbol
        Function Field(p1 As Integer) As String
        ReadOnly Property FieldCount As Integer
        Function Symbol(p1 As String) As ISymbol
        Function Value(p1 As Integer) As String
        ReadOnly Property ValueCount As Integer
    End Interface
    Public Interface IClassBreaksRenderer
        Function Break(p1 As Integer) As Double
        ReadOnly Property BreakCount As Integer
        ReadOnly Property Field As String
        Function Label(p1 As Integer) As String
        ReadOnly Property NormField As String
        Function Symbol(p1 As Integer) As ISymbol
    End Interface
    Public Interface IRasterRenderer
        Property Raster As DataSourcesRaster.IRaster2
        Sub Update()
    End Interface
    Public Interface IRasterClassifyColorRampRenderer
        Property Break(p1 As Integer) As Double
        Property ClassCount As Integer
        Property Label(p1 As Integer) As String
        Property Symbol(p1 As Integer) As ISymbol
    End Interface
    Public Interface IMap
        Sub AddLayer(p1 As ILayer)
        ReadOnly Property BasicGraphicsLayer As IGraphicsContainerEvents_Event
        Function Layer(p1 As Integer) As ILayer
        ReadOnly Property LayerCount As Integer
        Function Layers(p1 As esriSystem.IUID, p2 As Boolean) As IEnumLayer
        Property SpatialReference As ISpatialReference
    End Interface
    Public Interface IMapFrame
        ReadOnly Property MapScale As Double
    End Interface
    Public Interface IPage
        ReadOnly Property Units As Integer
    End Interface
    Public Interface IPageLayout
        ReadOnly Property Page As IPage
    End Interface
    Public Interface IStandaloneTable
    End Interface
    Public Interface IStandaloneTableCollection
        Function StandaloneTable(p1 As Integer) As IStandaloneTable
        ReadOnly Property StandaloneTableCount As Integer
    End Interface

    ' ---- graphic elements ----
    Public MustInherit Class ElementBase
        Implements IElement, IElementProperties2, esriSystem.IClone
        Public Overridable Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Name As String = "" Implements IElementProperties.Name
        Public Property CustomProperty As Object Implements IElementProperties2.CustomProperty
        Public Sub QueryBounds(display As IDisplay, bounds As IEnvelope) Implements IElement.QueryBounds
            ' The display argument is ignored and the bounds are only the geometry's envelope,
            ' whereas ArcObjects widens them by the symbol as drawn on that display, so marker and
            ' text elements get a point-sized box here.
            bounds.XMin = Double.NaN
            If Geometry IsNot Nothing Then bounds.Union(Geometry.Envelope)
        End Sub
        ''' <summary>True when the element's geometry lies within the tolerance of the point.</summary>
        Friend Overridable Function Hit(p As IPoint, tolerance As Double) As Boolean
            Return Geometry IsNot Nothing AndAlso Not Geometry.IsEmpty AndAlso Nts.ToNts(Geometry).Distance(Nts.ToNts(p)) <= tolerance
        End Function
        Public Function Clone() As Object Implements esriSystem.IClone.Clone
            Dim c = CType(MemberwiseClone(), ElementBase)
            If Geometry IsNot Nothing Then c.Geometry = CType(CType(Geometry, esriSystem.IClone).Clone(), IGeometry)
            Return c
        End Function
    End Class
    Public Class LineElement
        Inherits ElementBase
        Implements ILineElement
        Private m_symbol As ILineSymbol = New SimpleLineSymbol
        ''' <summary>A copy of the symbol given (put by value), so a later change to that symbol leaves the element as it is.</summary>
        Public Property Symbol As ILineSymbol Implements ILineElement.Symbol
            Get
                Return m_symbol
            End Get
            Set(value As ILineSymbol)
                m_symbol = If(TryCast(value, esriSystem.IClone)?.Clone(), value)
            End Set
        End Property
    End Class
    Public Class MarkerElement
        Inherits ElementBase
        Implements IMarkerElement
        Public Property Symbol As IMarkerSymbol = New SimpleMarkerSymbol Implements IMarkerElement.Symbol
    End Class
    Public Class PolygonElement
        Inherits ElementBase
        Implements IFillShapeElement, IPolygonElement
        Public Property Symbol As IFillSymbol = New SimpleFillSymbol Implements IFillShapeElement.Symbol
    End Class
    Public Class TextElement
        Inherits ElementBase
        Implements ITextElement
        Public Property Symbol As ITextSymbol = New TextSymbol Implements ITextElement.Symbol
        Public Property Text As String = "" Implements ITextElement.Text
    End Class
    Public Class GroupElement
        Inherits ElementBase
        Implements IGroupElement
        Public ReadOnly Property Elements As New List(Of IElement)
        Public Sub AddElement(e As IElement) Implements IGroupElement.AddElement
            Elements.Add(e)
        End Sub
        ''' <summary>The envelope of the members.</summary>
        Public Overrides Property Geometry As IGeometry
            Get
                Dim env As New Envelope
                For Each e In Elements
                    If e.Geometry IsNot Nothing Then env.Union(e.Geometry.Envelope)
                Next
                Return env
            End Get
            Set(value As IGeometry)
            End Set
        End Property
        Friend Overrides Function Hit(p As IPoint, tolerance As Double) As Boolean
            Return Elements.OfType(Of ElementBase).Any(Function(e) e.Hit(p, tolerance))
        End Function
    End Class

    Public Class EnumElement
        Inherits esriSystem.ListWalker(Of IElement)
        Implements IEnumElement
        Public Sub New(items As IEnumerable(Of IElement))
            MyBase.New(items)
        End Sub
        Public Function [Next]() As IElement Implements IEnumElement.Next
            Return NextItem()
        End Function
        Public Sub Reset() Implements IEnumElement.Reset
            Restart()
        End Sub
    End Class
    Public Class EnumLayer
        Inherits esriSystem.ListWalker(Of ILayer)
        Implements IEnumLayer
        Public Sub New(items As IEnumerable(Of ILayer))
            MyBase.New(items)
        End Sub
        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            Return NextItem()
        End Function
        Public Sub Reset() Implements IEnumLayer.Reset
            Restart()
        End Sub
    End Class

    ''' <summary>A view with a screen display and a graphics container (the map and the page layout).</summary>
    Public MustInherit Class GraphicsView
        Implements IActiveView, IGraphicsContainer, IGraphicsContainerSelect, IGraphicsContainerEvents_Event
        Public ReadOnly Property Elements As New List(Of IElement)
        Private ReadOnly m_selected As New List(Of IElement)
        Private m_cursor As Integer
        Public Event ElementDeleted As IGraphicsContainerEvents_Event_ElementDeletedEventHandler Implements IGraphicsContainerEvents_Event.ElementDeleted
        Public Event ElementUpdated As IGraphicsContainerEvents_Event_ElementUpdatedEventHandler Implements IGraphicsContainerEvents_Event.ElementUpdated
        Public ReadOnly Property Display As New ScreenDisplay
        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return Display
            End Get
        End Property
        Public ReadOnly Property Transformation As DisplayTransformation
            Get
                Return CType(Display.DisplayTransformation, DisplayTransformation)
            End Get
        End Property
        ''' <summary>The visible extent (the display transformation's bounds).</summary>
        Public ReadOnly Property Extent As IEnvelope Implements IActiveView.Extent
            Get
                Return Transformation.VisibleBounds
            End Get
        End Property
        Public Sub Refresh() Implements IActiveView.Refresh
            Display.Invalidate()
        End Sub
        Public Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, area As IEnvelope) Implements IActiveView.PartialRefresh
            ' Phase, data and area are ignored and the whole display is invalidated, while
            ' ArcObjects redraws only the given phase within the given envelope.
            Display.Invalidate()
        End Sub
        Public Sub AddElement(e As IElement, zOrder As Integer) Implements IGraphicsContainer.AddElement
            Elements.Add(e)
        End Sub
        Public Sub DeleteElement(e As IElement) Implements IGraphicsContainer.DeleteElement
            Dim i = Elements.IndexOf(e)
            If i < 0 Then Return
            Elements.RemoveAt(i)
            ' Next goes on with the element after a deleted one.
            If i < m_cursor Then m_cursor -= 1
            m_selected.Remove(e)
            RaiseEvent ElementDeleted(e)
        End Sub
        Public Overridable Function FindFrame(frameObject As Object) As IMapFrame Implements IGraphicsContainer.FindFrame
            Return Nothing
        End Function
        ''' <summary>The elements whose geometry lies within the tolerance of the point, topmost first; Nothing when none.</summary>
        Public Function LocateElements(p As IPoint, tolerance As Double) As IEnumElement Implements IGraphicsContainer.LocateElements
            Dim hits = Elements.OfType(Of ElementBase).Where(Function(e) e.Hit(p, tolerance)).Reverse().Cast(Of IElement).ToList()
            Return If(hits.Count = 0, Nothing, New EnumElement(hits))
        End Function
        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            m_cursor += 1
            Return If(m_cursor <= Elements.Count, Elements(m_cursor - 1), Nothing)
        End Function
        Public Sub Reset() Implements IGraphicsContainer.Reset
            m_cursor = 0
        End Sub
        Public ReadOnly Property ElementSelectionCount As Integer Implements IGraphicsContainerSelect.ElementSelectionCount
            Get
                Return m_selected.Count
            End Get
        End Property
        Public Function SelectedElement(i As Integer) As IElement Implements IGraphicsContainerSelect.SelectedElement
            Return m_selected(i)
        End Function
        Public Sub SelectElement(e As IElement) Implements IGraphicsContainerSelect.SelectElement
            If Not m_selected.Contains(e) Then m_selected.Add(e)
        End Sub
        Public Function SelectionBounds(display As IScreenDisplay) As IEnvelope Implements IGraphicsContainerSelect.SelectionBounds
            Dim env As New Envelope
            For Each e In m_selected
                If e.Geometry IsNot Nothing Then env.Union(e.Geometry.Envelope)
            Next
            Return env
        End Function
        Public Sub UnselectAllElements() Implements IGraphicsContainerSelect.UnselectAllElements
            m_selected.Clear()
        End Sub
        Public Sub UnselectElement(e As IElement) Implements IGraphicsContainerSelect.UnselectElement
            m_selected.Remove(e)
        End Sub
    End Class

    Public Delegate Sub IActiveViewEvents_ContentsChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ItemEventHandler(Item As Object)
    Public Interface IActiveViewEvents_Event
        Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler
        Event ItemAdded As IActiveViewEvents_ItemEventHandler
        Event ItemDeleted As IActiveViewEvents_ItemEventHandler
    End Interface
    Public Class Map
        Inherits GraphicsView
        Implements IMap, IStandaloneTableCollection, IActiveViewEvents_Event
        Public Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler Implements IActiveViewEvents_Event.ContentsChanged
        Public Event ItemAdded As IActiveViewEvents_ItemEventHandler Implements IActiveViewEvents_Event.ItemAdded
        Public Event ItemDeleted As IActiveViewEvents_ItemEventHandler Implements IActiveViewEvents_Event.ItemDeleted
        Public Const GeoFeatureLayerUID = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}", DataLayerUID = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
        Public ReadOnly Property LayerList As New List(Of ILayer)
        Public ReadOnly Property Tables As New List(Of IStandaloneTable)
        Public Property SpatialReference As ISpatialReference Implements IMap.SpatialReference
            Get
                Return Transformation.SpatialReference
            End Get
            Set(value As ISpatialReference)
                Transformation.SpatialReference = value
            End Set
        End Property
        ''' <summary>Adds the layer on top. The first layer gives an empty map its spatial reference and extent.</summary>
        Public Sub AddLayer(layer As ILayer) Implements IMap.AddLayer
            Dim first = LayerList.Count = 0
            LayerList.Insert(0, layer)
            RaiseEvent ItemAdded(layer)
            Dim gd = TryCast(layer, IGeoDataset)
            If Not first OrElse gd Is Nothing OrElse Not layer.Valid Then Return
            If SpatialReference Is Nothing Then SpatialReference = gd.SpatialReference
            Dim env = gd.Extent
            If env IsNot Nothing AndAlso Not env.IsEmpty Then Transformation.VisibleBounds = CType(CType(env, esriSystem.IClone).Clone(), IEnvelope)
        End Sub
        ''' <summary>Removes the layer, as a user does in the table of contents (the host's call; the add-in makes none).</summary>
        Public Sub DeleteLayer(layer As ILayer)
            If LayerList.Remove(layer) Then RaiseEvent ItemDeleted(layer)
        End Sub
        Public ReadOnly Property BasicGraphicsLayer As IGraphicsContainerEvents_Event Implements IMap.BasicGraphicsLayer
            Get
                Return Me
            End Get
        End Property
        Public Function Layer(i As Integer) As ILayer Implements IMap.Layer
            Return LayerList(i)
        End Function
        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return LayerList.Count
            End Get
        End Property
        ''' <summary>The layers the UID selects: GeoFeatureLayerUID feature layers, DataLayerUID layers with data; no UID all.</summary>
        Public Function Layers(uid As esriSystem.IUID, recursive As Boolean) As IEnumLayer Implements IMap.Layers
            ' The recursive flag is ignored, so group layers are never searched into, unlike
            ' ArcObjects, which descends into them when the flag is True.
            Dim v = If(uid?.Value, "").ToUpperInvariant()
            Return New EnumLayer(LayerList.Where(Function(l) (v <> GeoFeatureLayerUID OrElse TypeOf l Is IGeoFeatureLayer) AndAlso (v <> DataLayerUID OrElse TypeOf l Is LayerBase)))
        End Function
        Public Function StandaloneTable(i As Integer) As IStandaloneTable Implements IStandaloneTableCollection.StandaloneTable
            Return Tables(i)
        End Function
        Public ReadOnly Property StandaloneTableCount As Integer Implements IStandaloneTableCollection.StandaloneTableCount
            Get
                Return Tables.Count
            End Get
        End Property
    End Class

    Public Class Page
        Implements IPage
        Public Property Units As Integer = esriSystem.esriUnits.esriInches Implements IPage.Units
    End Class
    ''' <summary>The frame of a map on the layout; its scale follows the map's display (96 pixels per inch).</summary>
    Public Class MapFrame
        Implements IMapFrame
        Public ReadOnly Property Map As Map
        Public Sub New(map As Map)
            Me.Map = map
        End Sub
        Public ReadOnly Property MapScale As Double Implements IMapFrame.MapScale
            Get
                Dim pcs = TryCast(Map.SpatialReference, IProjectedCoordinateSystem)
                Return Map.Transformation.MapUnitsPerPixel * If(pcs Is Nothing, 1, pcs.CoordinateUnit.MetersPerUnit) / (0.0254 / 96)
            End Get
        End Property
    End Class
    Public Class PageLayout
        Inherits GraphicsView
        Implements IPageLayout
        Public ReadOnly Property Maps As New List(Of Map)
        Public ReadOnly Property Page As IPage = New Page Implements IPageLayout.Page
        Public Overrides Function FindFrame(frameObject As Object) As IMapFrame
            Return If(Maps.Contains(TryCast(frameObject, Map)), New MapFrame(CType(frameObject, Map)), Nothing)
        End Function
    End Class

    ' ---- layers ----
    ''' <summary>A layer over a dataset (feature class, raster dataset or TIN); dataset questions go to the dataset.</summary>
    Public MustInherit Class LayerBase
        Implements ILayer, IGeoDataset, IDataset
        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Protected MustOverride ReadOnly Property Data As Object
        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return Data IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Return CType(Data, IGeoDataset).Extent
            End Get
        End Property
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(Data, IGeoDataset).SpatialReference
            End Get
        End Property
        Private ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return CType(Data, IDataset).BrowseName
            End Get
        End Property
        Private ReadOnly Property CanDelete As Boolean Implements IDataset.CanDelete
            Get
                Return CType(Data, IDataset).CanDelete
            End Get
        End Property
        Private Sub Delete() Implements IDataset.Delete
            CType(Data, IDataset).Delete()
        End Sub
        Private ReadOnly Property DatasetName As String Implements IDataset.Name
            Get
                Return CType(Data, IDataset).Name
            End Get
        End Property
        Private ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return CType(Data, IDataset).Workspace
            End Get
        End Property
    End Class

    Public Class FeatureLayer
        Inherits LayerBase
        Implements IFeatureLayer, IGeoFeatureLayer
        Private m_renderer As IFeatureRenderer
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
        ''' <summary>
        ''' A fixed value for every layer, whatever its source, while ArcObjects reports the layer's
        ''' actual source type.
        ''' </summary>
        Public ReadOnly Property DataSourceType As String = "Shapefile Feature Class" Implements IFeatureLayer.DataSourceType
        Protected Overrides ReadOnly Property Data As Object
            Get
                Return FeatureClass
            End Get
        End Property
        ''' <summary>A simple renderer with a default symbol for the shape type unless one was set.</summary>
        Public Property Renderer As IFeatureRenderer Implements IGeoFeatureLayer.Renderer
            Get
                If m_renderer Is Nothing AndAlso FeatureClass IsNot Nothing Then
                    Dim sym As ISymbol
                    Select Case FeatureClass.ShapeType
                        Case esriGeometryType.esriGeometryPolygon : sym = New SimpleFillSymbol
                        Case esriGeometryType.esriGeometryPolyline : sym = New SimpleLineSymbol
                        Case Else : sym = New SimpleMarkerSymbol
                    End Select
                    m_renderer = New SimpleRenderer With {.Symbol = sym}
                End If
                Return m_renderer
            End Get
            Set(value As IFeatureRenderer)
                m_renderer = value
            End Set
        End Property
    End Class

    Public Class RasterLayer
        Inherits LayerBase
        Implements IRasterLayer
        Public Property Dataset As IRasterDataset2
        Public Property Renderer As IRasterClassifyColorRampRenderer Implements IRasterLayer.Renderer
        Protected Overrides ReadOnly Property Data As Object
            Get
                Return Dataset
            End Get
        End Property
        Public Sub CreateFromDataset(ds As IRasterDataset2) Implements IRasterLayer.CreateFromDataset
            Dataset = ds
            Name = If(TryCast(ds, IDataset)?.Name, "")
        End Sub
        Public ReadOnly Property FilePath As String Implements IRasterLayer.FilePath
            Get
                Return Dataset.CompleteName
            End Get
        End Property
        Public ReadOnly Property Raster As DataSourcesRaster.IRaster2 Implements IRasterLayer.Raster
            Get
                Return CType(Dataset.CreateFullRaster, DataSourcesRaster.IRaster2)
            End Get
        End Property
        Public ReadOnly Property AreaOfInterest As IEnvelope Implements IRasterLayer.AreaOfInterest
            Get
                Return Extent
            End Get
        End Property
    End Class

    Public Class TinLayer
        Inherits LayerBase
        Implements ITinLayer, ITinLayer2
        Public Property Dataset As ITin Implements ITinLayer.Dataset
        Protected Overrides ReadOnly Property Data As Object
            Get
                Return Dataset
            End Get
        End Property
        Private ReadOnly Property Dataset2 As IDataset Implements ITinLayer2.Dataset
            Get
                Return CType(Dataset, IDataset)
            End Get
        End Property
    End Class

    ' ---- renderers ----
    Public Class SimpleRenderer
        Implements ISimpleRenderer, IFeatureRenderer
        Public Property Symbol As ISymbol Implements ISimpleRenderer.Symbol
    End Class

    ''' <summary>Classifies the raster's first band into ClassCount equal intervals between its minimum and maximum on Update.</summary>
    Public Class RasterClassifyColorRampRenderer
        Implements IRasterClassifyColorRampRenderer, IRasterRenderer
        Private ReadOnly m_breaks As New List(Of Double), m_labels As New List(Of String), m_symbols As New List(Of ISymbol)
        Public Property Raster As DataSourcesRaster.IRaster2 Implements IRasterRenderer.Raster
        Public Property ClassCount As Integer Implements IRasterClassifyColorRampRenderer.ClassCount
            Get
                Return m_symbols.Count
            End Get
            Set(value As Integer)
                For Each l In {m_breaks, CType(m_labels, IList), m_symbols}.Cast(Of IList)()
                    While l.Count > If(l Is m_breaks, value + 1, value)
                        l.RemoveAt(l.Count - 1)
                    End While
                    While l.Count < If(l Is m_breaks, value + 1, value)
                        l.Add(If(l Is m_breaks, CObj(0.0), Nothing))
                    End While
                Next
            End Set
        End Property
        Public Property Break(i As Integer) As Double Implements IRasterClassifyColorRampRenderer.Break
            Get
                Return m_breaks(i)
            End Get
            Set(value As Double)
                m_breaks(i) = value
            End Set
        End Property
        Public Property Label(i As Integer) As String Implements IRasterClassifyColorRampRenderer.Label
            Get
                Return m_labels(i)
            End Get
            Set(value As String)
                m_labels(i) = value
            End Set
        End Property
        ''' <summary>Keeps a copy, so one symbol object can be changed and set for each class.</summary>
        Public Property Symbol(i As Integer) As ISymbol Implements IRasterClassifyColorRampRenderer.Symbol
            Get
                Return m_symbols(i)
            End Get
            Set(value As ISymbol)
                m_symbols(i) = CType(CType(value, esriSystem.IClone).Clone(), ISymbol)
            End Set
        End Property
        Public Sub Update() Implements IRasterRenderer.Update
            If Raster Is Nothing OrElse ClassCount = 0 Then Return
            Dim stats = CType(Raster, DataSourcesRaster.IRasterBandCollection).Item(0).Statistics
            For i = 0 To ClassCount
                m_breaks(i) = stats.Minimum + (stats.Maximum - stats.Minimum) * i / ClassCount
                If i > 0 Then m_labels(i - 1) = m_breaks(i - 1).ToString("0.###") & " - " & m_breaks(i).ToString("0.###")
            Next
        End Sub
    End Class
End Namespace
