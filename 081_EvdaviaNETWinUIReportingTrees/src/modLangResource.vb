''' <summary>
''' Looks up localized text through a handler stored in the application domain, or returns the given
''' default when none is registered.
''' </summary>
Module modLangResource

    Public Function GetResValue(Key As String, DefaultValue As String) As String
        Dim resourceHandler As Object = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs")
        If resourceHandler IsNot Nothing Then
            Return resourceHandler.GetResValue(Key, DefaultValue)
        Else
            Return DefaultValue
        End If
    End Function
End Module
