' Pairs a list of Vertex2 points with a System.Random seeded at construction, so one seed always
' repeats the same draws.
Imports System.Collections.Generic
Namespace AppCore

Friend Class PointSampler

    Private Const DefaultSeed As Integer = 57113

    Private Sub New(ByVal points As List(Of Vertex2), ByVal seed As Integer)
        Me.sourcePoints = points
        Me.generator = New System.Random(seed)
    End Sub


    Private generator As Random

    Private sourcePoints As List(Of Vertex2)

End Class

End Namespace
