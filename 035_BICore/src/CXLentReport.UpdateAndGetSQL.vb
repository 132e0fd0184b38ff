Option Explicit On


Imports ADODB
Imports System.Windows.Forms
Imports PLLIB
Imports Newtonsoft.Json.Linq
Imports System
Imports BICore.modConversionUtils
Imports BICore.modDotNetAddOns
Imports BICore.modFeatureSuport
Imports BICore.modGeneralUtils
Imports BICore.modGlobalisation
Imports BICore.modMain
Imports BICore.modMetaData
Imports BICore.modPLDataUtils
Imports BICore.modTracing
Imports BICore.modIxsaNixAdmin
Imports BICore.modIxsaNixExpr
Partial Friend Class CXLentReport
    Implements PLLIB.IBrowsable
    Implements PLLIB.IEditable
    Implements PLLIB.IDeletable
    Implements PLLIB.IDescribable
    Implements PLLIB.IDisplay
    Implements PLLIB.ICopy
    Implements PLLIB.IParseable
    Implements PLLIB.ICustomMethods
    Implements PLLIB.ISignalUI
    Implements PLLIB.IMoveable
    Implements PLLIB.IPermissionCheck
    Implements _IExposeMandatoryFields


    Public Overloads Sub Update(ByVal Fields As Collection) Implements PLLIB.IEditable.Update
        Const ThisSub As String = "Report.Update()"
        If gblnTracing Then TraceLogMsg("In Report.Update", cstrCALLROUTINE)
        AssertPermissionCheck(New Object() {CType(10101, eSecuredActions), CType(10103, eSecuredActions)}, -1)

        On Error GoTo InstallErr
        Dim lngCurrID As Integer
        Dim blnTransInProgress As Boolean
        lngCurrID = Me.ID
        If gblnTracing Then TraceLogMsg("GData.Connection.BeginTrans", cstrCALLROUTINE)
        GData.Connection.BeginTrans()
        blnTransInProgress = True

        If IsInEditsCollection(Fields, "name") Then
            AssertDisallowBlankFields(Fields, "name")
            If Fields.Item("name").value <> Me.Name Then
                SyncReportNameandTemplate(Fields, CStr(Fields.Item("name").value))
                SyncReportNameandCubFile(Fields, CStr(Fields.Item("name").value))
                If IsInEditsCollection(Fields, "id") Then
                    SyncReportNameandUnionSubReports(Fields.Item("id").value, Fields.Item("name").value)
                End If
            End If
        End If


        If FeatureSupported(eFeatureGroups.RestrictionsOnTopResults) Then
            If IsInEditsCollection(Fields, "top_rows") Then
                If Trim(MapNull(Fields.Item("top_rows").value, "")) = "" Then
                    Fields.Item("top_rows").value = DBNull.Value
                End If
            End If
        End If

        If FeatureSupported(eFeatureGroups.RestrictionsOnTopResults) Then
            If IsInEditsCollection(Fields, "locked") Then
                If Fields.Item("locked").value <> Me.RawData.Fields("locked").value Then
                    Dim strConfirmPassword As String
                    Dim strOldPassword As String
                    Dim lReportList As IBrowsable
                    Dim varTemp As Object

                    Do
                        If Fields.Item("locked").value = True Then
                            lReportList = Nothing
                            varTemp = UserSelectMultiple(lReportList, False, enumSelectMode.eSelectComboList, GLL("ENTER_UNLOCK_PASSWORD", Nothing), Nothing, Nothing, Nothing, 0, IIf(IsSimplyAccounting(), MapNull(Me.RawData.Fields("locked_pswd").Value, ""), ""), Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
                            If IsArray(varTemp) Then
                                strOldPassword = varTemp(LBound(varTemp))
                            Else
                                GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                            End If
                            lReportList = Nothing
                            varTemp = UserSelectMultiple(lReportList, False, enumSelectMode.eSelectComboList, GLL("CONFIRM_UNLOCK_PASSWORD", Nothing), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
                            If IsArray(varTemp) Then
                                strConfirmPassword = varTemp(LBound(varTemp))
                            Else
                                GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                            End If
                        Else
                            'CHECK OLD PASSWORD
                            strConfirmPassword = MapNull(Me.RawData.Fields("locked_pswd").Value, "")
                            lReportList = Nothing
                            varTemp = UserSelectMultiple(lReportList, False, enumSelectMode.eSelectComboList, GLL("UNLOCK_PASWORD", Nothing), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
                            If IsArray(varTemp) Then
                                strOldPassword = varTemp(LBound(varTemp))
                            Else
                                GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                            End If
                        End If
                        If strOldPassword = strConfirmPassword Then Exit Do
                        If Fields.Item("locked").value Then
                            GLOB.AXLentAdmin.Errors("PASSWORD_CONFIRM_FAIL").RaiseMe()
                        Else
                            GLOB.AXLentAdmin.Errors("PASSWORD_INCORRECT").RaiseMe()
                        End If
                    Loop
                    If Fields.Item("locked").value = True Then
                        If Not GSesh("SQLCESVD") Then
                            GData.ExecTransaction("UPDATE Report SET locked_pswd = '" & Replace(strOldPassword, "'", "''") & "' WHERE id = " & Me.ID)
                        Else
                            GData.Connection.Execute("UPDATE Report SET locked_pswd = '" & Replace(strOldPassword, "'", "''") & "' WHERE id = " & Me.ID)
                        End If
                    End If
                End If
            End If
        End If

        If FeatureSupported(eFeatureGroups.RenderMethods) Then
            If IsInEditsCollection(Fields, "render_method") AndAlso MapNull(Fields.Item("render_method").value, False) = True Then

                Dim strDotNetVersion As String
                Dim dblVersion As Double
                strDotNetVersion = GetLatestDotNetFrameworkVersionOnClient()
                dblVersion = Val(Replace(Left(strDotNetVersion, 3), ".", ""))
                If dblVersion < 35 Then
                    GLOB.AXLentAdmin.Errors("NO_DOTNETFRAMEWORK_THAT_SUPPORTS_XMLRENDERING").RaiseMe()
                End If
            End If
        End If

        If gblnTracing Then TraceLogMsg("msub_Update ", cstrCALLROUTINE)
        msub_IEditable_Update(Fields, Me, True, False, "", Nothing, IIf(GSesh("SQLSVD") Or GSesh("SQLCESVD"), False, True))

        If gblnTracing Then TraceLogMsg("Report.Update () GData.Connection.CommitTrans", cstrCALLROUTINE)
        GData.Connection.CommitTrans()
        blnTransInProgress = False
        If gblnTracing Then TraceLogMsg("Report.Update () GData.Connection.CommitTrans = True", cstrCALLROUTINE)

        If gblnTracing Then TraceLogMsg("Report.() Refresh", cstrCALLROUTINE)
        Call Me.Refresh()
        If gblnTracing Then TraceLogMsg("Report.() SSeek lngCurrID", cstrCALLROUTINE)
        Call Me.SSeek(lngCurrID)


        Exit Sub
InstallErr:
        Dim lErrNum As Integer
        Dim strErrDesc As String
        Dim strErrSource As String
        Dim strErrHelpFile As String
        Dim strErrHelpCont As String

        lErrNum = Err.Number
        strErrSource = Err.Source
        strErrDesc = Err.Description
        strErrHelpFile = Err.HelpFile
        strErrHelpCont = Err.HelpContext
        Call PushError(lErrNum, strErrSource, strErrDesc, strErrHelpFile, strErrHelpCont)

        Err.HelpFile = strErrHelpFile
        Err.Description = strErrDesc
        Err.Source = strErrSource
        Err.Number = lErrNum
        If blnTransInProgress Then
            If gblnTracing Then TraceLogMsg(ThisSub & " GData.Connection.RollBackTrans", cstrCALLROUTINE)
            GData.Connection.RollbackTrans()
            If gblnTracing Then TraceLogMsg(ThisSub & " GData.Connection.RollBackTrans Complete", cstrCALLROUTINE)
            blnTransInProgress = False
        End If
        Call PopError(CError.RaiseActions.eRaiseAndClear)
    End Sub

    Public Function GetSQL(Optional ByVal LimitRows As Integer = -1, Optional ByVal DateFormat As String = "", Optional ByVal DateDelimiter As String = "", Optional ByVal ThisClauseOnly As String = "SQL", Optional ByVal SubstituteParams As Boolean = False, Optional ByVal ParamVals As Object = Nothing, Optional ByVal MatchParamIdentifiers As Boolean = True, Optional ByVal SubSysVars As Boolean = True) As String
        Dim lngTopRows As Integer
        lngTopRows = Me.Toprows(LimitRows)
        If XCast.CastXContainer(Me.MyContainer).IsStoredProc Or XCast.CastXContainer(Me.MyContainer).IsSQLQuery Then
            GetSQL = GetSQLStoredProc(lngTopRows, DateFormat, DateDelimiter, ThisClauseOnly, SubstituteParams, ParamVals, MatchParamIdentifiers, SubSysVars)
        Else
            GetSQL = GetSQLNormal(lngTopRows, DateFormat, DateDelimiter, ThisClauseOnly, SubstituteParams, ParamVals, MatchParamIdentifiers, SubSysVars)
        End If
    End Function

    Private Function GetParameterPassThroughIndicatorArray()
        Dim Rstrm As Recordset
        Rstrm = GetReportExpressionData(Me.ID, Nothing, True)
        Dim IndicatorArray
        IndicatorArray = DBNull.Value
        With Rstrm
            If Not .BOF And Not .EOF Then
                Do While Not .EOF
                    If Rstrm.Fields("report_entity_type_id").Value = enumRptEntityGroups.eParameter Then
                        If Not IsArray(IndicatorArray) Then
                            ReDim IndicatorArray(0)
                        Else
                            ReDim Preserve IndicatorArray(UBound(IndicatorArray) + 1)
                        End If
                        IndicatorArray(UBound(IndicatorArray)) = 0
                        If MapNull(Rstrm.Fields("is_raw_field").Value, 0) = eExpressionTypes.ePassThroughParam Then
                            IndicatorArray(UBound(IndicatorArray)) = 1
                        End If
                    End If
                    .MoveNext()
                Loop
            End If
        End With
        GetParameterPassThroughIndicatorArray = IndicatorArray
        Rstrm.Close()
        Rstrm = Nothing
    End Function
    Private Function HasPassthroughParameters() As Boolean
        Dim lngCount As Integer
        Dim IndicatorArray
        IndicatorArray = GetParameterPassThroughIndicatorArray()

        If IsArray(IndicatorArray) Then
            For lngCount = LBound(IndicatorArray) To UBound(IndicatorArray)
                If IndicatorArray(lngCount) = 1 Then
                    HasPassthroughParameters = True
                    Exit For
                End If
            Next
        End If
    End Function

End Class
