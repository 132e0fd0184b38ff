Option Explicit

Imports PLLIB

Module modMonitoring

    Public gblnHistoricRqViewMode As Boolean
    ''' <summary>
    ''' KillImmediate declares a local constant with the same name and text, which shadows this one
    ''' inside that method.
    ''' </summary>
    Private Const ERR_RQ_FORCE_TERMINATE As String = "The Report Request was forecfully terminated by an Administrator. Please try again later or contact your Administrator for support."
    Private Const ERR_RQ_FORCE_CANCEL As String = "The Report Request was forecfully cancelled by an Administrator. Please try again later or contact your Administrator for support."

    ''' <summary>
    ''' Does not stop any process itself. It writes RequestTerminate = True onto the request record
    ''' through msub_IEditable_Update, using a one-field collection.
    ''' </summary>
    Public Sub RequestServerKill(ByRef oRequest As IBrowsable)
        Dim colRecordFields As Collection
        colRecordFields = New Collection

        ' The collection key must equal the name used when indexing the field next, or the value
        ' assignment fails.
        colRecordFields.Add(FieldFactory( _
                                "RequestTerminate", "RequestTerminate ", _
                                ADODB.DataTypeEnum.adInteger, 50, enumEditMethod.eReadWriteOnInsert, False, Nothing, Nothing, ""), _
                                "RequestTerminate")

        colRecordFields("RequestTerminate").Value = True

        msub_IEditable_Update(colRecordFields, oRequest, False, False, "", Nothing, True)

        colRecordFields = Nothing
    End Sub

    ''' <summary>
    ''' Marks the request cancelled by writing its status and an extended error description onto the
    ''' record.
    ''' </summary>
    Public Sub RequestServerCancel(ByRef oRequest As IBrowsable)
        Dim colRecordFields As Collection
        colRecordFields = New Collection
        colRecordFields.Add(FieldFactory("ErrDescription", "ErrDescription", _
                                                     ADODB.DataTypeEnum.adVarChar, 1000, enumEditMethod.eReadWriteOnInsert, False, Nothing, Nothing, ""), "ErrDescription")
        colRecordFields.Add(FieldFactory("status", "status", _
                                ADODB.DataTypeEnum.adInteger, 50, enumEditMethod.eReadWriteOnInsert, False, Nothing, Nothing, ""), "status")
        ' The message is appended to any existing description with no separator, and MapNull turns
        ' a null into "". For example, "Timeout." becomes "Timeout.The Report Request was ...".
        colRecordFields("ErrDescription").Value = MapNull(oRequest.RawData.Fields("ErrDescription").Value, "") & ERR_RQ_FORCE_CANCEL
        colRecordFields("status").Value = PLMonitor.eRequestStatus.eCancelled
        msub_IEditable_Update(colRecordFields, oRequest, False, False, "", Nothing, True)
        colRecordFields = Nothing
    End Sub

    ''' <summary>
    ''' Processes are killed only when the request's ProcessServer equals this workstation's name.
    ''' Otherwise the user is only informed and the record is left unchanged.
    ''' </summary>
    Public Sub KillImmediate(ByRef oRequest As IBrowsable)
        'Kills the Request Server and it's associated Excel Automation Server
        'provided the Request Server Machine is on the local machine.
        Const ERR_RQ_FORCE_TERMINATE As String = "The Report Request was forecfully terminated by an Administrator. Please try again later or contact your Administrator for support."

        Dim intProcIDExcelServer As Integer
        Dim intProcIDRequestServer As Integer
        Dim strCurrWsname As String
        Dim strReqSvrWsName As String
        Dim NewRecordFields As Collection

        strCurrWsname = GetWorkstationName()
        With oRequest.RawData
            ' Missing values become "" for the server name and -1 for each process ID. The -1 IDs
            ' are still passed to KillProcess if the user confirms.
            strReqSvrWsName = MapNull(.Fields("ProcessServer").Value, "")
            intProcIDRequestServer = MapNull(.Fields("ProcessID").Value, -1)
            intProcIDExcelServer = MapNull(.Fields("ExcelProcessID").Value, -1)
        End With

        If strReqSvrWsName = strCurrWsname Then
            If GLOB.AXLentAdmin.AskYesNoQuestion("KILL_REQUEST", _
                                                    New Object() {intProcIDExcelServer, _
                                                    intProcIDRequestServer, _
                                                    strReqSvrWsName}, _
                                                    "Confirm Terminate") = vbYes Then
                ' The spreadsheet automation process is killed before the request server process.
                ' Both calls pass 0 as the second argument.
                KillProcess(intProcIDExcelServer, 0)
                KillProcess(intProcIDRequestServer, 0)
                NewRecordFields = New Collection
                NewRecordFields.Add(FieldFactory("status", "status", _
                                        ADODB.DataTypeEnum.adInteger, 50, enumEditMethod.eReadWriteOnInsert, False, Nothing, Nothing, ""), "status")
                NewRecordFields.Add(FieldFactory("ErrDescription", "ErrDescription", _
                                                       ADODB.DataTypeEnum.adVarChar, 1000, enumEditMethod.eReadWriteOnInsert, False, Nothing, Nothing, ""), "ErrDescription")
                ' As in a cancel, the existing description is kept and the terminate message is
                ' appended. The status becomes eTerminated.
                NewRecordFields("ErrDescription").Value = MapNull(oRequest.RawData.Fields("ErrDescription").Value, "") & ERR_RQ_FORCE_TERMINATE
                NewRecordFields("status").Value = PLMonitor.eRequestStatus.eTerminated
                ' Unlike the other two updates in this module, this call passes True as the fourth
                ' argument.
                msub_IEditable_Update(NewRecordFields, oRequest, False, True, "", Nothing, True)
                NewRecordFields = Nothing
            End If
        Else
            MsgBox(GLOB.AXLentAdmin.GetLabel("KILL_REQUEST_NOT_LOCAL", New Object() {strReqSvrWsName}), vbInformation, "Terminate Not Possible")
        End If
    End Sub

End Module
