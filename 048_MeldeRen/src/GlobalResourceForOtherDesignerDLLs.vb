''' <summary>
''' Forwards a key and default value unchanged to modResource.GetResValue, as an instance method.
''' </summary>
Public Class GlobalResourceForOtherDesignerDLLs
    Public Function GetResValue(ByVal Key As String, ByVal DefaultValue As String) As String
        Return modResource.GetResValue(Key, DefaultValue)
    End Function
End Class
