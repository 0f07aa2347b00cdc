' Stand-in for the host's ESRI.ArcGIS.Display library, written from this project's calls; not the real library.
' Colours, symbols, the screen display with its pixel/map transformation, invalid areas, and the
' rubber-band and feedback tracking that the host feeds with mouse input (see Tracking).
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display
    Public Enum esriColorRampAlgorithm
        esriHSVAlgorithm = 0
    End Enum
    Public Enum esriGradientFillStyle
        esriGFSLinear = 0
    End Enum
    Public Enum esriScreenCache As Short
        esriAllScreenCaches = -2
    End Enum
    Public Enum esriSimpleFillStyle
        esriSFSSolid = 0
        esriSFSHorizontal = 2
        esriSFSVertical = 3
        esriSFSForwardDiagonal = 4
        esriSFSBackwardDiagonal = 5
        esriSFSCross = 6
        esriSFSDiagonalCross = 7
    End Enum
    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
        esriSLSDash = 1
        esriSLSDot = 2
        esriSLSDashDot = 3
        esriSLSDashDotDot = 4
    End Enum
    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
        esriSMSSquare = 1
        esriSMSCross = 2
        esriSMSX = 3
        esriSMSDiamond = 4
    End Enum
    Public Enum esriTextHorizontalAlignment
        esriTHALeft = 0
        esriTHACenter = 1
        esriTHARight = 2
    End Enum
    Public Enum esriTextVerticalAlignment
        esriTVATop = 0
        esriTVACenter = 1
        esriTVABottom = 3
    End Enum

    Public Interface IColor
        Property RGB As Integer
    End Interface
    Public Interface IRgbColor : Inherits IColor
        Property Blue As Integer
        Property Green As Integer
        Property Red As Integer
        Property Transparency As Integer
    End Interface
    Public Interface IAlgorithmicColorRamp
        Property Algorithm As esriColorRampAlgorithm
        Function Color(p1 As Integer) As IColor
        Sub CreateRamp(ByRef p1 As Boolean)
        Property FromColor As IColor
        Property Size As Integer
        Property ToColor As IColor
    End Interface
    Public Interface ISymbol
    End Interface
    Public Interface ILineSymbol : Inherits ISymbol
        Property Color As IColor
        Property Width As Double
    End Interface
    Public Interface ISimpleLineSymbol : Inherits ISymbol
        Property Color As IRgbColor
        Property Style As esriSimpleLineStyle
        Property Width As Double
    End Interface
    Public Interface IFillSymbol : Inherits ISymbol
        Property Color As IColor
        Property Outline As ILineSymbol
    End Interface
    Public Interface ISimpleFillSymbol : Inherits ISymbol
        Property Color As IColor
        Property Outline As ISimpleLineSymbol
        Property Style As esriSimpleFillStyle
    End Interface
    Public Interface IGradientFillSymbol : Inherits ISymbol
        Property ColorRamp As IAlgorithmicColorRamp
        Property GradientAngle As Double
        Property GradientPercentage As Double
        Property IntervalCount As Integer
        Property Style As esriGradientFillStyle
    End Interface
    Public Interface IMarkerSymbol : Inherits ISymbol
        Property Color As IColor
    End Interface
    Public Interface ISimpleMarkerSymbol : Inherits ISymbol
        Property Color As IRgbColor
        Property Outline As Boolean
        Property OutlineColor As IRgbColor
        Property OutlineSize As Double
        Property Size As Double
        Property Style As esriSimpleMarkerStyle
    End Interface
    Public Interface ICharacterMarkerSymbol : Inherits ISymbol
        Property Angle As Double
        Property CharacterIndex As Integer
        Property Color As IRgbColor
        Property Font As stdole.IFontDisp
        Property Size As Double
        Property XOffset As Double
        Property YOffset As Double
    End Interface
    Public Interface ITextSymbol : Inherits ISymbol
        Property Color As IRgbColor
        Property Font As stdole.IFontDisp
        Sub GetTextSize(p1 As Object, p2 As IDisplayTransformation, p3 As String, ByRef p4 As Double, ByRef p5 As Double)
        Property HorizontalAlignment As esriTextHorizontalAlignment
        Property Size As Double
        Property VerticalAlignment As esriTextVerticalAlignment
    End Interface
    Public Interface IDisplay
    End Interface
    Public Interface IDisplayTransformation
        Function ToMapPoint(p1 As Integer, p2 As Integer) As IPoint
    End Interface
    Public Interface IScreenDisplay : Inherits IDisplay
        ReadOnly Property ActiveCache As Object
        ReadOnly Property DisplayTransformation As IDisplayTransformation
        Sub FinishDrawing()
        ReadOnly Property hDC As Object
        Sub StartDrawing(p1 As Object, p2 As Object)
    End Interface
    Public Interface IInvalidArea
        Sub Add(p1 As Object)
        Property Display As IScreenDisplay
        Sub Invalidate(p1 As Short)
    End Interface
    Public Interface IRubberBand
        Function TrackNew(p1 As IScreenDisplay, p2 As ISymbol) As IGeometry
    End Interface
    Public Interface INewLineFeedback
        Sub AddPoint(p1 As IPoint)
        Property Display As IScreenDisplay
        Sub MoveTo(p1 As IPoint)
        Sub Start(p1 As IPoint)
        Function [Stop]() As IPolyline
    End Interface
    Public Interface INewPolygonFeedback
        Sub AddPoint(p1 As IPoint)
        Property Display As IScreenDisplay
        Sub MoveTo(p1 As IPoint)
        Sub Start(p1 As IPoint)
        Function [Stop]() As IPolygon
    End Interface

    ''' <summary>RGB is packed red + green*256 + blue*65536, as VB's RGB() makes it.</summary>
    Public Class RgbColor
        Implements IRgbColor, esriSystem.IClone
        Public Property RGB As Integer Implements IColor.RGB
        Public Property Transparency As Integer = 255 Implements IRgbColor.Transparency
        Public Property Red As Integer Implements IRgbColor.Red
            Get
                Return RGB And &HFF
            End Get
            Set(value As Integer)
                RGB = (RGB And &HFFFF00) Or (value And &HFF)
            End Set
        End Property
        Public Property Green As Integer Implements IRgbColor.Green
            Get
                Return (RGB >> 8) And &HFF
            End Get
            Set(value As Integer)
                RGB = (RGB And &HFF00FF) Or ((value And &HFF) << 8)
            End Set
        End Property
        Public Property Blue As Integer Implements IRgbColor.Blue
            Get
                Return (RGB >> 16) And &HFF
            End Get
            Set(value As Integer)
                RGB = (RGB And &HFFFF) Or ((value And &HFF) << 16)
            End Set
        End Property
        Public Function Clone() As Object Implements esriSystem.IClone.Clone
            Return MemberwiseClone()
        End Function
        ''' <summary>The colour for drawing (the host uses it).</summary>
        Public Shared Function ToDrawing(c As IColor) As Drawing.Color
            If c Is Nothing Then Return Drawing.Color.Black
            Return Drawing.Color.FromArgb(c.RGB And &HFF, (c.RGB >> 8) And &HFF, (c.RGB >> 16) And &HFF)
        End Function
    End Class

    ''' <summary>A ramp of Size colours from FromColor to ToColor, interpolated in hue, saturation and value.</summary>
    Public Class AlgorithmicColorRamp
        Implements IAlgorithmicColorRamp
        Private m_colors As New List(Of IColor)
        Public Property Algorithm As esriColorRampAlgorithm Implements IAlgorithmicColorRamp.Algorithm
        Public Property FromColor As IColor Implements IAlgorithmicColorRamp.FromColor
        Public Property ToColor As IColor Implements IAlgorithmicColorRamp.ToColor
        Public Property Size As Integer Implements IAlgorithmicColorRamp.Size
        Public Function Color(i As Integer) As IColor Implements IAlgorithmicColorRamp.Color
            Return m_colors(i)
        End Function
        ''' <summary>
        ''' Algorithm is never read in this stub, so the ramp is always interpolated in hue,
        ''' saturation and value, whereas ArcObjects chooses the interpolation from the Algorithm
        ''' property.
        ''' </summary>
        Public Sub CreateRamp(ByRef ok As Boolean) Implements IAlgorithmicColorRamp.CreateRamp
            m_colors.Clear()
            ok = FromColor IsNot Nothing AndAlso ToColor IsNot Nothing AndAlso Size > 0
            If Not ok Then Return
            Dim a = RgbColor.ToDrawing(FromColor), b = RgbColor.ToDrawing(ToColor)
            For i = 0 To Size - 1
                Dim t = If(Size = 1, 0, i / (Size - 1))
                Dim h = a.GetHue() + (b.GetHue() - a.GetHue()) * t
                Dim s = Hsv(a).Item1 + (Hsv(b).Item1 - Hsv(a).Item1) * t, v = Hsv(a).Item2 + (Hsv(b).Item2 - Hsv(a).Item2) * t
                m_colors.Add(FromHsv(h, s, v))
            Next
        End Sub
        Private Shared Function Hsv(c As Drawing.Color) As Tuple(Of Double, Double)
            Dim mx = Math.Max(c.R, Math.Max(c.G, c.B)), mn = Math.Min(c.R, Math.Min(c.G, c.B))
            Return Tuple.Create(If(mx = 0, 0.0, 1 - mn / mx), mx / 255.0)
        End Function
        Private Shared Function FromHsv(h As Double, s As Double, v As Double) As IColor
            Dim hi = CInt(Math.Floor(h / 60)) Mod 6, f = h / 60 - Math.Floor(h / 60)
            Dim p = v * (1 - s), q = v * (1 - f * s), t = v * (1 - (1 - f) * s)
            Dim rgb = {({v, t, p}), ({q, v, p}), ({p, v, t}), ({p, q, v}), ({t, p, v}), ({v, p, q})}(hi)
            Return New RgbColor With {.Red = CInt(rgb(0) * 255), .Green = CInt(rgb(1) * 255), .Blue = CInt(rgb(2) * 255)}
        End Function
    End Class

    Public MustInherit Class SymbolBase
        Implements ISymbol, esriSystem.IClone
        Public Function Clone() As Object Implements esriSystem.IClone.Clone
            Return MemberwiseClone()
        End Function
    End Class

    Public Class SimpleLineSymbol
        Inherits SymbolBase
        Implements ISimpleLineSymbol, ILineSymbol
        Private m_color As IColor = New RgbColor
        Public Property Style As esriSimpleLineStyle Implements ISimpleLineSymbol.Style
        Public Property Width As Double = 1 Implements ISimpleLineSymbol.Width, ILineSymbol.Width
        Public Property Color As IRgbColor Implements ISimpleLineSymbol.Color
            Get
                Return TryCast(m_color, IRgbColor)
            End Get
            Set(value As IRgbColor)
                m_color = value
            End Set
        End Property
        Private Property LineColor As IColor Implements ILineSymbol.Color
            Get
                Return m_color
            End Get
            Set(value As IColor)
                m_color = value
            End Set
        End Property
    End Class

    Public Class SimpleFillSymbol
        Inherits SymbolBase
        Implements ISimpleFillSymbol, IFillSymbol
        Private m_outline As ILineSymbol = New SimpleLineSymbol
        Public Property Color As IColor = New RgbColor Implements ISimpleFillSymbol.Color, IFillSymbol.Color
        Public Property Style As esriSimpleFillStyle Implements ISimpleFillSymbol.Style
        Public Property Outline As ISimpleLineSymbol Implements ISimpleFillSymbol.Outline
            Get
                Return TryCast(m_outline, ISimpleLineSymbol)
            End Get
            Set(value As ISimpleLineSymbol)
                m_outline = CType(value, ILineSymbol)
            End Set
        End Property
        Private Property FillOutline As ILineSymbol Implements IFillSymbol.Outline
            Get
                Return m_outline
            End Get
            Set(value As ILineSymbol)
                m_outline = value
            End Set
        End Property
    End Class

    Public Class GradientFillSymbol
        Inherits SymbolBase
        Implements IGradientFillSymbol, IFillSymbol
        Public Property ColorRamp As IAlgorithmicColorRamp Implements IGradientFillSymbol.ColorRamp
        Public Property GradientAngle As Double Implements IGradientFillSymbol.GradientAngle
        Public Property GradientPercentage As Double Implements IGradientFillSymbol.GradientPercentage
        Public Property IntervalCount As Integer Implements IGradientFillSymbol.IntervalCount
        Public Property Style As esriGradientFillStyle Implements IGradientFillSymbol.Style
        Public Property Outline As ILineSymbol = New SimpleLineSymbol Implements IFillSymbol.Outline
        ''' <summary>The ramp's first colour.</summary>
        Public Property Color As IColor Implements IFillSymbol.Color
            Get
                Return If(ColorRamp Is Nothing OrElse ColorRamp.Size = 0, Nothing, ColorRamp.FromColor)
            End Get
            Set(value As IColor)
            End Set
        End Property
    End Class

    Public Class SimpleMarkerSymbol
        Inherits SymbolBase
        Implements ISimpleMarkerSymbol, IMarkerSymbol
        Private m_color As IColor = New RgbColor
        Public Property Outline As Boolean Implements ISimpleMarkerSymbol.Outline
        Public Property OutlineColor As IRgbColor = New RgbColor Implements ISimpleMarkerSymbol.OutlineColor
        Public Property OutlineSize As Double = 1 Implements ISimpleMarkerSymbol.OutlineSize
        Public Property Size As Double = 8 Implements ISimpleMarkerSymbol.Size
        Public Property Style As esriSimpleMarkerStyle Implements ISimpleMarkerSymbol.Style
        Public Property Color As IRgbColor Implements ISimpleMarkerSymbol.Color
            Get
                Return TryCast(m_color, IRgbColor)
            End Get
            Set(value As IRgbColor)
                m_color = value
            End Set
        End Property
        Private Property MarkerColor As IColor Implements IMarkerSymbol.Color
            Get
                Return m_color
            End Get
            Set(value As IColor)
                m_color = value
            End Set
        End Property
    End Class

    Public Class CharacterMarkerSymbol
        Inherits SymbolBase
        Implements ICharacterMarkerSymbol, IMarkerSymbol
        Private m_color As IColor = New RgbColor
        Public Property Angle As Double Implements ICharacterMarkerSymbol.Angle
        Public Property CharacterIndex As Integer Implements ICharacterMarkerSymbol.CharacterIndex
        Public Property Font As stdole.IFontDisp = New stdole.StdFont Implements ICharacterMarkerSymbol.Font
        Public Property Size As Double = 8 Implements ICharacterMarkerSymbol.Size
        Public Property XOffset As Double Implements ICharacterMarkerSymbol.XOffset
        Public Property YOffset As Double Implements ICharacterMarkerSymbol.YOffset
        Public Property Color As IRgbColor Implements ICharacterMarkerSymbol.Color
            Get
                Return TryCast(m_color, IRgbColor)
            End Get
            Set(value As IRgbColor)
                m_color = value
            End Set
        End Property
        Private Property MarkerColor As IColor Implements IMarkerSymbol.Color
            Get
                Return m_color
            End Get
            Set(value As IColor)
                m_color = value
            End Set
        End Property
    End Class

    Public Class TextSymbol
        Inherits SymbolBase
        Implements ITextSymbol
        Public Property Color As IRgbColor = New RgbColor Implements ITextSymbol.Color
        Public Property Font As stdole.IFontDisp = New stdole.StdFont Implements ITextSymbol.Font
        Public Property HorizontalAlignment As esriTextHorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter Implements ITextSymbol.HorizontalAlignment
        Public Property Size As Double = 10 Implements ITextSymbol.Size
        Public Property VerticalAlignment As esriTextVerticalAlignment = esriTextVerticalAlignment.esriTVACenter Implements ITextSymbol.VerticalAlignment
        ''' <summary>Width and height of the text in points, measured with the symbol's font and size.</summary>
        Public Sub GetTextSize(hDC As Object, transformation As IDisplayTransformation, text As String, ByRef width As Double, ByRef height As Double) Implements ITextSymbol.GetTextSize
            ' The hDC and transformation arguments are ignored in this stub, which measures
            ' against a 1x1 bitmap in points; ArcObjects measures the text against the given
            ' device context and display transformation.
            Dim style = If(Font.Bold, Drawing.FontStyle.Bold, Drawing.FontStyle.Regular) Or If(Font.Italic, Drawing.FontStyle.Italic, Drawing.FontStyle.Regular) Or If(Font.Underline, Drawing.FontStyle.Underline, Drawing.FontStyle.Regular)
            Using f As New Drawing.Font(If(Font.Name, "Arial"), CSng(Size), style, Drawing.GraphicsUnit.Point), bmp As New Drawing.Bitmap(1, 1), g = Drawing.Graphics.FromImage(bmp)
                g.PageUnit = Drawing.GraphicsUnit.Point
                Dim s = g.MeasureString(text, f)
                width = s.Width : height = s.Height
            End Using
        End Sub
    End Class

    ''' <summary>Maps screen pixels (y downwards) to map coordinates and back: the visible bounds are fitted, centred, into the device frame.</summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation
        ''' <summary>The map extent shown; the host sets it (and it follows layers added to an empty map).</summary>
        Public Property VisibleBounds As IEnvelope = New Envelope With {.XMin = 0, .YMin = 0, .XMax = 1, .YMax = 1}
        ''' <summary>The size of the drawing area in pixels; the host sets it.</summary>
        Public Property DeviceFrame As New Drawing.Size(800, 600)
        Public Property SpatialReference As ISpatialReference
        Public ReadOnly Property MapUnitsPerPixel As Double
            Get
                Return Math.Max(VisibleBounds.Width / Math.Max(1, DeviceFrame.Width), VisibleBounds.Height / Math.Max(1, DeviceFrame.Height))
            End Get
        End Property
        Public Function ToMapPoint(x As Integer, y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim e = VisibleBounds, s = MapUnitsPerPixel
            Return New Point With {.X = (e.XMin + e.XMax) / 2 + (x - DeviceFrame.Width / 2) * s, .Y = (e.YMin + e.YMax) / 2 - (y - DeviceFrame.Height / 2) * s, .SpatialReference = SpatialReference}
        End Function
        Public Function FromMapPoint(p As IPoint) As Drawing.PointF
            Dim e = VisibleBounds, s = MapUnitsPerPixel
            Return New Drawing.PointF(CSng(DeviceFrame.Width / 2 + (p.X - (e.XMin + e.XMax) / 2) / s), CSng(DeviceFrame.Height / 2 - (p.Y - (e.YMin + e.YMax) / 2) / s))
        End Function
    End Class

    ''' <summary>The view's screen. Invalidated tells the host to repaint.</summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay
        Public Event Invalidated As EventHandler
        Public ReadOnly Property DisplayTransformation As IDisplayTransformation = New DisplayTransformation Implements IScreenDisplay.DisplayTransformation
        Public ReadOnly Property ActiveCache As Object = CShort(0) Implements IScreenDisplay.ActiveCache
        ''' <summary>
        ''' hDC is a fixed 0 in this stub, unlike ArcObjects, where it is the handle of the window's
        ''' device context.
        ''' </summary>
        Public ReadOnly Property hDC As Object = 0 Implements IScreenDisplay.hDC
        Public Property IsDrawing As Boolean
        ''' <summary>
        ''' Both arguments are ignored and only IsDrawing is set, whereas ArcObjects prepares the
        ''' display to draw into the given device context and cache.
        ''' </summary>
        Public Sub StartDrawing(hDC As Object, cache As Object) Implements IScreenDisplay.StartDrawing
            IsDrawing = True
        End Sub
        Public Sub FinishDrawing() Implements IScreenDisplay.FinishDrawing
            IsDrawing = False
        End Sub
        Public Sub Invalidate()
            RaiseEvent Invalidated(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class InvalidArea
        Implements IInvalidArea
        Public ReadOnly Property Items As New List(Of Object)
        Public Property Display As IScreenDisplay Implements IInvalidArea.Display
        Public Sub Add(o As Object) Implements IInvalidArea.Add
            Items.Add(o)
        End Sub
        ''' <summary>
        ''' The cache argument and the added Items are ignored here, so the whole view is asked to
        ''' repaint, whereas ArcObjects redraws only the accumulated invalid area in the chosen
        ''' caches.
        ''' </summary>
        Public Sub Invalidate(cache As Short) Implements IInvalidArea.Invalidate
            TryCast(Display, ScreenDisplay)?.Invalidate()
        End Sub
    End Class
    Public Class InvalidAreaClass : Inherits InvalidArea
    End Class

    ''' <summary>
    ''' Tracking input from the host. A rubber band's TrackNew waits (pumping window messages) until the
    ''' host ends the gesture. It starts at the press that called the tool (Tool.HostMouseDown records it).
    ''' While IsTracking, the host sends the map panel's mouse input here instead of to the tool:
    ''' AddPoint(x, y) on a press, MoveTo(x, y) on a move, MouseUp(x, y) on a release (ends a drag),
    ''' Finish() on a double-click, Cancel() on Escape. A test feeds a whole gesture beforehand with Feed;
    ''' TrackNew then returns at once. Without a fed gesture and with Interactive False (no host), TrackNew
    ''' returns Nothing. Sketch holds the points of the feedback in progress, for the host to draw.
    ''' </summary>
    Public NotInheritable Class Tracking
        Private Shared ReadOnly s_fed As New Queue(Of Drawing.Point())
        Private Shared s_fixed As List(Of Drawing.Point), s_float As Drawing.Point?, s_done As Boolean, s_cancelled As Boolean
        Public Shared Property Interactive As Boolean
        Public Shared Property Sketch As IPointCollection
        Friend Shared Property LastPress As Drawing.Point
        Public Shared ReadOnly Property IsTracking As Boolean
            Get
                Return s_fixed IsNot Nothing
            End Get
        End Property
        Public Shared Sub Feed(ParamArray pixels As Drawing.Point())
            s_fed.Enqueue(pixels)
        End Sub
        Public Shared Sub Press(x As Integer, y As Integer)
            LastPress = New Drawing.Point(x, y)
        End Sub
        Public Shared Sub AddPoint(x As Integer, y As Integer)
            ' a press at the pixel of the point before it (the double-click that ends a line) adds no vertex
            If s_fixed IsNot Nothing AndAlso s_fixed.Last() <> New Drawing.Point(x, y) Then s_fixed.Add(New Drawing.Point(x, y))
            s_float = Nothing
        End Sub
        Public Shared Sub MoveTo(x As Integer, y As Integer)
            s_float = New Drawing.Point(x, y)
        End Sub
        ''' <summary>Ends a press-drag-release gesture (a release more than 3 pixels from the only press).</summary>
        Public Shared Sub MouseUp(x As Integer, y As Integer)
            If s_fixed IsNot Nothing AndAlso s_fixed.Count = 1 AndAlso Math.Abs(x - s_fixed(0).X) + Math.Abs(y - s_fixed(0).Y) > 3 Then
                s_float = New Drawing.Point(x, y)
                Finish()
            End If
        End Sub
        Public Shared Sub Finish()
            s_done = True
        End Sub
        Public Shared Sub Cancel()
            s_cancelled = True : s_done = True
        End Sub
        ''' <summary>The pixels of one gesture: fed beforehand, or collected from the host until Finish/Cancel.</summary>
        Friend Shared Function Collect() As List(Of Drawing.Point)
            If s_fed.Count > 0 Then Return s_fed.Dequeue().ToList()
            If Not Interactive Then Return Nothing
            s_fixed = New List(Of Drawing.Point) From {LastPress} : s_float = Nothing : s_done = False : s_cancelled = False
            Try
                While Not s_done
                    Windows.Forms.Application.DoEvents()
                    Threading.Thread.Sleep(10)
                End While
                If s_cancelled Then Return Nothing
                If s_float.HasValue AndAlso s_float.Value <> s_fixed.Last() Then s_fixed.Add(s_float.Value)
                Return s_fixed
            Finally
                s_fixed = Nothing
            End Try
        End Function
    End Class

    ''' <summary>TrackNew: a line from the pixels of one tracked gesture (see Tracking).</summary>
    Public Class RubberLineClass
        Implements IRubberBand
        ''' <summary>
        ''' The symbol argument is ignored in this stub and nothing is drawn with it while tracking;
        ''' ArcObjects draws the rubber band with that symbol as the mouse moves.
        ''' </summary>
        Public Function TrackNew(display As IScreenDisplay, symbol As ISymbol) As IGeometry Implements IRubberBand.TrackNew
            Dim px = Tracking.Collect()
            If px Is Nothing OrElse px.Count < 2 Then Return Nothing
            Dim pl As New Polyline
            For Each p In px
                pl.AddPoint(display.DisplayTransformation.ToMapPoint(p.X, p.Y))
            Next
            pl.SpatialReference = CType(display.DisplayTransformation, DisplayTransformation).SpatialReference
            Return pl
        End Function
    End Class

    ''' <summary>Feedbacks collect the points the tool gives them; Stop returns the geometry.</summary>
    Public MustInherit Class FeedbackBase(Of T As {PointList, New})
        Protected m_shape As New T
        Public Property Display As IScreenDisplay
        Public Sub Start(p As IPoint)
            m_shape = New T With {.SpatialReference = p.SpatialReference}
            m_shape.AddPoint(p) : m_shape.AddPoint(p)
            Tracking.Sketch = m_shape
        End Sub
        Public Sub AddPoint(p As IPoint)
            m_shape.Pts(m_shape.Pts.Count - 1) = Point.Copy(p)
            m_shape.AddPoint(p)
        End Sub
        Public Sub MoveTo(p As IPoint)
            If m_shape.Pts.Count > 0 Then m_shape.Pts(m_shape.Pts.Count - 1) = Point.Copy(p)
            TryCast(Display, ScreenDisplay)?.Invalidate()
        End Sub
        Protected Function StopShape() As T
            Tracking.Sketch = Nothing
            Dim s = m_shape
            m_shape = New T
            ' the last point is the moving end; repeated vertices from clicks in place are dropped
            For i = s.Pts.Count - 1 To 1 Step -1
                If s.Pts(i).DistanceTo(s.Pts(i - 1)) = 0 Then s.Pts.RemoveAt(i)
            Next
            Return s
        End Function
    End Class

    Public Class NewLineFeedback
        Inherits FeedbackBase(Of Path)
        Implements INewLineFeedback
        Private Sub IStart(p As IPoint) Implements INewLineFeedback.Start
            Start(p)
        End Sub
        Private Sub IAddPoint(p As IPoint) Implements INewLineFeedback.AddPoint
            AddPoint(p)
        End Sub
        Private Sub IMoveTo(p As IPoint) Implements INewLineFeedback.MoveTo
            MoveTo(p)
        End Sub
        Private Property IDisplay As IScreenDisplay Implements INewLineFeedback.Display
            Get
                Return Display
            End Get
            Set(value As IScreenDisplay)
                Display = value
            End Set
        End Property
        Public Function [Stop]() As IPolyline Implements INewLineFeedback.Stop
            Dim s = StopShape()
            If s.Pts.Count < 2 Then Return Nothing
            Dim pl As New Polyline With {.SpatialReference = s.SpatialReference}
            pl.AddGeometry(s)
            Return pl
        End Function
    End Class
    Public Class NewLineFeedbackClass : Inherits NewLineFeedback
    End Class

    Public Class NewPolygonFeedback
        Inherits FeedbackBase(Of Ring)
        Implements INewPolygonFeedback
        Private Sub IStart(p As IPoint) Implements INewPolygonFeedback.Start
            Start(p)
        End Sub
        Private Sub IAddPoint(p As IPoint) Implements INewPolygonFeedback.AddPoint
            AddPoint(p)
        End Sub
        Private Sub IMoveTo(p As IPoint) Implements INewPolygonFeedback.MoveTo
            MoveTo(p)
        End Sub
        Private Property IDisplay As IScreenDisplay Implements INewPolygonFeedback.Display
            Get
                Return Display
            End Get
            Set(value As IScreenDisplay)
                Display = value
            End Set
        End Property
        Public Function [Stop]() As IPolygon Implements INewPolygonFeedback.Stop
            Dim s = StopShape()
            If s.Pts.Count < 3 Then Return Nothing
            s.Close()
            Dim pg As New Polygon With {.SpatialReference = s.SpatialReference}
            pg.AddGeometry(s)
            Return pg
        End Function
    End Class
End Namespace
