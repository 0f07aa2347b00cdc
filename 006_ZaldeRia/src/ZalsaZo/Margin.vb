' Holds four edge distances as Single values. They are seeded from the shared defaults in the
' nested sDefault class when constructed. After that, each side can be changed on its own, or all
' of them can be set together through the write-only All property.
Option Explicit On
Namespace ZalsaZo
  Public Class Margin

    Protected _bottom As Single
    Protected _left As Single
    Protected _right As Single
    Protected _top As Single

    ''' <summary>
    ''' Each side is copied from sDefault at construction, so later changes to sDefault affect only
    ''' margins created afterwards.
    ''' </summary>
    Public Sub New()
      _left = sDefault.Left
      _right = sDefault.Right
      _top = sDefault.Top
      _bottom = sDefault.Bottom
    End Sub

    ''' <summary>
    ''' Write-only: one value goes to every side, e.g. All = 5 gives 5 on all four.
    ''' </summary>
    Public WriteOnly Property All() As Single
      Set(ByVal Value As Single)
        _bottom = Value
        _top = Value
        _left = Value
        _right = Value
      End Set
    End Property

    Public Property Bottom() As Single
      Get
        Return _bottom
      End Get
      Set(ByVal Value As Single)
        _bottom = Value
      End Set
    End Property

    Public Property Left() As Single
      Get
        Return _left
      End Get
      Set(ByVal Value As Single)
        _left = Value
      End Set
    End Property

    Public Property Right() As Single
      Get
        Return _right
      End Get
      Set(ByVal Value As Single)
        _right = Value
      End Set
    End Property

    Public Property Top() As Single
      Get
        Return _top
      End Get
      Set(ByVal Value As Single)
        _top = Value
      End Set
    End Property

    ''' <summary>
    ''' Shared, mutable starting values of 10 per side; one assignment here changes the defaults for
    ''' every Margin created later in the process.
    ''' </summary>
    Public Class sDefault
      Public Shared Bottom As Single = 10
      Public Shared Left As Single = 10
      Public Shared Right As Single = 10
      Public Shared Top As Single = 10
    End Class

  End Class
End Namespace
