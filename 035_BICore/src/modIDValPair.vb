''' <summary>
''' GetIDValPair copies its two untyped arguments into a new CIDValPair, a plain holder with public
''' ID and Value fields, and returns it.
''' </summary>
Friend Module modIDValPair
    Public Function GetIDValPair(ByVal ID, ByVal Value) As CIDValPair
        Dim ret As New CIDValPair
        With ret
            .ID = ID
            .Value = Value
        End With
        GetIDValPair = ret
        ret = Nothing
    End Function
End Module

Friend Class CIDValPair

    Public ID
    Public Value
End Class
