Friend Class CLabel
	
	'local variable(s) to hold property value(s)
	Private mstrValue As String 'local copy
	Private mstrKey As String 'local copy
	
	''' <summary>
	''' Key and Value stay Nothing until set; nothing here keeps Key non-empty or unique.
	''' </summary>
	Public Sub New()
	End Sub
	
	Public Property Value() As String
		Get
			Value = mstrValue
		End Get
		Set(ByVal Value As String)
			mstrValue = Value
		End Set
	End Property
	
	
	Public Property Key() As String
		Get
			Key = mstrKey
		End Get
		Set(ByVal Value As String)
			mstrKey = Value
		End Set
	End Property
End Class
