''' <summary>
''' Looks up translated text through a shared object in the AppDomain, falling back to the
''' supplied default text.
''' </summary>
Friend Class LangResource
	''Primary Lang Resource property.
	''Called from user-facing (also, if no Global object is found meaning this is being used in standalone mode and not Evdavia)
	Friend Shared Function GetResValue(ByVal key As String, ByVal defaultValue As String) As String
		Dim objGlobal = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs")
		If Not objGlobal Is Nothing Then
			' Late-bound call, so the shared object only needs a public GetResValue taking the
			' key and the default.
			Dim objValue As Object = objGlobal.GetType.InvokeMember("GetResValue", System.Reflection.BindingFlags.InvokeMethod, Nothing, objGlobal, New Object() {key, defaultValue})
			If Not objValue Is Nothing Then GetResValue = objValue.ToString Else GetResValue = ""
		Else
			' With no shared object the default text is returned unchanged.
			GetResValue = defaultValue
		End If
	End Function
End Class
