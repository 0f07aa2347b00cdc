' Geometry helpers for TIN volume work: buffering with retries, 3D point and line distances, Z
' interpolation on the plane of a triangle, and pulling out a triangle's vertices. ET_HandleBuffer
' drives buffering by calling ET_HandleBufferSingle at slowly growing distances, using a step from
' ET_GetLittleNumber, and point inputs become true circles through ET_MakeCirclePolygon.
' ET_PointGetZ and ET_GetZFromTriangle solve the same plane equation, one from a packed string of
' three points and one from a polygon's first three vertices. Most functions catch their own
' errors and return Nothing or a fallback number instead of throwing.
Imports ESRI.ArcGIS.Geometry

Module ETVolumeTINSupport

    ''' <summary>
    ''' Tries up to six buffers and returns the first one that is not Nothing; a failed attempt
    ''' shows up as Nothing from ET_HandleBufferSingle, which has already logged it.
    ''' </summary>
    Friend Function ET_HandleBuffer(ByVal pGeom As IGeometry, ByVal dBufDist As Double, ByVal iPrec As Integer) As IPolygon4
        Try

            ' With iPrec = 3 the step is 0.0001, as long as the decimal sign parses.
            Dim dEpsilon As Double = ET_GetLittleNumber(iPrec)

            For i As Integer = 0 To 5
                ' The distance accumulates, so the attempts use d, d+e, d+3e, d+6e, d+10e and
                ' d+15e; the first try is always the exact requested distance.
                dBufDist = dBufDist + i * dEpsilon
                Dim pBufPoly As IPolygon4 = ET_HandleBufferSingle(pGeom, dBufDist)
                If Not pBufPoly Is Nothing Then
                    Return pBufPoly
                End If
            Next i


            ' All six attempts gave Nothing, so callers must handle a missing buffer.
            Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    Friend Function ET_HandleBufferSingle(ByVal pGeom As IGeometry, ByVal dBufDist As Double) As IPolygon4
        Try
            ' Points are built as one circular arc instead of going through the topological
            ' buffer.
            If pGeom.GeometryType = esriGeometryType.esriGeometryPoint Then
                Return ET_MakeCirclePolygon(pGeom, dBufDist)
            Else
                Dim tpToBuff As ITopologicalOperator2 = pGeom

                ' Any geometry that does not implement ITopologicalOperator2 fails this cast and
                ' is caught below.
                Return tpToBuff.Buffer(dBufDist)

            End If

        Catch ex As Exception
            ET_WriteLogEntry(Err.Description + "was here", "ET_B", False)
            ' Nothing here is the signal that makes ET_HandleBuffer retry with a larger distance.
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Builds "0", the decimal sign, iPrec zeros and then "1", so iPrec = 2 gives 0.001; zero or a
    ''' negative iPrec gives 0.1.
    ''' </summary>
    Friend Function ET_GetLittleNumber(ByVal iPrec As Integer) As Double
        Dim dSign As String = ET_GetDecimalSign()

        Dim sString As String = "0" + dSign

        Try
            For i As Integer = 0 To iPrec - 1
                sString = sString + "0"
            Next
            sString = sString + "1"
            ' The implicit String-to-Double conversion reads the text with the current culture, so
            ' the string is built with the sign returned by ET_GetDecimalSign.
            Dim dRes As Double = sString
            Return dRes

        Catch ex As Exception
            ' If the conversion fails, a fixed step of 0.00001 is used.
            Return 0.00001
        End Try
    End Function

    Friend Function ET_MakeCirclePolygon(ByVal pCP As ESRI.ArcGIS.Geometry.IPoint, ByVal dRadius As Double) As ESRI.ArcGIS.Geometry.IPolygon4
        Try

            Dim pConsArc As ESRI.ArcGIS.Geometry.IConstructCircularArc = New ESRI.ArcGIS.Geometry.CircularArc
            ' The last argument is isCCW = False, so the circle runs clockwise, the orientation
            ' ArcGIS uses for exterior rings.
            pConsArc.ConstructCircle(pCP, dRadius, False)

            Dim pSegColl As ESRI.ArcGIS.Geometry.ISegmentCollection = New ESRI.ArcGIS.Geometry.Polygon

            pSegColl.AddSegment(pConsArc)
            Return pSegColl

        Catch ex As Exception
            ET_WriteLogEntry(Err.Description + ET_GetVerString(), "ET_MakeCirclePolygon", False)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Straight 3D Euclidean distance; for example, (0,0,0) to (3,4,12) gives 13. Any exception
    ''' gives 0.
    ''' </summary>
    Public Function ET_PointZDistance(ByVal tp1 As IPoint, ByVal tp2 As IPoint) As Double
        Try

            Dim dx As Double
            Dim dy As Double
            Dim dz As Double
            Dim sum0 As Double
            Dim sum As Double

            Dim x1 As Double = tp1.X
            Dim y1 As Double = tp1.Y
            Dim z1 As Double
            Dim zAwareObject As IZAware = tp1
            ' A point that is not Z-aware counts as z = 0, so its stored Z is ignored.
            If zAwareObject.ZAware Then
                z1 = tp1.Z
            Else
                z1 = 0.0
            End If

            Dim x2 As Double = tp2.X
            Dim y2 As Double = tp2.Y
            Dim z2 As Double
            zAwareObject = tp2
            If zAwareObject.ZAware Then
                z2 = tp2.Z
            Else
                z2 = 0.0
            End If

            dx = x2 - x1
            dy = y2 - y1
            dz = z2 - z1
            sum0 = dx * dx + dy * dy + dz * dz
            sum = Math.Sqrt(sum0)
            Return sum

        Catch
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Distance from tp0 to the infinite line through tp1 and tp2, not to the segment, because k is
    ''' never clamped. Z is read from all three points even when bZ is False and is only zeroed
    ''' afterwards.
    ''' </summary>
    Public Function ET_PointLineZDistance(ByVal tp0 As IPoint, ByVal tp1 As IPoint, ByVal tp2 As IPoint, Optional ByVal bZ As Boolean = True) As Double

        Try
            Dim x0 As Double = tp0.X
            Dim y0 As Double = tp0.Y
            Dim z0 As Double = tp0.Z

            Dim x1 As Double = tp1.X
            Dim y1 As Double = tp1.Y
            Dim z1 As Double = tp1.Z

            Dim x2 As Double = tp2.X
            Dim y2 As Double = tp2.Y
            Dim z2 As Double = tp2.Z

            If bZ = False Then
                z0 = 0.0
                z1 = 0.0
                z2 = 0.0
            End If


            Dim dx As Double = x2 - x1
            Dim dy As Double = y2 - y1
            Dim dz As Double = z2 - z1

            Dim sum As Double = dx * dx + dy * dy + dz * dz

            ' When tp1 and tp2 coincide there is no line, and the result is 0, not the distance to
            ' that point.
            If sum = 0 Then
                Return 0.0
            End If

            ' k projects tp0 onto the line direction. Example: tp0 = (5,1,0), tp1 = (0,0,0), tp2 =
            ' (2,0,0) gives sum 4, UP -10 and k -2.5; the x term cancels and the result is 1, even
            ' though the foot lies beyond tp2.
            Dim UP As Double = dx * (x1 - x0) + dy * (y1 - y0) + dz * (z1 - z0)
            Dim k As Double = UP / sum

            Dim kwadrat As Double = (x1 - x0 - dx * k) * (x1 - x0 - dx * k) + (y1 - y0 - dy * k) * (y1 - y0 - dy * k) + (z1 - z0 - dz * k) * (z1 - z0 - dz * k)

            Return Math.Sqrt(kwadrat)

        Catch
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' pString holds three points separated by "^", each written as "x|y|z". The result is the Z of
    ''' the plane through them at pPoint's XY. Parsing uses implicit culture-dependent conversion.
    ''' </summary>
    Public Function ET_PointGetZ(ByVal pPoint As IPoint, ByVal pString As String) As Double
        Dim z0 As Double
        Try
            Dim x As Double = pPoint.X
            Dim y As Double = pPoint.Y

            Dim sArray() As String
            sArray = Split(pString, "^")

            Dim sFirstPoint As String = sArray(0)
            Dim sSecondPoint As String = sArray(1)
            Dim sThirdPoint As String = sArray(2)

            Dim tsArr() As String

            tsArr = Split(sFirstPoint, "|", 3)
            Dim x0 As Double = tsArr(0)
            Dim y0 As Double = tsArr(1)
            z0 = tsArr(2)

            tsArr = Split(sSecondPoint, "|", 3)
            Dim x1 As Double = tsArr(0)
            Dim y1 As Double = tsArr(1)
            Dim z1 As Double = tsArr(2)

            tsArr = Split(sThirdPoint, "|", 3)
            Dim x2 As Double = tsArr(0)
            Dim y2 As Double = tsArr(1)
            Dim z2 As Double = tsArr(2)

            ' When the first two points share X, the first and third points swap places so that
            ' dx1 can be nonzero; this is done only once.
            If x1 = x0 Then
                tsArr = Split(sThirdPoint, "|", 3)
                x0 = tsArr(0)
                y0 = tsArr(1)
                z0 = tsArr(2)

                tsArr = Split(sFirstPoint, "|", 3)
                x2 = tsArr(0)
                y2 = tsArr(1)
                z2 = tsArr(2)

            End If


            Dim dx1 As Double = x1 - x0
            Dim dy1 As Double = y1 - y0
            Dim dz1 As Double = z1 - z0

            Dim dx2 As Double = x2 - x0
            Dim dy2 As Double = y2 - y0
            Dim dz2 As Double = z2 - z0

            Dim dx3 As Double = x2 - x1
            Dim dy3 As Double = y2 - y1
            Dim dz3 As Double = z2 - z1

            ' The check catches dx1 = 0 or three points that lie on one line in XY, and returns z0
            ' instead of dividing by zero; after a swap, z0 is the third point's Z.
            If dx1 * (dy1 * dx2 - dy2 * dx1) = 0.0 Or dy1 * dx2 - dy2 * dx1 = 0.0 Then
                Return z0
            End If

            ' Example: (0,0,0), (1,0,1) and (0,1,2) give a determinant of -1, A = 1, B = 2 and C =
            ' 0, so z = x + 2y.
            Dim A As Double = (dz1 * (dy1 * dx2 - dy2 * dx1) - dy1 * (dz1 * dx2 - dz2 * dx1)) / (dx1 * (dy1 * dx2 - dy2 * dx1))
            Dim B As Double = (dz1 * dx2 - dz2 * dx1) / (dy1 * dx2 - dy2 * dx1)
            Dim C As Double = z0 - A * x0 - B * y0

            Return A * x + B * y + C

        Catch
            'Return z of the first element in string
            Return z0
        End Try
    End Function

    'Based
    'http://mathforum.org/library/drmath/view/63863.html
    Public Function ET_GetZFromTriangle(ByVal pPoint As IPoint, ByVal pPolygon As IPolygon) As Double
        ' Same plane fit as ET_PointGetZ, but reading vertices 0 to 2 of the polygon. If an error
        ' comes after the first vertex is read, its Z, or the Z set by a rotation, is returned.
        Dim dz0 As Double
        Try

            Dim dpX As Double = pPoint.X
            Dim dpY As Double = pPoint.Y

            Dim pPointColl As IPointCollection = pPolygon

            Dim dx0 As Double = pPointColl.Point(0).X
            Dim dy0 As Double = pPointColl.Point(0).Y
            dz0 = pPointColl.Point(0).Z

            Dim dx1 As Double = pPointColl.Point(1).X
            Dim dy1 As Double = pPointColl.Point(1).Y
            Dim dz1 As Double = pPointColl.Point(1).Z

            Dim dx2 As Double = pPointColl.Point(2).X
            Dim dy2 As Double = pPointColl.Point(2).Y
            Dim dz2 As Double = pPointColl.Point(2).Z

            'Sprawdzenie czy przez przypadek punkty nie sa w jnej linii
            If dx1 = dx0 Then
                dx0 = pPointColl.Point(1).X
                dy0 = pPointColl.Point(1).Y
                dz0 = pPointColl.Point(1).Z

                dx1 = pPointColl.Point(2).X
                dy1 = pPointColl.Point(2).Y
                dz1 = pPointColl.Point(2).Z

                dx2 = pPointColl.Point(0).X
                dy2 = pPointColl.Point(0).Y
                dz2 = pPointColl.Point(0).Z


                ' A second rotation to order 2, 0, 1 is tried if the first one still leaves equal
                ' X values; if all three share X, the degenerate check below returns dz0.
                If dx1 = dx0 Then
                    dx0 = pPointColl.Point(2).X
                    dy0 = pPointColl.Point(2).Y
                    dz0 = pPointColl.Point(2).Z

                    dx1 = pPointColl.Point(0).X
                    dy1 = pPointColl.Point(0).Y
                    dz1 = pPointColl.Point(0).Z

                    dx2 = pPointColl.Point(1).X
                    dy2 = pPointColl.Point(1).Y
                    dz2 = pPointColl.Point(1).Z

                End If

            End If

            Dim ddx1 As Double = dx1 - dx0
            Dim ddy1 As Double = dy1 - dy0
            Dim ddz1 As Double = dz1 - dz0

            Dim ddx2 As Double = dx2 - dx0
            Dim ddy2 As Double = dy2 - dy0
            Dim ddz2 As Double = dz2 - dz0

            Dim ddx3 As Double = dx2 - dx1
            Dim ddy3 As Double = dy2 - dy1
            Dim ddz3 As Double = dz2 - dz1

            ' Guards against vertical or collinear triangles in XY before the divisions.
            If ddx1 * (ddy1 * ddx2 - ddy2 * ddx1) = 0.0 Or ddy1 * ddx2 - ddy2 * ddx1 = 0.0 Then
                Return dz0
            End If

            Dim A As Double = (ddz1 * (ddy1 * ddx2 - ddy2 * ddx1) - ddy1 * (ddz1 * ddx2 - ddz2 * ddx1)) / (ddx1 * (ddy1 * ddx2 - ddy2 * ddx1))
            Dim B As Double = (ddz1 * ddx2 - ddz2 * ddx1) / (ddy1 * ddx2 - ddy2 * ddx1)
            Dim C As Double = dz0 - A * dx0 - B * dy0

            Return A * dpX + B * dpY + C

        Catch
            Return dz0
        End Try
    End Function

    ''' <summary>
    ''' Centroid in XY of the first three vertices; the new point gets no Z. Fewer than three
    ''' vertices ends in Nothing.
    ''' </summary>
    Public Function ET_GetTriangleCenter(ByVal pTri As IPolygon) As IPoint
        Try
            Dim dX As Double
            Dim dY As Double
            Dim pPointColl As IPointCollection = pTri

            Dim pTempPoint As IPoint
            Dim pFirstPoint As IPoint = pPointColl.Point(0)
            Dim pSecondPoint As IPoint = pPointColl.Point(1)
            Dim pThirdPoint As IPoint = pPointColl.Point(2)

            ' Example: vertices (0,0), (3,0) and (0,3) give (1,1).
            dX = (pFirstPoint.X + pSecondPoint.X + pThirdPoint.X) / 3
            dY = (pFirstPoint.Y + pSecondPoint.Y + pThirdPoint.Y) / 3

            pTempPoint = New ESRI.ArcGIS.Geometry.Point
            pTempPoint.PutCoords(dX, dY)

            Return pTempPoint
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies only vertices 0 to 2 into a new multipoint, so a closing vertex that repeats the
    ''' first one is left out.
    ''' </summary>
    Public Function ET_TriangleAsPointColl(ByVal pTri As IPolygon) As IPointCollection
        Try
            Dim pFirstPoint As IPoint
            Dim pSecondPoint As IPoint
            Dim pThirdPoint As IPoint

            Dim pPointColl As IPointCollection = pTri
            pFirstPoint = pPointColl.Point(0)
            pSecondPoint = pPointColl.Point(1)
            pThirdPoint = pPointColl.Point(2)

            Dim pTriMPointColl As IPointCollection
            pTriMPointColl = New ESRI.ArcGIS.Geometry.Multipoint

            pTriMPointColl.AddPoint(pFirstPoint)
            pTriMPointColl.AddPoint(pSecondPoint)
            pTriMPointColl.AddPoint(pThirdPoint)

            Return pTriMPointColl
        Catch
            Return Nothing
        End Try
    End Function

End Module
