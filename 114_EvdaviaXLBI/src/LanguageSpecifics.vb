''' <summary>
''' Holds the range separator and decimal point as shared strings, set only from inside the assembly
''' and read publicly. Both stay Nothing until their setters run, and the last value set wins.
''' </summary>
Public Class LanguageSpecifics
    Private Shared mstrRangeSeparator As String
    Private Shared mstrDecimalPoint As String

    Public Shared Function GetRangeSeparator() As String
        Return mstrRangeSeparator
    End Function

    Public Shared Function GetDecimalPoint() As String
        Return mstrDecimalPoint
    End Function

    Friend Shared Sub SetRangeSeparator(ByVal rangeSeparator As String)
        mstrRangeSeparator = rangeSeparator
    End Sub

    Friend Shared Sub SetDecimalPoint(ByVal decimalPoint As String)
        mstrDecimalPoint = decimalPoint
    End Sub

End Class
