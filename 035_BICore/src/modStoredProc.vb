' Lets the user pick a stored procedure through a GALVALIO stored-procedure object. It returns the
' chosen name, or an empty string when none is chosen, after handing that object the administrator
' form as its parent.
Option Strict Off
Option Explicit On

Module modStoredProc

    Public Function UserSelectSP() As String
        Dim objTempStoredProc As GALVALIO.CStoredProc 'Object
        Dim strSP As Object
        Dim frmX As frmIxsaNixAdmin

        frmX = modIxsaNixAdmin.FindIxsaNixAdminForm(frmIxsaNixAdmin.enumModes.eAdministrator)

        objTempStoredProc = New GALVALIO.CStoredProc()

        If Not objTempStoredProc Is Nothing Then
            If IsBICore() Then
                TrySetResourceCollection(objTempStoredProc, CStringResfactory.jalleLixCoreDLLModule.eGALVALIO)
            End If

            TrySetParentForm(objTempStoredProc, frmX)

            ' Retrieve objects
            strSP = objTempStoredProc.UserSelectStoredProc()

            If strSP > "" Then
                UserSelectSP = strSP
            Else
                UserSelectSP = ""
            End If
        Else
            modIxsaNixAdmin.GLOB.AXLentAdmin.Errors("EVDAVIA_LIBRARY_NOT_REGISTERED").RaiseMe(New Object() {"GALVALIO.DLL (" & "Evdavia Stored Procedure" & " " & "Wizard" & ")"})
        End If
    End Function

    ''' <summary>
    ''' The property is set late-bound on Object, and On Error Resume Next discards any failure, so
    ''' selection still proceeds without a parent form.
    ''' </summary>
    Private Sub TrySetParentForm(ByVal oSP As Object, ByVal frmX As frmIxsaNixAdmin)
        On Error Resume Next

        oSP.ParentForm = frmX

        On Error GoTo 0
    End Sub

End Module
