''' <summary>
''' Looks up a localized string through a provider object stored in the current AppDomain's data,
''' returning the given default when no provider is registered.
''' </summary>
Module modLangResource

#Region "Language resource"
    Public Function GetResValue(Key As String, DefaultValue As String) As String

        Dim resourceProvider = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs")

        If Not resourceProvider Is Nothing Then
            ' Late-bound call, so the stored object must expose a matching GetResValue method at
            ' runtime.
            Return resourceProvider.GetResValue(Key, DefaultValue)
        Else
            Return DefaultValue
        End If

    End Function

#End Region

End Module
