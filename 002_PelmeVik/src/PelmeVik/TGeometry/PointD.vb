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
''' The intersection of two segments a0-a1 and b0-b1: whether they meet (Exists) and where (Point;
''' for segments overlapping along one line, the first shared point along the longer one).
''' </summary>
Friend NotInheritable Class LineIntersection
	Public ReadOnly Exists As Boolean
	Public ReadOnly Point As PointD

	Private Sub New(exists As Boolean, point As PointD)
		Me.Exists = exists
		Me.Point = point
	End Sub

	Public Shared Function ResolveIntersection(a0 As PointD, a1 As PointD, b0 As PointD, b1 As PointD) As LineIntersection
		Return ResolveIntersection(a0, a1, b0, b1, 0.0#)
	End Function

	''' <summary>Points within epsilon of a segment count as on it.</summary>
	Public Shared Function ResolveIntersection(a0 As PointD, a1 As PointD, b0 As PointD, b1 As PointD, epsilon As Double) As LineIntersection
		' The direction vectors of both segments, and the vector from a0 to b0.
		Dim ax As Double = a1.X - a0.X
		Dim ay As Double = a1.Y - a0.Y
		Dim bx As Double = b1.X - b0.X
		Dim by As Double = b1.Y - b0.Y
		Dim cx As Double = b0.X - a0.X
		Dim cy As Double = b0.Y - a0.Y

		' The lengths of both segments.
		Dim la As Double = Math.Sqrt(ax * ax + ay * ay)
		Dim lb As Double = Math.Sqrt(bx * bx + by * by)

		' The cross product of the directions; (near) zero means the segments run parallel.
		Dim d As Double = ax * by - ay * bx

		If Math.Abs(d) > epsilon * Math.Max(la, lb) AndAlso d <> 0.0# Then
			' Crossing lines: a0 + t*a = b0 + u*b.
			Dim t As Double = (cx * by - cy * bx) / d
			Dim u As Double = (cx * ay - cy * ax) / d

			' Both parameters must fall on their segments, each widened by epsilon.
			Dim meet As Boolean = t >= -epsilon / la AndAlso t <= 1 + epsilon / la AndAlso u >= -epsilon / lb AndAlso u <= 1 + epsilon / lb

			Return New LineIntersection(meet, New PointD(a0.X + t * ax, a0.Y + t * ay))
		End If

		' Parallel: the longer segment is p0 + s*v (length l), the shorter one runs from q0 to q1.
		Dim p0 As PointD = a0
		Dim v As New PointD(ax, ay)
		Dim l As Double = la
		Dim q0 As PointD = b0
		Dim q1 As PointD = b1
		If lb > la Then
			p0 = b0
			v = New PointD(bx, by)
			l = lb
			q0 = a0
			q1 = a1
		End If

		' Both segments are single points: they meet where those points coincide.
		If l = 0.0# Then Return New LineIntersection(PointD.IsSameWithin(a0, b0, epsilon), a0)

		' The distances of the shorter segment's ends off the longer one's line.
		Dim off0 As Double = ((q0.X - p0.X) * v.Y - (q0.Y - p0.Y) * v.X) / l
		Dim off1 As Double = ((q1.X - p0.X) * v.Y - (q1.Y - p0.Y) * v.X) / l

		' The positions of those ends along the longer segment, as fractions of its length.
		Dim s0 As Double = ((q0.X - p0.X) * v.X + (q0.Y - p0.Y) * v.Y) / (l * l)
		Dim s1 As Double = ((q1.X - p0.X) * v.X + (q1.Y - p0.Y) * v.Y) / (l * l)

		' The shared stretch along the longer segment, from lo to hi.
		Dim lo As Double = Math.Max(Math.Min(s0, s1), 0.0#)
		Dim hi As Double = Math.Min(Math.Max(s0, s1), 1.0#)

		' They meet when both ends lie on the line and the stretch is not empty (each within epsilon).
		Dim meets As Boolean = Math.Abs(off0) <= epsilon AndAlso Math.Abs(off1) <= epsilon AndAlso lo <= hi + epsilon / l

		' The point is the first shared one along the longer segment.
		Dim first As Double = Math.Min(lo, 1.0#)
		Return New LineIntersection(meets, New PointD(p0.X + first * v.X, p0.Y + first * v.Y))
	End Function
End Class
End Namespace
