''' <summary>
''' Holds a token string alongside the actual value it stands for, as two plain read-write
''' properties with no conversion or checks.
''' </summary>
Public Class TokenActualValuePair
    Private mstrToken As String
    Private mstrActualValue As String

    Public Property Token() As String
        Get
            Return mstrToken
        End Get
        Set(ByVal value As String)
            mstrToken = value
        End Set
    End Property

    Public Property ActualValue() As String
        Get
            Return mstrActualValue
        End Get
        Set(ByVal value As String)
            mstrActualValue = value
        End Set
    End Property

End Class
