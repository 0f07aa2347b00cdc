Module ProfileSupport
    ''' <summary>
    ''' Builds a line from pP1 to one of the two points found by ET_PerpPoint. The perpendicular
    ''' always stands at pP1: with bFrom True the base is the first argument, with bFrom False it is
    ''' the second, and P1 goes into that slot both times. bFrom only reverses the direction the
    ''' angle is measured in, which swaps which end counts as Left. Returns Nothing on any error.
    ''' </summary>
    Public Function ET_PerpLine(ByVal pP1 As ESRI.ArcGIS.Geometry.IPoint, ByVal pP2 As ESRI.ArcGIS.Geometry.IPoint, ByVal sSide As String, ByVal dLen As Double,
                                Optional ByVal bFrom As Boolean = True) As ESRI.ArcGIS.Geometry.IPolyline
        'Purpose:   Given a point and a line, extend a perpendicular from that line on the given side
        '           equal to the distance given by the user.
        'Inputs:    pP1 = point
        '           pP2 = other end of line
        '           sSide = "Left" or "Right" of the line (The vb6 "Orientation" = "Left" and "Right")
        '           bFrom = True if pP1 is the end of the line, False if pP2 is the end of the line
        '           dLen = extend length as length or ("Distance" in vb6)
        'Returns:   A single perpendicular at a point on the given side of given length

        Try
            Dim P1 As dVertex
            Dim P2 As dVertex
            Dim dPerpPt1 As ET_DblPoint
            P1.x = pP1.X
            P1.y = pP1.Y
            P2.x = pP2.X
            P2.y = pP2.Y
            If bFrom Then
                'If pP1 is the beginning of the line; ie measuring from pP1 towards pP2
                'both sides of the perp are found so the correct one can be chosen
                '    based on whether left or right is selected
                dPerpPt1 = ET_PerpPoint(P1, P2, bFrom, dLen)
            Else
                'pP1 is at the end of the line; ie measuring from pP2 to pP1
                'both sides of the perp are found so the correct one can be chosen
                '    based on whether left or right is selected
                dPerpPt1 = ET_PerpPoint(P2, P1, bFrom, dLen)
            End If
            'create the line
            Dim pPtStart1 As ESRI.ArcGIS.Geometry.IPoint
            pPtStart1 = New ESRI.ArcGIS.Geometry.Point
            pPtStart1.PutCoords(dPerpPt1.x1, dPerpPt1.y1)
            Dim pPtStart2 As ESRI.ArcGIS.Geometry.IPoint
            pPtStart2 = New ESRI.ArcGIS.Geometry.Point
            pPtStart2.PutCoords(dPerpPt1.x2, dPerpPt1.y2)

            'choose the side of the perp based on whether left or right is selected
            Dim pLine As ESRI.ArcGIS.Geometry.IPolyline
            pLine = New ESRI.ArcGIS.Geometry.Polyline
            ' Any sSide other than "Right" or "Left" leaves the new polyline empty, and that empty
            ' line is returned.
            If sSide = "Right" Then
                pLine.FromPoint = pP1
                pLine.ToPoint = pPtStart2
            ElseIf sSide = "Left" Then
                pLine.FromPoint = pP1
                pLine.ToPoint = pPtStart1
            End If

            'return value
            ET_PerpLine = pLine
        Catch
            ET_PerpLine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns (x1,y1) on the left and (x2,y2) on the right of the direction p1 to p2, each dLen
    ''' from the base: p1 when bFrom is True, p2 otherwise. Example: p1 (0,0), p2 (0,10), bFrom
    ''' True, dLen 5 give an angle of 90, left (-5,0) and right (5,0), give or take rounding of the
    ''' cosine.
    ''' </summary>
    Public Function ET_PerpPoint(ByVal p1 As dVertex, ByVal p2 As dVertex, ByVal bFrom As Boolean, ByVal dLen As Double) As ET_DblPoint
        'Finds both sides of the perp so the correct one can be chosen
        '    based on whether left or right is selected
        Try
            Dim Angle, MinX, MinY As Double
            Dim TC1, TC2, MC1, MC2, RC2 As dVertex

            'A.  offset points to avoid maxed out single precision ranges:
            '    If a point has a value > 10^6, calculations will produce variable overflows!
            '    Save the coordinates offset adjustments to add back to the final Perp point
            MinX = Math.Min(p1.x, p2.x)
            MinY = Math.Min(p1.y, p2.y)
            ' After the shift the smaller coordinate on each axis is 0, e.g. (1000100, 2000000)
            ' and (1000110, 2000000) become (0,0) and (10,0). Rotating out and back cancels, so
            ' the shift does not move the result, it only keeps the values near zero.
            TC1.x = p1.x - MinX
            TC1.y = p1.y - MinY
            TC2.x = p2.x - MinX
            TC2.y = p2.y - MinY
            RC2.x = TC2.x   'RC2 will become the other end of the line
            RC2.y = TC1.y   '  so that the segment of the Perp
            '     is made perpendicular to the line RC2-TC1 which is parallel to TC2-TC1

            'B.  Find the angle of segment TC2-TC1
            Angle = ET_GetAngleVertex(TC1, TC2, True)

            'C.  Rotate RC2 so it is at the 90 degree angle and in proper direction from TC1
            If bFrom Then
                RC2.x = TC1.x
                RC2.y = TC1.y
            Else
                RC2.x = TC2.x
                RC2.y = TC2.y
            End If
            ' Rotating by -Angle lays the line along the +x axis, so a pure y offset from RC2 is
            ' perpendicular to it.
            RC2 = ET_RotatePoint(RC2, -Angle) 'rotate in opposite direction
            'D.  Build both ends of the perp, rotate them back and restore the offsets
            MC1.x = RC2.x
            ' +dLen in the rotated frame is counterclockwise of the line direction, i.e. the left
            ' side; MC2 at -dLen is the right side.
            MC1.y = RC2.y + dLen
            MC1 = ET_RotatePoint(MC1, Angle)
            ' The offsets go back on only after rotating back, since both rotations were done in
            ' the shifted frame.
            MC1.x = MC1.x + MinX
            MC1.y = MC1.y + MinY

            MC2.x = RC2.x
            MC2.y = RC2.y - dLen
            MC2 = ET_RotatePoint(MC2, Angle)
            MC2.x = MC2.x + MinX
            MC2.y = MC2.y + MinY


            With ET_PerpPoint
                .x1 = MC1.x
                .y1 = MC1.y
                .x2 = MC2.x
                .y2 = MC2.y
            End With
        Catch ex As Exception
            'leave default return value
        End Try
    End Function
    ''' <summary>
    ''' Counterclockwise rotation about (0,0) for a positive Angle in degrees; a negative Angle
    ''' turns clockwise. Example: (1,0) through 90 gives (0,1), with x left as a tiny rounding value
    ''' rather than an exact zero. An Angle of 0 returns p untouched and skips the trig.
    ''' </summary>
    Public Function ET_RotatePoint(ByVal p As dVertex, ByVal Angle As Double) As dVertex
        'Purpose:   Rotate P through Angle degrees (-)count Clockwise
        Try
            Dim sa, ca, rx, ry As Double
            If Not Angle = 0 Then
                'convert to radians and calculate
                sa = Math.Sin((Angle * Math.PI) / 180)
                ca = Math.Cos((Angle * Math.PI) / 180)
                rx = ca * p.x - sa * p.y
                ry = sa * p.x + ca * p.y
                'Return After
                ET_RotatePoint.x = rx
                ET_RotatePoint.y = ry
            Else
                'return before
                ET_RotatePoint = p
            End If
        Catch ex As Exception
            'leave default
        End Try
    End Function
    ''' <summary>
    ''' Polar form is counterclockwise from +x; bearing form is clockwise from +y. Both land in 0 to
    ''' under 360. Examples for p1 minus p0: (1,1) gives 45 either way; (-1,1) gives polar 135,
    ''' bearing 315; (1,-1) gives polar 315, bearing 135.
    ''' </summary>
    Public Function ET_GetAngleVertex(ByVal p0 As dVertex, ByVal p1 As dVertex, ByVal bPolar As Boolean) As Double
        'Purpose:   Calculate the degree angle from x-axis between points [line] 0 and 1
        '           Can return angle in degrees as Polar or Bearing form
        Dim dAngle, a, b, c As Double
        Dim v1 As dVertex
        Dim v2 As dVertex
        Try
            'get distance x and y from p0 to p1
            v1 = p0
            v2 = p1
            'difference between x's and y's
            v2.x = v2.x - v1.x
            v2.y = v2.y - v1.y
            v1.x = 0
            v1.y = 0
            'calculate the angle
            'If the angle lies in the first or third quadrant, use subtraction
            If (v2.x * v2.y) > 0 Then
                ' Atan of the absolute slope gives the reference angle from 0 to 90, which each
                ' branch places in its quadrant. x is nonzero here because the product is nonzero.
                a = Math.Atan(Math.Abs(v2.y / v2.x)) * (180 / Math.PI)
                If bPolar Then
                    If v2.y > 0 Then
                        dAngle = a
                    Else
                        dAngle = 180 + a
                    End If
                Else
                    If v2.y > 0 Then
                        dAngle = 90 - a
                    Else
                        dAngle = 90 - a + 180
                    End If
                End If
            ElseIf (v2.x * v2.y) < 0 Then
                'If the angle lies in the second or fourth quadrant, use addition
                a = Math.Atan(Math.Abs(v2.y / v2.x)) * (180 / Math.PI)
                If bPolar Then
                    If v2.y > 0 Then
                        dAngle = 180 - a
                    Else
                        dAngle = 360 - a
                    End If
                Else
                    If v2.y > 0 Then
                        dAngle = a + 270
                    Else
                        dAngle = a + 90
                    End If
                End If
                'On vertical lines, the slope is undefined
            ElseIf v2.x = 0 Then
                a = 0
                If v2.y > 0 Then
                    If bPolar Then
                        dAngle = a + 90
                    Else
                        dAngle = a + 0
                    End If
                Else
                    If bPolar Then
                        dAngle = a + 270
                    Else
                        dAngle = a + 180
                    End If
                End If
            ElseIf v2.y = 0 Then
                a = 0
                If v2.x > 0 Then
                    If bPolar Then
                        dAngle = a + 0
                    Else
                        dAngle = a + 90
                    End If
                Else
                    If bPolar Then
                        dAngle = a + 180
                    Else
                        dAngle = a + 270
                    End If
                End If
            End If
            ET_GetAngleVertex = dAngle

        Catch
            ET_GetAngleVertex = 0
        End Try
    End Function
End Module
