' Watches successive key codes and shows frmEasterEgg as a modal dialog when a lowercase "a" is
' immediately followed by a lowercase "x".
Option Strict Off
Option Explicit On
Module modEasterEgg
	Public Sub CheckForEasterEgg(ByVal KeyAscii As Short, Optional ByRef frmParent As Object = Nothing)
        Static Crap As Short
		
		If KeyAscii = Asc("x") And Crap = Asc("a") Then
            Dim frmEasterEgg As New frmEasterEgg
            If frmParent Is Nothing Then

                frmEasterEgg.ShowDialog()

            Else
                With frmEasterEgg

                    .StartPosition = FormStartPosition.CenterParent
                    .ShowDialog(frmParent)
                End With


            End If
            frmEasterEgg.Close()

        End If
		
		' Stored after the check so that the next call compares against this key.
		Crap = KeyAscii
	End Sub
	
End Module
