Imports System.Drawing.Drawing2D

Namespace ZalsaZo
''' <summary>
''' Fill style of a chart area or symbol: Solid uses pColor, Hatch pHatch over pColor2 in pColor,
''' Gradient runs pColor to pColor2 in pGradientMode, None draws nothing. pTransparency is a
''' percentage (0 opaque, 100 invisible).
''' </summary>
Public Class Fill
    Public Property pColor As Color
    Public Property pColor2 As Color
    Public Property pType As fillType
    Public Property pHatch As HatchStyle
    Public Property pGradientMode As LinearGradientMode
    Public Property pTransparency As Integer

    Public Sub New(ByVal color As Color)
        pColor = color
        pColor2 = color
        pType = fillType.Solid
    End Sub

    ''' <summary>
    ''' The brush argument (Symbol.sDefault.dFillBrush) is not kept: brushes are made per draw.
    ''' </summary>
    Public Sub New(ByVal color As Color, ByVal brush As Brush, ByVal type As fillType)
        Me.New(color)
        pType = type
    End Sub

    Public Sub New(ByVal color1 As Color, ByVal color2 As Color, ByVal gradientMode As LinearGradientMode)
        Me.New(color1)
        pColor2 = color2
        pType = fillType.Gradient
        pGradientMode = gradientMode
    End Sub

    Private Function Alpha(ByVal c As Color) As Color
        Return Color.FromArgb(CInt(c.A * (100 - Math.Max(0, Math.Min(100, pTransparency))) / 100), c)
    End Function

    ''' <summary>
    ''' Nothing for fillType.None. A gradient needs a bounds rectangle with area.
    ''' </summary>
    Public Function MakeBrush(ByVal bounds As RectangleF) As Brush
        Select Case pType
            Case fillType.Solid
                Return New SolidBrush(Alpha(pColor))
            Case fillType.Hatch
                Return New HatchBrush(pHatch, Alpha(pColor), Alpha(pColor2))
            Case fillType.Gradient
                If bounds.Width <= 0 Or bounds.Height <= 0 Then bounds = New RectangleF(bounds.X, bounds.Y, Math.Max(bounds.Width, 1), Math.Max(bounds.Height, 1))
                Return New LinearGradientBrush(bounds, Alpha(pColor), Alpha(pColor2), pGradientMode)
        End Select
        Return Nothing
    End Function

    Public Sub Draw(ByVal g As Graphics, ByVal rect As RectangleF)
        Using b As Brush = MakeBrush(rect)
            If Not b Is Nothing Then g.FillRectangle(b, rect)
        End Using
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal path As GraphicsPath)
        Using b As Brush = MakeBrush(path.GetBounds())
            If Not b Is Nothing Then g.FillPath(b, path)
        End Using
    End Sub

    ''' <summary>
    ''' Fills the path with the given colour in place of pColor, keeping the fill type.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal path As GraphicsPath, ByVal color As Color)
        Dim keep As Color = pColor
        pColor = color
        Try
            Draw(g, path)
        Finally
            pColor = keep
        End Try
    End Sub
End Class

Public Enum fillType
    Solid
    None
    Hatch
    Gradient
End Enum

Public Enum symbolType
    Circle
    Diamond
    Plus
    Square
    Star
    Triangle
    TriangleDown
    XCross
End Enum

''' <summary>
''' Point kind bits of profPoint.Type: 1 marks a vertex of the input line.
''' </summary>
Public Enum profPointType
    ptVertice = 1
End Enum

''' <summary>
''' A point of a point layer profile. pHeight -1E+09 means no data; bHeight is the bottom of a bar.
''' </summary>
Public Structure sPoint
    Public Station As Single
    Public pHeight As Single
    Public bHeight As Single
    Public Description As String
    Public pCategory As String
End Structure

''' <summary>
''' An intersection of a line layer with the profile, from startStation to endStation; Color is ARGB.
''' </summary>
Public Structure sInter
    Public Description As String
    Public Color As Integer
    Public Category As String
    Public startStation As Single
    Public endStation As Single
    Public grPath As GraphicsPath
End Structure

''' <summary>
''' A run of the line of sight: pList the line, vList the break line, Description Visible,
''' Invisible or NoData.
''' </summary>
Public Structure sVisibility
    Public pList As List(Of PointF)
    Public vList As List(Of PointF)
    Public Description As String
End Structure

''' <summary>
''' Chart extent (chart units), pixel pane and the scales/offsets that map one to the other.
''' </summary>
Public Structure chartDetails
    Public xMin, xMax, yMin, yMax As Single
    Public scaleX, scaleY As Double
    Public offsetX, offsetY As Single
    Public pxLeft, pxTop, pxRight, pxBottom As Integer
    Public paneWidth, paneHeight As Integer
    Public midX, midY As Single
    Public chartBase As Single
    Public zScaleAuto As Boolean
    Public userZScale As Double
End Structure

''' <summary>
''' A profile sample. Type holds bit flags: 1 vertex of the input line, 2 minimum, 4 maximum.
''' </summary>
Public Structure profPoint
    Public Station As Single
    Public Height As Single
    Public Type As Integer
    Public Enum kData
        NotSet = 0
        Minimum = 2
        Maximum = 4
    End Enum
End Structure

Public Structure labelDetails
    Public labelIndex As Integer
    Public labelX, labelY As Single
    Public labelProfile As String
End Structure

Public Structure elevPoint
    Public pDescription As String
    Public pCategory As String
    Public pHeight As Double
End Structure
End Namespace

''' <summary>
''' Masks for Symbol.pointVisible/labelVisible/verticalVisible, ANDed with profPoint.Type bits.
''' </summary>
Public Enum eProfileVisibility
    eAtVertices = 1
    eAtMin = 2
    eAtMax = 4
End Enum

''' <summary>
''' Symbol.labelPosition grid, in the order of the option buttons opt1..opt9 (1-3 top row, left
''' to right; Symbol draws 1/4/7 left of the point and 3/6/9 right of it).
''' </summary>
Public Enum eProfileLabelPosition
    eTopRight = 1
    eTop
    eTopLeft
    eRight
    eMiddle
    eLeft
    eBottomRight
    eBottom
    eBottomLeft
End Enum

''' <summary>
''' profileValue marks vertices, minimum and maximum of a surface profile; symbol (8) is the
''' on-value of point and intersection layers.
''' </summary>
Public Enum ShowFieldValues
    none = 0
    profileValue = 7
    symbol = 8
End Enum

Public Enum Label_Visible
    None = 0
    MinAndMaxPoint = 6
End Enum

Public Enum esriBasicNumericPosition
    esriTopLeftCorner = 1
    esriTopMiddle
    esriTopRightCorner
    esriMiddleLeft
    esriCenter
    esriMiddleRight
    esriBottomLeftCorner
    esriBottomMiddle
    esriBottomRightCorner
End Enum

Public NotInheritable Class ETEnumerations
    Public Enum pType
        Vertex = 1
    End Enum
End Class

Public Structure dVertex
    Public x, y As Double
End Structure

Public Structure ET_DblPoint
    Public x1, y1, x2, y2 As Double
End Structure
