''' <summary>
''' Holds a key and a display value as two plain string properties with no checks; both stay Nothing
''' until they are set.
''' </summary>
Class CYesNoQuest
    Private mstrValue As String
    Private mstrKey As String
    Property Value() As String
        Get
            Return mstrValue
        End Get
        Set(ByVal value As String)
            mstrValue = value
        End Set
    End Property
    Property Key() As String
        Get
            Return mstrKey
        End Get
        Set(ByVal value As String)
            mstrKey = value
        End Set
    End Property
End Class
