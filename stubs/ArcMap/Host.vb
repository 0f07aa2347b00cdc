' Stand-in for the ArcMap host program, written from this project's calls (006's add-in and its Config.esriaddinx); not the real program.
' It holds one application, document and map of the ArcObjects stand-in, opens the layer files into the map, loads the add-in
' the config names, starts it as the host does and forwards the map panel's mouse and key input to the current tool
' (or, while a rubber band is tracked, to the stand-in's Tracking).
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display

Partial Public Class ArcMapHost
    ''' <summary>One registered component: id, kind as in the config (Button, Tool, ComboBox, Extension), caption and the created object.</summary>
    Public Class Component
        Public Property Id As String
        Public Property Kind As String
        Public Property Caption As String
        Public Property Instance As Object
    End Class

    Public Property Application As MxApplication
    Public Property AddIn As Assembly
    Public ReadOnly Property Extensions As New List(Of Component)
    Public ReadOnly Property Commands As New List(Of Component)
    ''' <summary>Size of the map panel in pixels; the display transformation maps it onto the map's extent.</summary>
    Public Property PanelSize As New Drawing.Size(800, 560)
    Private m_updating As Boolean
    Private ReadOnly m_entryPoints As New List(Of AddInEntryPoint)
    Private m_track As New List(Of Drawing.Point)

    Public ReadOnly Property Document As IMxDocument
        Get
            Return Application.Document
        End Get
    End Property
    Public ReadOnly Property Map As Map
        Get
            Return Application.Doc.Map
        End Get
    End Property
    ''' <summary>The editor the application holds; the Editor toolbar (StartEditing, SetTarget, its StopEditing) works it.</summary>
    Public ReadOnly Property Editor As ESRI.ArcGIS.Editor.Editor
        Get
            Return TryCast(Application.FindExtensionByCLSID(New ESRI.ArcGIS.esriSystem.UID With {.Value = "esriEditor.Editor"}), ESRI.ArcGIS.Editor.Editor)
        End Get
    End Property
    Public ReadOnly Property CurrentTool As Tool
        Get
            Return TryCast(Application.CurrentTool, Tool)
        End Get
    End Property

    Private Shared s_host As ArcMapHost

    ''' <summary>Starts the add-in of the config, then opens the layer files into the map; no window is shown. Returns the host.
    ''' As in one ArcMap process, the application and the add-in start once: a later call (e.g. the next test) keeps them and
    ''' opens a new document in it instead (the map's graphics and layers removed, no current tool), then the layer files.</summary>
    Public Shared Function Start(configPath As String, ParamArray layerPaths As String()) As ArcMapHost
        Dim host = s_host
        If host Is Nothing Then
            host = New ArcMapHost With {.Application = New MxApplication()}
            host.FitDisplay()
            host.LoadAddIn(configPath)
            s_host = host
        Else
            host.Application.CurrentTool = Nothing
            If host.Editor?.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then host.Editor.StopEditing(False) ' a new document ends the edit session
            For Each el In host.Map.Elements.ToList()
                host.Map.DeleteElement(el)
            Next
            For Each layer In host.Map.LayerList.ToList()
                host.Map.DeleteLayer(layer)
            Next
            host.Map.SpatialReference = Nothing
        End If
        For Each f In layerPaths
            host.AddLayerFile(f)
        Next
        host.FitDisplay()
        host.UpdateAll()
        Return host
    End Function

    ''' <summary>Opens a shapefile as a feature layer, a TIN of the stand-in's format as a TIN layer, any other file as a raster layer, and adds it to the map.</summary>
    Public Function AddLayerFile(path As String) As ILayer
        path = IO.Path.GetFullPath(path)
        Dim dir = IO.Path.GetDirectoryName(path), file = IO.Path.GetFileName(path)
        Dim layer As ILayer
        Dim tws As ITinWorkspace = CType(New ESRI.ArcGIS.DataSourcesFile.TinWorkspaceFactory(), IWorkspaceFactory).OpenFromFile(dir, 0)
        If IO.Path.GetExtension(path).Equals(".shp", StringComparison.OrdinalIgnoreCase) Then
            Dim fws As IFeatureWorkspace = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory(), IWorkspaceFactory).OpenFromFile(dir, 0)
            Dim fl As IFeatureLayer = New FeatureLayer()
            fl.FeatureClass = fws.OpenFeatureClass(IO.Path.GetFileNameWithoutExtension(path))
            fl.Name = fl.FeatureClass.AliasName
            layer = fl
        ElseIf tws.IsTin(file) Then
            Dim tin = tws.OpenTin(file)
            layer = New TinLayer With {.Dataset = tin, .Name = If(TryCast(tin, IDataset)?.Name, file)}
        Else
            Dim rws As IRasterWorkspace = CType(New RasterWorkspaceFactory(), IWorkspaceFactory).OpenFromFile(dir, 0)
            Dim rl As IRasterLayer = New RasterLayer()
            rl.CreateFromDataset(rws.OpenRasterDataset(file))
            layer = rl
        End If
        Map.AddLayer(layer)
        Return layer
    End Function

    ' Reads the config, loads its library, calls the startup object with the application as hook, creates and enables the
    ' extensions, starts the editor extensions with the editor as hook, and creates the buttons, tools and combo boxes.
    Private Sub LoadAddIn(configPath As String)
        Dim config = XDocument.Load(configPath)
        Dim named = Function(name As String) config.Descendants().Where(Function(e) e.Name.LocalName = name)
        Dim addInElement = named("AddIn").First()
        Dim ns = CStr(addInElement.Attribute("namespace"))
        AddIn = LoadLibrary(IO.Path.GetDirectoryName(IO.Path.GetFullPath(configPath)), CStr(addInElement.Attribute("library")))
        Dim startup = StartupType()
        If startup IsNot Nothing Then StartEntryPoint(startup, Application)
        For Each el In named("Extension").Where(Function(e) e.Parent.Parent.Name.LocalName = "ArcMap")
            Dim c = Create(el, ns, Extensions)
            If c Is Nothing Then Continue For
            Dim ext = DirectCast(c.Instance, Extension)
            ext.HostStartup()
            ext.HostSetState(ExtensionState.Enabled)
        Next
        If Editor IsNot Nothing Then
            For Each el In named("Extension").Where(Function(e) e.Parent.Parent.Name.LocalName = "Editor")
                If startup IsNot Nothing Then StartEntryPoint(startup, Editor)
                Dim c = Create(el, ns, Extensions)
                If c IsNot Nothing Then DirectCast(c.Instance, Extension).HostStartup()
            Next
        End If
        For Each el In named("Commands").Elements()
            Create(el, ns, Commands)
        Next
    End Sub

    ' Creates an instance of the add-in's startup object and initializes it with the hook; it is kept for the shutdown.
    Private Sub StartEntryPoint(startup As Type, hook As Object)
        Dim entryPoint = DirectCast(Activator.CreateInstance(startup), AddInEntryPoint)
        m_entryPoints.Add(entryPoint)
        entryPoint.HostInitialize(hook)
    End Sub

    ''' <summary>Shuts the add-in down as the host does when its window closes: each extension, then each startup object.</summary>
    Private Sub Shutdown()
        For Each c In Extensions
            DirectCast(c.Instance, Extension).HostShutdown()
        Next
        For Each entryPoint In m_entryPoints
            entryPoint.HostShutdown()
        Next
    End Sub

    Private Function Create(el As XElement, ns As String, list As List(Of Component)) As Component
        Dim className = CStr(el.Attribute("class"))
        Dim t = If(AddIn.GetType(ns & "." & className), AddIn.GetType(className, True))
        Dim c As New Component With {.Id = CStr(el.Attribute("id")), .Kind = el.Name.LocalName, .Caption = If(CStr(el.Attribute("caption")), className)}
        Try
            c.Instance = Activator.CreateInstance(t)
        Catch ex As TargetInvocationException
            Console.Error.WriteLine("ArcMap: could not create " & c.Id & ": " & ex.InnerException.Message)
            Return Nothing
        End Try
        list.Add(c)
        If c.Kind = "Extension" Then Application.Extensions(c.Id) = c.Instance
        Return c
    End Function

    ' An assembly of that name already loaded or found beside the host (e.g. in a test that references the add-in) is used
    ' as it is; else the library next to the config, else the newest build of it below the config's folder.
    Private Shared Function LoadLibrary(dir As String, library As String) As Assembly
        Dim name = IO.Path.GetFileNameWithoutExtension(library)
        Dim loaded = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) a.GetName().Name = name)
        If loaded IsNot Nothing Then Return loaded
        Try
            Return Assembly.Load(name)
        Catch ex As FileNotFoundException
        End Try
        Dim file = IO.Path.Combine(dir, library)
        If Not IO.File.Exists(file) Then
            file = Directory.GetFiles(dir, IO.Path.GetFileName(library), SearchOption.AllDirectories).
                Where(Function(f) Not f.Contains(IO.Path.DirectorySeparatorChar & "obj" & IO.Path.DirectorySeparatorChar)).
                OrderByDescending(Function(f) IO.File.GetLastWriteTimeUtc(f)).FirstOrDefault()
            If file Is Nothing Then Throw New FileNotFoundException("The add-in library was not found.", library)
        End If
        Dim libDir = IO.Path.GetDirectoryName(IO.Path.GetFullPath(file))
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim dep = IO.Path.Combine(libDir, New AssemblyName(e.Name).Name & ".dll")
                Return If(IO.File.Exists(dep), Assembly.LoadFrom(dep), Nothing)
            End Function
        Return Assembly.LoadFrom(file)
    End Function

    Private Function StartupType() As Type
        Dim types As Type()
        Try
            types = AddIn.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        Return types.FirstOrDefault(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False))
    End Function

    ''' <summary>The component whose id, or whose class name, is given.</summary>
    Public Function Find(idOrClass As String) As Component
        Return Commands.Concat(Extensions).FirstOrDefault(Function(c) c.Id = idOrClass OrElse c.Instance.GetType().Name = idOrClass)
    End Function

    Public Shared Function IsEnabled(c As Component) As Boolean
        If TypeOf c.Instance Is Button Then Return DirectCast(c.Instance, Button).Enabled
        If TypeOf c.Instance Is Tool Then Return DirectCast(c.Instance, Tool).Enabled
        If TypeOf c.Instance Is ComboBox Then Return DirectCast(c.Instance, ComboBox).Enabled
        Return True
    End Function

    Private Shared Sub Update(c As Component)
        Try
            If TypeOf c.Instance Is Button Then DirectCast(c.Instance, Button).HostUpdate()
            If TypeOf c.Instance Is Tool Then DirectCast(c.Instance, Tool).HostUpdate()
            If TypeOf c.Instance Is ComboBox Then DirectCast(c.Instance, ComboBox).HostUpdate()
        Catch ex As Exception
            Console.Error.WriteLine("ArcMap: OnUpdate of " & c.Id & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>Calls OnUpdate of every button, tool and combo box, as the host does while idle (not re-entered while one runs).</summary>
    Public Sub UpdateAll()
        If m_updating Then Return
        m_updating = True
        Try
            For Each c In Commands
                Update(c)
            Next
        Finally
            m_updating = False
        End Try
    End Sub

    ''' <summary>Presses a button or tool as a user does: updates it, then clicks the button or makes the tool current
    ''' (OnActivate). Returns False and does nothing when it is disabled.</summary>
    Public Function Press(idOrClass As String) As Boolean
        Dim c = Find(idOrClass)
        Update(c)
        If Not IsEnabled(c) Then Return False
        If TypeOf c.Instance Is Button Then
            DirectCast(c.Instance, Button).HostClick()
        ElseIf TypeOf c.Instance Is Tool Then
            Application.CurrentTool = c.Instance
            DirectCast(c.Instance, Tool).HostActivate()
        End If
        Return True
    End Function

    ''' <summary>Picks the item with the caption in the combo box (OnSelChange with its cookie); False when no item has it.</summary>
    Public Function SelectItem(comboIdOrClass As String, caption As String) As Boolean
        Dim combo = DirectCast(Find(comboIdOrClass).Instance, ComboBox)
        Dim item = combo.items.FirstOrDefault(Function(i) i.Caption = caption)
        If item Is Nothing Then Return False
        combo.HostSelect(item.Cookie)
        Return True
    End Function

    ''' <summary>The Editor toolbar's Start Editing: edits the workspace of the map's feature layer of that name, that layer the target.</summary>
    Public Sub StartEditing(layerName As String)
        Editor.StartEditing(Map.LayerList.OfType(Of IFeatureLayer)().First(Function(l) l.Name = layerName))
    End Sub

    ''' <summary>The layers the Editor toolbar offers as target: the map's feature layers of the workspace being edited.</summary>
    Public Function Targets() As List(Of IFeatureLayer)
        If Editor.EditState <> ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then Return New List(Of IFeatureLayer)
        Dim ws = CType(Editor.CurrentLayer.FeatureClass, IDataset).Workspace.PathName
        Return Map.LayerList.OfType(Of IFeatureLayer)().Where(Function(l) CType(l.FeatureClass, IDataset).Workspace.PathName = ws).ToList()
    End Function

    ''' <summary>Picks the target layer of that name on the Editor toolbar; False when no target has it.</summary>
    Public Function SetTarget(layerName As String) As Boolean
        Dim layer = Targets().FirstOrDefault(Function(l) l.Name = layerName)
        If layer Is Nothing Then Return False
        Editor.SetCurrentLayer(layer)
        Return True
    End Function

    ' Mouse and key input of the map panel in panel pixels: while a rubber band is tracked it goes to Tracking, else to the current tool.
    Public Sub MouseDown(x As Integer, y As Integer)
        If Tracking.IsTracking Then
            Tracking.AddPoint(x, y)
            m_track.Add(New Drawing.Point(x, y))
            Return
        End If
        m_track = New List(Of Drawing.Point) From {New Drawing.Point(x, y), New Drawing.Point(x, y)}
        CurrentTool?.HostMouseDown(x, y)
    End Sub
    Public Sub MouseMove(x As Integer, y As Integer)
        If Tracking.IsTracking Then
            Tracking.MoveTo(x, y)
            m_track(m_track.Count - 1) = New Drawing.Point(x, y)
            Return
        End If
        CurrentTool?.HostMouseMove(x, y)
    End Sub
    Public Sub MouseUp(x As Integer, y As Integer)
        If Tracking.IsTracking Then
            Tracking.MouseUp(x, y)
            Return
        End If
        CurrentTool?.HostMouseUp(x, y)
    End Sub
    Public Sub DoubleClick()
        If Tracking.IsTracking Then
            Tracking.Finish()
            Return
        End If
        CurrentTool?.HostDoubleClick()
    End Sub
    Public Sub KeyDown(key As Keys)
        If Tracking.IsTracking Then
            If key = Keys.Escape Then Tracking.Cancel()
            Return
        End If
        CurrentTool?.HostKeyDown(key)
    End Sub

    ''' <summary>A click as the mouse gives it: a move to the point, the press and the release there.</summary>
    Public Sub Click(x As Integer, y As Integer)
        MouseMove(x, y)
        MouseDown(x, y)
        MouseUp(x, y)
    End Sub

    ''' <summary>A press at (x1, y1), a drag to (x2, y2) and the release there, for a tool that tracks a rubber band in its
    ''' OnMouseDown: the gesture is fed to Tracking first, so the rubber band returns at once and nothing waits for input.</summary>
    Public Sub Drag(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Tracking.Feed(New Drawing.Point(x1, y1), New Drawing.Point(x2, y2))
        MouseDown(x1, y1)
    End Sub

    ''' <summary>Sizes the display transformation to the panel and the map's extent (all layers, with a margin).</summary>
    Public Sub FitDisplay()
        Dim bounds As New Envelope
        For Each layer In Map.LayerList.OfType(Of IGeoDataset)()
            Dim ext = If(CType(layer, ILayer).Valid, layer.Extent, Nothing)
            If ext IsNot Nothing AndAlso Not ext.IsEmpty Then bounds.Union(ext)
        Next
        If bounds.IsEmpty Then
            bounds.XMin = 0 : bounds.YMin = 0 : bounds.XMax = PanelSize.Width : bounds.YMax = PanelSize.Height
        End If
        bounds.Expand(1.05, 1.05, True)
        bounds.SpatialReference = Map.SpatialReference
        Map.Transformation.DeviceFrame = PanelSize
        Map.Transformation.VisibleBounds = bounds
    End Sub

    ''' <summary>Panel pixel of a coordinate of the active view (the map's, or the layout's page units), as its display transformation maps it.</summary>
    Public Function ToPixel(x As Double, y As Double) As Drawing.PointF
        Return DirectCast(Document.ActiveView, GraphicsView).Transformation.FromMapPoint(New Point With {.X = x, .Y = y})
    End Function

    ''' <summary>Draws the active view as plain outlines: in the data view the map's layers (features, points as small marks; a raster's
    ''' or TIN's extent), in the layout view fitted to its graphics; then the view's graphics in their symbols' colours (text as its
    ''' text), and a rubber band or feedback being tracked.</summary>
    Public Sub Draw(g As Drawing.Graphics)
        Dim view = DirectCast(Document.ActiveView, GraphicsView)
        If view Is Map Then
            For Each layer In Map.LayerList.AsEnumerable().Reverse()
                If layer.Valid AndAlso layer.Visible Then DrawLayer(g, layer)
            Next
        Else
            Dim bounds As New Envelope
            For Each el In view.Elements
                If el.Geometry IsNot Nothing Then bounds.Union(el.Geometry.Envelope)
            Next
            If Not bounds.IsEmpty Then
                bounds.Expand(1.1, 1.1, True)
                view.Transformation.VisibleBounds = bounds
            End If
            view.Transformation.DeviceFrame = PanelSize
        End If
        For Each el In view.Elements.ToList()
            DrawElement(g, el)
        Next
        If Tracking.Sketch IsNot Nothing Then DrawGeometry(g, Drawing.Pens.Blue, CType(Tracking.Sketch, IGeometry))
        If Tracking.IsTracking AndAlso m_track.Count > 1 Then g.DrawLines(Drawing.Pens.Blue, m_track.ToArray())
    End Sub

    Private Sub DrawLayer(g As Drawing.Graphics, layer As ILayer)
        If TypeOf layer IsNot IFeatureLayer Then
            DrawGeometry(g, Drawing.Pens.Gray, DirectCast(layer, IGeoDataset).Extent)
            Return
        End If
        Dim cursor = DirectCast(layer, IFeatureLayer).FeatureClass.Search(Nothing, False)
        Dim feature = cursor.NextFeature()
        Do While feature IsNot Nothing
            DrawGeometry(g, Drawing.Pens.Gray, feature.Shape)
            feature = cursor.NextFeature()
        Loop
    End Sub

    Private Sub DrawElement(g As Drawing.Graphics, el As IElement)
        If TypeOf el Is GroupElement Then
            For Each member In DirectCast(el, GroupElement).Elements
                DrawElement(g, member)
            Next
        ElseIf TypeOf el Is ITextElement AndAlso TypeOf el.Geometry Is IPoint Then
            Dim text = DirectCast(el, ITextElement), p = DirectCast(el.Geometry, IPoint)
            Using brush As New Drawing.SolidBrush(RgbColor.ToDrawing(text.Symbol?.Color))
                g.DrawString(text.Text, Drawing.SystemFonts.DefaultFont, brush, ToPixel(p.X, p.Y))
            End Using
        Else
            Using pen As New Drawing.Pen(RgbColor.ToDrawing(SymbolColor(el)))
                DrawGeometry(g, pen, el.Geometry)
            End Using
        End If
    End Sub

    Private Shared Function SymbolColor(el As IElement) As IColor
        If TypeOf el Is ILineElement Then Return DirectCast(el, ILineElement).Symbol?.Color
        If TypeOf el Is IMarkerElement Then Return DirectCast(el, IMarkerElement).Symbol?.Color
        If TypeOf el Is IFillShapeElement Then Return DirectCast(el, IFillShapeElement).Symbol?.Color
        Return Nothing
    End Function

    Private Sub DrawGeometry(g As Drawing.Graphics, pen As Drawing.Pen, geom As IGeometry)
        If geom Is Nothing OrElse geom.IsEmpty Then Return
        If TypeOf geom Is IPoint Then
            Dim p = ToPixel(DirectCast(geom, IPoint).X, DirectCast(geom, IPoint).Y)
            g.DrawRectangle(pen, p.X - 3, p.Y - 3, 6, 6)
        ElseIf TypeOf geom Is IEnvelope Then
            Dim e = DirectCast(geom, IEnvelope), a = ToPixel(e.XMin, e.YMax), b = ToPixel(e.XMax, e.YMin)
            g.DrawRectangle(pen, a.X, a.Y, b.X - a.X, b.Y - a.Y)
        ElseIf TypeOf geom Is ILine Then
            Dim l = DirectCast(geom, ILine)
            g.DrawLine(pen, ToPixel(l.FromPoint.X, l.FromPoint.Y), ToPixel(l.ToPoint.X, l.ToPoint.Y))
        ElseIf TypeOf geom Is IGeometryCollection Then
            Dim parts = DirectCast(geom, IGeometryCollection)
            For i = 0 To parts.GeometryCount - 1
                DrawGeometry(g, pen, parts.Geometry(i))
            Next
        ElseIf TypeOf geom Is IPointCollection Then
            Dim pc = DirectCast(geom, IPointCollection)
            Dim pts = Enumerable.Range(0, pc.PointCount).Select(Function(i) ToPixel(pc.Point(i).X, pc.Point(i).Y)).ToArray()
            If geom.GeometryType = esriGeometryType.esriGeometryMultipoint Then
                For Each p In pts
                    g.DrawRectangle(pen, p.X - 3, p.Y - 3, 6, 6)
                Next
            ElseIf TypeOf geom Is IRing AndAlso pts.Length > 2 Then
                g.DrawPolygon(pen, pts)
            ElseIf pts.Length > 1 Then
                g.DrawLines(pen, pts)
            End If
        End If
    End Sub
End Class
