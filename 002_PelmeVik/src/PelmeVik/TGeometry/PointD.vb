Namespace PelmeVik.TGeometry
''' <summary>
''' A point in the plane; the default value is (0, 0).
''' </summary>
<Serializable>
Friend Structure PointD
	Public ReadOnly X As Double
	Public ReadOnly Y As Double

	Public Sub New(x As Double, y As Double)
		Me.X = x
		Me.Y = y
	End Sub

	''' <summary>True when both ordinates match exactly.</summary>
	Public Shared Function IsSameAs(a As PointD, b As PointD) As Boolean
		Return a.X = b.X AndAlso a.Y = b.Y
	End Function

	''' <summary>True when each ordinate differs by epsilon or less.</summary>
	Public Shared Function IsSameWithin(a As PointD, b As PointD, epsilon As Double) As Boolean
		Return Math.Abs(a.X - b.X) <= epsilon AndAlso Math.Abs(a.Y - b.Y) <= epsilon
	End Function
End Structure

''' <summary>
''' Where a point lies with respect to a directed segment.
''' </summary>
Friend Enum LineD_OutCode
	StartVertex
	EndVertex
	Left
	Right
	Inside
	Behind
	Ahead
End Enum

''' <summary>
''' The intersection of two segments a0-a1 and b0-b1: whether they meet (Exists), where (Point;
''' for segments overlapping along one line, the first shared point along the longer one), and
''' whether they run parallel.
''' </summary>
Friend NotInheritable Class LineIntersection
	Public ReadOnly Exists As Boolean
	Public ReadOnly Point As PointD
	Public ReadOnly Parallel As Boolean

	Private Sub New(exists As Boolean, point As PointD, parallel As Boolean)
		Me.Exists = exists
		Me.Point = point
		Me.Parallel = parallel
	End Sub

	Public Shared Function ResolveIntersection(a0 As PointD, a1 As PointD, b0 As PointD, b1 As PointD) As LineIntersection
		Return ResolveIntersection(a0, a1, b0, b1, 0.0#)
	End Function

	''' <summary>Points within epsilon of a segment count as on it.</summary>
	Public Shared Function ResolveIntersection(a0 As PointD, a1 As PointD, b0 As PointD, b1 As PointD, epsilon As Double) As LineIntersection
		Dim ax As Double = a1.X - a0.X, ay As Double = a1.Y - a0.Y, bx As Double = b1.X - b0.X, by As Double = b1.Y - b0.Y
		Dim cx As Double = b0.X - a0.X, cy As Double = b0.Y - a0.Y
		Dim la As Double = Math.Sqrt(ax * ax + ay * ay), lb As Double = Math.Sqrt(bx * bx + by * by)
		Dim d As Double = ax * by - ay * bx
		If Math.Abs(d) > epsilon * Math.Max(la, lb) AndAlso d <> 0.0# Then
			' Crossing lines: a0 + t*a = b0 + u*b; both parameters must fall on their segments.
			Dim t As Double = (cx * by - cy * bx) / d, u As Double = (cx * ay - cy * ax) / d
			Dim meet As Boolean = t >= -epsilon / la AndAlso t <= 1 + epsilon / la AndAlso u >= -epsilon / lb AndAlso u <= 1 + epsilon / lb
			Return New LineIntersection(meet, New PointD(a0.X + t * ax, a0.Y + t * ay), False)
		End If
		' Parallel: measure the shorter segment's ends along and off the longer one (p0 + s*v).
		Dim p0 As PointD = a0, v As New PointD(ax, ay), l As Double = la, q0 As PointD = b0, q1 As PointD = b1
		If lb > la Then p0 = b0 : v = New PointD(bx, by) : l = lb : q0 = a0 : q1 = a1
		If l = 0.0# Then Return New LineIntersection(PointD.IsSameWithin(a0, b0, epsilon), a0, True)
		Dim off0 As Double = ((q0.X - p0.X) * v.Y - (q0.Y - p0.Y) * v.X) / l, off1 As Double = ((q1.X - p0.X) * v.Y - (q1.Y - p0.Y) * v.X) / l
		Dim s0 As Double = ((q0.X - p0.X) * v.X + (q0.Y - p0.Y) * v.Y) / (l * l), s1 As Double = ((q1.X - p0.X) * v.X + (q1.Y - p0.Y) * v.Y) / (l * l)
		Dim lo As Double = Math.Max(Math.Min(s0, s1), 0.0#), hi As Double = Math.Min(Math.Max(s0, s1), 1.0#)
		Dim meets As Boolean = Math.Abs(off0) <= epsilon AndAlso Math.Abs(off1) <= epsilon AndAlso lo <= hi + epsilon / l
		Return New LineIntersection(meets, New PointD(p0.X + Math.Min(lo, 1.0#) * v.X, p0.Y + Math.Min(lo, 1.0#) * v.Y), True)
	End Function
End Class
End Namespace
