''' <summary>
''' Looks up a localized string by calling GetResValue, through reflection, on an object stored in
''' the current AppDomain under a fixed key. Without that object it returns defaultValue, and a
''' Nothing result becomes an empty string.
''' </summary>
Friend Class LangResource
    Friend Shared Function GetResValue(ByVal key As String, ByVal defaultValue As String) As String
        Dim linkDesignerObject As Object = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs")

        If Not linkDesignerObject Is Nothing Then
            Dim [string] As Object = linkDesignerObject.GetType().InvokeMember("GetResValue", Reflection.BindingFlags.InvokeMethod, Nothing, linkDesignerObject, New Object() {key, defaultValue})
            If [string] IsNot Nothing Then
                Return [string].ToString()
            End If
            Return ""
        End If
        Return defaultValue
    End Function
End Class
