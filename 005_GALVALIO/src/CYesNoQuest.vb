''' <summary>
''' Pairs two strings, Key and Value, each kept in a private field and read or replaced through its
''' property without checks, conversion or defaults.
''' </summary>
Class CYesNoQuest
    Private mstrValue As String
    Public Property Value() As String
        Get
            Return mstrValue
        End Get
        Set(ByVal vNewValue As String)
            mstrValue = vNewValue
        End Set
    End Property

    Private mstrKey As String
    Public Property Key() As String
        Get
            Return mstrKey
        End Get
        Set(ByVal vNewValue As String)
            mstrKey = vNewValue
        End Set
    End Property

End Class
