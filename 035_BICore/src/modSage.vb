#If SL50 Then

''' <summary>
''' Prompts once per session for the Sage 50 company folder and login, prefilling the form from
''' encrypted stored defaults, and keeps the answers in session items.
''' </summary>
Module modSage
    '--------------------------------------------------------------------------------
    Public Sub SageLogonManual()
        
        '--------------------------------------------------------------------------------
        'ensure the connection form is closed
        'they shouldnt already be connected...
        Dim ConnStringKey As String
        Dim vSrv As String
        Dim vCatalog As String
        Dim vUserID As String
        Dim vPassword As String
        Dim vSavePassword As Boolean
        Dim oConForm As frmConnectionInfo
        Dim bUseServer As Boolean
        Dim bUseCatalog As Boolean
        Dim bUseUserID As Boolean
        Dim bUsePassword As Boolean
        On Error GoTo vbErrorHandler
        '--------------------------------------------------------------------------------
        bUseServer = False
        ' These flags choose which form fields are in use and which answers are copied back
        ' afterwards. The server flag stays off while the catalog field is labelled as the Sage 50
        ' company folder, so @AUTO_CONN_SERVER@ is never written here.
        bUseCatalog = True
        bUseUserID = True
        bUsePassword = True
        '--------------------------------------------------------------------------------
        If GSesh.Item("@AUTO_CONN_CATALOG@") <= "" Then
            ' Defaults are read from encrypted keys with plain names, but the answers are written
            ' to session items wrapped in @. Only the session copy controls the test above.
            vCatalog = GetKeyValueEncrypted("AUTO_CONN_CATALOG", "")
            vUserID = GetKeyValueEncrypted("AUTO_CONN_USER", "")
            vPassword = GetKeyValueEncrypted("AUTO_CONN_PASSWORD", "")
            vSavePassword = MapBlank(GetKeyValueEncrypted("AUTO_CONN_SAVE_PASSWORD", ""), False)
            ' With no stored user, the form is prefilled with "Manager".
            If vUserID <= "" Then
                vUserID = "Manager"
            End If
            '------------------------------------------------------------------------------------
            oConForm = New frmConnectionInfo
            ' The form is loaded and centred before it is configured and shown modally.
            Load(oConForm)
            CentreFormOnScreen(oConForm)
            With oConForm
                '------------------------------------------------------------------------------------
                .BuildForAutoConnectLogon(GLOB.AXLentAdmin.GetLabel("PROMPT_CO_CONNECT", Nothing), "", "Sage 50 " & GLOB.AXLentAdmin.GetLabel("OBJ_CO_FOLDER", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_USER_NAME", Nothing), "", ConnStringKey, vCatalog, vUserID, vPassword, vSavePassword, CType(-1, CXLentConTyp.eConAddFlags), CXLentConTyp.eConAddFlags.ePath, bUseServer, bUseCatalog, bUseUserID, bUsePassword, "", False, False, False, True, False, False, False)
                .ShowDialog()
                '------------------------------------------------------------------------------------
                If .Cancelled Then
                    oConForm.Close()
                    oConForm = Nothing
                    GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                Else
                    ' Only fields whose flag is set are copied into the session. With the flags as
                    ' set above, these are the catalog, the user, the save-password choice and the
                    ' password.
                    If bUseServer = True Then
                        GSesh.Item("@AUTO_CONN_SERVER@") = .txtServer.Text
                    End If
                    If bUseCatalog = True Then
                        GSesh.Item("@AUTO_CONN_CATALOG@") = .txtCat.Text
                    End If
                    If bUseUserID = True Then
                        GSesh.Item("@AUTO_CONN_USER@") = .txtUID.Text
                    End If
                    If bUsePassword = True Then
                        ' The save-password item holds a Boolean taken from the checkbox state,
                        ' not text.
                        GSesh.Item("@AUTO_CONN_SAVE_PASSWORD@") = (.chkSavePassword.CheckState = CheckState.Checked)
                        GSesh.Item("@AUTO_CONN_PASSWORD@") = .txtPWD.Text
                    End If
                    oConForm.Close()
                    oConForm = Nothing
                End If
            End With
        End If
        ' Exit Sub keeps the normal path from falling into the handler.
        Exit Sub
vbErrorHandler:
        ' Any runtime error in the body is rethrown as an AxlEntException that carries the routine
        ' name.
        Throw New AxlEntException(GLOB.AXLentAdmin, "SageLogonManual", Err.GetException)
    End Sub
End Module
#End If
