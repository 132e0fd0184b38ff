''' <summary>
''' Splits an identifier at its second dot: ClassID is the text before it and UniqueID the text
''' after, so "a.b.c.d" finds dots at 1 and 3 and gives "a.b" and "c.d".
''' </summary>
Public Class CTreeObjIdentifier

    Private mstrID As String

    Public Sub New(ByVal Identifier As String)

        mstrID = Identifier

    End Sub

    Public ReadOnly Property ClassID() As String
        Get
            ClassID = mstrID.Substring(0, GetSecondOccurenceOfDot)
        End Get
    End Property

    Public ReadOnly Property UniqueID() As String
        Get
            UniqueID = mstrID.Substring(GetSecondOccurenceOfDot + 1)
        End Get
    End Property

    Private Function GetSecondOccurenceOfDot() As Integer

        GetSecondOccurenceOfDot = mstrID.IndexOf(".")
        GetSecondOccurenceOfDot = mstrID.IndexOf(".", GetSecondOccurenceOfDot + 1)

    End Function
End Class
