' Shows a message for each error reported to the application and logs it. AppEventErrorHandler
' looks up named error numbers through the application error object and picks a message box, title
' and return code by error number, then passes the error to that object's Logger.
' ParseErrorforCalvefen reshapes an access-denied description into a report authorisation message.
' ProcessUnhandledException hands unhandled exceptions to an Enterprise Library exception policy
' and closes the application when the policy asks for it or fails.
Imports System
Imports System.Windows.Forms
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
Imports System.Exception

Module modErrorHandler

    'Error Constants
    Private Const CANCEL_NOT_ERROR = -1
    Public gblnAppTitleSet As Boolean
    Public Const UPDATEABLE_QUERY_ERR = -2147467259
    Public Const CONNECTION_CLOSED_ERR = 3709

    Public Function AppEventErrorHandler(ByVal lngNumber As Integer, ByVal strSource As String, _
                                        ByVal strDescription As String, ByVal strHelpFile As String, _
                                        ByVal strHelpContext As String, _
                                        Optional ByVal AttemptToLogError As Boolean = True) As Integer

        Dim strTitle As String
        Dim strMessage As String
        ' Declared without a type, so it is an Object and every member call on it below is
        ' late-bound.
        Dim gobjClassReference
        Dim blnErrorLogged As Boolean

        gobjClassReference = General.ObjectEngine.AppErrorObject

        ' The cancel numbers are read by name from AXLentAdmin.Errors on every call, so they
        ' follow whatever numbers that collection holds; CANCEL_NOT_ERROR is always in the list.
        Dim iCancelNotError As Array = New Integer() {CANCEL_NOT_ERROR, _
            gobjClassReference.AXLentAdmin.Errors("CANCELLED_PICKLIST").Number, _
            gobjClassReference.AXLentAdmin.Errors("USER_CANCELLED_IN_COPY").Number, _
            gobjClassReference.AXLentAdmin.Errors("USER_CANCELLED_OPTION_SELECT").Number, _
            gobjClassReference.AXLentAdmin.Errors("LOGON_CANCELLED").Number, _
            gobjClassReference.AXLentAdmin.Errors("USER_CANCELLED").Number, _
            gobjClassReference.AXLentAdmin.Errors("UNION_REP_DELETED_DUE_TO_ERROR").Number}

        ' Example: lngNumber = -1 enters this branch even if IsUSerError rejects it, matches index
        ' 0 of iCancelNotError and returns vbCancel before the logging step at the end is reached.
        If gobjClassReference.IsUSerError(lngNumber) Or lngNumber = CANCEL_NOT_ERROR Then
            blnErrorLogged = False

            If lngNumber = -10101011 Then
                MsgBox(strDescription, vbCritical, "There is a problem")
            ElseIf Array.IndexOf(iCancelNotError, lngNumber) >= 0 Then
                ' Return leaves the function at once, so cancelled operations show no message and
                ' are never logged.
                Return vbCancel
            ElseIf gobjClassReference.IsSecurityError(lngNumber) Then
                MsgBox(strDescription, vbInformation, "Access Denied")
                AppEventErrorHandler = vbCancel
            ElseIf gobjClassReference.IsSQLExecError(lngNumber) Then
                MsgBox(strDescription, vbInformation, "SQL Execution Error")
                AppEventErrorHandler = vbCancel
            ElseIf lngNumber = gobjClassReference.AXLentAdmin.Errors("TIMEBOMB_CREATE_PERMISSION_ERROR").Number Then
                MsgBox(strDescription, vbInformation, Application.ProductName)
                AppEventErrorHandler = vbCancel
            ElseIf lngNumber = gobjClassReference.AXLentAdmin.Errors("TIMEBOMB_PERMISSION_ERROR").Number Then
                MsgBox(strDescription, vbInformation, Application.ProductName)
                AppEventErrorHandler = vbCancel
            ElseIf lngNumber = gobjClassReference.AXLentAdmin.Errors("IMP_OUT_MODULE_OUTDATED").Number Then
                'do nothing
            ElseIf lngNumber = gobjClassReference.AXLentAdmin.Errors("OLD_DLL_VERSION").Number Or _
                    lngNumber = gobjClassReference.AXLentAdmin.Errors("OLD_DLL_VERSION_PATH_KNOWN").Number Then
                'do nothing
            ElseIf lngNumber = gobjClassReference.AXLentAdmin.Errors("ERROR_MIGRATING_SERVER").Number Then
                MsgBox(strDescription, vbInformation, Application.ProductName)
                AppEventErrorHandler = vbCancel
            Else
                ' The title is the product name only once gblnAppTitleSet is True; until then the
                ' generic title is used.
                MsgBox(strDescription, vbInformation, IIf(gblnAppTitleSet, Application.ProductName, "There is a problem"))
                AppEventErrorHandler = vbCancel
            End If
        ElseIf lngNumber = UPDATEABLE_QUERY_ERR Then
            ' The original description is passed as the substitution argument to the
            ' COULD_NOT_WRITE_TO_SVD message, so the user sees it inside that text.
            MsgBox(gobjClassReference.AXLentAdmin.Errors("COULD_NOT_WRITE_TO_SVD").DDescription(New String() {strDescription}), _
                         vbInformation + vbOKOnly, Application.ProductName)
            AppEventErrorHandler = vbCancel
        ElseIf lngNumber = CONNECTION_CLOSED_ERR Then
            MsgBox(gobjClassReference.AXLentAdmin.Errors("SVD_MISSING").DDescription(Nothing), _
                  vbInformation + vbOKOnly, Application.ProductName)
            AppEventErrorHandler = vbCancel
        Else
            ' Any error outside the cases above is shown with its number, description and source,
            ' so unknown errors carry enough detail to trace.
            strMessage = "Error Number : [" & lngNumber & "]" & vbCrLf & _
                        "Description : [" & strDescription & "]" & vbCrLf & _
                        "Source : [" & strSource & "]" & vbCrLf

            strTitle = Application.ProductName
            AppEventErrorHandler = MsgBox(strMessage, vbOKOnly + vbExclamation, strTitle & " : An Unexpected Error Occurred")

            AppEventErrorHandler = vbCancel
        End If

        ' On Error Resume Next keeps a failure inside LogError from raising a new error; it is
        ' reported in a message box instead.
        If AttemptToLogError Or blnErrorLogged Then
            On Error Resume Next
            gobjClassReference.Logger.LogError(lngNumber, strSource, strDescription)
            If Err.Number <> 0 Then MsgBox("There is a problem attempting to log errors. The error was: " & Err.Description, vbExclamation)
        End If

    End Function

#Region ". Other Error Functions ."
    ''' <summary>
    ''' Builds the report authorisation message: the reason header is prefixed first, then the two
    ''' access-denied lead-in lines and their blank line are removed wherever they occur, and the
    ''' longer administrator title is shortened to Administrator.
    ''' </summary>
    Private Function ParseErrorforCalvefen(ByVal strDescription) As String

        Dim strError As String

        strError = strDescription

        strError = "You are not authorised to run this report. Reason: - " & vbCrLf & vbCrLf & strError

        strError = Replace(strError, "Access Denied on Function." & vbCrLf & vbCrLf, "")
        strError = Replace(strError, "Access Denied on Object." & vbCrLf & vbCrLf, "")
        strError = Replace(strError, "Evdavia Administrator", "Administrator")

        ParseErrorforCalvefen = strError

    End Function

    Public Sub ProcessUnhandledException(ByVal ex As System.Exception)
        Try
            ' HandleException returns True when the EventErrHandler policy wants the exception
            ' rethrown; here that ends the application instead.
            If ExceptionPolicy.HandleException(ex, "EventErrHandler") Then
                Application.Exit()
            End If
        Catch
            ' If the policy itself throws, the user is told to check the event log and the
            ' application exits, so an unhandled exception never lets it continue.
            System.Windows.Forms.MessageBox.Show("An unexpected exception occured while calling HandleException with " & _
                                                 "policy 'Global Policy'. " & _
                                                 "Please check the event log for details about the exception." & _
                                                 Environment.NewLine & Environment.NewLine, _
                                                 "Application Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try
    End Sub
#End Region

End Module
