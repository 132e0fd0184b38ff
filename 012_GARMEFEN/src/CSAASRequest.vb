' Represents a row of the request table: a named request for a report, with a numeric status and a
' raw ExecutionStatus text that collects the report's progress messages. ReportStatuses parses
' that text into a list of status strings. ProgressPercentage compares that list in order with the
' estimated steps of the CSAASReport given by ReportID to express progress as a percentage. Unlike
' the other entities, GetNewInstance passes this instance's ConnectionString on, so new instances
' made through it use the same database.
Imports FENVELIN

Public Class CSAASRequest
    Inherits CDataEntity

    Private mlngStatus As Int64
    Private mstrName As String = ""
    Private mlngReportID As Int64
    Private mstrExecutionStatus As String

    Public Property Status As Int64
        Get
            Return mlngStatus
        End Get
        Set(value As Int64)
            mlngStatus = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return mstrName
        End Get
        Set(value As String)
            mstrName = value
        End Set
    End Property

    Public Property ReportID As Int64
        Get
            Return mlngReportID
        End Get
        Set(value As Int64)
            mlngReportID = value
        End Set
    End Property

    Public Property ExecutionStatus As String
        Get
            Return mstrExecutionStatus
        End Get
        Set(value As String)
            mstrExecutionStatus = value
        End Set
    End Property

    Public Overrides Sub AddChild(obj As Object)
        ' not applicable 
    End Sub

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASRequest(ConnectionString)
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        ' not applicable
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.SQLFTString)
        AddFieldPropertyMap("status", "Status", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("ReportID", "ReportID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("ExecutionStatus", "ExecutionStatus", CData.SQLFormatEnum.SQLFTString)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
        ' nothing
    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object)
        'no child relationship
    End Function

    Public Sub New(Optional ByVal ConnectionString As String = "")
        ' The given string goes through CSAASDB, and the base entity receives CSAASDB's
        ' ConnectionString rather than the argument itself.
        MyBase.New("request", "id", "ID", New CSAASDB(ConnectionString).ConnectionString)

    End Sub

    ''' <summary>
    ''' Returns the parsed status strings in their original order, or Nothing (not an empty array)
    ''' when no row yields a status.
    ''' </summary>
    Public ReadOnly Property ReportStatuses() As String()
        Get
            Dim arrRows() As String
            Dim arrStep() As String
            Dim arrCurrStatuses() As String = Nothing
            Dim strCurrStatus As String
            Dim bMultiColumn As Boolean = False

            'if the latest statuses are multifield, then split the statuses by line then by tab.
            'the second field of the split is "status" and the firsr the time of the status.
            arrRows = Me.ExecutionStatus.Split("|")
            ' The format is decided once for the whole text: if a tab appears anywhere, every row
            ' is parsed as tab-separated fields.
            bMultiColumn = InStr(Me.ExecutionStatus, vbTab) > 0

            For ix As Int32 = arrRows.GetLowerBound(0) To arrRows.GetUpperBound(0)
                strCurrStatus = ""
                If bMultiColumn Then
                    arrStep = arrRows(ix).Split(vbTab)
                    ' Rows need at least three fields; e.g. "10:02<tab>REP STATUS<tab>Loading"
                    ' gives "Loading", while rows with fewer fields or another identifier are
                    ' dropped.
                    If arrStep.GetUpperBound(0) >= 2 Then
                        'status identifier should be REP STATUS 
                        If arrStep(1) = "REP STATUS" Then strCurrStatus = arrStep(2)
                    End If
                Else
                    strCurrStatus = arrRows(ix)
                End If
                If strCurrStatus <> "" Then
                    If arrCurrStatuses Is Nothing Then
                        ReDim arrCurrStatuses(0)
                    Else
                        ' The array grows by one element for each kept status.
                        ReDim Preserve arrCurrStatuses(UBound(arrCurrStatuses) + 1)
                    End If
                    'remove some newlines that can be introduced by custom reports
                    arrCurrStatuses(UBound(arrCurrStatuses)) = Replace(strCurrStatus, vbCrLf, "")
                End If
            Next
            Return arrCurrStatuses
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when there are no statuses; otherwise it returns the share of estimated steps
    ''' reached, based on the last step matched in order.
    ''' </summary>
    Public ReadOnly Property ProgressPercentage() As Int16
        Get
            Dim objReport As New CSAASReport
            Dim intPerc As Int16 = 0
            Dim intCurrStep As Int16 = -1
            Dim intStartToLookFromStep As Int16 = -1

            If ReportStatuses Is Nothing Then Return 0
            ' Loads the report so its ReportEstimatedSteps can be compared; ReportStatuses is
            ' parsed again on every access in the loop below.
            objReport.GetByID(Me.ReportID)

            For ixStatus As Int32 = ReportStatuses.GetLowerBound(0) To ReportStatuses.GetUpperBound(0)
                'loop through the statuses until you find the 1st match from the estimated steps
                'keep looking for estimated steps until next end of statuses list, or next match that is after the previously matched step
                If intStartToLookFromStep = -1 Then intStartToLookFromStep = objReport.ReportEstimatedSteps.GetLowerBound(0)
                ' The search starts after the last matched step, so steps must appear in order: a
                ' status matching an earlier step is ignored, and a status matching nothing leaves
                ' the position unchanged.
                For ixStep As Int16 = intStartToLookFromStep To objReport.ReportEstimatedSteps.GetUpperBound(0)
                    If ReportStatuses(ixStatus) = objReport.ReportEstimatedSteps(ixStep) Then
                        intCurrStep = ixStep
                        intStartToLookFromStep = intCurrStep + 1
                        Exit For
                    End If
                Next
            Next

            ' Example: with four estimated steps and statuses matching steps 0 and 2, intCurrStep
            ' is 2 and the result is (2+1)/4*100 = 75; with no match intCurrStep stays -1 and the
            ' result is 0.
            If objReport.ReportEstimatedSteps.Length > 0 Then intPerc = CInt(CDbl(intCurrStep + 1) / CDbl(objReport.ReportEstimatedSteps.Length) * 100)

            Return intPerc
        End Get
    End Property

End Class
