''' <summary>
''' Releases a late-bound COM object's runtime wrapper fully and clears the caller's variable
''' through ByRef.
''' </summary>
Module modCOM
   Public Sub ReleaseCOMObject(ByRef objCOM As Object)
      If Not objCOM Is Nothing Then
         Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
         Runtime.InteropServices.Marshal.FinalReleaseComObject(objCOM)
         objCOM = Nothing
      End If
   End Sub
End Module
