''' <summary>
''' Returns the local computer name as reported by My.Computer.Name.
''' </summary>
Module modSystem

	Public Function GetWorkstationName() As String
		GetWorkstationName = My.Computer.Name
	End Function
End Module
