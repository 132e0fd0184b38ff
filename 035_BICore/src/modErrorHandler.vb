' Central error handling for the application: it turns an error number, source and description
' into a message box, a repair or launch prompt, or an immediate shutdown, and then optionally
' writes the error to the logger. AppEventErrorHandler first checks whether the number is a user
' error or the local cancel code, and if so picks a specific reaction by comparing it against
' named error numbers looked up through GLOB.AXLentAdmin.Errors. Two fixed numbers get their own
' messages, and anything else is shown as an unexpected error. ParseErrorforCalvefen rewrites
' security messages for one product variant, and ShowErrorDetails is a separate, simpler display
' routine that does no logging.
Imports Microsoft.VisualBasic.MsgBoxResult
Imports Microsoft.VisualBasic.MsgBoxStyle

Module modErrorHandler

    ''' <summary>
    ''' Callers can pass this as the error number to signal a cancellation; it joins the user-error
    ''' group and returns 2 with no message and no log entry.
    ''' </summary>
    Private Const CANCEL_NOT_ERROR = -1
    ''' <summary>
    ''' When False, the general user-error message boxes use the generic problem heading instead of
    ''' gstrMessageBoxCaption.
    ''' </summary>
    Public gblnAppTitleSet As Boolean
    Public Const UPDATEABLE_QUERY_ERR = -2147467259
    Public Const CONNECTION_CLOSED_ERR = 3709

    
    ''' <summary>
    ''' Every branch that finishes sets the result to 2, except the outdated import/output module
    ''' branch, which leaves the default 0. Only strDescription is ever reassigned, in the security
    ''' branch. Logging at the end runs only for paths that reach it, and only when
    ''' AttemptToLogError is True.
    ''' </summary>
    Public Function AppEventErrorHandler(ByRef lngNumber As Integer, _
                                  ByRef strSource As String, _
                                  ByRef strDescription As String, _
                                  ByRef strHelpFile As String, _
                                  ByRef strHelpContext As String, _
                                  Optional AttemptToLogError As Boolean = True) As Integer
        ' Because this flag is set to True, Case Else always takes the plain message-box path,
        ' whatever IsAllarixBI returns.
        Dim OLAP_BREAKS_FIX_SELLETRA_INTERNAL As Boolean = True

        Dim blnAssert As Boolean, strMsg As String, blnRequiresFullLog As Boolean
        ' A tracing failure must not stop error handling, so it is suppressed; error trapping is
        ' restored straight after so later failures reach the caller.
        On Error Resume Next
        If gblnTracing Then Call TraceLogMsg("AppEventErrorHandler : " & strSource & " : " & strDescription, "CALL ROUTINE")
        On Error GoTo 0
        gstrMessageBoxCaption = gstrSystemName & " " & GIntegrator.IntegratedProductVersion
        ' Select Case True runs only the first Case whose expression is True, so the user-error
        ' test takes priority over the two fixed ADO-style numbers below.
        Select Case True
            Case GLOB.IsUSerError(lngNumber) Or lngNumber = CANCEL_NOT_ERROR
                blnRequiresFullLog = False
                ' This number shows a critical box and then End terminates the process, so neither
                ' the return value nor the logging step is reached.
                If lngNumber = -10101011 Then
                    MsgBox(strDescription, MsgBoxStyle.Critical, MsgHeadThereIsAProblem)
                    End
                ElseIf lngNumber.IsIn(CANCEL_NOT_ERROR, _
                                            GLOB.AXLentAdmin.Errors("CANCELLED_PICKLIST").Number, _
                                            GLOB.AXLentAdmin.Errors("USER_CANCELLED_IN_COPY").Number, GLOB.AXLentAdmin.Errors("USER_CANCELLED_OPTION_SELECT").Number, _
                                            GLOB.AXLentAdmin.Errors("LOGON_CANCELLED").Number, _
                                            GLOB.AXLentAdmin.Errors("USER_CANCELLED").Number, _
                                            GLOB.AXLentAdmin.Errors("UNION_REP_DELETED_DUE_TO_ERROR").Number, _
                                            GLOB.AXLentAdmin.Errors("UNION_REP_NO_DATA").Number, _
                                            GLOB.AXLentAdmin.Errors("INTEG_BRIDGE_REQUESTED_ABORT_OP").Number _
                                            ) Then
                    ' Exit Function skips the logging block, so cancellations are never logged,
                    ' even when AttemptToLogError is True.
                    AppEventErrorHandler = 2
                    Exit Function
                ElseIf GLOB.IsSecurityError(lngNumber) Then
                    If IsCalvefenVisionBIProduct() Then
                        strDescription = ParseErrorforCalvefen(strDescription)
                        MsgBox(strDescription, MsgBoxStyle.Critical, "Vision")
                    Else
                        MsgBox(strDescription, MsgBoxStyle.Information, MsgHeadAccessDenied)
                    End If


                    AppEventErrorHandler = 2
                ElseIf GLOB.IsPVSDBConnectionError(lngNumber) And CBool(GSesh("LastActiveConnectionUsesPVSAutoConnect")) Then
                    PastelConnectWizard(strDescription & vbNewLine & vbNewLine & GLOB.AXLentAdmin.GetLabel("PROMPT_AUTO_CONN_WIZ_CREATE", "Pastel"))
                    AppEventErrorHandler = 2
                ElseIf GLOB.IsMissingDateDimError(lngNumber) Or GLOB.IsMissingDateDimErrorII(lngNumber) Then
                    ' In unattended runs no prompt is shown, but the branch still returns 2.
                    If Not gblnUnattendedExec Then
                        strMsg = strDescription & vbNewLine & vbNewLine & GLOB.AXLentAdmin.GetLabel("PROMPT_LAUNCH_DATEDIM")
                        If MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, _
                                        GLOB.AXLentAdmin.GetLabel("MISSING_DATE_DIM")) = vbYes Then
                            ' The date-dimension tool is given the last active connection ID and
                            ' the required table name, both taken from the session.
                            LaunchDateDimTool(CInt(GSesh("LastActiveConnectionID")), GSesh("DateDimTableRequiredName"))
                        End If
                    End If

                    AppEventErrorHandler = 2
                ElseIf lngNumber.IsIn(GLOB.AXLentAdmin.Errors("CUBEDEF_NOT_YET_RUN").Number, GLOB.AXLentAdmin.Errors("CUBE_FILE_NOT_EXIST").Number) Then
                    If Not gblnUnattendedExec Then
                        strMsg = strDescription & vbNewLine & vbNewLine & GLOB.AXLentAdmin.GetLabel("PROMPT_LAUNCH_MODULE", modIxsaNixAdmin.GetSolutionOLAPTHEDesc)
                        If MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, _
                                        GLOB.AXLentAdmin.GetLabel("MISSING_CUBE_FILE")) = vbYes Then
                            LaunchModuleWithcommandLineParameters("OLAP", "")

                        End If
                        AppEventErrorHandler = 2
                    Else
                        AppEventErrorHandler = 2
                    End If
                ElseIf lngNumber = GLOB.AXLentAdmin.Errors("ALR_DEFINED_ERROR").Number Then
                    MsgBox(strDescription, MsgBoxStyle.Exclamation, GLOB.AXLentAdmin.GetLabel("SCRIPT_EXEC_ERR")) : AppEventErrorHandler = 2
                ElseIf GLOB.IsSQLExecError(lngNumber) Then
                    MsgBox(strDescription, MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("SQL_EXEC_ERR")) : AppEventErrorHandler = 2
                ElseIf lngNumber = GLOB.AXLentAdmin.Errors("TIMEBOMB_CREATE_PERMISSION_ERROR").Number Then
                    MsgBox(strDescription, MsgBoxStyle.Information, gstrMessageBoxCaption) : AppEventErrorHandler = 2
                ElseIf lngNumber = GLOB.AXLentAdmin.Errors("TIMEBOMB_PERMISSION_ERROR").Number Then
                    MsgBox(strDescription, MsgBoxStyle.Information, gstrMessageBoxCaption) : AppEventErrorHandler = 2
                ElseIf lngNumber = GLOB.AXLentAdmin.Errors("COM_INTEROP_BRIDGE_LOAD_ERROR").Number Then
                    If MsgBox("A file has become unregistered. Would you like to attempt to re-register it now?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Repair") = vbYes Then

                        LaunchRegisterAssemblies()
                    End If
                    AppEventErrorHandler = 2

                ElseIf lngNumber = GLOB.AXLentAdmin.Errors("IMP_OUT_MODULE_OUTDATED").Number Then
                    ' The prompt embeds the client library path so the user can see where the
                    ' module is registered from.
                    AttemptDLLRegistration(strDescription & vbCrLf & vbCrLf & GLOB.AXLentAdmin.GetLabel("PROMPT_REG_OBVOLOR", WrapPath(GetClientSetting("LibPath"))), "OBVOLOR.DLL")
                ElseIf lngNumber.IsIn(GLOB.AXLentAdmin.Errors("OLD_DLL_VERSION").Number, _
                                      GLOB.AXLentAdmin.Errors("OLD_DLL_VERSION_PATH_KNOWN").Number) Then
                    Dim strLibraryToRegister As String
                    ' Switch tests the pairs in order and returns the first DLL name found in the
                    ' description, or Nothing if none appears.
                    strLibraryToRegister = Switch(InStr(strDescription, "PLPLUGA.DLL") > 0, "PLPLUGA.DLL", _
                         InStr(strDescription, "GALVALIO.DLL") > 0, "GALVALIO.DLL", _
                         InStr(strDescription, "PLPLUGC.DLL") > 0, "PLPLUGC.DLL", _
                         InStr(strDescription, "PLPLUGD.DLL") > 0, "PLPLUGD.DLL", _
                         InStr(strDescription, "PLPLUGE.DLL") > 0, "PLPLUGE.DLL", _
                         InStr(strDescription, "PLPLUGF.DLL") > 0, "PLPLUGF.DLL", _
                         InStr(strDescription, "OBVOLOR.DLL") > 0, "OBVOLOR.DLL", _
                         InStr(strDescription, "PLSERIAL.DLL") > 0, "PLSERIAL.DLL", _
                         InStr(strDescription, "PLUPDATE.DLL") > 0, "PLUPDATE.DLL", _
                         InStr(strDescription, "PLPVSSRV.DLL") > 0, "PLPVSSRV.DLL", _
                         InStr(strDescription, "PLBIUPDATESDK.DLL") > 0, "PLBIUPDATESDK.DLL" _
                    )
                    ' Registration is attempted for the whole "*.DLL" pattern, not just one file.
                    AttemptDLLRegistration(strDescription & vbCrLf & vbCrLf & GLOB.AXLentAdmin.GetLabel("PROMPT_REG_DLLS", WrapPath(GetClientSetting("LibPath"))), "*.DLL")
                ElseIf lngNumber = GLOB.AXLentAdmin.Errors("ERROR_MIGRATING_SERVER").Number Then
                    ' For solution 4 this error is silently absorbed; other solutions see the
                    ' description.
                    If GSesh("SolutionID") = 4 Then
                    Else
                        MsgBox(strDescription, MsgBoxStyle.Information, gstrMessageBoxCaption)
                    End If

                    AppEventErrorHandler = 2

                  
                ElseIf lngNumber = GLOB.AXLentAdmin.Errors("FREE_LICENSED_REQUIRES_NEW_EXE").Number Then
                    ' Answering Yes opens the download web page; either answer returns 2.
                    If MsgBox("Your Evdavia software has expired (limited functionality mode)." & vbCrLf & vbCrLf & _
                              "Please contact your Raltaza Business Partner to obtain the latest version and reactivate your software." & vbCrLf & vbCrLf & _
                              "Alternatively, click on the Yes button to download the latest version and reactivate your software.""", MsgBoxStyle.YesNo + MsgBoxStyle.Information, _
                               GLOB.AXLentAdmin.GetLabel("FREE_LIC_REQUIRES_UPDATE")) = vbYes Then
                        LaunchWebPage("http://www.evdavia.example/article.asp?CODE=RALTAZA_LIC_EXPIRE")
                    End If
                    AppEventErrorHandler = 2
                ElseIf lngNumber = GLOB.AXLentAdmin.Errors("PROBLEM_ACCESSING_LICENSING_TABLE").Number Then
                    MsgBox(strDescription, MsgBoxStyle.Information, IIf(gblnAppTitleSet, gstrMessageBoxCaption, modCommonResources.MsgHeadThereIsAProblem))
                    ' The offer to clear cached connection details appears only when the session
                    ' holds a tenant code, and the code is converted to a tenant ID before
                    ' purging.
                    If GSesh("@TENANT_CODE@") > "" Then
                        If MsgBox("Would you like to clear the connection cache so that next time you launch you can provide different login details to your database?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Clear Connection Cache?") = vbYes Then
                            PurgetenantConnectionCache(GetTenantIDFromCode(GSesh("@TENANT_CODE@")))
                        End If
                    End If
                    AppEventErrorHandler = 2
                Else
                    ' This is the fallback for any user error not matched above.
                    MsgBox(strDescription, MsgBoxStyle.Information, IIf(gblnAppTitleSet, gstrMessageBoxCaption, modCommonResources.MsgHeadThereIsAProblem))
                    AppEventErrorHandler = 2
                End If
            Case lngNumber = UPDATEABLE_QUERY_ERR
                ' The original description is passed as the single format argument of the "could
                ' not write" message.
                MsgBox(GLOB.AXLentAdmin.Errors("COULD_NOT_WRITE_TO_SVD").DDescription(New Object() {strDescription}), vbInformation, gstrMessageBoxCaption)
                AppEventErrorHandler = 2
            Case lngNumber = CONNECTION_CLOSED_ERR
                MsgBox(GLOB.AXLentAdmin.Errors("SVD_MISSING").DDescription(Nothing), MsgBoxStyle.Information, gstrMessageBoxCaption)
                AppEventErrorHandler = 2

         
            Case Else
                ' Regular Error
                blnAssert = IIf(Left(strDescription, 7) = "ASSERT:", True, False)
                If blnAssert Then
                    ' Mid from position 8 drops the prefix, so "ASSERT: Select a period" is shown
                    ' as "Select a period".
                    strMsg = Trim(Mid(strDescription, 8))
                Else
                    ' Example: number 5 from source "Calc" with description "Bad" produces three
                    ' bracketed lines: "Error Number : [5]", "Description : [Bad]", "Source :
                    ' [Calc]".
                    strMsg = "Error Number : [" & lngNumber & "]" & vbNewLine & _
                                "Description : [" & strDescription & "]" & vbNewLine & _
                                "Source : [" & strSource & "]"
                End If
                If IsAllarixBI() Or OLAP_BREAKS_FIX_SELLETRA_INTERNAL Then
                    If blnAssert Then
                        MsgBox(strMsg, MsgBoxStyle.Information, gstrSystemName)
                    Else
                        MsgBox(strMsg, MsgBoxStyle.Exclamation, gstrSystemName & " : An Unexpected Error Occurred")
                    End If
                Else

                    If MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, _
                        gstrSystemName & " : An Unexpected Error Occurred") = vbYes Then
                        strMsg = strMsg & vbNewLine & vbNewLine & "Would you like to search the online knowledgebase for a resolution to the problem?"
                        On Error Resume Next

                        ' The knowledgebase query escapes description and source; appending ""
                        ' turns Nothing into an empty string before EscapeDataString, which throws
                        ' on null.
                        LaunchWebPage(GSesh("HTTPServer") & "/article.asp?" & _
                                     "CODE=AppErr" & _
                                     "&Source=SW" & _
                                     "&SOL_ID=" & GSesh("SolutionID") & _
                                     "&Num=" & lngNumber & _
                                     "&Desc=" & System.Uri.EscapeDataString(strDescription & "") & _
                                     "&Src=" & System.Uri.EscapeDataString(strSource & "") & _
                                     "&DrvErr=" & "" & _
                                     "&SQLState=" & "" & _
                                     "&EngVer=" & AppVersion() & _
                                     "&WinVer=" & GetWindowsVersion)
                    End If
                End If
                AppEventErrorHandler = 2
        End Select
        ' blnRequiresFullLog is only ever set to False, so in practice AttemptToLogError alone
        ' decides whether logging happens.
        If AttemptToLogError Or blnRequiresFullLog Then
            ' Resume Next keeps a failing logger from raising out of the handler; Err is checked
            ' straight after so the failure is still reported in a message box.
            On Error Resume Next
            GLOB.Logger.LogError(lngNumber, strSource, strDescription, CLogging.eLogErrorStyles.eSimple)
            If Err.Number <> 0 Then
                MsgBox("There is a problem attempting to log errors. The error was: " & Err.Description, MsgBoxStyle.Exclamation)
            End If
        End If
    End Function

   
    ''' <summary>
    ''' Example: "Access Denied on Object." followed by two new lines and then "No rights" becomes
    ''' the "not authorised" heading, two new lines, and "No rights". Because Replace works on the
    ''' whole string, the order of these steps does not change the result.
    ''' </summary>
    Private Function ParseErrorforCalvefen(ByRef strDescription) As String

        Dim strText As String = strDescription

        strText = "You are not authorised to run this report. Reason: - " & vbNewLine & vbNewLine & strText


        strText = Replace(strText, "Access Denied on Function." & vbNewLine & vbNewLine, "")
        strText = Replace(strText, "Access Denied on Object." & vbNewLine & vbNewLine, "")
        strText = Replace(strText, "Evdavia Administrator", "Administrator")


        Return strText

    End Function

    
    ''' <summary>
    ''' Unlike AppEventErrorHandler, this routine only shows a message; it logs nothing and sets no
    ''' return value. The assert prefix is checked first, so an ASSERT message that also mentions an
    ''' outdated repository is shown as an assert.
    ''' </summary>
    Public Function ShowErrorDetails(ByVal Number As Integer, ByVal Description As String)

        Dim blnIsAssertError As Boolean = IIf(Left(Description, 7) = "ASSERT:", True, False)
        Dim blnIsRrvrErr As Boolean
        ' The repository check is a case-sensitive substring search for this exact sentence, since
        ' InStr uses binary comparison by default.
        If InStr(1, Description, "Report Repository is for a previous version of SMI") > 0 Then
            blnIsRrvrErr = True
        Else
            blnIsRrvrErr = False
        End If
        If blnIsAssertError Then
            Dim msg As String
            msg = Trim(Mid(Description, 8))
            MsgBox(msg, MsgBoxStyle.Information, gstrSystemName)
        ElseIf blnIsRrvrErr Then
            Dim msg As String
            ' The user sees the integrated product name and the aborting notice, not the original
            ' description.
            msg = "This Report Repository is for previous version of " & GIntegrator.IntegratedProductName & ", please create a new Report Repository for the current version before trying again." & vbNewLine & vbNewLine & GLOB.AXLentAdmin.GetLabel("APP_ABORTING")
            MsgBox(msg, MsgBoxStyle.Exclamation, GLOB.AXLentAdmin.GetLabel("REPOSITORY_ERROR"))
        Else
            Dim msg As String
            ' The raw number and description are shown with the aborting label under the
            ' unexpected-error caption.
            msg = "Number : " & Number & vbNewLine & vbNewLine & _
            "Description :" & Description & vbNewLine & vbNewLine & GLOB.AXLentAdmin.GetLabel("APP_ABORTING")
            MsgBox(msg, MsgBoxStyle.Critical, GLOB.AXLentAdmin.GetLabel("UNEXPECTED_ERROR"))
        End If
    End Function

End Module
