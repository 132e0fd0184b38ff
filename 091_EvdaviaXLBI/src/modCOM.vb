''' <summary>
''' Fully releases a COM reference and sets the caller's variable to Nothing through ByRef, skipping
''' Nothing.
''' </summary>
Friend Module modCOM

	Public Sub ReleaseCOMObject(ByRef objCOM As Object)

		If Not objCOM Is Nothing Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
			System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCOM)
			objCOM = Nothing
		End If

	End Sub

End Module
