' Maps one row of the saas_report_additionaldetail table onto a data entity that holds a report's
' average run time in seconds, keyed by the report it describes. The constructor fixes the table,
' the id key column and the connection string, and SetFieldPropertyMappings ties the two columns
' to the two properties; GetByReportID then uses that mapping to filter by report.
Imports FENVELIN

Public Class CSAASReportAdditionDetails
    Inherits CDataEntity

    Private mlngReportID As Int64
    Private mlngAvgRunTimeSecs As Int64

    Public Property FKReportID() As Int64
        Get
            Return mlngReportID
        End Get
        Set(ByVal value As Int64)
            mlngReportID = value
        End Set
    End Property

    Public Property AverageRunTimeSecs() As Int64
        Get
            Return mlngAvgRunTimeSecs
        End Get
        Set(ByVal value As Int64)
            mlngAvgRunTimeSecs = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a filter of FKReportID equal to reportID on a fresh instance and returns the first
    ''' matching row, or Nothing when none match; any matches after the first are ignored.
    ''' </summary>
    Public Function GetByReportID(ByVal reportID As Int64) As CSAASReportAdditionDetails
        Dim objAddDetails As New CSAASReportAdditionDetails
        Dim objFilter As CDataEntityFilter
        Dim arrColl As ArrayList

        objFilter = objAddDetails.GetNewFilter

        objFilter.AddExpression(Nothing, New CDataEntityProperty("FKReportID"), New CDEExprOperator(CDEExprOperator.Types.eEqualsTo), reportID)

        arrColl = objAddDetails.GetListOf(objFilter)
        If arrColl.Count > 0 Then
            objAddDetails = arrColl.Item(0)
        Else
            objAddDetails = Nothing
        End If
        Return objAddDetails
    End Function

    Public Overrides Sub AddChild(obj As Object)
        ' no children
    End Sub

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASReportAdditionDetails
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        ' no children
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("fk_report_id", "FKReportID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("average_runtime_secs", "AverageRunTimeSecs", CData.SQLFormatEnum.SQLFTNumber)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
        ' nothing 
    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object)
        'no master relationship
    End Function

    Public Sub New()
        ' The connection string comes from a new CSAASDB created with no argument.
        MyBase.New("saas_report_additionaldetail", "id", "ID", New CSAASDB().ConnectionString)
    End Sub

End Class
