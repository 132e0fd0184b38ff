''' <summary>
''' A plain pair of read-write strings, Key and Value. Both stay Nothing until assigned and return
''' exactly what callers set.
''' </summary>
Friend Class CYesNoQuest
    Private mstrValue As String
    Private mstrKey As String

    Public Property Value() As String
        Get
            Value = mstrValue
        End Get
        Set(ByVal Value As String)
            mstrValue = Value
        End Set
    End Property

    Public Property Key() As String
        Get
            Key = mstrKey
        End Get
        Set(ByVal Value As String)
            mstrKey = Value
        End Set
    End Property
End Class
