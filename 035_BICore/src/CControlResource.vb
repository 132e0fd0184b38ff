''' <summary>
''' Holds a control's text, keyed by name and index, for example "lblTitle(0)".
''' </summary>
Friend Class CControlResource
	
	Public ControlName As String
	Public ControlIndeX As String
	Public Text As String
	
	Public ReadOnly Property Key() As String
		Get
			Key = ControlName & "(" & ControlIndeX & ")"
		End Get
	End Property
End Class
