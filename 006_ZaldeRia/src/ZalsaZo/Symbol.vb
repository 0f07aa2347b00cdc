' Describes a chart marker's style and its label settings, and draws markers and labels onto a
' GDI+ Graphics. The style covers shape, half-size, fill, border and smoothing. Callers pass
' points in chart units, with Station as X and a height as Y, and each method maps them to device
' coordinates through trMatrix; every method but hitTest puts heights equal to dNoData at
' chartBase. MakePath builds the marker around the origin, and the draw methods place it by
' translating the Graphics and then restoring its transform. Labels are placed beside the device
' point using the ones digit of labelPosition. The public drawing methods catch any exception and
' return silently, so one failure ends the rest of that call.
Imports ZaldeRia.ZalsaZo
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports System
Imports System.Collections.Generic
Imports ZaldeRia.GenericClass
Imports System.IO.Compression
Imports System.Windows.Forms.Application
Imports VB = Microsoft.VisualBasic

Namespace ZalsaZo
''' <summary>
''' The drawing methods work on this instance's own fields. Category matching inside DrawPoints and
''' DrawLabels writes straight into _type, _size, _fill and _border, so a Symbol reused elsewhere
''' carries the last matched category's style into later calls.
''' </summary>
Public Class Symbol
    Private _border As BaseLine
    Private _fill As Fill
    ''' <summary>
    ''' _size is the marker's half-width in device units, because MakePath uses it as the radius:
    ''' the default 7 gives a marker 14 units wide. It is also the gap between a point and its
    ''' label.
    ''' </summary>
    Private _size As Single
    Private _type As symbolType
    Private _pointVisible As Integer

    Private _labelFont As Font
    Private _labelColor As Color
    Private _labelBackground As Color
    Private _labelBorder As Color
    ''' <summary>
    ''' Number of decimals DrawLabelPoints uses when it formats a height as label text.
    ''' </summary>
    Private _labelPrecision As Integer
    ''' <summary>
    ''' When True, each label gets a box filled with labelBackground and outlined with labelBorder,
    ''' sized to the measured text.
    ''' </summary>
    Private _labelBackDisplay As Boolean
    ''' <summary>
    ''' Zero hides labels. DrawPoints, DrawLabels and DrawLineLabels show labels for any nonzero
    ''' value, DrawInterPoint needs a value above zero, and DrawLabelPoints ignores this field.
    ''' </summary>
    Private _labelVisible As Integer
    ''' <summary>
    ''' Matters only when a point matches a category: True keeps the point's Description, False uses
    ''' the category's pLabel.
    ''' </summary>
    Private _labelFromName As Boolean
    ''' <summary>
    ''' Holds two digits. The ones digit picks a cell of a 3x3 grid around the point: 1–3 above, 4–6
    ''' level, 7–9 below; 1/4/7 left, 2/5/8 centered, 3/6/9 right. DrawLineLabels reads the tens
    ''' digit to choose the line's start (0), midpoint (1) or end (2); for example, 13 puts the
    ''' label above-right of each line's midpoint.
    ''' </summary>
    Private _labelPosition As Integer

    ''' <summary>
    ''' The constructors do not create _vertical, so it stays Nothing until Vertical is assigned.
    ''' </summary>
    Private _vertical As BaseLine
    Private _verticalVisible As Integer
    Private _visible As Boolean
    ''' <summary>
    ''' When True, each drawing call switches the Graphics to HighQuality smoothing and restores the
    ''' caller's mode at the end.
    ''' </summary>
    Private _isAntiAlias As Boolean

    ''' <summary>
    ''' Shared defaults read by the constructor. Because the fields are Shared, changing one affects
    ''' Symbols constructed afterwards, while existing Symbols keep the size and smoothing values
    ''' copied into them. dInit is the only per-instance member.
    ''' </summary>
    Public Structure sDefault
        Public Shared dSize As Single = 7.0F
        Public Shared dPenWidth As Single = 1.0F
        Public Shared dFillColor As Color = Color.Red
        Public Shared dFillBrush As Brush
        Public Shared dFillType As fillType = fillType.Solid
        Public Shared dType As symbolType = symbolType.Square
        Public Shared dIsAntiAlias As Boolean = True
        Public Shared dIsVisible As Boolean = True
        Public Shared dIsBorderVisible As Boolean = True
        Public Shared dBorderColor As Color = Color.Red
        Public dInit As Boolean
    End Structure

    ''' <summary>
    ''' Uses a red circle, not sDefault.dType or dFillColor.
    ''' </summary>
    Public Sub New()
        Me.New(symbolType.Circle, Color.Red)
    End Sub

    ''' <summary>
    ''' Border and fill both take the given color, so a new Symbol is a marker filled and outlined
    ''' in one color. The constructor sets no label font or label visibility: labels stay hidden
    ''' (labelVisible 0), and labelFont must be assigned before any label is drawn, since
    ''' MeasureString throws on a Nothing font and the enclosing Try then ends that draw call.
    ''' </summary>
    Public Sub New(ByVal type As symbolType, ByVal color As Color)
        Try
            Me._size = sDefault.dSize
            Me._type = type
            Me._isAntiAlias = sDefault.dIsAntiAlias
            '-----------------------------------------------------------------------------create a default border class
            Me._border = New BaseLine(color, sDefault.dPenWidth, sDefault.dIsBorderVisible)
            '-----------------------------------------------------------------------------create a default fill class
            Me._fill = New Fill(color, sDefault.dFillBrush, sDefault.dFillType)
            '-------------------------------------------------------------------set default labelling components
            Me._labelFromName = True
            ' In the ones-digit grid, 3 is the above-right cell; the tens digit 0 makes
            ' DrawLineLabels anchor labels to each line's first point.
            Me._labelPosition = 3 'top right
            '-------------------------------------------------set default verticals and related components
            Me._verticalVisible = 1
        Catch ex As Exception
            ' If creating the BaseLine or Fill throws, the object is still returned and the
            ' remaining fields keep their type defaults, so _border or _fill may be Nothing.
            Exit Sub
        End Try
    End Sub

    Public Property Border() As BaseLine
        Get
            Return Me._border
        End Get
        Set(ByVal Value As BaseLine)
            Me._border = Value
        End Set
    End Property

    Public Property Fill() As Fill
        Get
            Return Me._fill
        End Get
        Set(ByVal Value As Fill)
            Me._fill = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by MakePath on every draw; DrawPoints and DrawLabels overwrite it when a point matches
    ''' a category.
    ''' </summary>
    Public Property Size() As Single
        Get
            Return Me._size
        End Get
        Set(ByVal Value As Single)
            Me._size = Value
        End Set
    End Property

    ''' <summary>
    ''' Selects the shape MakePath builds; category matching overwrites it.
    ''' </summary>
    Public Property Type() As symbolType
        Get
            Return Me._type
        End Get
        Set(ByVal Value As symbolType)
            Me._type = Value
        End Set
    End Property

    Public Property pointVisible() As Integer
        Get
            Return _pointVisible
        End Get
        Set(ByVal value As Integer)
            _pointVisible = value
        End Set
    End Property

    Public Property labelFont() As Font
        Get
            Return _labelFont
        End Get
        Set(ByVal value As Font)
            _labelFont = value
        End Set
    End Property

    Public Property labelColor() As Color
        Get
            Return _labelColor
        End Get
        Set(ByVal value As Color)
            _labelColor = value
        End Set
    End Property

    Public Property labelBackground() As Color
        Get
            Return _labelBackground
        End Get
        Set(ByVal value As Color)
            _labelBackground = value
        End Set
    End Property

    Public Property labelBorder() As Color
        Get
            Return _labelBorder
        End Get
        Set(ByVal value As Color)
            _labelBorder = value
        End Set
    End Property

    Public Property labelPrecision() As Integer
        Get
            Return _labelPrecision
        End Get
        Set(ByVal value As Integer)
            _labelPrecision = value
        End Set
    End Property

    Public Property labelBackDisplay() As Boolean
        Get
            Return _labelBackDisplay
        End Get
        Set(ByVal value As Boolean)
            _labelBackDisplay = value
        End Set
    End Property

    Public Property labelVisible() As Integer
        Get
            Return _labelVisible
        End Get
        Set(ByVal value As Integer)
            _labelVisible = value
        End Set
    End Property

    Public Property labelFromName() As Boolean
        Get
            Return _labelFromName
        End Get
        Set(ByVal value As Boolean)
            _labelFromName = value
        End Set
    End Property

    Public Property labelPosition() As Integer
        Get
            Return _labelPosition
        End Get
        Set(ByVal value As Integer)
            _labelPosition = value
        End Set
    End Property

    Public Property Vertical() As BaseLine
        Get
            Return _vertical
        End Get
        Set(ByVal value As BaseLine)
            _vertical = value
        End Set
    End Property

    Public Property verticalVisible() As Integer
        Get
            Return _verticalVisible
        End Get
        Set(ByVal value As Integer)
            _verticalVisible = value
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

    Public Property IsAntiAlias() As Boolean
        Get
            Return Me._isAntiAlias
        End Get
        Set(ByVal Value As Boolean)
            Me._isAntiAlias = Value
        End Set
    End Property

    ''' <summary>
    ''' Draws a marker, and optionally a label, for each point of symPoints in list order. A point
    ''' whose pCategory names an entry of symCategories restyles this Symbol before it is drawn. An
    ''' empty list draws nothing.
    ''' </summary>
    Public Sub DrawPoints(ByVal g As Graphics, ByRef symPoints As List(Of sPoint), ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If Not symPoints Is Nothing = True And symPoints.Count > 0 Then
                ' The caller's SmoothingMode is saved here and restored after the loop, so
                ' anti-aliasing affects only this call.
                Dim smMode As Drawing2D.SmoothingMode = g.SmoothingMode
                If Me._isAntiAlias Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                ' The points go into a polyline only so that GraphicsPath.Transform can map them
                ' all through trMatrix in one step. PathPoints then returns them in device
                ' coordinates, and the loop pairs spPoints(pID) with symPoints(pID) by index, so
                ' the order must be kept.
                Dim grPath As New Drawing2D.GraphicsPath()
                Dim plist As New List(Of PointF)
                '------------------------------------------------------------------------------add symbols to path
                For Each symPt As sPoint In symPoints
                    If symPt.pHeight <> dNoData Then
                        plist.Add(New PointF(symPt.Station, symPt.pHeight))
                    Else
                        plist.Add(New PointF(symPt.Station, chartBase))
                    End If
                Next
                grPath.AddLines(plist.ToArray)
                grPath.Transform(trMatrix)
                Dim spPoints() As PointF = grPath.PathPoints
                '-------------------------------------------------------------------------------get point coordinates
                Dim pID As Integer
                Dim pX, pY, labelX, labelY As Single
                Dim pLabel As String
                For pID = 0 To spPoints.Length - 1
                    pX = spPoints(pID).X
                    pY = spPoints(pID).Y
                    ' The default label is the point's Description; a category match may replace
                    ' it below.
                    pLabel = symPoints(pID).Description
                    If symPoints(pID).pCategory <> String.Empty Then
                        Dim cat As String = symPoints(pID).pCategory
                        ' The literal category "NoData" sets the label text to "NoData" and keeps
                        ' the current style, without searching symCategories.
                        If cat = "NoData" Then
                            pLabel = "NoData"
                        Else
                            ' The first category whose pField equals the point's pCategory wins.
                            ' Its symbol, size, fill color (forced to Solid) and border color
                            ' (width 1) are written into this Symbol's fields, so they stay in
                            ' effect for later points with no category or an unmatched one.
                            For Each sCat As graphDefinition In symCategories
                                If sCat.pField = cat Then
                                    Me._type = profileHelper.getSymbolType(sCat.pSymbol)
                                    Me._size = sCat.pSize
                                    Me._fill.pColor = sCat.pColor
                                    Me._fill.pType = fillType.Solid
                                    Me._border.color = sCat.pColor2
                                    Me._border.width = 1.0F
                                    If Me.labelFromName Then
                                        pLabel = symPoints(pID).Description
                                    Else
                                        pLabel = sCat.pLabel
                                    End If
                                    Exit For

                                End If
                            Next
                        End If
                    End If

                    ' The current transform is saved so the per-point translation can be undone.
                    Dim st As Drawing.Drawing2D.Matrix = g.Transform
                    ' A size of zero or less skips both the marker and the label for this point.
                    If Me._size > 0 Then
                        ' MakePath centers the marker on the origin, so translating to (pX, pY)
                        ' draws it at the point. The fill is drawn before the border so the
                        ' outline stays on top.
                        g.TranslateTransform(pX, pY)
                        Using point As Drawing2D.GraphicsPath = Me.MakePath(g)
                            Dim pointBounds As RectangleF = point.GetBounds()
                            Using pointBrush As Brush = Me.Fill.MakeBrush(pointBounds)
                                Me._fill.Draw(g, point)
                                Me._border.Draw(g, point)
                                ' The transform is restored before the label is drawn, so the
                                ' label coordinates below are plain device coordinates.
                                g.Transform = st
                            End Using
                        End Using
                        '------------------------------------------------------------------------------------labels
                        If Me._labelVisible <> 0 Then
                            ' Example: labelPosition 3, size 7, point (100, 50), text measured 30
                            ' x 12 gives labelX = 100 + 7 = 107 and labelY = 50 - 7 - 12 = 31,
                            ' above-right with a gap of one size. Position 5 would give (85, 44),
                            ' centered on the point.
                            Dim labelSize As Integer = Me._labelPosition Mod 10 '---------------------- compute label position
                            Dim stringSize As SizeF = g.MeasureString(pLabel, Me.labelFont)
                            If labelSize = 1 Or labelSize = 4 Or labelSize = 7 Then
                                labelX = pX - Me._size - stringSize.Width
                            ElseIf labelSize = 2 Or labelSize = 5 Or labelSize = 8 Then
                                labelX = pX - (stringSize.Width / 2)
                            ElseIf labelSize = 3 Or labelSize = 6 Or labelSize = 9 Then
                                labelX = pX + Me._size
                            End If

                            If labelSize = 1 Or labelSize = 2 Or labelSize = 3 Then
                                labelY = pY - Me._size - stringSize.Height
                            ElseIf labelSize = 4 Or labelSize = 5 Or labelSize = 6 Then
                                labelY = pY - (stringSize.Height / 2)
                            ElseIf labelSize = 7 Or labelSize = 8 Or labelSize = 9 Then
                                labelY = pY + Me._size
                            End If

                            ' Background and outline use the measured string bounds, so the box
                            ' exactly covers the text.
                            If Me._labelBackDisplay = True Then
                                Using backBrush As Brush = New SolidBrush(Me._labelBackground), borderPen As Pen = New Pen(Me._labelBorder)
                                    g.FillRectangle(backBrush, labelX, labelY, stringSize.Width, stringSize.Height)
                                    g.DrawRectangle(borderPen, labelX, labelY, stringSize.Width, stringSize.Height)
                                End Using
                            End If
                            Using labelBrush As Brush = New SolidBrush(Me._labelColor)
                                g.DrawString(pLabel, Me.labelFont, labelBrush, labelX, labelY)
                            End Using
                        End If
                    End If
                Next
                g.SmoothingMode = smMode
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Draws the same marker at every vertex of symPoint.grPath and labels each vertex with the
    ''' sInter's single Description. With layerSymbol True, the fill color comes from symPoint.Color
    ''' read as a packed ARGB integer, while the border keeps this Symbol's settings. This method
    ''' never changes the Symbol's style.
    ''' </summary>
    Public Sub DrawInterPoint(ByVal g As Graphics, ByRef symPoint As sInter, ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single, ByVal layerSymbol As Boolean)
        Try
            Dim smMode As Drawing2D.SmoothingMode = g.SmoothingMode
            If Me._isAntiAlias Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            Dim grPath As New Drawing2D.GraphicsPath()
            Dim pList As New List(Of Drawing.PointF), pCoord As Drawing.PointF
            '------------------------------------------------------------------------------add symbols to path
            For Each pCoord In symPoint.grPath.PathPoints
                If (pCoord.Y = dNoData) Then pCoord.Y = chartBase
                pList.Add(pCoord)
            Next
            grPath.AddLines(pList.ToArray)
            grPath.Transform(trMatrix)
            Dim spPoints() As PointF = grPath.PathPoints
            '-------------------------------------------------------------------------------get point coordinates
            Dim pID As Integer
            Dim pX, pY, labelX, labelY As Single, pColor As Color
            Dim pLabel As String

            ' The marker path is built once and reused for every vertex, since the style cannot
            ' change inside this loop.
            Using grPoint As Drawing2D.GraphicsPath = Me.MakePath(g)
                Dim pointBounds As RectangleF = grPoint.GetBounds()
                '--------------------------------------------------------------- draw symbol
                Using pointBrush As Brush = Me.Fill.MakeBrush(pointBounds)
                    For pID = 0 To spPoints.Length - 1
                        pX = spPoints(pID).X
                        pY = spPoints(pID).Y
                        Dim st As Drawing.Drawing2D.Matrix = g.Transform
                        g.TranslateTransform(pX, pY)
                        If layerSymbol Then
                            pColor = Color.FromArgb(symPoint.Color)
                            Me._fill.Draw(g, grPoint, pColor)
                            Me._border.Draw(g, grPoint)
                        Else
                            Me._fill.Draw(g, grPoint)
                            Me._border.Draw(g, grPoint)
                        End If
                        g.Transform = st
                        '--------------------------------------------------------------------------------- draw label
                        If Me._labelVisible > 0 Then
                            pLabel = symPoint.Description
                            ' Uses the same 3x3 placement as DrawPoints, with a gap of one size
                            ' from the vertex.
                            Dim labelSize As Integer = Me._labelPosition Mod 10 '------------------- compute label position
                            Dim stringSize As SizeF = g.MeasureString(pLabel, Me.labelFont)
                            If labelSize = 1 Or labelSize = 4 Or labelSize = 7 Then
                                labelX = pX - Me._size - stringSize.Width
                            ElseIf labelSize = 2 Or labelSize = 5 Or labelSize = 8 Then
                                labelX = pX - (stringSize.Width / 2)
                            ElseIf labelSize = 3 Or labelSize = 6 Or labelSize = 9 Then
                                labelX = pX + Me._size
                            End If
                            If labelSize = 1 Or labelSize = 2 Or labelSize = 3 Then
                                labelY = pY - Me._size - stringSize.Height
                            ElseIf labelSize = 4 Or labelSize = 5 Or labelSize = 6 Then
                                labelY = pY - (stringSize.Height / 2)
                            ElseIf labelSize = 7 Or labelSize = 8 Or labelSize = 9 Then
                                labelY = pY + Me._size
                            End If

                            If Me._labelBackDisplay = True Then
                                Using backBrush As Brush = New SolidBrush(Me._labelBackground), borderPen As Pen = New Pen(Me._labelBorder)
                                    g.FillRectangle(backBrush, labelX, labelY, stringSize.Width, stringSize.Height)
                                    g.DrawRectangle(borderPen, labelX, labelY, stringSize.Width, stringSize.Height)
                                End Using
                            End If
                            Using labelBrush As Brush = New SolidBrush(Me._labelColor)
                                g.DrawString(pLabel, Me.labelFont, labelBrush, labelX, labelY)
                            End Using
                        End If
                    Next
                End Using
            End Using
            g.SmoothingMode = smMode
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Draws only labels, no markers, for points that span two heights. pHeight gives the end that
    ''' the "above" positions attach to, and bHeight the end that the "below" positions attach to.
    ''' Both are mapped through trMatrix, with dNoData replaced by chartBase.
    ''' </summary>
    Public Sub DrawLabels(ByVal g As Graphics, ByRef symPoints As List(Of sPoint), ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If Not Me._labelVisible = 0 AndAlso Not symPoints Is Nothing = True AndAlso symPoints.Count > 0 Then
                Dim smMode As Drawing2D.SmoothingMode = g.SmoothingMode
                If Me._isAntiAlias Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                ' Two parallel polylines transformed with the same matrix keep index i of hPoints,
                ' dPoints and symPoints on the same point.
                Dim hPath As New Drawing2D.GraphicsPath(), dPath As New Drawing2D.GraphicsPath()
                Dim pList1 As New List(Of PointF), pList2 As New List(Of PointF)
                '---------------------------------------------------------------------------------add symbols to path
                For Each h As sPoint In symPoints
                    If h.pHeight <> dNoData Then
                        pList1.Add(New PointF(h.Station, h.pHeight))
                    Else
                        pList1.Add(New PointF(h.Station, chartBase))
                    End If
                    If h.bHeight <> dNoData Then
                        pList2.Add(New PointF(h.Station, h.bHeight))
                    Else
                        pList2.Add(New PointF(h.Station, chartBase))
                    End If
                Next
                hPath.AddLines(pList1.ToArray)
                dPath.AddLines(pList2.ToArray)
                hPath.Transform(trMatrix)
                dPath.Transform(trMatrix)
                Dim hPoints() As PointF = hPath.PathPoints, dPoints() As PointF = dPath.PathPoints
                '-------------------------------------------------------------------------------get point coordinates
                Dim pID As Integer
                Dim pX, pY, pY1, pY2, labelX, labelY As Single
                Dim pLabel As String
                Using point As Drawing2D.GraphicsPath = Me.MakePath(g)
                    Dim pointBounds As RectangleF = point.GetBounds()
                    Using pointBrush As Brush = Me.Fill.MakeBrush(pointBounds)
                        For pID = 0 To hPoints.Length - 1
                            pX = hPoints(pID).X
                            pY2 = hPoints(pID).Y
                            pY1 = dPoints(pID).Y

                            ' pY is the device-space gap between the two heights. A zero gap with
                            ' a real pHeight leaves nothing to label, so that point is skipped; a
                            ' no-data pHeight is still labeled even when both ends land on
                            ' chartBase.
                            pY = Math.Abs(pY1 - pY2)
                            pLabel = symPoints(pID).Description
                            If pY = 0.0 And Not symPoints(pID).pHeight = dNoData Then
                                Continue For
                            Else
                                If symPoints(pID).pCategory <> String.Empty Then
                                    Dim cat As String = symPoints(pID).pCategory
                                    If cat = "NoData" Then
                                        pLabel = "NoData"
                                    Else
                                        ' Restyles this Symbol exactly as DrawPoints does. Here
                                        ' only the size and the label text affect the output, but
                                        ' the style changes persist afterward.
                                        For Each sCat As graphDefinition In symCategories
                                            If sCat.pField = cat Then
                                                Me._type = profileHelper.getSymbolType(sCat.pSymbol)
                                                Me._size = sCat.pSize
                                                Me._fill.pColor = sCat.pColor
                                                Me._fill.pType = fillType.Solid
                                                Me._border.color = sCat.pColor2
                                                Me._border.width = 1
                                                If Me.labelFromName Then
                                                    pLabel = symPoints(pID).Description
                                                Else
                                                    pLabel = sCat.pLabel
                                                End If
                                                Exit For

                                            End If
                                        Next
                                    End If
                                End If

                                ' _size gates the label and is also the horizontal gap for left
                                ' and right placements.
                                If Me._size > 0.0 Then
                                    Dim stringSize As SizeF = g.MeasureString(pLabel, Me.labelFont)
                                    '------------------------------------------------------------------------------------labels
                                    If (Me._labelPosition = 1 Or Me._labelPosition = 4 Or Me._labelPosition = 7) Then
                                        labelX = pX - Me._size - stringSize.Width
                                    ElseIf (Me._labelPosition = 2 Or Me._labelPosition = 5 Or Me._labelPosition = 8) Then
                                        labelX = pX - (stringSize.Width / 2)
                                    ElseIf (Me._labelPosition = 3 Or Me._labelPosition = 6 Or Me._labelPosition = 9) Then
                                        labelX = pX + Me._size
                                    End If

                                    ' Above puts the text's bottom at pY2, level centers it at pY2
                                    ' plus half the gap, and below puts its top at pY1. Example:
                                    ' pY2 = 40, pY1 = 100, text height 12: level gives 40 + 30 - 6
                                    ' = 64, above gives 28, below gives 100.
                                    If (Me._labelPosition = 1 Or Me._labelPosition = 2 Or Me._labelPosition = 3) Then
                                        labelY = pY2 - stringSize.Height
                                    ElseIf (Me._labelPosition = 4 Or Me._labelPosition = 5 Or Me._labelPosition = 6) Then
                                        labelY = pY2 + (pY / 2) - (stringSize.Height / 2)
                                    ElseIf (Me._labelPosition = 7 Or Me._labelPosition = 8 Or Me._labelPosition = 9) Then
                                        labelY = pY1
                                    End If

                                    If Me._labelBackDisplay = True Then
                                        Using backBrush As Brush = New SolidBrush(Me._labelBackground), borderPen As Pen = New Pen(Me._labelBorder)
                                            g.FillRectangle(backBrush, labelX, labelY, stringSize.Width, stringSize.Height)
                                            g.DrawRectangle(borderPen, labelX, labelY, stringSize.Width, stringSize.Height)
                                        End Using
                                    End If
                                    Using labelBrush As Brush = New SolidBrush(Me._labelColor)
                                        g.DrawString(pLabel, Me.labelFont, labelBrush, labelX, labelY)
                                    End Using
                                End If
                            End If

                        Next
                    End Using
                End Using
                g.SmoothingMode = smMode
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Labels a list of lines (sInter), one label per line, anchored at the line's first point,
    ''' midpoint or last point as the tens digit of labelPosition chooses. No markers are drawn;
    ''' _size only sets the label offsets.
    ''' </summary>
    Public Sub DrawLineLabels(ByVal g As Graphics, ByRef symPoints As List(Of sInter), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If Not Me._labelVisible = 0 AndAlso Not symPoints Is Nothing = True AndAlso symPoints.Count > 0 Then
                Dim smMode As Drawing2D.SmoothingMode = g.SmoothingMode
                If Me._isAntiAlias Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                Dim grPath As New Drawing2D.GraphicsPath()
                Dim pList As New List(Of Drawing.PointF), pCoord As Drawing.PointF
                ' Integer division: labelPosition 23 gives pMode 2 (last point) and leaves the
                ' ones digit 3 for placement.
                Dim pMode As Integer = Me._labelPosition \ 10
                '------------------------------------------------------------------------------add symbols to path
                For Each hPoint As sInter In symPoints
                    If (pMode = 0) Then
                        pCoord = hPoint.grPath.PathPoints(0)
                    ElseIf pMode = 1 Then
                        ' The midpoint's Y is interpolated at the middle X of the line's path in
                        ' chart units, before the matrix is applied.
                        pCoord = getMidPoint(hPoint.grPath)
                    ElseIf pMode = 2 Then
                        pCoord = hPoint.grPath.GetLastPoint()
                    End If
                    ' Anchors are gathered in chart units and then transformed together, so
                    ' spPoints(i) is the anchor of symPoints(i).
                    If (pCoord.Y = dNoData) Then pCoord.Y = chartBase
                    pList.Add(pCoord)
                Next
                grPath.AddLines(pList.ToArray)
                grPath.Transform(trMatrix)
                Dim spPoints() As PointF = grPath.PathPoints
                '-------------------------------------------------------------------------------get point coordinates
                Dim pID As Integer
                Dim pX, pY, labelX, labelY As Single
                Dim pLabel As String
                Using grSym As Drawing2D.GraphicsPath = Me.MakePath(g)
                    Dim pointBounds As RectangleF = grSym.GetBounds
                    Using pointBrush As Brush = Me.Fill.MakeBrush(pointBounds)
                        For pID = 0 To spPoints.Length - 1
                            pX = spPoints(pID).X
                            pY = spPoints(pID).Y
                            pLabel = symPoints(pID).Description
                            ' Starting the label at the anchor means a ones digit of 0 draws the
                            ' text with its top-left corner on the anchor.
                            labelX = spPoints(pID).X
                            labelY = spPoints(pID).Y
                            '------------------------------------------------------------------------------------labels
                            Dim labelSize As Integer = Me._labelPosition Mod 10 '------------------- compute label position
                            Dim stringSize As SizeF = g.MeasureString(pLabel, Me.labelFont)
                            If labelSize = 1 Or labelSize = 4 Or labelSize = 7 Then
                                labelX = pX - Me._size - stringSize.Width
                            ElseIf labelSize = 2 Or labelSize = 5 Or labelSize = 8 Then
                                labelX = pX - (stringSize.Width / 2)
                            ElseIf labelSize = 3 Or labelSize = 6 Or labelSize = 9 Then
                                labelX = pX + Me._size
                            End If
                            ' Vertical offsets differ from DrawPoints. Above puts the text's
                            ' bottom on the anchor with no size gap, level centers the text half a
                            ' size below the anchor, and below puts its top on the anchor.
                            ' Example: pY 50, size 7, text height 12 gives 50 + 3.5 - 6 = 47.5 for
                            ' level.
                            If labelSize = 1 Or labelSize = 2 Or labelSize = 3 Then
                                labelY = pY - stringSize.Height
                            ElseIf labelSize = 4 Or labelSize = 5 Or labelSize = 6 Then
                                labelY = pY + (Me._size / 2) - (stringSize.Height / 2)
                            ElseIf labelSize = 7 Or labelSize = 8 Or labelSize = 9 Then
                                labelY = pY
                            End If

                            If Me._labelBackDisplay = True Then
                                Using backBrush As Brush = New SolidBrush(Me._labelBackground), borderPen As Pen = New Pen(Me._labelBorder)
                                    g.FillRectangle(backBrush, labelX, labelY, stringSize.Width, stringSize.Height)
                                    g.DrawRectangle(borderPen, labelX, labelY, stringSize.Width, stringSize.Height)
                                End Using
                            End If
                            Using labelBrush As Brush = New SolidBrush(Me._labelColor)
                                g.DrawString(pLabel, Me.labelFont, labelBrush, labelX, labelY)
                            End Using
                        Next
                    End Using
                End Using
                g.SmoothingMode = smMode
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Draws one marker, without a label, centered on the device point sPoint in the current style.
    ''' The Graphics transform is saved and put back after drawing.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByRef sPoint As Point)
        Try
            Using point As Drawing2D.GraphicsPath = Me.MakePath(g)
                Dim pointBounds As RectangleF = point.GetBounds()
                Using pointBrush As Brush = Me.Fill.MakeBrush(pointBounds)
                    Dim st As Drawing.Drawing2D.Matrix = g.Transform
                    g.TranslateTransform(sPoint.X, sPoint.Y)
                    Me._fill.Draw(g, point)
                    Me._border.Draw(g, point)
                    g.Transform = st
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the marker outline centered on (0, 0) in device units, with _size as the half-width,
    ''' so callers translate the Graphics to place it. Polygon shapes chain AddLine segments back to
    ''' their start point. The cross, plus and star are open strokes separated by StartFigure, so
    ''' their arms are not joined. Example: size 7 gives a square from (-7, -7) to (7, 7) and a
    ''' circle 14 across.
    ''' </summary>
    Public Function MakePath(ByVal g As Graphics) As Drawing2D.GraphicsPath
        Try
            ' The diameter is twice _size, so radius equals _size.
            Dim hypotheticalDiameter As Single = Me._size * 2.0F
            Dim radius As Single = hypotheticalDiameter / 2.0F
            ' plusLength makes each stroke of the cross, plus and star one unit longer at the end
            ' it is drawn toward.
            Dim plusLength As Single = radius + 1.0F
            Dim grPath As New Drawing2D.GraphicsPath()
            Select Case Me._type
                Case symbolType.Square
                    grPath.AddLine(-radius, -radius, +radius, -radius)
                    grPath.AddLine(+radius, -radius, +radius, +radius)
                    grPath.AddLine(+radius, +radius, -radius, +radius)
                    grPath.AddLine(-radius, +radius, -radius, -radius)
                    Return grPath
                Case symbolType.Diamond
                    grPath.AddLine(0.0F, -radius, +radius, 0.0F)
                    grPath.AddLine(+radius, 0.0F, 0.0F, +radius)
                    grPath.AddLine(0.0F, +radius, -radius, 0.0F)
                    grPath.AddLine(-radius, 0.0F, 0.0F, -radius)
                    Return grPath
                Case symbolType.Triangle
                    ' The apex at -radius points up on a Graphics whose Y axis grows downward;
                    ' TriangleDown mirrors it.
                    grPath.AddLine(0.0F, -radius, +radius, +radius)
                    grPath.AddLine(+radius, +radius, -radius, +radius)
                    grPath.AddLine(-radius, +radius, 0.0F, -radius)
                    Return grPath
                Case symbolType.Circle
                    grPath.AddEllipse(-radius, -radius, hypotheticalDiameter, hypotheticalDiameter)
                    Return grPath
                Case symbolType.XCross
                    grPath.AddLine(-radius, -radius, plusLength, plusLength)
                    grPath.StartFigure()
                    grPath.AddLine(+radius, -radius, -plusLength, +plusLength)
                    Return grPath
                Case symbolType.Plus
                    grPath.AddLine(0.0F, -radius, 0.0F, +plusLength)
                    grPath.StartFigure()
                    grPath.AddLine(-radius, 0.0F, +plusLength, 0.0F)
                    Return grPath
                Case symbolType.Star
                    grPath.AddLine(0.0F, -radius, 0.0F, +plusLength)
                    grPath.StartFigure()
                    grPath.AddLine(-radius, 0.0F, +plusLength, 0.0F)
                    grPath.StartFigure()
                    grPath.AddLine(-radius, -radius, plusLength, plusLength)
                    grPath.StartFigure()
                    grPath.AddLine(+radius, -radius, -plusLength, +plusLength)
                    Return grPath
                Case symbolType.TriangleDown
                    grPath.AddLine(0.0F, +radius, +radius, -radius)
                    grPath.AddLine(+radius, -radius, -radius, -radius)
                    grPath.AddLine(-radius, -radius, 0.0F, +radius)
                    Return grPath
                ' An unknown type yields an empty path, so no marker is painted, but the draw
                ' loops still draw labels.
                Case Else
                    Return grPath
            End Select
        Catch ex As Exception
            ' The caller gets Nothing; its GetBounds call then throws and the caller's own Try
            ' ends that call.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reports whether device point hPoint lies inside the marker at any of symPoints, which are
    ''' mapped through trMatrix without dNoData substitution. Instead of moving the marker, it
    ''' shifts hPoint by each point's device position and tests the result against the
    ''' origin-centered path from MakePath. The loop does not stop at the first hit, so labelInfo
    ''' ends with the index and position of the last matching point. With no hit, labelInfo is left
    ''' unchanged and False is returned.
    ''' </summary>
    Public Function hitTest(ByRef hPoint As Point, ByVal g As Graphics, ByRef symPoints As List(Of profPoint), ByRef trMatrix As Drawing2D.Matrix, ByRef labelInfo As labelDetails) As Boolean
        Dim hit As Boolean
        Try
            If Not symPoints Is Nothing Then
                Dim grPath As New Drawing2D.GraphicsPath()
                Dim pList As New List(Of Drawing.PointF)
                '------------------------------------------------------------------------------add symbols to path
                For Each pp As profPoint In symPoints
                    pList.Add(New Drawing.PointF(pp.Station, pp.Height))
                Next
                grPath.AddLines(pList.ToArray)
                grPath.Transform(trMatrix)
                Dim spPoints() As PointF = grPath.PathPoints
                '-------------------------------------------------------------------------------get point coordinates
                Dim pID As Integer
                Using point As Drawing2D.GraphicsPath = Me.MakePath(g)
                    For pID = 0 To spPoints.Length - 1
                        ' Example: a size-7 square at device (200, 80) and a click at (204, 77)
                        ' give an offset of (4, -3), which lies inside -7..7, so this point is a
                        ' hit.
                        If (point.IsVisible(hPoint.X - spPoints(pID).X, hPoint.Y - spPoints(pID).Y)) Then
                            hit = True
                            labelInfo.labelIndex = pID
                            labelInfo.labelX = spPoints(pID).X
                            labelInfo.labelY = spPoints(pID).Y
                        End If
                    Next
                End Using
            End If
            Return hit
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the point on the path halfway between its first and last X, interpolating Y
    ''' linearly. It keeps the last vertex on the same side of mX as the first vertex and
    ''' interpolates toward the first vertex past it, so X may increase or decrease along the path.
    ''' Example: vertices (0,10), (4,20), (10,40) give mX = 5, pMid = (4,20) and
    ''' mY = 20 + (20/6)*1 ≈ 23.33. The first vertex never lies past mX, so pMid is a real vertex.
    ''' </summary>
    Private Function getMidPoint(ByVal grPath As Drawing2D.GraphicsPath) As Drawing.PointF
        Try
            Dim pStart As Drawing.PointF = grPath.PathPoints(0)
            Dim pEnd As Drawing.PointF = grPath.GetLastPoint()
            Dim startX As Single = pStart.X
            Dim endX As Single = pEnd.X
            Dim mX As Single = (startX + endX) / 2
            Dim pMid As New Drawing.PointF()
            Dim mY As Single = 0.0

            For Each pathPt As Drawing.PointF In grPath.PathPoints
                ' The product is positive only when the vertex is on the same side of mX as the
                ' start. Such vertices advance pMid, and the first vertex on or past mX ends the
                ' scan.
                If ((pathPt.X - mX) * (pStart.X - mX) > 0) Then
                    pMid = pathPt
                ElseIf (mX = pathPt.X) Then
                    mY = pathPt.Y
                    Exit For
                Else
                    ' Slope between the last same-side vertex and the first vertex past mX, used
                    ' to interpolate Y at mX.
                    Dim dY As Double = (pathPt.Y - pMid.Y) / (pathPt.X - pMid.X)
                    mY = dY * (mX - pMid.X) + pMid.Y
                    Exit For
                End If
            Next
            Return New Drawing.PointF(mX, mY)
        Catch ex As Exception
            ' Returning Nothing from a function of structure type yields a default PointF at (0,
            ' 0).
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Draws the symbol and a label at each point. The label is the given text, or the point's
    ''' height with labelPrecision decimals when the text is empty. Heights of -1000000000 sit on
    ''' chartBase. Errors are swallowed.
    ''' </summary>
    Public Sub DrawLabelPoints(ByVal g As Graphics, ByRef symPoints As List(Of profPoint), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single, ByVal label As String)
        Try
            For Each pp As profPoint In symPoints
                ' Each point is transformed on its own, so there is no index pairing with a path
                ' here.
                Dim pts() As PointF = {New PointF(pp.Station, If(pp.Height = dNoData, chartBase, pp.Height))}
                trMatrix.TransformPoints(pts)
                ' Draw takes an integer Point, so CInt rounds the marker center (ties to even)
                ' while the label keeps the unrounded coordinates; the two can differ by up to
                ' half a unit.
                Me.Draw(g, New Point(CInt(pts(0).X), CInt(pts(0).Y)))
                ' Example: labelPrecision 2 and height 123.456 give the format "F2" and the text
                ' "123.46". In VB a Nothing label also equals String.Empty, so it falls back to
                ' the height too. This draws labels regardless of labelVisible.
                Me.DrawLabelText(g, pts(0).X, pts(0).Y, If(label = String.Empty, pp.Height.ToString("F" & Me._labelPrecision.ToString), label))
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws text beside the device point (pX, pY) by labelPosition, as DrawPoints places its labels,
    ''' with the background box when labelBackDisplay is set.
    ''' </summary>
    Friend Sub DrawLabelText(ByVal g As Graphics, ByVal pX As Single, ByVal pY As Single, ByVal pLabel As String)
        ' The text starts centered on the point on both axes, and the tests below only override
        ' that, so ones digits 0 and 5 both leave it centered. Example: position 7, size 7, point
        ' (100, 50), text 30 x 12 gives (63, 57).
        Dim labelSize As Integer = Me._labelPosition Mod 10
        ' There is no Try here, so a Nothing labelFont throws to the caller; DrawLabelPoints
        ' catches it.
        Dim stringSize As SizeF = g.MeasureString(pLabel, Me.labelFont)
        Dim labelX As Single = pX - (stringSize.Width / 2)
        Dim labelY As Single = pY - (stringSize.Height / 2)
        If labelSize = 1 Or labelSize = 4 Or labelSize = 7 Then labelX = pX - Me._size - stringSize.Width
        If labelSize = 3 Or labelSize = 6 Or labelSize = 9 Then labelX = pX + Me._size
        If labelSize = 1 Or labelSize = 2 Or labelSize = 3 Then labelY = pY - Me._size - stringSize.Height
        If labelSize = 7 Or labelSize = 8 Or labelSize = 9 Then labelY = pY + Me._size
        If Me._labelBackDisplay = True Then
            Using backBrush As Brush = New SolidBrush(Me._labelBackground), borderPen As Pen = New Pen(Me._labelBorder)
                g.FillRectangle(backBrush, labelX, labelY, stringSize.Width, stringSize.Height)
                g.DrawRectangle(borderPen, labelX, labelY, stringSize.Width, stringSize.Height)
            End Using
        End If
        Using labelBrush As Brush = New SolidBrush(Me._labelColor)
            g.DrawString(pLabel, Me.labelFont, labelBrush, labelX, labelY)
        End Using
    End Sub

End Class
End Namespace
