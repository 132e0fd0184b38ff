''' <summary>
''' Releases a COM object fully, clears the caller's reference through ByRef, then forces a garbage
''' collection.
''' </summary>
Module modALSupportBase

	Public Sub ReleaseCOMObject(ByRef objCOM As Object)
		If Not (objCOM Is Nothing) Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
			System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCOM)

			objCOM = Nothing
		End If

		GC.Collect()
	End Sub

End Module
