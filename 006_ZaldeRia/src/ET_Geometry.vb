#Region "Imports"
Imports System.Math
#End Region

Module ET_Geometry

    ' ----------------------------------------------------
    ' Procedure:sOffsetLine
    ' Purpose : Calculates the offset of a line
    ' ----------------------------------------------------
    Friend Function OffsetLine(ByVal p1 As ETPoint, ByVal p2 As ETPoint, ByVal dOffset As Double) As ETLine
        Dim dx1 As Double = p1.X
        Dim dx2 As Double = p2.X
        Dim dY1 As Double = p1.Y
        Dim dY2 As Double = p2.Y
        Try
            Dim dLen As Double = Math.Sqrt((dx1 - dx2) * (dx1 - dx2) + (dY1 - dY2) * (dY1 - dY2))
            ' Wenn ungleich Null ...
            If dLen > 0 Then
                ' The offset runs along the normal (dY, -dX) / length, so a positive dOffset moves
                ' to the right of p1 -> p2. Example: (0,0)-(10,0) with offset 2 gives
                ' (0,-2)-(10,-2).
                Dim dPax As Double = dx1 + dOffset * (dY2 - dY1) / dLen
                Dim dPay As Double = dY1 + dOffset * (dx1 - dx2) / dLen
                Dim dPbx As Double = dx2 + dOffset * (dY2 - dY1) / dLen
                Dim dPby As Double = dY2 + dOffset * (dx1 - dx2) / dLen

                ' Die Punkte erzeugen...
                Dim pPa As New ETPoint
                pPa.X = dPax
                pPa.Y = dPay
                Dim pPb As New ETPoint
                pPb.X = dPbx
                pPb.Y = dPby

                ' Die Linie erzeugen...
                Dim lineSeg As New ETLine
                lineSeg.P1 = pPa
                lineSeg.P2 = pPb

                Return lineSeg
            Else
                ' Wenn Null wird nichts geliefert...
                Return Nothing
            End If
        Catch ex As Exception
            ETLogs.ET_WriteLogEntry(Err.Description, "OffsetLine", False)
            Return Nothing
        End Try

    End Function
#Region "Smoothing Mode"
    Friend Function ET_PointLineDist(ByVal xPoint As Double, ByVal yPoint As Double, _
                      ByVal xStart As Double, ByVal yStart As Double, _
                      ByVal xEnd As Double, ByVal yEnd As Double) As Double
        'Return the distance in pixels hy to the closest point on line hnBase
        'where (xPoint, yPoint) is the x and y values for the mouse position
        Dim iLineLenSquared As Double
        iLineLenSquared = ET_CalcLineMagnitude(xStart, yStart, xEnd, yEnd)
        ' A degenerate segment returns the sentinel 9999, not a distance.
        If iLineLenSquared < 0.00000001 Then Return 9999
        Dim uPrime As Double
        ' This projects the point onto the segment: the dot product divided by the squared length.
        ' Example: (4,3) on (0,0)-(10,0) gives 0.4, closest (4,0), distance 3.
        uPrime = ((xPoint - xStart) * (xEnd - xStart) + _
                  (yPoint - yStart) * (yEnd - yStart)) / (iLineLenSquared * iLineLenSquared)
        Dim xClosest As Double, yClosest As Double
        ' Outside the segment the nearest endpoint distance is returned instead of the
        ' perpendicular.
        If uPrime < 0.000000001 Or uPrime > 1 Then
            'closest point is an endpoint
            Dim hy1 As Double, hy2 As Double
            hy1 = ET_CalcLineMagnitude(xPoint, yPoint, xStart, yStart)
            hy2 = ET_CalcLineMagnitude(xPoint, yPoint, xEnd, yEnd)
            If hy1 > hy2 Then Return hy2 Else Return hy1
        End If
        xClosest = xStart + uPrime * (xEnd - xStart)
        yClosest = yStart + uPrime * (yEnd - yStart)

        'The set of points on the line is the intersection of the segment from
        'the resultant point,closest to the input point, and the line to
        'the vertex that follows the one defined by the input point and the line
        'The set of all these points is given by
        'xR = xClosest + r * (xBAse - xClosest)
        'or
        'yR = yClosest + r * (yBase - yClosest)
        'for any scalar r
        'the minimum distance is the length of the perpendicular line from the
        'input point to the base line
        Return ET_CalcLineMagnitude(xPoint, yPoint, xClosest, yClosest)

    End Function
    Friend Function ET_CalcLineMagnitude(ByVal xStart As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        ET_CalcLineMagnitude = Sqrt((x2 - xStart) ^ 2 + (y2 - y1) ^ 2)
    End Function
    'bezier cubic method, take four points upper nodes
    Public Sub ET_Bezier(ByVal Pi() As ETPoint, ByRef Pc() As ETPoint)
        '   Given n control points, will produce nout points along the 
        '   bezier curve defined by the points.
        '   Nodes are returned in the array out_nodes.  
        '   Arrays should be passed starting at index 0    
        ' p left points
        ' pc new points
        Try
            Dim ptemp, mu, mum1 As Double
            Dim k, kn, nn, nkc As Integer
            Dim nn_mul, nk, blend As Double
            Dim usingindex As Integer
            kn = UBound(Pi)
            ' The caller sizes Pc. Its upper bound sets how many points are produced, and the ends
            ' are copied exactly from Pi.
            nn = UBound(Pc)
            '    Compute the initial and terminal control cPoints
            Pc(0) = New ETPoint(Pi(0).X, Pi(0).Y)
            For usingindex = 1 To nn - 1
                ' The parameter runs from 0 to 1 over the output points. Example: nn = 10,
                ' usingindex = 3 gives mu = 0.3.
                mu = CDbl(usingindex / nn)
                mum1 = 1.0# - mu
                nk = 1
                ' Starting from (1 - mu)^kn and dividing by mum1 each step yields the Bernstein
                ' powers without a second Pow call. Example: kn = 3, mu = 0.5 gives weights 1/8,
                ' 3/8, 3/8, 1/8.
                blend = mum1 ^ kn
                Pc(usingindex) = New ETPoint(0.0#, 0.0#)
                nn_mul = 1
                For k = 0 To kn
                    ptemp = nn_mul * nk * blend
                    Pc(usingindex) = New ETPoint(Pc(usingindex).X + Pi(k).X * ptemp, Pc(usingindex).Y + Pi(k).Y * ptemp)
                    nk = nk * mu
                    blend = blend / mum1
                    ' This turns nn_mul into the next binomial coefficient C(kn, k + 1).
                    nn_mul = nn_mul * (kn - k) / (k + 1)
                    If k = kn Then
                        ptemp = nn_mul * nk * blend
                        Pc(usingindex) = New ETPoint(Pc(usingindex).X + Pi(k).X * ptemp, Pc(usingindex).Y + Pi(k).Y * ptemp)
                        nk = nk * mu
                        blend = blend / mum1
                    End If
                Next k
            Next usingindex
            Pc(nn) = New ETPoint(Pi(kn).X, Pi(kn).Y)
        Catch ex As Exception
            Dim strInfo As String
            strInfo = Err.Description & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(strInfo, "ET_SmoothBZ", False)
        End Try

    End Sub 'BEZIER

    'B-spline cubic method,four points define curve,middle two points define curve
    Public Sub ET_B_Spline(ByVal in1() As ETPoint, ByVal degF As Integer, ByRef out1() As ETPoint)
        '   Accepts: "nodes, degF,out_degF             "
        Try
            Dim uu() As Double, NewU, u1, difference, sum As Double
            Dim NumIn, lastU, i, j, kN As Integer
            NumIn = UBound(in1)
            kN = UBound(out1)
            difference = 0.0000001
            ' This is the top knot value from ET_BS_Weight, so NewU sweeps the full knot range.
            ' Example: NumIn = 4, degF = 3 gives 3.
            sum = CDbl(NumIn - degF + 2)
            out1(0) = in1(0)
            For i = 1 To kN - 1
                u1 = CDbl(i / kN)
                NewU = u1 * sum
                If Math.Abs(NewU - CDbl(NumIn + degF - 2)) <= difference Then
                    out1(i) = in1(NumIn)
                Else
                    uu = ET_BS_Weight(NumIn, NewU, degF)
                    out1(i) = New ETPoint(0.0#, 0.0#)
                    For j = 0 To NumIn
                        out1(i) = New ETPoint(out1(i).X + uu(j) * in1(j).X, out1(i).Y + uu(j) * in1(j).Y)
                    Next j
                End If
            Next i
            out1(kN) = in1(NumIn)
        Catch ex As Exception
            Dim strInfo As String
            strInfo = Err.Description & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(strInfo, "ET_SmoothBS", False)
        End Try

    End Sub 'Bspline

    ' OWing to the specialization of this routine to splining, note that
    '   For "Degree" k the weight function has "order" k+1

    Friend Function ET_BS_Weight(ByVal numIn As Integer, ByVal ut As Double, ByVal k As Integer) As Double()
        Dim W1, W2, Y, Z, Dvsr As Double
        Dim kk() As Double
        Dim N(numIn + 1), NewkN() As Double
        Dim NewU As Double
        ReDim NewkN(numIn + 1)
        Dim pLast, G, Pb, q As Integer
        ReDim kk(numIn + k + 1)
        ' The knots are clamped: degree-many zeros, then 1, 2, ..., then a repeated top value.
        ' Example: numIn = 4, k = 3 gives 0,0,0,1,2,3,3,3,3.
        pLast = numIn + k + 1
        For G = q To pLast
            If G < k Then kk(G) = 0.0#
            If G >= k And G <= numIn Then kk(G) = G - k + 1
            If G > numIn Then kk(G) = numIn - k + 2
        Next G
        For G = 0 To numIn
            N(G) = 0.0#
            ' Each order-one basis is 1 only on the half-open span [kk(G), kk(G+1)), so at the
            ' last knot every basis is 0. This is why the last output point is copied from the
            ' input, not evaluated.
            If ut >= kk(G) And ut < kk(G + 1) Then N(G) = 1.0#
            If kk(G) = 0.0# And kk(G + 1) = 0.0# Then N(G) = 0.0#
        Next G
        ' The Cox-de Boor recursion raises the order one step per pass. N and NewkN have numIn + 2
        ' slots, so N(G + 1) exists when G = numIn.
        For Pb = 2 To k
            For G = 0 To numIn
                NewU = (ut - kk(G)) * N(G)
                Dvsr = kk(G + Pb - 1) - kk(G)
                ' Knot spans of zero length count as weight 0 instead of dividing by zero.
                If Dvsr = 0 Then
                    W1 = 0.0#
                Else
                    W1 = NewU / Dvsr
                End If

                Y = (kk(G + Pb) - ut) * N(G + 1)
                Z = kk(G + Pb) - kk(G + 1)
                If Z = 0 Then
                    W2 = 0.0#
                Else
                    W2 = Y / Z
                End If
                NewkN(G) = W1 + W2
            Next G
            For G = 0 To numIn
                N(G) = NewkN(G)
            Next G
        Next Pb
        Return NewkN
    End Function 'ET_BS_Weight

    'hyperbolic tension method,point with tension (default = 10)
    Public Sub ET_T_Spline(ByVal Pi() As ETPoint, ByVal VZ As Integer, ByRef Pc() As ETPoint)
        '   A "tension spline" code- see Cline, "Algorithms for Weighted 
        '   and Parametric Splines", SIAM J. Num. Anal., Vol 12,. pp. 
        '   465-491 (1975).
        Try

            Dim sdel, mu, mum1, s2, h As Double
            Dim j, k, nn, knout As Integer
            Dim im1, ip1 As Double
            Dim usingindex As Integer
            Dim AA() As ETPoint, Ht As Double, Hs, Hsp As Double
            knout = UBound(Pi)
            nn = UBound(Pc)
            AA = ET_T_Coef(Pi, knout + 1, CDbl(VZ))
            '      First Point
            Pc(0) = Pi(0)
            ' The input nodes are spaced evenly in the parameter: node j sits at j / knout.
            sdel = 1.0# / knout
            ' Exp overflows to infinity once VZ * sdel passes about 709, so high tension on few
            ' points yields non-finite output.
            h = Sinh(CDbl(VZ * sdel))
            ' VZ must be nonzero. Both s2 and the Sinh divisor h depend on it.
            s2 = 1.0# / VZ / VZ
            For usingindex = 1 To nn - 1
                Ht = CDbl(usingindex / nn)
                ' Clamping keeps j - 1 and j inside Pi at Ht near 1.
                j = CInt(Math.Floor(Ht * knout)) + 1
                If j > knout Then j = knout
                im1 = CDbl((j - 1) / knout)
                ip1 = CDbl(j / knout)
                mum1 = ip1 - Ht
                mu = Ht - im1
                Pc(usingindex) = New ETPoint()
                Pc(usingindex).X = AA(j - 1).X * s2 * Sinh(VZ * mum1) / h + _
                                  (Pi(j - 1).X - AA(j - 1).X * s2) * mum1 / sdel
                Pc(usingindex).X = Pc(usingindex).X + _
                                   AA(j).X * s2 * Sinh(VZ * mu) / h + _
                                   (Pi(j).X - AA(j).X * s2) * mu / sdel
                Pc(usingindex).Y = AA(j - 1).Y * s2 * Sinh(VZ * mum1) / h + _
                                    (Pi(j - 1).Y - AA(j - 1).Y * s2) * mum1 / sdel
                Pc(usingindex).Y = Pc(usingindex).Y + _
                                            AA(j).Y * s2 * Sinh(VZ * mu) / h + _
                                            (Pi(j).Y - AA(j).Y * s2) * mu / sdel
            Next usingindex
            '      The last point
            Pc(nn) = Pi(knout)
        Catch ex As Exception
            Dim strInfo As String
            strInfo = Err.Description & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(strInfo, "ET_SmoothTS", False)
        End Try

    End Sub 'Ten_spline

    Friend Function ET_T_Coef(ByVal Pi() As ETPoint, ByVal NPI As Integer, ByVal Z As Double) As ETPoint()
        Dim a() As Double, d() As Double
        Dim ff() As ETPoint, c() As Double, e() As Double, f As ETPoint
        Dim Pp() As ETPoint, h As Double
        Dim I As Integer
        '   NPI is number of input points
        Dim ss As Double, alpha As Double, beta As Double, ZS As Double, M As Double
        ReDim Pp(NPI - 1), ff(NPI - 1), a(NPI - 1), d(NPI - 1), e(NPI - 1)
        Try
            '    set up the tridiagonal system:
            '    a = diagonal, d = offdiagonal, e = right hand sides
            '    Discard endpoints
            For I = 0 To UBound(Pp)
                ' Start every coefficient at zero so entries the solver leaves unset, after an
                ' early exit or a zero pivot, stay at zero.
                Pp(I) = New ETPoint(0.0#, 0.0#)
            Next I
            '  Spline from nodes 1 to N'
            h = 1.0# / CDbl(NPI - 1)
            ZS = Z * h
            alpha = 1.0# / h - Z / Sinh(ZS)
            beta = Z * 2.0# * Cosh(ZS) / Sinh(ZS) - 2.0# / h
            For I = 1 To NPI - 2
                a(I) = alpha
                d(I) = beta
                e(I) = alpha
            Next I
            M = Z * Z / h
            For I = 1 To NPI - 2
                f = New ETPoint()
                ' The right-hand side is the second difference scaled by Z^2/h. Example: X values
                ' 0, 1, 4 give 2 * M.
                f.X = (Pi(I + 1).X - 2.0 * Pi(I).X + Pi(I - 1).X) * M
                f.Y = (Pi(I + 1).Y - 2.0 * Pi(I).Y + Pi(I - 1).Y) * M
                ff(I) = f
            Next I
            ET_TriDiag(a, d, e, ff, Pp, NPI - 2)
            ' The end coefficients are zero, so the curve has no tension term at the first and
            ' last node.
            Pp(0) = New ETPoint(0.0#, 0.0#) 'The dummy coefficients at 0 and M 
            Pp(NPI - 1) = New ETPoint(0.0#, 0.0#) 'are forced to zero
            Return Pp
        Catch ex As Exception
            Dim strInfo As String
            strInfo = Err.Description & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(strInfo, "ET_T_Coef", False)
            Return Nothing
        End Try

    End Function 'T_coef

    '/////////////////////////////////////////////////////////////////////////////
    '    Tridiagonal routines
    '//////////////////////////////////////////////////////////////////////////////
    Public Sub ET_TriDiag(ByVal a() As Double, ByVal b() As Double, _
                       ByVal c() As Double, ByVal ff() As ETPoint, _
                       ByRef s() As ETPoint, ByVal NPI_2 As Integer)
        Dim j, I As Integer
        Dim f, g() As Double
        ReDim g(NPI_2)
        Try
            ' The Thomas algorithm solves only rows 1 to NPI_2. With a zero first pivot nothing is
            ' solved and s keeps its incoming values.
            If b(1) = 0.0# Then
            Else
                f = b(1)
                s(1) = New ETPoint(ff(1).X / f, ff(1).Y / f)
                For I = 2 To NPI_2
                    g(I) = c(I - 1) / f
                    f = b(I) - a(I) * g(I)
                    ' A zero pivot stops the solve before back substitution, so s holds only
                    ' forward-eliminated values up to I - 1.
                    If f = 0.0# Then Exit Sub
                    s(I) = New ETPoint((ff(I).X - a(I) * s(I - 1).X) / f, (ff(I).Y - a(I) * s(I - 1).Y) / f)
                Next I
                ' Back substitution must run from the end backwards, because each row uses the
                ' already final row after it.
                For j = NPI_2 - 1 To 1 Step -1
                    s(j).X = s(j).X - g(j + 1) * s(j + 1).X
                    s(j).Y = s(j).Y - g(j + 1) * s(j + 1).Y
                Next
            End If
        Catch ex As Exception
            Dim strInfo As String
            strInfo = Err.Description & ETCommon.ET_GetVerString()
            ETLogs.ET_WriteLogEntry(strInfo, "ET_TriDiag", False)
        End Try

    End Sub
    Friend Function Cosh(ByVal Z As Double) As Double
        Cosh = (Math.Exp(Z) + Math.Exp(-Z)) / 2.0
    End Function

    Friend Function Sinh(ByVal Z As Double) As Double
        Sinh = (Math.Exp(Z) - Math.Exp(-Z)) / 2.0
    End Function
#End Region
    ' ---------------------------------------------------------------------------
    ' Procedure sDegreesToRadians
    ' Purpose   Converts an angle in degrees to an angle in radians
    ' ---------------------------------------------------------------------------
    Friend Function DegreesToRadians(ByVal dDeg As Double) As Double
        DegreesToRadians = (dDeg * Math.PI) / 180.0
    End Function

    ' ---------------------------------------------------------------------------
    ' Procedure sRadiansToDegrees
    ' Purpose   Converts an angle in radians to an angle in degrees
    ' ---------------------------------------------------------------------------
    Friend Function RadiansToDegrees(ByVal dRad As Double) As Double
        RadiansToDegrees = (dRad * 180.0) / Math.PI
    End Function

    ' ---------------------------------------------------------------------------
    ' Procedure sDegreesToXY
    ' Purpose   Using a base point, angle and radius, this routine will return an
    '           X and Y coordinate.  This is useful when drawing graphics like
    '           pie charts.
    Friend Function DegreesToXY(ByVal dX As Double, ByVal dY As Double, ByVal dAngle As Double, ByVal dRadius As Double) As ETPoint
        Dim dRadians As Double

        ' Create the return variable.
        DegreesToXY = New ETPoint

        ' Convert angle to radians.
        dRadians = DegreesToRadians(dAngle)

        ' Define the x/y values.
        DegreesToXY.X = Math.Cos(dRadians) * dRadius + dX
        ' Negating the angle makes positive angles turn clockwise in Y-up coordinates. Example:
        ' base (0,0), 90 degrees, radius 10 gives about (0,-10).
        DegreesToXY.Y = Math.Sin(-(dRadians)) * dRadius + dY

    End Function
    Friend Function ETRandom(ByVal mi As Integer, ByVal ma As Integer) As Integer

        Try
            ' One static instance is kept so calls in quick succession do not reuse a time-based
            ' seed.
            Static Random As Random = New Random
            ' The upper bound is exclusive, and mi = ma returns mi. If mi > ma, Next throws, the
            ' message box shows both values, and the function returns 0.
            Return Random.Next(mi, ma)
        Catch ex As Exception
            MsgBox(CStr(mi) + "==" + CStr(ma))

        End Try


    End Function
    Friend Function ETRandom01() As Double
        Static Random1 As Random = New Random
        ' The result lies in [0, 1).
        Return Random1.NextDouble
    End Function
    Friend Function Greater(ByVal x1 As Double, ByVal x2 As Double) As Double
        If x1 > x2 Then Return x1
        Return x2
    End Function
    Friend Function Smaller(ByVal x1 As Double, ByVal x2 As Double) As Double
        If x1 < x2 Then Return x1
        Return x2
    End Function

End Module
