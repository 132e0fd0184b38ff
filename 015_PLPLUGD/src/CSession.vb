Option Strict Off
Option Explicit On

''' <summary>
''' A keyed bag of values: reading a key not held gives DefaultReturnValue.
''' </summary>
Friend Class CSession
    Private mclnVars As New Collection
    Public DefaultReturnValue

    Default Public Property Item(ByVal Name As String) As Object
        Get
            If modCommonExtensionsII.IsInCollection(mclnVars, Name) Then
                Item = mclnVars.Item(Name)
            Else
                Item = DefaultReturnValue
            End If
        End Get
        Set(ByVal Value As Object)
            If modCommonExtensionsII.IsInCollection(mclnVars, Name) Then mclnVars.Remove(Name)
            mclnVars.Add(Value, Name)
        End Set
    End Property
End Class
