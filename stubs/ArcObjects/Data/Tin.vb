' Stand-in for the host's TIN datasets (ESRI.ArcGIS.Geodatabase), written from this project's calls; not the real library.
' The host's TIN format can't be had, so a TIN here is a plain text file of this stand-in's own (file name as given, or with .tin):
'   TIN                       first line
'   PRJ <WKT>                 optional: the spatial reference, on one line
'   NODES <n>                 then n lines "x y z"
'   TRIANGLES <m>             then m lines "i j k": node numbers (from 0) of each triangle
' Numbers use "." as decimal point; blank lines and lines starting with # are skipped. Edges are the triangles' sides.
Imports System.IO
Imports G = ESRI.ArcGIS.Geometry
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geodatabase
    Public Class TinEdge
        Implements ITinEdge
        Friend A As G.Point, B As G.Point
        Public ReadOnly Property IsEmpty As Boolean Implements ITinEdge.IsEmpty
            Get
                Return A Is Nothing
            End Get
        End Property
        ''' <summary>Puts the edge's end nodes (with their heights) into the line.</summary>
        Public Sub QueryAsLine(line As G.ILine) Implements ITinEdge.QueryAsLine
            line.PutCoords(A, B)
        End Sub
    End Class

    ''' <summary>The selected edges; QueryNext fills the given TinEdge, or empties it at the end.</summary>
    Friend Class TinEdgeEnum
        Implements IEnumTinEdge
        Private ReadOnly m_edges As List(Of Tuple(Of G.Point, G.Point))
        Private m_i As Integer
        Sub New(edges As List(Of Tuple(Of G.Point, G.Point)))
            m_edges = edges
        End Sub
        Public Sub QueryNext(edge As ITinEdge) Implements IEnumTinEdge.QueryNext
            Dim e = CType(edge, TinEdge)
            m_i += 1
            If m_i <= m_edges.Count Then e.A = m_edges(m_i - 1).Item1 : e.B = m_edges(m_i - 1).Item2 Else e.A = Nothing : e.B = Nothing
        End Sub
        Public Sub Reset() Implements IEnumTinEdge.Reset
            m_i = 0
        End Sub
    End Class

    Public Class Tin
        Implements ITin, ITinSelection, G.IFunctionalSurface, IDataset, IGeoDataset
        Private ReadOnly m_ws As Workspace, m_path As String
        Private ReadOnly m_nodes As New List(Of G.Point), m_tris As New List(Of Integer())
        Private m_sr As G.ISpatialReference = New G.UnknownCoordinateSystem
        Private m_selected As New List(Of Tuple(Of G.Point, G.Point))

        Private Shared Function FileOf(path As String) As String
            Return If(File.Exists(path), path, If(File.Exists(path & ".tin"), path & ".tin", Nothing))
        End Function
        Friend Shared Function IsTinFile(path As String) As Boolean
            Dim f = FileOf(path)
            If f Is Nothing Then Return False
            Using r As New StreamReader(f)
                Return r.ReadLine()?.Trim() = "TIN"
            End Using
        End Function

        Private Sub New(ws As Workspace, path As String)
            m_ws = ws : m_path = path
        End Sub
        ''' <summary>Reads a TIN file (format at the top of this file).</summary>
        Friend Shared Function Load(ws As Workspace, path As String) As Tin
            If Not IsTinFile(path) Then Throw New FileNotFoundException("No TIN " & path)
            Dim t As New Tin(ws, FileOf(path)), inv = Globalization.CultureInfo.InvariantCulture
            Dim lines = File.ReadAllLines(t.m_path).Skip(1).Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#")).ToList()
            Dim i = 0
            While i < lines.Count
                Dim w = lines(i).Split({" "c, ControlChars.Tab}, 2, StringSplitOptions.RemoveEmptyEntries)
                i += 1
                Select Case w(0).ToUpperInvariant()
                    Case "PRJ" : t.m_sr = G.SpatialReferenceBase.FromWkt(w(1))
                    Case "NODES", "TRIANGLES"
                        For k = 1 To Integer.Parse(w(1))
                            Dim v = lines(i).Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                            i += 1
                            If w(0).ToUpperInvariant() = "NODES" Then
                                t.m_nodes.Add(New G.Point With {.X = Double.Parse(v(0), inv), .Y = Double.Parse(v(1), inv), .Z = Double.Parse(v(2), inv), .ZAware = True})
                            Else
                                t.m_tris.Add({Integer.Parse(v(0)), Integer.Parse(v(1)), Integer.Parse(v(2))})
                            End If
                        Next
                    Case Else : Throw New InvalidDataException("Unknown TIN line: " & lines(i - 1))
                End Select
            End While
            For Each n In t.m_nodes
                n.SpatialReference = t.m_sr
            Next
            Return t
        End Function

        Public ReadOnly Property Extent As G.IEnvelope Implements ITin.Extent, IGeoDataset.Extent
            Get
                Dim e As New G.Envelope With {.SpatialReference = m_sr}
                If m_nodes.Count > 0 Then e.PutCoords(m_nodes.Min(Function(p) p.X), m_nodes.Min(Function(p) p.Y), m_nodes.Max(Function(p) p.X), m_nodes.Max(Function(p) p.Y))
                Return e
            End Get
        End Property
        Public ReadOnly Property SpatialReference As G.ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return m_sr
            End Get
        End Property

        ''' <summary>The height on the plane of the triangle under (x, y); NaN off the TIN.</summary>
        Public Function Z(x As Double, y As Double) As Double Implements G.IFunctionalSurface.Z
            For Each t In m_tris
                Dim a = m_nodes(t(0)), b = m_nodes(t(1)), c = m_nodes(t(2))
                Dim d = (b.Y - c.Y) * (a.X - c.X) + (c.X - b.X) * (a.Y - c.Y)
                If d = 0 Then Continue For
                Dim l1 = ((b.Y - c.Y) * (x - c.X) + (c.X - b.X) * (y - c.Y)) / d
                Dim l2 = ((c.Y - a.Y) * (x - c.X) + (a.X - c.X) * (y - c.Y)) / d
                Dim l3 = 1 - l1 - l2
                Const eps = -0.000000001
                If l1 >= eps AndAlso l2 >= eps AndAlso l3 >= eps Then Return l1 * a.Z + l2 * b.Z + l3 * c.Z
            Next
            Return Double.NaN
        End Function

        Public Sub ClearSelection(kind As esriTinElementType) Implements ITinSelection.ClearSelection
            m_selected = New List(Of Tuple(Of G.Point, G.Point))
        End Sub
        ''' <summary>Adds to the selection the edges lying completely within the polygon, with passThrough also those crossing it.</summary>
        Public Sub SelectByArea(kind As esriTinElementType, area As G.IPolygon, passThrough As Boolean, p4 As Boolean, selection As esriTinSelectionType) Implements ITinSelection.SelectByArea
            Dim poly = G.Nts.ToNts(area), done As New HashSet(Of Long)
            For Each t In m_tris
                For k = 0 To 2
                    Dim i = Math.Min(t(k), t((k + 1) Mod 3)), j = Math.Max(t(k), t((k + 1) Mod 3))
                    If Not done.Add(CLng(i) * m_nodes.Count + j) Then Continue For
                    Dim seg = G.Nts.Factory.CreateLineString({New NG.Coordinate(m_nodes(i).X, m_nodes(i).Y), New NG.Coordinate(m_nodes(j).X, m_nodes(j).Y)})
                    If poly.Covers(seg) OrElse (passThrough AndAlso poly.Intersects(seg)) Then m_selected.Add(Tuple.Create(m_nodes(i), m_nodes(j)))
                Next
            Next
        End Sub
        Public Function GetSelection(kind As esriTinElementType) As IEnumTinEdge Implements ITinSelection.GetSelection
            Return New TinEdgeEnum(m_selected)
        End Function

        Public ReadOnly Property Name As String Implements IDataset.Name, IDataset.BrowseName
            Get
                Return Path.GetFileName(m_path)
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return m_ws
            End Get
        End Property
        Public ReadOnly Property CanDelete As Boolean Implements IDataset.CanDelete
            Get
                Return True
            End Get
        End Property
        Public Sub Delete() Implements IDataset.Delete
            File.Delete(m_path)
        End Sub
    End Class
End Namespace
