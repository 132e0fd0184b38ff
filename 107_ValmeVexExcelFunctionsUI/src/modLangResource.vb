Option Strict Off

Friend Module modLangResource

    ' This function gets the string corresponding to the key.
    Public Function GetResValue(ByVal Key As String, ByVal DefaultValue As String) As String
        ' Only a Nothing lookup falls back to DefaultValue, so an empty resource string is
        ' returned as is.
        If StringResourceTable.GetStringByResourceID(Key) IsNot Nothing Then
            Return StringResourceTable.GetStringByResourceID(Key)
        Else
            Return DefaultValue
        End If
    End Function

End Module
