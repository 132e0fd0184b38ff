''' <summary>
''' Fetches a localized string by late-bound reflection, calling GetResValue with the key and
''' default on an object kept in an AppDomain data slot; with no such object the default comes back,
''' and a null result gives an empty string.
''' </summary>
Friend Class LangResource
    Friend Shared Function GetResValue(ByVal key As String, ByVal defaultValue As String) As String
        Dim dllResource = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs")

        If dllResource Is Nothing = False Then
            Dim getResource = dllResource.GetType().InvokeMember("GetResValue", System.Reflection.BindingFlags.InvokeMethod, Nothing, dllResource, New [Object]() {key, defaultValue})

            If getResource Is Nothing = False Then
                Return getResource.ToString()
            Else
                Return ""
            End If
        Else
            Return defaultValue
        End If
    End Function
End Class
