Friend Module modFENVELIN

	''' <summary>
	''' val must not be Nothing; calling GetType on Nothing throws NullReferenceException.
	''' </summary>
	Public Function IsEnumValue(ByVal val As Object) As Boolean
		Return val.GetType().IsEnum
	End Function

End Module
