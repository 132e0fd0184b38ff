' Gates features by product edition. Each function checks a global edition flag or the session
' license level. If the feature is restricted, it either raises a named error whose argument is a
' label describing the blocked feature, or, with ThrowError set to False, returns True so the
' caller can handle the refusal itself. Otherwise it returns the Boolean default, False. Each
' function maps only some enum members to a label.
Option Strict Off
Option Explicit On

Module modExpress

	Public Enum eExpressDisabled
		eDisAdminTool = 1
		eAddReport = 2
		eDisGenSchedule = 3
		eDisShowAdvanced = 4
        eDisRunRequest = 5
    End Enum

    ''' <summary>
    ''' Express check keyed on gblnExpressVer. Under ThrowError False, True means blocked and False
    ''' means allowed.
    ''' </summary>
    Public Function AssertEvdaviaExpressFeature(Feature As eExpressDisabled, Optional ThrowError As Boolean = True) As Boolean

        If gblnExpressVer = True Then

            Dim strMessage As String

            If Feature = eExpressDisabled.eDisAdminTool Then
                strMessage = GLOB.AXLentAdmin.GetLabel("AUTH_ACCESS_ADMIN_TOOL", GetSolutionAdminToolDesc)
            ElseIf Feature = eExpressDisabled.eAddReport Then
                strMessage = GLOB.AXLentAdmin.GetLabel("AUTH_CREATE_REPORTS")
            ElseIf Feature = eExpressDisabled.eDisGenSchedule Then
                strMessage = GLOB.AXLentAdmin.GetLabel("AUTH_SCHEDULE_REPORTS")
            ElseIf Feature = eExpressDisabled.eDisShowAdvanced Then
                strMessage = GLOB.AXLentAdmin.GetLabel("AUTH_ADVANCED_OPTS")
            ElseIf Feature = eExpressDisabled.eDisRunRequest Then
                strMessage = GLOB.AXLentAdmin.GetLabel("AUTH_REN_REP_RQS")
            End If

            If ThrowError Then

                ' The label goes in as the single element of the error's argument array.
                GLOB.AXLentAdmin.Errors("FUNCTION_UNAVAILABLE_TO_EXPRESS").RaiseMe(New Object() {strMessage})

            Else

                AssertEvdaviaExpressFeature = True

            End If

        End If

    End Function

    ''' <summary>
    ''' Evaluation check keyed on gblnDemoVer. Only eDisRunRequest gets a label here.
    ''' </summary>
    Public Function AssertEvdaviaEvaluationFeature(Feature As eExpressDisabled, Optional ThrowError As Boolean = True) As Boolean

        If gblnDemoVer = True Then

            Dim strMessage As String

            If Feature = eExpressDisabled.eDisRunRequest Then
                strMessage = GLOB.AXLentAdmin.GetLabel("AUTH_REN_REP_RQS")
            End If

            If ThrowError Then

                GLOB.AXLentAdmin.Errors("FUNCTION_UNAVAILABLE_TO_EVALUATION").RaiseMe(New Object() {strMessage})

            Else

                AssertEvdaviaEvaluationFeature = True

            End If

        End If

    End Function

    Public Function AssertEvdaviaLowFeature(Feature As eExpressDisabled, Optional ThrowError As Boolean = True) As Boolean

        ' A runtime error in this function is reported by the handler below and then exits through
        ' NormalExit, so the result stays at whatever was assigned before the error.
        On Error GoTo Err_

        ' The empty branch skips the check while gblnRunningInIDE is set. The function then
        ' returns False, as if allowed. Otherwise it restricts on the Pastel low-end level, the
        ' gblnPastelLowVer flag, or a WGE build at the low-end level.
        If gblnRunningInIDE = True Then

        ElseIf GSesh("LicenseLevel") = eLicenseLevel.ePastelLowEnd _
            Or gblnPastelLowVer _
            Or (IsEvdaviaWGE() And GSesh("LicenseLevel") = eLicenseLevel.eLowEnd) Then

            Dim strMessage As String

            If Feature = eExpressDisabled.eDisAdminTool Then
                strMessage = GLOB.AXLentAdmin.GetLabel("AUTH_ACCESS_ADMIN_TOOL", GetSolutionAdminToolDesc)
            ElseIf Feature = eExpressDisabled.eDisRunRequest Then
                strMessage = GLOB.AXLentAdmin.GetLabel("AUTH_REN_REP_RQS")
            End If

            If ThrowError Then
                ' Answering Yes skips the raise, and the function then returns False.
                If RunningInIDE() Then
                    Dim vboxanswer As MsgBoxResult = MsgBox("DEBUG : FUNCTION_UNAVAILABLE_TO_LOW_EDITION : Skip Error", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "IDE Mode Debugging")
                    If vboxanswer = MsgBoxResult.No Then
                        GLOB.AXLentAdmin.Errors("FUNCTION_UNAVAILABLE_TO_LOW_EDITION").RaiseMe(New Object() {strMessage})
                    End If
                Else
                    GLOB.AXLentAdmin.Errors("FUNCTION_UNAVAILABLE_TO_LOW_EDITION").RaiseMe(New Object() {strMessage})
                End If

            Else

                AssertEvdaviaLowFeature = True

            End If

        End If
NormalExit:
        Exit Function
Err_:
        ' Resume NormalExit clears the error state before leaving.
        ErrorMsgAL(CStr(Erl), ErrorDescription:=Err.Description)
        Resume NormalExit

    End Function

End Module
