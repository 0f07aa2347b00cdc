' Holds one profile layer's drawing style, made of a name, a line, a fill and a symbol, and
' renders profile data with it onto a GDI+ Graphics. Each drawing method first checks the visible
' flag. Apart from DrawPathInter, they build geometry in data units (station across, height up)
' and map it to the device through the caller's trMatrix. DrawBars and DrawLines overwrite the
' shared line and fill with the style of the graphDefinition whose pField matches a point's
' pCategory, then put the saved values back, so the same objects serve every point. Each method
' wraps its work in a Try whose Catch is empty, so any exception ends that call without reaching
' the caller.
Namespace ZalsaZo
Public Class profileSymbology
    Protected _name, _type As String
    Protected _line As BaseLine
    Protected _fill As Fill
    Protected _symbol As Symbol
    ''' <summary>
    ''' _visible starts True in both constructors, while _labelPoints and _layerSymbol start False;
    ''' layerSymbol is handed to the symbol when intersection points are drawn.
    ''' </summary>
    Protected _visible, _labelPoints, _layerSymbol As Boolean

    ''' <summary>
    ''' Leaves line, fill and symbol as Nothing, so they must be set through the properties before
    ''' the drawing methods that use them are called.
    ''' </summary>
    Public Sub New(ByVal name As String)
        _name = name
        _visible = True
    End Sub

    ''' <summary>
    ''' symbol is still unset here, and DrawPoints, DrawBars, DrawLines and the intersection label
    ''' and point methods all call into it.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal line As BaseLine, ByVal fill As Fill)
        _name = name
        _line = line
        _fill = fill
        _visible = True
    End Sub

#Region "Properties"
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property Type() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
        End Set
    End Property

    Public Property line() As BaseLine
        Get
            Return _line
        End Get
        Set(ByVal value As BaseLine)
            _line = value
        End Set
    End Property

    Public Property fill() As Fill
        Get
            Return _fill
        End Get
        Set(ByVal value As Fill)
            _fill = value
        End Set
    End Property

    Public Property symbol() As Symbol
        Get
            Return _symbol
        End Get
        Set(ByVal value As Symbol)
            _symbol = value
        End Set
    End Property

    Public Property visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    Public Property labelPoints() As Boolean
        Get
            Return _labelPoints
        End Get
        Set(ByVal value As Boolean)
            _labelPoints = value
        End Set
    End Property

    Public Property layerSymbol() As Boolean
        Get
            Return _layerSymbol
        End Get
        Set(ByVal value As Boolean)
            _layerSymbol = value
        End Set
    End Property
#End Region

#Region "Drawing Methods"
    ''' <summary>
    ''' Drawing is left entirely to the symbol; this layer's line and fill play no part, and the
    ''' arguments pass through unchanged.
    ''' </summary>
    Public Sub DrawPoints(ByVal g As Graphics, ByRef pointList As List(Of sPoint), ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then
                _symbol.DrawPoints(g, pointList, symCategories, trMatrix, chartBase)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub DrawBars(ByVal g As Graphics, ByRef pointList As List(Of sPoint),
                        ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then
                Dim pHeight As Single
                ' Reset to 10 at each point, so a point without a matching category takes the
                ' default width.
                Dim barWidth As Single = 10
                ' Walks the list backwards, so the first point is drawn last and lies on top
                ' wherever bars overlap.
                For i As Integer = pointList.Count - 1 To 0 Step -1
                    barWidth = 10
                    Dim pointRecord As sPoint = pointList.Item(i)
                    'Record current symbol so as to restore it later
                    Dim pColor As Color = _fill.pColor
                    Dim pType As fillType = _fill.pType
                    Dim lineColor As Color = _line.color
                    Dim lineWidth As Single = _line.width
                    If pointRecord.pCategory <> String.Empty Then
                        Dim Field As String = pointRecord.pCategory
                        ' The loop does not stop at a match, so when pField values repeat, the
                        ' last matching category wins; for example, pSize 4 gives a bar 8 device
                        ' units wide.
                        For Each pointCategory As graphDefinition In symCategories
                            If pointCategory.pField = Field Then
                                barWidth = pointCategory.pSize * 2
                                _fill.pColor = pointCategory.pColor
                                ' Category bars are always solid, with pColor2 as a 1-wide
                                ' outline, whatever fill type the layer has.
                                _fill.pType = fillType.Solid
                                _line.color = pointCategory.pColor2
                                _line.width = 1
                            End If
                        Next
                    End If
                    If barWidth > 0 Then
                        Dim grPath As New Drawing2D.GraphicsPath
                        Dim pHeightTmp, bHeightTmp As Single
                        ' A height equal to dNoData falls back to chartBase, so a bar with one
                        ' missing end runs to the base of the chart.
                        If pointRecord.pHeight <> dNoData Then pHeightTmp = pointRecord.pHeight Else pHeightTmp = chartBase
                        If pointRecord.bHeight <> dNoData Then bHeightTmp = pointRecord.bHeight Else bHeightTmp = chartBase
                        grPath.AddLine(pointRecord.Station, pHeightTmp, pointRecord.Station, bHeightTmp)
                        grPath.Transform(trMatrix)
                        ' Measured after the transform, in device units, from the pHeight end to
                        ' the bHeight end, so the rectangle starts at PathPoints(0) and spans the
                        ' transformed line.
                        pHeight = grPath.PathPoints(1).Y - grPath.PathPoints(0).Y
                        Dim rect As RectangleF
                        Dim drawBar As Boolean = True
                        If pHeight <> 0 Then
                            ' Centred on the station: with X at 100 and barWidth 10, the bar runs
                            ' from 95 to 105.
                            rect = New RectangleF((grPath.PathPoints(0).X - barWidth / 2), grPath.PathPoints(0).Y, _
                                                    barWidth, pHeight)
                        ElseIf pointRecord.pHeight = dNoData And pointRecord.bHeight = dNoData Then
                            ' With both heights missing, both ends sit on chartBase, and a
                            ' barWidth square centred on that point marks the station instead.
                            rect = New RectangleF((grPath.PathPoints(0).X - barWidth / 2), (grPath.PathPoints(0).Y - barWidth / 2), barWidth, barWidth)
                        Else 'Probably points coincide
                            drawBar = False
                        End If
                        grPath.Dispose()
                        If drawBar Then
                            _fill.Draw(g, rect)
                            _line.Draw(g, rect)
                        End If
                        ' The saved style goes back after each bar, so category colours and widths
                        ' never reach the next point, and barWidth is reset there.
                        _fill.pColor = pColor
                        _fill.pType = pType
                        _line.color = lineColor
                        _line.width = lineWidth
                    End If
                Next
                ' Labels are drawn after every bar, so no bar covers them.
                _symbol.DrawLabels(g, pointList, symCategories, trMatrix, chartBase)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub DrawLines(ByVal g As Graphics, ByRef pointList As List(Of sPoint),
                         ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then
                ' Saved once and restored after each point, so a category's colour, width and
                ' style apply only to that point.
                Dim lineColor As Color = _line.color
                Dim lineWidth As Single = _line.width
                Dim style As Drawing2D.DashStyle = _line.style
                ' Reverse order as in DrawBars, so earlier stations end up on top.
                For i As Integer = pointList.Count - 1 To 0 Step -1
                    Dim pointRecord As sPoint = pointList.Item(i)
                    ' The inner Try/Finally puts the saved style back even when one station fails;
                    ' the exception then reaches the outer Catch, which ends the whole loop.
                    Try
                    If pointRecord.pCategory <> String.Empty Then
                        Dim Field As String = pointRecord.pCategory
                        For Each pointCategory As graphDefinition In symCategories
                            If pointCategory.pField = Field Then
                                _line.color = pointCategory.pColor
                                _line.width = pointCategory.pSize
                                ' A category's line type is turned into a dash style through
                                ' profileHelper.getDashStyle.
                                _line.style = profileHelper.getDashStyle(pointCategory.lineType)
                            End If
                        Next
                    End If
                    ' A width of zero or less, whether from a category or the layer's own line,
                    ' skips the station.
                    If _line.width > 0 Then
                        Dim grPath As New Drawing2D.GraphicsPath
                        Dim pHeightTmp, bHeightTmp As Single
                        If pointRecord.pHeight <> dNoData Then pHeightTmp = pointRecord.pHeight Else pHeightTmp = chartBase
                        If pointRecord.bHeight <> dNoData Then bHeightTmp = pointRecord.bHeight Else bHeightTmp = chartBase
                        grPath.AddLine(pointRecord.Station, pHeightTmp, pointRecord.Station, bHeightTmp)
                        grPath.Transform(trMatrix)
                        ' Unlike DrawBars, the zero test here uses heights in data units, before
                        ' any transform.
                        Dim pHeight As Single = pHeightTmp - bHeightTmp
                        Dim grPathFinal As New Drawing2D.GraphicsPath
                        Dim drawPath As Boolean = True
                        If pHeight <> 0 Then
                            grPathFinal.AddPath(grPath, False)
                        Else
                            If pointRecord.pHeight = dNoData And pointRecord.bHeight = dNoData Then
                                ' With both heights missing, both ends lie on chartBase, so a
                                ' vertical stroke as long as the line width is drawn centred
                                ' there; width 4 runs from Y - 2 to Y + 2.
                                grPathFinal.AddLine(grPath.PathPoints(0).X, grPath.PathPoints(0).Y - _line.width / 2,
                                                    grPath.PathPoints(1).X, grPath.PathPoints(1).Y + _line.width / 2)
                            Else
                                drawPath = False
                            End If
                        End If
                        If drawPath Then _line.Draw(g, grPathFinal)
                        grPathFinal.Dispose()
                        grPath.Dispose()
                    End If
                    Finally
                        _line.color = lineColor
                        _line.width = lineWidth
                        _line.style = style
                    End Try
                Next
                _line.color = lineColor
                _line.width = lineWidth
                _line.style = style
                ' Labels come after all lines so they stay visible.
                _symbol.DrawLabels(g, pointList, symCategories, trMatrix, chartBase)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' trMatrix is not applied, so grPath is drawn with the layer's line in whatever coordinates it
    ''' already holds.
    ''' </summary>
    Public Sub DrawPathInter(ByVal g As Graphics, ByRef grPath As Drawing2D.GraphicsPath, ByRef trMatrix As Drawing2D.Matrix)
        Try
            If visible Then
                line.Draw(g, grPath)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Intersection labels are left to the symbol's DrawLineLabels, with the same transform and
    ''' base.
    ''' </summary>
    Public Sub DrawLabelInter(ByVal g As Graphics, ByRef pointList As List(Of sInter), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then
                symbol.DrawLineLabels(g, pointList, trMatrix, chartBase)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub DrawPointInter(ByVal g As Graphics, ByRef lRecord As sInter, ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then
                'Draw symbol for Intersection Point
                symbol.DrawInterPoint(g, lRecord, trMatrix, chartBase, layerSymbol)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Styles the line from application settings and picks a colour by matching Description exactly
    ''' and case-sensitively; text other than the three known values keeps the previous colour and
    ''' draws no segment.
    ''' </summary>
    Public Sub DrawVisibility(ByVal g As Graphics, ByRef vSegment As sVisibility, ByRef trMatrix As Drawing2D.Matrix)
        Try
            If visible Then
                Dim grPath As Drawing2D.GraphicsPath
                grPath = New Drawing2D.GraphicsPath()
                ' pList is in data units and is mapped to the device by the transform before
                ' drawing.
                grPath.AddLines(vSegment.pList.ToArray)
                grPath.Transform(trMatrix)
                line.width = My.Settings.VisLineWidth
                line.style = profileHelper.getDashStyle(My.Settings.VisLineStyle)
                If vSegment.Description = "Visible" Then
                    line.color = My.Settings.VisColorVisible
                    line.Draw(g, grPath)
                ElseIf vSegment.Description = "Invisible" Then
                    line.color = My.Settings.VisColorInvisible
                    line.Draw(g, grPath)
                ElseIf vSegment.Description = "NoData" Then
                    ' NoData still sets its colour, and the breaklines below then use that colour.
                    line.color = My.Settings.VisColorNoData
                    'Do not draw No_Data
                End If
                ' Breaklines reuse whichever colour was chosen above, at width 1.
                If My.Settings.VisDrawBreaklines Then
                    'Draw vertical breaks
                    Dim grPath2 As New Drawing2D.GraphicsPath
                    ' AndAlso keeps Count from being read when vList is Nothing, and at least two
                    ' points are needed to form a line.
                    If Not vSegment.vList Is Nothing AndAlso vSegment.vList.Count > 1 Then
                        grPath2.AddLines(vSegment.vList.ToArray)
                        grPath2.Transform(trMatrix)
                        line.width = 1
                        line.Draw(g, grPath2)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Draws a surface profile: the fill between the profile and chartBase, the line, and, when the
    ''' symbol is visible, verticals, markers and labels at the points whose Type flags are all
    ''' enabled in verticalVisible, pointVisible and labelVisible. A no-data height (-1000000000)
    ''' drops the outline to chartBase, as the layout drawing does. profileType is not used.
    ''' </summary>
    Public Sub DrawProfile(ByVal g As Graphics, ByRef pointList As List(Of profPoint), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single, ByVal profileType As String)
        Try
            ' Fewer than two points give no outline or area, so nothing is drawn.
            If Not visible OrElse pointList Is Nothing OrElse pointList.Count < 2 Then Exit Sub
            Dim pts As New List(Of PointF)
            Dim prevNoData As Boolean = False
            ' prevNoData lets a run of missing points add a drop to chartBase once at its start
            ' and a rise once at its end; stations 0, 10, 20 and 30 with heights 5, none, none, 7
            ' give (0,5), (0,base), (10,base), (20,base), (30,base), (30,7).
            For i As Integer = 0 To pointList.Count - 1
                Dim p As profPoint = pointList(i)
                If p.Height = dNoData Then
                    ' i > 0 excludes the first point, which has no earlier station to drop from.
                    If i > 0 And Not prevNoData Then pts.Add(New PointF(pointList(i - 1).Station, chartBase))
                    pts.Add(New PointF(p.Station, chartBase))
                    prevNoData = True
                Else
                    If prevNoData Then pts.Add(New PointF(p.Station, chartBase))
                    pts.Add(New PointF(p.Station, p.Height))
                    prevNoData = False
                End If
            Next
            Using area As New Drawing2D.GraphicsPath, outline As New Drawing2D.GraphicsPath
                area.AddLines(pts.ToArray)
                ' Closes the area along chartBase from the last station back to the first, so the
                ' fill lies between the profile and the base.
                area.AddLine(pts(pts.Count - 1).X, chartBase, pts(0).X, chartBase)
                area.CloseFigure()
                area.Transform(trMatrix)
                outline.AddLines(pts.ToArray)
                outline.Transform(trMatrix)
                ' Fill is optional and skipped when Nothing, but line is used without a check.
                If Not _fill Is Nothing Then _fill.Draw(g, area)
                _line.Draw(g, outline)
            End Using
            If _symbol Is Nothing OrElse Not _symbol.visible Then Exit Sub
            ' labelPrecision 2 gives the format "F2", so 12.3456 becomes 12.35, with the decimal
            ' separator following the current culture.
            Dim sFormat As String = "F" & _symbol.labelPrecision.ToString
            For Each p As profPoint In pointList
                ' Points with no flag set get no vertical, marker or label.
                If p.Type = profPoint.kData.NotSet Then Continue For
                ' xy(0) is the profile point, or chartBase when the height is missing, and xy(1)
                ' is its foot on chartBase; TransformPoints rewrites the array in place into
                ' device coordinates.
                Dim xy() As PointF = {New PointF(p.Station, If(p.Height = dNoData, chartBase, p.Height)), New PointF(p.Station, chartBase)}
                trMatrix.TransformPoints(xy)
                ' The mask test passes only when every flag in p.Type is also enabled, so a point
                ' flagged Minimum Or Maximum draws nothing when only Minimum is enabled.
                If (p.Type And _symbol.verticalVisible) = p.Type AndAlso Not _symbol.Vertical Is Nothing Then _symbol.Vertical.Draw(g, xy)
                ' The marker position is rounded to whole device units by CInt.
                If (p.Type And _symbol.pointVisible) = p.Type Then _symbol.Draw(g, New Point(CInt(xy(0).X), CInt(xy(0).Y)))
                If (p.Type And _symbol.labelVisible) = p.Type Then
                    Dim sLBL As String = p.Height.ToString(sFormat)
                    ' Minimum takes precedence over Maximum, as in the layout drawing.
                    If p.Height = dNoData Then
                        sLBL = "No Data"
                    ElseIf (p.Type And profPoint.kData.Minimum) = profPoint.kData.Minimum Then
                        sLBL = "Min:" + sLBL
                    ElseIf (p.Type And profPoint.kData.Maximum) = profPoint.kData.Maximum Then
                        sLBL = "Max:" + sLBL
                    End If
                    ' The label is anchored at the transformed profile point, so a missing height
                    ' puts "No Data" on chartBase.
                    _symbol.DrawLabelText(g, xy(0).X, xy(0).Y, sLBL)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region
End Class
End Namespace
