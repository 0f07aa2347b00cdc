Imports System.Globalization
Imports AppCore

Namespace PelmeVik.TGeometry
''' <summary>
''' Class which defines a single line segment.
''' </summary>
<Serializable>
Friend Structure LineD

	''' <summary>
	''' Empty LineD Value
	''' </summary>
	Public Shared ReadOnly Empty As LineD

	''' <summary>
	''' The Start <see cref="PointD"/> of the <c>LineD</c>.
	''' </summary>
	Public ReadOnly Start As PointD

	''' <summary>
	''' The End <see cref="PointD"/> of the <c>LineD</c>.
	''' </summary>
	Public ReadOnly [End] As PointD

	''' <summary>
	''' Creates a line from a start point and an end point.
	''' </summary>
	''' <param name="startPt">The start <c>Pos</c>.</param>
	''' <param name="endPt">The end <c>Pos</c>.</param>
	Public Sub New(startPt As PointD, endPt As PointD)
		Start = startPt
		[End] = endPt
	End Sub

	''' <summary>
	''' Vector (dX,dY) from Start=(X0,Y0) to End=(X1,Y1).
	''' </summary>
	Public ReadOnly Property Vector As PointD
		Get
			Return New PointD([End].X - Start.X, [End].Y - Start.Y)
		End Get
	End Property

	''' <summary>
	''' Polar anti-clockwise angle.
	''' </summary>
	''' <remarks>The angle (in radians) that the line makes with a horizontal ray pointing right from Start.</remarks>
	Public ReadOnly Property Angle As Double
		Get
			Dim dX As Double = [End].X - Start.X
			Dim dY As Double = [End].Y - Start.Y
			' Atan2 returns radians in (-π, π]; (0,0)-(0,1) gives π/2, (0,0)-(-1,0) gives π, and a
			' zero-length line gives 0.
			Return Math.Atan2(dY, dX)
		End Get
	End Property

	''' <summary>
	''' Inverse slope dx/dy (i.e. the gradient if x and y are swapped.)
	''' </summary>
	''' <remarks>If Start.Y = End.Y the returned value is <c>Double.MaxValue</c>.</remarks>
	Public ReadOnly Property InverseSlope As Double
		Get
			Dim dY As Double = [End].Y - Start.Y
			' Note that dY == 0 -> run parallel to X axis.
			If dY <> 0 Then
				Dim dX As Double = [End].X - Start.X
				Return (dX / dY)
			End If
			' Double.MaxValue is a sentinel, not infinity; callers must compare against it.
			' Example: (0,0)-(4,2) gives 2.
			Return Double.MaxValue
		End Get
	End Property

	''' <summary>
	''' The length of the line.
	''' </summary>
	Public ReadOnly Property Length As Double
		Get
			Dim dX As Double = [End].X - Start.X
			Dim dY As Double = [End].Y - Start.Y
			Return Math.Sqrt(dX * dX + dY * dY)
		End Get
	End Property

	''' <summary>
	''' The square of length of the line.
	''' Useful when comparing relative distances of lines.
	''' </summary>
	Public ReadOnly Property LengthSquared As Double
		Get
			Dim dX As Double = [End].X - Start.X
			Dim dY As Double = [End].Y - Start.Y
			' Skips the square root; sorting by this gives the same order as Length.
			Return (dX * dX + dY * dY)
		End Get
	End Property

	''' <summary>
	''' The gradient of the line (=dy/dx).
	''' </summary>
	''' <remarks>
	''' The result has no meaning if End.X = Start.X (x-values the same); in that case the
	''' returned value will equal <c>Double.MaxValue</c>.
	''' </remarks>
	Public ReadOnly Property Slope As Double
		Get
			Dim dX As Double = [End].X - Start.X
			If dX <> 0 Then
				Return (([End].Y - Start.Y) / dX)
			End If
			' Same sentinel for vertical lines. Example: (0,0)-(4,2) gives 0.5.
			Return Double.MaxValue
		End Get
	End Property

	' Returns TRUE if two lines have the same end points
	Public Shared Operator =(line1 As LineD, line2 As LineD) As Boolean
		' Comparison is exact and direction-sensitive: A-B and B-A are different lines.
		Return line1.IsSameAs(line2)
	End Operator

	' Returns TRUE if two lines have different start or end points.
	Public Shared Operator <>(line1 As LineD, line2 As LineD) As Boolean
		Return Not line1.IsSameAs(line2)
	End Operator

	''' <summary>
	''' Returns true if the specified object has equal value to this instance.
	''' </summary>
	''' <param name="obj">The Object to be tested.</param>
	Public Overloads Overrides Function Equals(obj As Object) As Boolean
		' Nothing and boxed values of other types are unequal; matching uses the same exact test
		' as =.
		If obj Is Nothing OrElse TypeOf obj IsNot LineD Then Return False
		Return IsSameAs(DirectCast(obj, LineD))
	End Function

	''' <summary>
	''' Returns TRUE if the line has equal end points and orientation as <i>this</i> line.
	''' </summary>
	''' <param name="line"></param>
	Public Function IsSameAs(line As LineD) As Boolean
		If Not PointD.IsSameAs(Start, line.Start) OrElse Not PointD.IsSameAs([End], line.[End]) Then Return False
		Return True
	End Function

	''' <summary>
	''' Returns true if the specified <c>LineD</c> has equal end points and orientation.
	''' </summary>
	''' <param name="value1">The first <c>LineD</c> instance to test.</param>
	''' <param name="value2">The second <c>LineD</c> instance to test.</param>
	Public Shared Function IsSameAs(value1 As LineD, value2 As LineD) As Boolean
		Return value1.IsSameAs(value2)
	End Function

	''' <summary>
	''' Returns true if the specified <c>LineD</c> has equal end points and orientation
	''' within the given tolerance.
	''' </summary>
	''' <param name="value1">The first <c>LineD</c> instance to test.</param>
	''' <param name="value2">The second <c>LineD</c> instance to test.</param>
	''' <param name="epsilon">If both lines are within epsilon of each other they are considered equal.</param>
	Public Shared Function IsSameWithin(value1 As LineD, value2 As LineD, epsilon As Double) As Boolean
		' Tolerance applies to Start-Start and End-End pairs only, so a reversed line is never
		' within epsilon of the original unless its ends coincide.
		Return PointD.IsSameWithin(value1.Start, value2.Start, epsilon) AndAlso PointD.IsSameWithin(value1.[End], value2.[End], epsilon)
	End Function

	''' <summary>
	''' Returns the squared shortest distance from a vertex to this line segment.
	''' </summary>
	''' <param name="vertex">The vertex (point).</param>
	''' <remarks>
	''' The lines are treated as infinitely narrow line segments.
	''' </remarks>
	Public Function SquaredDistanceTo(vertex As PointD) As Double
		' Exact endpoint matches return 0 without the projection arithmetic.
		If PointD.IsSameAs(vertex, Start) OrElse PointD.IsSameAs(vertex, [End]) Then Return 0.0#

		Dim x0 As Double = Start.X, y0 As Double = Start.Y,
			  xv As Double = [End].X - x0, yv As Double = [End].Y - y0

		' A zero-length segment skips the projection and measures to Start.
		If xv <> 0.0# OrElse yv <> 0.0# Then
			' t is the projection of vertex onto the segment as a fraction of its length; t <= 0
			' keeps Start, t > 1 snaps to End. Example: segment (0,0)-(4,0) and vertex (2,3) give
			' t = 0.5, foot (2,0), result 9; vertex (6,1) gives t = 1.5, End, result 5.
			Dim t = ((vertex.X - x0) * xv + (vertex.Y - y0) * yv) / (xv * xv + yv * yv)
			If t > 1.0# Then
				x0 = [End].X
				y0 = [End].Y
			ElseIf t > 0.0# Then
				x0 += t * xv
				y0 += t * yv
			End If
		End If

		Dim dx As Double = (vertex.X - x0)
		Dim dy As Double = (vertex.Y - y0)

		Return dx * dx + dy * dy
	End Function

	''' <summary>
	''' Gets the Y-Ordinal on the line at the specified X-ordinal.
	''' </summary>
	''' <param name="x">The X-ordinal value.</param>
	Public Function GetYAtX(x As Double) As Double
		' The result is not limited to the segment; an x outside its X range extrapolates along
		' the infinite line. Example: (0,0)-(4,2) at x = 2 gives 1, at x = 8 gives 4.
		Dim dX As Double = [End].X - Start.X

		' The line is parallel to the y-axis; infinity.
		If dX = 0 Then Return Double.MaxValue

		' Endpoint values return the stored ordinate exactly instead of an interpolated, possibly
		' rounded one.
		If x = Start.X Then Return Start.Y

		If x = [End].X Then Return [End].Y

		Return (Start.Y + ((x - Start.X) * ([End].Y - Start.Y) / dX))
	End Function

	''' <summary>
	''' Gets the X-Ordinal on the line at the specified Y-ordinal.
	''' </summary>
	''' <param name="y">The Y-ordinal value.</param>
	Public Function GetXAtY(y As Double) As Double
		' Like GetYAtX: unclamped, and Double.MaxValue marks a horizontal line.
		Dim dY As Double = [End].Y - Start.Y

		' The line is parallel to the x-axis; infinity.
		If dY = 0 Then Return Double.MaxValue

		If y = Start.Y Then Return Start.X

		If y = [End].Y Then Return [End].X

		Return (Start.X + ((y - Start.Y) * ([End].X - Start.X) / dY))
	End Function

	''' <summary>
	''' Gets the intersection of this instance with the specified segment. 
	''' </summary>
	Public Function Intersect(cLine As LineD) As LineIntersection
		Return LineIntersection.ResolveIntersection(Start, [End], cLine.Start, cLine.[End])
	End Function

	''' <summary>
	''' Gets the intersection of this instance with the specified segment. 
	''' </summary>
	''' <param name="cLine">The specified <c>LineD</c> to test for intersection.</param>
	''' <param name="epsilon">The allowable epsilon tolerance.</param>
	Public Function Intersect(cLine As LineD, epsilon As Double) As LineIntersection
		Return LineIntersection.ResolveIntersection(Start, [End], cLine.Start, cLine.[End], epsilon)
	End Function

	''' <summary>
	''' Returns the point on the infinite line through this segment that is closest
	''' to the specified point.
	''' </summary>
	''' <param name="point">The point location.</param>
	''' <returns></returns>
	Public Function ClosestPointTo(point As PointD) As PointD
		If PointD.IsSameAs(point, Start) Then Return Start
		If PointD.IsSameAs(point, [End]) Then Return [End]

		Dim x0 As Double = Start.X, y0 As Double = Start.Y,
			  dx As Double = [End].X - x0, dy As Double = [End].Y - y0

		' A zero-length segment has no direction and would divide by zero below, so Start is
		' returned.
		If dx = 0.0# AndAlso dy = 0.0# Then Return Start

		' t is not clamped, so the result may lie beyond either end, unlike SquaredDistanceTo.
		' Example: segment (0,0)-(4,0) and point (6,1) give (6,0).
		Dim t As Double = ((point.X - x0) * dx + (point.Y - y0) * dy) / (dx * dx + dy * dy)
		Return New PointD(x0 + t * dx, y0 + t * dy)
	End Function

	''' <summary>
	''' Gets the position of a point with respect to this line.
	''' </summary>
	''' <param name="pt">Point to resolve the position.</param>
	Public Function GetPositionCode(pt As PointD) As LineD_OutCode
		Dim dX As Double = (pt.X - Start.X)
		Dim dY As Double = (pt.Y - Start.Y)

		' Vertex tests run first, so a point on an end is never reported as Left, Right or Inside.
		If dX = 0.0# AndAlso dY = 0.0# Then Return LineD_OutCode.StartVertex

		Dim dXVertEnd As Double = (pt.X - [End].X)
		Dim dYVertEnd As Double = (pt.Y - [End].Y)

		If dXVertEnd = 0.0# AndAlso dYVertEnd = 0.0# Then Return LineD_OutCode.EndVertex

		' The Vector Product of segment vertex_start-start with vertex_start-end.
		' Left - Positive Result
		' Right - Negative Result
		Dim vectorProduct = (([End].X - Start.X) * dY - dX * ([End].Y - Start.Y))

		' Example: segment (0,0)-(1,0) and pt (0,1) give 1*1 - 0*0 = 1, so Left; with Y pointing
		' up, Left is the anticlockwise side.
		If vectorProduct > 0.0# Then Return LineD_OutCode.Left

		If vectorProduct < 0.0# Then Return LineD_OutCode.Right

		' On line, but not on a vertex
		If dX * dXVertEnd <= 0.0# AndAlso dY * dYVertEnd <= 0.0# Then Return LineD_OutCode.Inside

		' pt is on the line; but direction outside line?
		If ([End].X - Start.X) * dX < 0.0# OrElse ([End].Y - Start.Y) * dY < 0.0# Then Return LineD_OutCode.Behind

		' Reached only for points on the line beyond End, in the segment's direction on both axes.
		Return LineD_OutCode.Ahead
	End Function

	''' <summary>
	''' Gets the position of a point with respect to this line.
	''' </summary>
	''' <param name="pt">Point to resolve the position.</param>
	''' <param name="epsilon">The tolerance of the lines.</param>
	Public Function GetPositionCode(pt As PointD, epsilon As Double) As LineD_OutCode
		Dim dX As Double = (pt.X - Start.X)
		Dim dY As Double = (pt.Y - Start.Y)

		If Math.Abs(dX) <= epsilon AndAlso Math.Abs(dY) <= epsilon Then Return LineD_OutCode.StartVertex

		Dim dXVertEnd As Double = (pt.X - [End].X)
		Dim dYVertEnd As Double = (pt.Y - [End].Y)

		If Math.Abs(dXVertEnd) <= epsilon AndAlso Math.Abs(dYVertEnd) <= epsilon Then Return LineD_OutCode.EndVertex

		' The Vector Product of segment vertex_start-start with vertex_start-end.
		' Left - Positive Result
		' Right - Negative Result
		Dim vectorProduct = (([End].X - Start.X) * dY - dX * ([End].Y - Start.Y))
		' The cross product grows with segment length, so epsilon is scaled by the segment's
		' |dX|+|dY|. Example: segment (0,0)-(3,4) with epsilon 0.01 gives a side threshold of
		' 0.07.
		Dim termWiseEpsilon As Double = (epsilon * (Math.Abs([End].X - Start.X) + Math.Abs([End].Y - Start.Y)))

		If vectorProduct > termWiseEpsilon Then Return LineD_OutCode.Left

		If vectorProduct < -termWiseEpsilon Then Return LineD_OutCode.Right

		' On line, but not on a vertex
		If dX * dXVertEnd <= 0.0# OrElse Math.Abs(dX) <= epsilon OrElse Math.Abs(dXVertEnd) <= epsilon Then
			' An axis counts as between the vertices if the two offsets have opposite signs or
			' either lies within epsilon of a vertex; both axes must pass.
			If dY * dYVertEnd <= 0.0# OrElse Math.Abs(dY) <= epsilon OrElse Math.Abs(dYVertEnd) <= epsilon Then
				Return LineD_OutCode.Inside
			End If
		End If

		' pt is on the line; but direction outside line?
		If ([End].X - Start.X) * dX < 0.0# OrElse ([End].Y - Start.Y) * dY < 0.0# Then
			Return LineD_OutCode.Behind
		Else
			Return LineD_OutCode.Ahead
		End If
	End Function

	''' <summary>
	''' Gets the region of a point with respect to this line, without testing the side.
	''' </summary>
	''' <param name="pt">Point to resolve the region.</param>
	Public Function GetRegionCode(pt As PointD) As LineD_OutCode
		' No cross product is taken, so a point off the line but inside the segment's bounding box
		' is Inside. Example: segment (0,0)-(4,4) and pt (1,3) give products -3 and -3, so Inside.
		Dim dX As Double = (pt.X - Start.X)
		Dim dY As Double = (pt.Y - Start.Y)

		If dX = 0.0# AndAlso dY = 0.0# Then Return LineD_OutCode.StartVertex

		Dim dXVertEnd As Double = (pt.X - [End].X)
		Dim dYVertEnd As Double = (pt.Y - [End].Y)

		If dXVertEnd = 0.0# AndAlso dYVertEnd = 0.0# Then Return LineD_OutCode.EndVertex

		' Between the vertices
		If dX * dXVertEnd <= 0.0# AndAlso dY * dYVertEnd <= 0.0# Then Return LineD_OutCode.Inside

		' Behind means pt lies against the segment direction from Start on at least one axis;
		' everything else falls to Ahead, including points beside the bounding box.
		If ([End].X - Start.X) * dX < 0.0# OrElse ([End].Y - Start.Y) * dY < 0.0# Then Return LineD_OutCode.Behind

		Return LineD_OutCode.Ahead
	End Function

	''' <summary>
	''' Gets the region of a point with respect to this line, without testing the side.
	''' </summary>
	''' <param name="pt">Point to resolve the region.</param>
	''' <param name="epsilon">The tolerance of the lines.</param>
	Public Function GetRegionCode(pt As PointD, epsilon As Double) As LineD_OutCode
		Dim dX As Double = (pt.X - Start.X)
		Dim dY As Double = (pt.Y - Start.Y)

		' Same tolerance rules as the epsilon GetPositionCode, without the side test.
		If Math.Abs(dX) <= epsilon AndAlso Math.Abs(dY) <= epsilon Then Return LineD_OutCode.StartVertex

		Dim dXVertEnd As Double = (pt.X - [End].X)
		Dim dYVertEnd As Double = (pt.Y - [End].Y)

		If Math.Abs(dXVertEnd) <= epsilon AndAlso Math.Abs(dYVertEnd) <= epsilon Then Return LineD_OutCode.EndVertex

		' Between the vertices
		If dX * dXVertEnd <= 0.0# OrElse Math.Abs(dX) <= epsilon OrElse Math.Abs(dXVertEnd) <= epsilon Then
			If dY * dYVertEnd <= 0.0# OrElse Math.Abs(dY) <= epsilon OrElse Math.Abs(dYVertEnd) <= epsilon Then
				Return LineD_OutCode.Inside
			End If
		End If

		If ([End].X - Start.X) * dX < 0.0# OrElse ([End].Y - Start.Y) * dY < 0.0# Then
			Return LineD_OutCode.Behind
		Else
			Return LineD_OutCode.Ahead
		End If
	End Function

	''' <summary>
	''' Returns The reverse line of this line.
	''' </summary>
	Public Function Reversed() As LineD
		' Swaps the ends, so the result compares unequal to this line unless Start and End are the
		' same point.
		Return New LineD([End], Start)
	End Function

	''' <summary>
	''' Overrides the <see cref="ToString()" /> method.
	''' </summary>
	Public Overrides Function ToString() As String
		' The format string comes from the embedded resources and is given four arguments in the
		' order Start.X, Start.Y, End.X, End.Y; InvariantCulture keeps the decimal separator fixed
		' whatever the user's locale.
		Dim temp As String = String.Format(CultureInfo.InvariantCulture, EmbeddedResources.GetString(1334), Start.X, Start.Y, [End].X, [End].Y)
		Return temp
	End Function

End Structure
End Namespace
