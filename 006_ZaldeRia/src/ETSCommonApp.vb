Namespace Global.ETSCommonApp
    ''' <summary>
    ''' Client of the floating-licence server. The server is not part of this code base, so no
    ''' licence is ever granted: s1 and s2 come back as the all-zero answer that the checks in
    ''' ET_GeometrySupportCaltavan reject.
    ''' </summary>
    Public Class ETGuse
        Public s3, s4, s8 As Integer
        Public s5, s6, s7 As String

        Public ReadOnly Property s1 As Integer()
            Get
                Return New Integer(20) {}
            End Get
        End Property

        Public ReadOnly Property s2 As Integer()
            Get
                Return New Integer(20) {}
            End Get
        End Property

        ''' <summary>
        ''' No licence is held, so there is nothing to give back.
        ''' </summary>
        Public Function ReleaseLicense() As Boolean
            Return True
        End Function
    End Class
End Namespace
