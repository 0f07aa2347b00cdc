' Stand-in for the host's ESRI.ArcGIS.Geometry library, written from this project's calls; not the real library.
' Plain in-memory geometries; topological and relational operations are handed on to NetTopologySuite.
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryMultiPatch = 9
        esriGeometryRing = 11
        esriGeometryLine = 13
        esriGeometryCircularArc = 14
        esriGeometryBag = 17
    End Enum
    Public Enum esriGeometryDimension
        esriGeometry0Dimension = 1
        esriGeometry1Dimension = 2
    End Enum
    Public Enum esriSegmentExtension
        esriNoExtension = 0
        esriExtendAtTo = 2
        esriExtendEmbedded = 4
    End Enum

    Public Interface IGeometry
        ReadOnly Property Envelope As IEnvelope
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property IsEmpty As Boolean
        Sub Project(p1 As ISpatialReference)
        Property SpatialReference As ISpatialReference
    End Interface
    Public Interface IPoint : Inherits IGeometry
        Sub PutCoords(p1 As Double, p2 As Double)
        Property X As Double
        Property Y As Double
        Property Z As Double
    End Interface
    Public Interface IEnvelope : Inherits IGeometry
        Sub Expand(p1 As Double, p2 As Double, p3 As Boolean)
        Property Height As Double
        ReadOnly Property LowerLeft As IPoint
        Sub Union(p1 As IEnvelope)
        ReadOnly Property UpperLeft As IPoint
        Property Width As Double
        Property XMax As Double
        Property XMin As Double
        Property YMax As Double
        Property YMin As Double
    End Interface
    Public Interface IPolyline : Inherits IGeometry
        Property FromPoint As IPoint
        Property ToPoint As IPoint
        ReadOnly Property Length As Double
        Sub QueryPoint(p1 As esriSegmentExtension, p2 As Double, p3 As Boolean, p4 As IPoint)
        Sub QueryPointAndDistance(p1 As esriSegmentExtension, p2 As IPoint, p3 As Boolean, p4 As IPoint, ByRef p5 As Double, ByRef p6 As Double, ByRef p7 As Boolean)
    End Interface
    Public Interface IPath : Inherits IGeometry
        ReadOnly Property Length As Double
    End Interface
    Public Interface IRing : Inherits IPath
        Sub Close()
        ReadOnly Property IsExterior As Boolean
        Sub ReverseOrientation()
    End Interface
    Public Interface ILine : Inherits IGeometry
        ReadOnly Property FromPoint As IPoint
        ReadOnly Property ToPoint As IPoint
        ReadOnly Property Length As Double
        Sub PutCoords(p1 As IPoint, p2 As IPoint)
        Sub QueryNormal(p1 As esriSegmentExtension, p2 As Double, p3 As Boolean, p4 As Double, p5 As ILine)
    End Interface
    Public Interface IPolygon : Inherits IGeometry
    End Interface
    Public Interface IPolygon2 : Inherits IPolygon
        ReadOnly Property ExteriorRingCount As Integer
        Function InteriorRingCount(p1 As IRing) As Integer
        ReadOnly Property Length As Double
        Sub QueryExteriorRingsEx(count As Integer, rings As IRing())
        Sub QueryInteriorRingsEx(exteriorRing As IRing, count As Integer, rings As IRing())
    End Interface
    Public Interface IPolygon4 : Inherits IPolygon2
    End Interface
    Public Interface IArea
        ReadOnly Property Area As Double
        ReadOnly Property LabelPoint As IPoint
    End Interface
    Public Interface IPointCollection
        Sub AddPoint(p1 As IPoint)
        Function Point(p1 As Integer) As IPoint
        ReadOnly Property PointCount As Integer
    End Interface
    Public Interface IGeometryCollection
        Sub AddGeometry(p1 As IGeometry)
        Function Geometry(p1 As Integer) As IGeometry
        ReadOnly Property GeometryCount As Integer
    End Interface
    Public Interface ISegmentCollection
        Sub AddSegment(p1 As Object)
        Sub SetRectangle(p1 As IEnvelope)
    End Interface
    Public Interface IConstructCircularArc
        Sub ConstructCircle(p1 As IPoint, p2 As Double, p3 As Boolean)
    End Interface
    Public Interface IFunctionalSurface
        Function Z(p1 As Double, p2 As Double) As Double
    End Interface
    Public Interface IMAware
        Property MAware As Boolean
    End Interface
    Public Interface IZAware
        Property ZAware As Boolean
    End Interface
    Public Interface IZ
        Sub SetConstantZ(p1 As Double)
    End Interface
    Public Interface ITransform2D
        Sub Rotate(p1 As IPoint, p2 As Double)
    End Interface
    Public Interface IRelationalOperator
        Function Contains(p1 As IGeometry) As Boolean
        Function Disjoint(p1 As IGeometry) As Boolean
        Function Touches(p1 As IGeometry) As Boolean
    End Interface
    Public Interface ITopologicalOperator
        Function Buffer(p1 As Double) As IGeometry
        Function Intersect(p1 As IGeometry, p2 As esriGeometryDimension) As IGeometry
    End Interface
    Public Interface ITopologicalOperator2 : Inherits ITopologicalOperator
        ReadOnly Property Boundary As IGeometry
    End Interface
    Public Interface ITopologicalOperator3 : Inherits ITopologicalOperator2
        Property IsKnownSimple As Boolean
        Sub Simplify()
    End Interface

    ''' <summary>What every geometry shares: spatial reference, Z/M awareness, envelope, projection, rotation and the NetTopologySuite operations.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry, esriSystem.IClone, IZAware, IMAware, IZ, ITransform2D, ITopologicalOperator3, IRelationalOperator
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
        Public Property ZAware As Boolean Implements IZAware.ZAware
        Public Property MAware As Boolean Implements IMAware.MAware
        ''' <summary>
        ''' This is a plain flag here that no change to the vertices resets, whereas in ArcObjects
        ''' modifying a geometry sets IsKnownSimple back to False.
        ''' </summary>
        Public Property IsKnownSimple As Boolean Implements ITopologicalOperator3.IsKnownSimple
        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        ''' <summary>The vertices themselves (not copies), in order.</summary>
        Friend MustOverride Function AllPoints() As IEnumerable(Of Point)
        Protected MustOverride Function CloneCore() As GeometryBase

        Public Overridable ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Not AllPoints().Any()
            End Get
        End Property
        Public Overridable ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim e As New Envelope With {.SpatialReference = SpatialReference}
                For Each p In AllPoints()
                    e.Include(p.X, p.Y)
                Next
                Return e
            End Get
        End Property
        Public Overridable Sub Project(sr As ISpatialReference) Implements IGeometry.Project
            SpatialReferenceBase.Transform(SpatialReference, sr, AllPoints())
            SpatialReference = sr
        End Sub
        Public Function Clone() As Object Implements esriSystem.IClone.Clone
            Dim c = CloneCore()
            c.SpatialReference = SpatialReference : c.ZAware = ZAware : c.MAware = MAware
            Return c
        End Function
        Public Sub SetConstantZ(z As Double) Implements IZ.SetConstantZ
            For Each p In AllPoints()
                p.Z = z
            Next
        End Sub
        Public Sub Rotate(origin As IPoint, angle As Double) Implements ITransform2D.Rotate
            Dim c = Math.Cos(angle), s = Math.Sin(angle)
            For Each p In AllPoints()
                Dim dx = p.X - origin.X, dy = p.Y - origin.Y
                p.PutCoords(origin.X + dx * c - dy * s, origin.Y + dx * s + dy * c)
            Next
        End Sub

        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Return Nts.FromNts(Nts.ToNts(Me).Buffer(distance), SpatialReference, 2)
        End Function
        Public Function Intersect(other As IGeometry, dimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Dim a = Nts.ToNts(Me), b = Nts.ToNts(other)
            ' The points where a line meets an area are where it crosses the area's outline.
            If dimension = esriGeometryDimension.esriGeometry0Dimension AndAlso a.Dimension > 0 AndAlso b.Dimension > 0 Then
                If a.Dimension = NG.Dimension.Surface Then a = a.Boundary
                If b.Dimension = NG.Dimension.Surface Then b = b.Boundary
            End If
            Dim r = Nts.FromNts(a.Intersection(b), SpatialReference, If(dimension = esriGeometryDimension.esriGeometry0Dimension, 0, 1))
            If TypeOf Me Is Polyline AndAlso TypeOf r Is Polyline Then CType(r, Polyline).OrientAlong(CType(Me, Polyline))
            Return r
        End Function
        Public ReadOnly Property Boundary As IGeometry Implements ITopologicalOperator2.Boundary
            Get
                Return Nts.FromNts(Nts.ToNts(Me).Boundary, SpatialReference, 1)
            End Get
        End Property
        ''' <summary>
        ''' Only the flag is set here, and no vertex changes except in the Polygon override. In
        ''' ArcObjects, Simplify rewrites the geometry into a topologically correct one; for
        ''' polylines, for example, it removes zero-length segments.
        ''' </summary>
        Public Overridable Sub Simplify() Implements ITopologicalOperator3.Simplify
            IsKnownSimple = True
        End Sub
        Public Function Contains(other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            Return Nts.ToNts(Me).Contains(Nts.ToNts(other))
        End Function
        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Return Nts.ToNts(Me).Disjoint(Nts.ToNts(other))
        End Function
        Public Function Touches(other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Return Nts.ToNts(Me).Touches(Nts.ToNts(other))
        End Function
    End Class

    Public Class Point
        Inherits GeometryBase
        Implements IPoint
        Public Property X As Double = Double.NaN Implements IPoint.X
        Public Property Y As Double = Double.NaN Implements IPoint.Y
        Public Property Z As Double = Double.NaN Implements IPoint.Z
        Public Sub PutCoords(x As Double, y As Double) Implements IPoint.PutCoords
            Me.X = x : Me.Y = y
        End Sub
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property
        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(X) OrElse Double.IsNaN(Y)
            End Get
        End Property
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            Return If(IsEmpty, New Point() {}, {Me})
        End Function
        Protected Overrides Function CloneCore() As GeometryBase
            Return New Point With {.X = X, .Y = Y, .Z = Z}
        End Function
        Friend Shared Function Copy(p As IPoint) As Point
            Return New Point With {.X = p.X, .Y = p.Y, .Z = p.Z, .SpatialReference = p.SpatialReference, .ZAware = TypeOf p Is IZAware AndAlso CType(p, IZAware).ZAware}
        End Function
        Friend Function DistanceTo(p As Point) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2)
        End Function
    End Class
    Public Class PointClass : Inherits Point
    End Class

    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope
        Public Property XMin As Double = Double.NaN Implements IEnvelope.XMin
        Public Property YMin As Double = Double.NaN Implements IEnvelope.YMin
        Public Property XMax As Double = Double.NaN Implements IEnvelope.XMax
        Public Property YMax As Double = Double.NaN Implements IEnvelope.YMax
        Friend Sub PutCoords(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
            XMin = Math.Min(x1, x2) : XMax = Math.Max(x1, x2) : YMin = Math.Min(y1, y2) : YMax = Math.Max(y1, y2)
        End Sub
        Friend Sub Include(x As Double, y As Double)
            If IsEmpty Then
                PutCoords(x, y, x, y)
            Else
                PutCoords(Math.Min(XMin, x), Math.Min(YMin, y), Math.Max(XMax, x), Math.Max(YMax, y))
            End If
        End Sub
        Public Property Width As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
            Set(value As Double)
                XMax = XMin + value
            End Set
        End Property
        Public Property Height As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
            Set(value As Double)
                YMax = YMin + value
            End Set
        End Property
        Public ReadOnly Property LowerLeft As IPoint Implements IEnvelope.LowerLeft
            Get
                Return New Point With {.X = XMin, .Y = YMin, .SpatialReference = SpatialReference}
            End Get
        End Property
        Public ReadOnly Property UpperLeft As IPoint Implements IEnvelope.UpperLeft
            Get
                Return New Point With {.X = XMin, .Y = YMax, .SpatialReference = SpatialReference}
            End Get
        End Property
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then
                dx = Width * (dx - 1) / 2 : dy = Height * (dy - 1) / 2
            End If
            PutCoords(XMin - dx, YMin - dy, XMax + dx, YMax + dy)
        End Sub
        Public Sub Union(other As IEnvelope) Implements IEnvelope.Union
            If other Is Nothing OrElse other.IsEmpty Then Return
            Include(other.XMin, other.YMin) : Include(other.XMax, other.YMax)
        End Sub
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property
        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(XMin) OrElse Double.IsNaN(YMin) OrElse Double.IsNaN(XMax) OrElse Double.IsNaN(YMax)
            End Get
        End Property
        ''' <summary>The corners, clockwise from the lower left (copies: the envelope keeps only its bounds).</summary>
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            If IsEmpty Then Return New Point() {}
            Return {New Point With {.X = XMin, .Y = YMin}, New Point With {.X = XMin, .Y = YMax}, New Point With {.X = XMax, .Y = YMax}, New Point With {.X = XMax, .Y = YMin}}
        End Function
        Public Overrides Sub Project(sr As ISpatialReference)
            Dim pts = AllPoints().ToList()
            SpatialReferenceBase.Transform(SpatialReference, sr, pts)
            SpatialReference = sr
            If pts.Count = 0 Then Return
            XMin = Double.NaN
            For Each p In pts
                Include(p.X, p.Y)
            Next
        End Sub
        Protected Overrides Function CloneCore() As GeometryBase
            Return New Envelope With {.XMin = XMin, .YMin = YMin, .XMax = XMax, .YMax = YMax}
        End Function
    End Class
    Public Class EnvelopeClass : Inherits Envelope
    End Class

    ''' <summary>An ordered list of vertices: multipoints, paths and rings.</summary>
    Public MustInherit Class PointList
        Inherits GeometryBase
        Implements IPointCollection
        Friend ReadOnly Pts As New List(Of Point)
        Public Sub AddPoint(p As IPoint) Implements IPointCollection.AddPoint
            Pts.Add(Point.Copy(p))
        End Sub
        Public Function PointAt(i As Integer) As IPoint Implements IPointCollection.Point
            Dim p = CType(Pts(i).Clone(), Point)
            p.SpatialReference = SpatialReference
            Return p
        End Function
        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return Pts.Count
            End Get
        End Property
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            Return Pts
        End Function
        Protected Overrides Function CloneCore() As GeometryBase
            Dim c = CType(Activator.CreateInstance(Me.GetType()), PointList)
            For Each p In Pts
                c.Pts.Add(CType(p.Clone(), Point))
            Next
            Return c
        End Function
    End Class

    Public Class Multipoint
        Inherits PointList
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property
    End Class

    Public Class Path
        Inherits PointList
        Implements IPath, ISegmentCollection
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPath
            End Get
        End Property
        Public ReadOnly Property Length As Double Implements IPath.Length
            Get
                Dim d = 0.0
                For i = 1 To Pts.Count - 1
                    d += Pts(i - 1).DistanceTo(Pts(i))
                Next
                Return d
            End Get
        End Property
        ''' <summary>Appends a Line or CircularArc, joining it to the last vertex when it starts there.</summary>
        Public Sub AddSegment(segment As Object) Implements ISegmentCollection.AddSegment
            Dim sp = CType(segment, GeometryBase).AllPoints().ToList()
            If sp.Count = 0 Then Return
            Dim first = If(Pts.Count > 0 AndAlso Pts(Pts.Count - 1).DistanceTo(sp(0)) = 0, 1, 0)
            For i = first To sp.Count - 1
                Pts.Add(CType(sp(i).Clone(), Point))
            Next
        End Sub
        Public Sub SetRectangle(e As IEnvelope) Implements ISegmentCollection.SetRectangle
            Pts.Clear()
            Pts.AddRange(CType(e, Envelope).AllPoints())
            Pts.Add(New Point With {.X = e.XMin, .Y = e.YMin})
        End Sub
    End Class

    Public Class Ring
        Inherits Path
        Implements IRing
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property
        Public Sub Close() Implements IRing.Close
            If Pts.Count > 0 AndAlso Pts(0).DistanceTo(Pts(Pts.Count - 1)) <> 0 Then Pts.Add(CType(Pts(0).Clone(), Point))
        End Sub
        ''' <summary>Exterior rings run clockwise.</summary>
        Public ReadOnly Property IsExterior As Boolean Implements IRing.IsExterior
            Get
                Return SignedArea() <= 0
            End Get
        End Property
        Public Sub ReverseOrientation() Implements IRing.ReverseOrientation
            Pts.Reverse()
        End Sub
        ''' <summary>Shoelace area: positive counter-clockwise.</summary>
        Friend Function SignedArea() As Double
            Dim a = 0.0
            For i = 0 To Pts.Count - 1
                Dim p = Pts(i), q = Pts((i + 1) Mod Pts.Count)
                a += p.X * q.Y - q.X * p.Y
            Next
            Return a / 2
        End Function
    End Class

    Public Class Line
        Inherits GeometryBase
        Implements ILine
        Private m_from As New Point, m_to As New Point
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryLine
            End Get
        End Property
        Public ReadOnly Property FromPoint As IPoint Implements ILine.FromPoint
            Get
                Return CType(m_from.Clone(), IPoint)
            End Get
        End Property
        Public ReadOnly Property ToPoint As IPoint Implements ILine.ToPoint
            Get
                Return CType(m_to.Clone(), IPoint)
            End Get
        End Property
        Public ReadOnly Property Length As Double Implements ILine.Length
            Get
                Return m_from.DistanceTo(m_to)
            End Get
        End Property
        Public Sub PutCoords(fromPoint As IPoint, toPoint As IPoint) Implements ILine.PutCoords
            m_from = Point.Copy(fromPoint) : m_to = Point.Copy(toPoint)
        End Sub
        ''' <summary>The normal at a distance along the line, of the given length, to the left of the line.</summary>
        Public Sub QueryNormal(extension As esriSegmentExtension, distance As Double, asRatio As Boolean, length As Double, normal As ILine) Implements ILine.QueryNormal
            Dim l = Me.Length
            If asRatio Then distance *= l
            If extension = esriSegmentExtension.esriNoExtension Then distance = Math.Max(0, Math.Min(l, distance))
            Dim ux = (m_to.X - m_from.X) / l, uy = (m_to.Y - m_from.Y) / l
            Dim p As New Point With {.X = m_from.X + ux * distance, .Y = m_from.Y + uy * distance}
            normal.PutCoords(p, New Point With {.X = p.X - uy * length, .Y = p.Y + ux * length})
        End Sub
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            Return If(m_from.IsEmpty, New Point() {}, {m_from, m_to})
        End Function
        Protected Overrides Function CloneCore() As GeometryBase
            Dim c As New Line
            c.PutCoords(m_from, m_to)
            Return c
        End Function
    End Class

    ''' <summary>A full circle, kept as a closed run of short chords.</summary>
    Public Class CircularArc
        Inherits PointList
        Implements IConstructCircularArc
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryCircularArc
            End Get
        End Property
        Public Sub ConstructCircle(center As IPoint, radius As Double, counterClockwise As Boolean) Implements IConstructCircularArc.ConstructCircle
            Pts.Clear()
            ' ArcObjects keeps a true curve. Here 73 points are made, the last repeating the first
            ' because i Mod n is 0 at i = n, so the circle is 72 chords. A circle of radius 1 then
            ' measures 144 × sin(π/72) ≈ 6.2812 instead of 2π ≈ 6.2832.
            Const n = 72
            For i = 0 To n
                Dim a = If(counterClockwise, 1, -1) * 2 * Math.PI * (i Mod n) / n
                Pts.Add(New Point With {.X = center.X + radius * Math.Cos(a), .Y = center.Y + radius * Math.Sin(a), .Z = center.Z})
            Next
        End Sub
    End Class

    ''' <summary>Polylines (parts are paths) and polygons (parts are rings).</summary>
    Public MustInherit Class MultiPart(Of T As {Path, New})
        Inherits GeometryBase
        Implements IPointCollection, IGeometryCollection, ISegmentCollection
        Friend ReadOnly Parts As New List(Of T)
        Friend Function LastPart() As T
            If Parts.Count = 0 Then Parts.Add(New T)
            Return Parts(Parts.Count - 1)
        End Function
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            Return Parts.SelectMany(Function(p) p.Pts)
        End Function
        Public Sub AddPoint(p As IPoint) Implements IPointCollection.AddPoint
            LastPart().AddPoint(p)
        End Sub
        Public Function PointAt(i As Integer) As IPoint Implements IPointCollection.Point
            Dim p = CType(AllPoints()(i).Clone(), Point)
            p.SpatialReference = SpatialReference : p.ZAware = ZAware
            Return p
        End Function
        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return Parts.Sum(Function(p) p.Pts.Count)
            End Get
        End Property
        Public Sub AddGeometry(g As IGeometry) Implements IGeometryCollection.AddGeometry
            If TypeOf g Is MultiPart(Of Path) OrElse TypeOf g Is MultiPart(Of Ring) Then
                For Each p In CType(g, GeometryBase).Clone().Parts
                    AddGeometry(p)
                Next
            ElseIf TypeOf g Is T Then
                Parts.Add(CType(g, T))
            Else
                Dim p As New T
                p.Pts.AddRange(CType(g, GeometryBase).AllPoints().Select(Function(q) CType(q.Clone(), Point)))
                Parts.Add(p)
            End If
        End Sub
        Public Function GeometryAt(i As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Parts(i).SpatialReference = SpatialReference
            Return Parts(i)
        End Function
        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property
        ''' <summary>Appends to the last part when the segment starts at its end, else starts a new part.</summary>
        Public Sub AddSegment(segment As Object) Implements ISegmentCollection.AddSegment
            Dim last = LastPart()
            Dim sp = CType(segment, GeometryBase).AllPoints().FirstOrDefault()
            If last.Pts.Count > 0 AndAlso sp IsNot Nothing AndAlso last.Pts(last.Pts.Count - 1).DistanceTo(sp) <> 0 Then
                last = New T : Parts.Add(last)
            End If
            last.AddSegment(segment)
        End Sub
        Public Sub SetRectangle(e As IEnvelope) Implements ISegmentCollection.SetRectangle
            Parts.Clear()
            LastPart().SetRectangle(e)
        End Sub
        Protected Overrides Function CloneCore() As GeometryBase
            Dim c = CType(Activator.CreateInstance(Me.GetType()), MultiPart(Of T))
            For Each p In Parts
                c.Parts.Add(CType(p.Clone(), T))
            Next
            Return c
        End Function
    End Class

    Public Class Polyline
        Inherits MultiPart(Of Path)
        Implements IPolyline
        Private m_toOnly As Boolean
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property
        Public Property FromPoint As IPoint Implements IPolyline.FromPoint
            Get
                Return If(IsEmpty, New Point, PointAt(0))
            End Get
            Set(value As IPoint)
                Dim part = LastPart().Pts
                If Parts.Count > 0 Then part = Parts(0).Pts
                If part.Count = 0 OrElse (part.Count = 1 AndAlso m_toOnly) Then part.Insert(0, Point.Copy(value)) Else part(0) = Point.Copy(value)
                m_toOnly = False
            End Set
        End Property
        Public Property ToPoint As IPoint Implements IPolyline.ToPoint
            Get
                Return If(IsEmpty, New Point, PointAt(PointCount - 1))
            End Get
            Set(value As IPoint)
                Dim part = LastPart().Pts
                If part.Count = 0 Then m_toOnly = True
                If part.Count <= 1 Then part.Add(Point.Copy(value)) Else part(part.Count - 1) = Point.Copy(value)
            End Set
        End Property
        Public ReadOnly Property Length As Double Implements IPolyline.Length
            Get
                Return Parts.Sum(Function(p) p.Length)
            End Get
        End Property
        ''' <summary>Segments of all parts in order, as (from, to, distance along at from).</summary>
        Private Iterator Function Segments() As IEnumerable(Of Tuple(Of Point, Point, Double))
            Dim d = 0.0
            For Each part In Parts
                For i = 1 To part.Pts.Count - 1
                    Yield Tuple.Create(part.Pts(i - 1), part.Pts(i), d)
                    d += part.Pts(i - 1).DistanceTo(part.Pts(i))
                Next
            Next
        End Function
        Private Shared Function Lerp(a As Point, b As Point, t As Double) As Point
            Return New Point With {.X = a.X + (b.X - a.X) * t, .Y = a.Y + (b.Y - a.Y) * t, .Z = a.Z + (b.Z - a.Z) * t}
        End Function
        Public Sub QueryPoint(extension As esriSegmentExtension, distance As Double, asRatio As Boolean, outPoint As IPoint) Implements IPolyline.QueryPoint
            Dim segs = Segments().ToList()
            If segs.Count = 0 Then Return
            Dim l = Length
            If asRatio Then distance *= l
            If extension = esriSegmentExtension.esriNoExtension OrElse (distance < 0 AndAlso extension = esriSegmentExtension.esriExtendAtTo) Then distance = Math.Max(0, Math.Min(l, distance))
            Dim s = If(distance < 0, segs(0), segs.Last())
            For Each sg In segs
                If distance >= sg.Item3 AndAlso distance <= sg.Item3 + sg.Item1.DistanceTo(sg.Item2) Then s = sg : Exit For
            Next
            Dim sl = s.Item1.DistanceTo(s.Item2)
            Dim p = Lerp(s.Item1, s.Item2, If(sl = 0, 0, (distance - s.Item3) / sl))
            outPoint.PutCoords(p.X, p.Y)
            outPoint.Z = p.Z
            outPoint.SpatialReference = SpatialReference
        End Sub
        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint, ByRef distanceAlong As Double, ByRef distanceFrom As Double, ByRef rightSide As Boolean) Implements IPolyline.QueryPointAndDistance
            Dim best = Double.MaxValue
            Dim segs = Segments().ToList()
            For Each s In segs
                Dim dx = s.Item2.X - s.Item1.X, dy = s.Item2.Y - s.Item1.Y, l2 = dx * dx + dy * dy
                ' the first and last segments run on past the ends when the extension asks for it
                Dim lo = If(s Is segs(0) AndAlso extension = esriSegmentExtension.esriExtendEmbedded, Double.MinValue, 0)
                Dim hi = If(s Is segs.Last() AndAlso extension <> esriSegmentExtension.esriNoExtension, Double.MaxValue, 1)
                Dim t = If(l2 = 0, 0, Math.Max(lo, Math.Min(hi, ((inPoint.X - s.Item1.X) * dx + (inPoint.Y - s.Item1.Y) * dy) / l2)))
                Dim p = Lerp(s.Item1, s.Item2, t)
                Dim d = Math.Sqrt((inPoint.X - p.X) ^ 2 + (inPoint.Y - p.Y) ^ 2)
                If d < best Then
                    best = d
                    distanceAlong = s.Item3 + t * Math.Sqrt(l2)
                    rightSide = dx * (inPoint.Y - s.Item1.Y) - dy * (inPoint.X - s.Item1.X) < 0
                    If outPoint IsNot Nothing Then
                        outPoint.PutCoords(p.X, p.Y) : outPoint.Z = p.Z : outPoint.SpatialReference = SpatialReference
                    End If
                End If
            Next
            distanceFrom = best
            If asRatio AndAlso Length > 0 Then distanceAlong /= Length
        End Sub
        ''' <summary>Turns each part to run the same way as the given line (intersection results keep the line's direction).</summary>
        Friend Sub OrientAlong(line As Polyline)
            For Each part In Parts
                If part.Pts.Count < 2 Then Continue For
                Dim a, b, d As Double, r As Boolean
                line.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, part.Pts(0), False, Nothing, a, d, r)
                line.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, part.Pts(part.Pts.Count - 1), False, Nothing, b, d, r)
                If b < a Then part.Pts.Reverse()
            Next
            Parts.Sort(Function(p, q)
                           Dim a, b, d As Double, r As Boolean
                           line.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, p.Pts(0), False, Nothing, a, d, r)
                           line.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, q.Pts(0), False, Nothing, b, d, r)
                           Return a.CompareTo(b)
                       End Function)
        End Sub
    End Class
    Public Class PolylineClass : Inherits Polyline
    End Class

    Public Class Polygon
        Inherits MultiPart(Of Ring)
        Implements IPolygon4, IArea
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property
        Public ReadOnly Property Length As Double Implements IPolygon2.Length
            Get
                Return Parts.Sum(Function(r)
                                     Dim c = CType(r.Clone(), Ring)
                                     c.Close()
                                     Return c.Length
                                 End Function)
            End Get
        End Property
        Public ReadOnly Property ExteriorRingCount As Integer Implements IPolygon2.ExteriorRingCount
            Get
                Return Parts.Where(Function(r) r.IsExterior).Count()
            End Get
        End Property
        Private Function Interiors(exterior As IRing) As List(Of Ring)
            Dim shell = Nts.Factory.CreatePolygon(Nts.Ring(CType(exterior, Ring)))
            Return Parts.Where(Function(r) Not r.IsExterior AndAlso shell.Contains(Nts.Factory.CreatePoint(Nts.Coord(r.Pts(0))))).ToList()
        End Function
        Public Function InteriorRingCount(exterior As IRing) As Integer Implements IPolygon2.InteriorRingCount
            Return Interiors(exterior).Count
        End Function
        Public Sub QueryExteriorRingsEx(count As Integer, rings As IRing()) Implements IPolygon2.QueryExteriorRingsEx
            Dim ext = Parts.Where(Function(r) r.IsExterior).ToList()
            For i = 0 To Math.Min(count, ext.Count) - 1
                rings(i) = ext(i)
            Next
        End Sub
        Public Sub QueryInteriorRingsEx(exterior As IRing, count As Integer, rings As IRing()) Implements IPolygon2.QueryInteriorRingsEx
            Dim int = Interiors(exterior)
            For i = 0 To Math.Min(count, int.Count) - 1
                rings(i) = int(i)
            Next
        End Sub
        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                ' NetTopologySuite's area is never negative, and ToNts treats every ring as a
                ' shell when none runs clockwise. So an unsimplified polygon whose rings all run
                ' counter-clockwise gives a positive area here, where ArcObjects reports a
                ' negative one.
                Return If(IsEmpty, 0, Nts.ToNts(Me).Area)
            End Get
        End Property
        Public ReadOnly Property LabelPoint As IPoint Implements IArea.LabelPoint
            Get
                Dim c = Nts.ToNts(Me).InteriorPoint.Coordinate
                Return New Point With {.X = c.X, .Y = c.Y, .SpatialReference = SpatialReference}
            End Get
        End Property
        ''' <summary>Closes the rings and makes the polygon valid: exterior rings clockwise, holes counter-clockwise.</summary>
        Public Overrides Sub Simplify()
            If Not IsEmpty Then
                Dim g = NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(Nts.ToNts(Me))
                Parts.Clear()
                If Not g.IsEmpty Then Parts.AddRange(CType(Nts.FromNts(g, SpatialReference, 2), Polygon).Parts)
            End If
            MyBase.Simplify()
        End Sub
    End Class

    Public Class GeometryBagClass
        Inherits GeometryBase
        Implements IGeometryCollection
        Private ReadOnly m_items As New List(Of GeometryBase)
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property
        Public Sub AddGeometry(g As IGeometry) Implements IGeometryCollection.AddGeometry
            m_items.Add(CType(g, GeometryBase))
        End Sub
        Public Function GeometryAt(i As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Return m_items(i)
        End Function
        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return m_items.Count
            End Get
        End Property
        Friend Overrides Function AllPoints() As IEnumerable(Of Point)
            Return m_items.SelectMany(Function(g) g.AllPoints())
        End Function
        Protected Overrides Function CloneCore() As GeometryBase
            Dim c As New GeometryBagClass
            c.m_items.AddRange(m_items.Select(Function(g) CType(g.Clone(), GeometryBase)))
            Return c
        End Function
    End Class

    ''' <summary>Conversion to and from NetTopologySuite geometries.</summary>
    Friend Module Nts
        Friend ReadOnly Factory As New NG.GeometryFactory()
        Friend Function Coord(p As Point) As NG.Coordinate
            Return New NG.CoordinateZ(p.X, p.Y, p.Z)
        End Function
        Private Function Coords(pts As IEnumerable(Of Point)) As NG.Coordinate()
            Return pts.Select(AddressOf Coord).ToArray()
        End Function
        Friend Function Ring(r As Ring) As NG.LinearRing
            Dim c = Coords(r.Pts).ToList()
            If c.Count > 0 AndAlso Not c(0).Equals2D(c(c.Count - 1)) Then c.Add(c(0).Copy())
            While c.Count > 0 AndAlso c.Count < 4
                c.Add(c(0).Copy())
            End While
            Return Factory.CreateLinearRing(c.ToArray())
        End Function
        Friend Function ToNts(g As IGeometry) As NG.Geometry
            Select Case True
                Case TypeOf g Is Point
                    Return If(g.IsEmpty, Factory.CreatePoint(), Factory.CreatePoint(Coord(CType(g, Point))))
                Case TypeOf g Is Envelope
                    Dim p As New Polygon
                    p.SetRectangle(CType(g, Envelope))
                    Return ToNts(p)
                Case TypeOf g Is Polygon
                    ' Holes go into the exterior ring that holds them; if no ring runs clockwise, every ring is a shell.
                    Dim rings = CType(g, Polygon).Parts.Where(Function(r) r.Pts.Count > 0).ToList()
                    Dim shells = rings.Where(Function(r) r.IsExterior).ToList()
                    If shells.Count = 0 Then shells = rings
                    Dim polys = shells.Select(Function(s)
                                                  Dim shell = Ring(s)
                                                  Dim sp = Factory.CreatePolygon(shell)
                                                  Dim holes = rings.Where(Function(r) Not shells.Contains(r) AndAlso sp.Contains(Factory.CreatePoint(Coord(r.Pts(0))))).Select(AddressOf Ring).ToArray()
                                                  Return Factory.CreatePolygon(shell, holes)
                                              End Function).ToArray()
                    Return If(polys.Length = 1, CType(polys(0), NG.Geometry), Factory.CreateMultiPolygon(polys))
                Case TypeOf g Is Polyline
                    Dim ls = CType(g, Polyline).Parts.Where(Function(p) p.Pts.Count > 1).Select(Function(p) Factory.CreateLineString(Coords(p.Pts))).ToArray()
                    Return If(ls.Length = 1, CType(ls(0), NG.Geometry), Factory.CreateMultiLineString(ls))
                Case TypeOf g Is Multipoint
                    Return Factory.CreateMultiPoint(CType(g, Multipoint).Pts.Select(Function(p) Factory.CreatePoint(Coord(p))).ToArray())
                Case TypeOf g Is Ring
                    Return Factory.CreatePolygon(Ring(CType(g, Ring)))
                Case TypeOf g Is PointList
                    Return Factory.CreateLineString(Coords(CType(g, PointList).Pts))
                Case TypeOf g Is Line
                    Return Factory.CreateLineString(Coords(CType(g, Line).AllPoints()))
                Case Else
                    Return Factory.BuildGeometry(CType(g, GeometryBagClass).AllPoints().Select(Function(p) ToNts(p)).ToArray())
            End Select
        End Function
        Private Function ToPoint(c As NG.Coordinate) As Point
            Return New Point With {.X = c.X, .Y = c.Y, .Z = c.Z}
        End Function
        ''' <summary>Back to a geometry of the given dimension: 0 multipoint, 1 polyline, 2 polygon.</summary>
        Friend Function FromNts(g As NG.Geometry, sr As ISpatialReference, dimension As Integer) As GeometryBase
            Dim r As GeometryBase
            Dim parts = Enumerable.Range(0, g.NumGeometries).Select(Function(i) g.GetGeometryN(i)).ToList()
            Select Case dimension
                Case 0
                    Dim mp As New Multipoint
                    mp.Pts.AddRange(parts.Where(Function(p) TypeOf p Is NG.Point AndAlso Not p.IsEmpty).Select(Function(p) ToPoint(p.Coordinate)))
                    r = mp
                Case 1
                    Dim pl As New Polyline
                    For Each p In parts.Where(Function(q) TypeOf q Is NG.LineString)
                        Dim path As New Path
                        path.Pts.AddRange(p.Coordinates.Select(AddressOf ToPoint))
                        pl.Parts.Add(path)
                    Next
                    r = pl
                Case Else
                    Dim pg As New Polygon
                    For Each p In parts.OfType(Of NG.Polygon)()
                        For Each lr In {p.Shell}.Concat(p.Holes)
                            Dim ring As New Ring
                            ring.Pts.AddRange(lr.Coordinates.Select(AddressOf ToPoint))
                            ' exterior clockwise, holes counter-clockwise
                            If ring.IsExterior <> (lr Is p.Shell) Then ring.ReverseOrientation()
                            pg.Parts.Add(ring)
                        Next
                    Next
                    r = pg
            End Select
            r.SpatialReference = sr
            Return r
        End Function
    End Module
End Namespace
