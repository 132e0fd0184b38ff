' Persists a report definition in the report table and derives related data through side tables.
' Template, macro, add-in and render settings come from the field map. The container and
' system-type properties load fresh records on each read, while Group is loaded once and cached.
' ContainerID reads and writes the report_entity row that links the report to its container, and
' GetListOfForSystemType follows that same link outwards to find reports by system type.
' ReportEstimatedSteps turns the render settings into an ordered list of progress messages,
' computed once per instance.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports FENVELIN

Public Class CSAASReport
    Inherits CDataEntity

#Region "Public Enums"

    ''' <summary>
    ''' eConsolidationReport is -1 and there is no 1, so these values must not be treated as a
    ''' contiguous range; IsViewableReport decides which of them count as viewable.
    ''' </summary>
    Public Enum enumReportTypes
        eNormalReport = 0
        eConsolidationReport = -1
        eSubQueryReport = 2
        eUnionReport = 3
        eCubeReport = 4
        eCubeDef = 5
        eExcelLinkReport = 6
        eETLDataPump = 7
        eETLScript = 8
        eETLDBCloner = 9
        eETLUnion = 10
    End Enum
#End Region

#Region "Private Member Variables"

    Private mlngID As Long
    Private mstrName As String
    Private mlngSystemType As Long
    Private mlngContainerID As Long
    Private mstrTemplate As String
    Private mstrFunctionalGUID As String
    Private meReportType As enumReportTypes
    Private mlngHidden As Long
    Private mstrPostMacros As String
    Private mstrRunAddins As String
    ''' <summary>
    ''' Nullable: no value selects the longer step list in ReportEstimatedSteps, and any value
    ''' selects the shorter one.
    ''' </summary>
    Private mlngRenderMethod As Long?
    ''' <summary>
    ''' Filled once by ReportEstimatedSteps and reused after that, guarded by mblnsetStepInfo.
    ''' </summary>
    Private mlstEstimatedReportSteps As List(Of String)

#End Region

#Region "CSAASReport Creator"

    Public Sub New(Optional ByVal ConnectionString As String = "")
        MyBase.New("report", "id", "ID", New CSAASDB(ConnectionString).ConnectionString, True)
    End Sub

#End Region


#Region "CSAASReport Public Properties"


    Property Name As String
        Get
            Name = mstrName
        End Get
        Set(name As String)
            mstrName = name
        End Set
    End Property


    Public Property Template As String
        Get
            Template = mstrTemplate
        End Get
        Set(vTemplate As String)
            mstrTemplate = vTemplate
        End Set
    End Property

    Property PostMacros As String
        Get
            PostMacros = mstrPostMacros
        End Get
        Set(macros As String)
            mstrPostMacros = macros
        End Set
    End Property

    Property RunAddins As String
        Get
            RunAddins = mstrRunAddins
        End Get
        Set(addins As String)
            mstrRunAddins = addins
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets how the template is stored.
    ''' </summary>
    Property RenderMethod As Long?
        Get
            RenderMethod = mlngRenderMethod
        End Get
        Set(method As Long?)
            mlngRenderMethod = method
        End Set
    End Property

    Public Property FunctionalGUID As String
        Get
            FunctionalGUID = mstrFunctionalGUID
        End Get
        Set(ByVal Value As String)
            mstrFunctionalGUID = Value
        End Set
    End Property

    Public Property SystemType As Long
        Get
            SystemType = mlngSystemType
        End Get
        Set(vSystemType As Long)
            mlngSystemType = vSystemType
        End Set
    End Property

    ''' <summary>
    ''' Each read replaces the stored field with the ID of the container found through
    ''' report_entity, so a set value is not read back directly. Setting points this report's
    ''' report_entity link at that container; the containers themselves are not changed.
    ''' </summary>
    Public Property ContainerID As Long
        Get
            mlngContainerID = ReportContainer.ID
            ContainerID = mlngContainerID
        End Get
        Set(vContainerID As Long)
            mlngContainerID = vContainerID

            ' Uses a separate CData connection that is closed in Finally, so it is released even
            ' when the update fails.
            With New CData(Me.ConnectionString)
                Try
                    .Connection.Open()
                    Dim cmd As System.Data.Common.DbCommand = .Connection.CreateCommand()
                    ' Only updates an existing link row; when this report has no report_entity row
                    ' of type 1, nothing is inserted and the statement simply affects no rows.
                    cmd.CommandText = "UPDATE report_entity SET entity_id = ? WHERE report_id = ? AND report_entity_type_id = 1"
                    ' Parameters are positional, so the array order must match the placeholders:
                    ' the container ID for entity_id first, then this report's ID.
                    For Each lngValue As Long In New Long() {mlngContainerID, ID}
                        Dim prm As System.Data.Common.DbParameter = cmd.CreateParameter()
                        prm.Value = lngValue
                        cmd.Parameters.Add(prm)
                    Next
                    cmd.ExecuteNonQuery()
                Finally
                    .DisConnect()
                End Try
            End With
        End Set
    End Property

    Public Property ReportType As enumReportTypes
        Get
            ReportType = meReportType
        End Get
        Set(ByVal value As enumReportTypes)
            meReportType = value
        End Set
    End Property

    Public Property Hidden As Long
        Get
            Hidden = mlngHidden
        End Get
        Set(ByVal value As Long)
            mlngHidden = value
        End Set
    End Property


    Public ReadOnly Property ReportContainer As CSAASContainer
        Get
            Dim tcon As New CSAASContainer(Me.ConnectionString)
            ' Reads the linked entity_id through GetContainerIDSQL and loads that container; a new
            ' container object is built on every read.
            tcon.GetByID(CLng(New CData(Me.ConnectionString).ExecuteScalar(Me.GetContainerIDSQL)))
            ReportContainer = tcon
        End Get
    End Property

    Private muGroup As CSAASGroup = Nothing
    ReadOnly Property Group As CSAASGroup
        Get
            ' Loaded on first read and then cached in muGroup for the life of the instance.
            If muGroup Is Nothing Then
                Dim sql As String
                Dim dbConnection As New CSAASDB(ConnectionString)
                Dim dt As New CData(dbConnection.ConnectionString)
                ' Selects the group_detail rows whose member is this report with member_type 1.
                sql = "select group_id from group_detail where member_id = " & CStr(ID) & " and member_type = " & CStr(1)
                Dim dTable As DataTable = dt.GetDataTable(sql)
                muGroup = New CSAASGroup(New CSAASDB(ConnectionString).ConnectionString)
                ' Takes the first matching row only; if the report belongs to no group, Rows(0)
                ' throws instead of returning Nothing.
                muGroup.GetByID(dTable.Rows(0)("group_id"))
            End If
            Group = muGroup
        End Get
    End Property

    ''' <summary>
    ''' Finds reports whose type-1 report_entity link points at a container whose joined container
    ''' and connection_info rows carry the given systemtype_id, then loads them through an ID IN
    ''' filter. When no report matches, the result is Nothing rather than an empty list, so callers
    ''' must check for Nothing.
    ''' </summary>
    Public Function GetListOfForSystemType(ByVal SystemTypeID As Long) As ArrayList
        Dim dt As New CData(Me.ConnectionString)

        Dim sql As String = " SELECT report_entity.report_id " &
                            " FROM report_entity INNER JOIN container ON report_entity.entity_id = container.id " &
                            "      INNER JOIN connection_info ON container.connection_info_id = connection_info.id" &
                            " WHERE report_entity_type_id = " & CStr(1) &
                            " AND  systemtype_id = " & CStr(SystemTypeID)

        Dim dTable As DataTable = dt.GetDataTable(sql)
        Dim lngReportIDs As ArrayList
        Dim reportList As ArrayList
        If dTable.Rows.Count > 0 Then
            lngReportIDs = New ArrayList
            For Each dRow As DataRow In dTable.Rows
                ' Collects the raw report_id values, which become the value list of the IN
                ' expression below.
                lngReportIDs.Add(dRow("report_id"))
            Next

            Dim ef As CDataEntityFilter = Me.GetNewFilter
            ef.AddExpression(Nothing, New CDataEntityProperty("ID"), New CDEExprOperator(CDEExprOperator.Types.In), lngReportIDs)

            reportList = GetListOf(ef)
        End If


        If reportList Is Nothing Then
            GetListOfForSystemType = Nothing
        Else
            GetListOfForSystemType = reportList
        End If


    End Function

    ''' <summary>
    ''' Used by ReportContainer; its type-1 filter matches the same row that the ContainerID setter
    ''' updates.
    ''' </summary>
    Private Function GetContainerIDSQL() As String
        GetContainerIDSQL = "SELECT entity_id FROM report_entity WHERE report_id = " & CStr(ID) & " AND report_entity_type_id = " & CStr(1)
    End Function


    ReadOnly Property ReportSystemType As CSAASSystemType
        Get
            ' Builds and loads a new CSAASSystemType from SystemType on each read.
            ReportSystemType = New CSAASSystemType(Me.ConnectionString)
            ReportSystemType.GetByID(SystemType)
        End Get
    End Property

#End Region

#Region "CEvents Array Management Functions"


    Public Overrides Sub AddChild(obj As Object)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New CSAASReport(Me.ConnectionString)
    End Function


    Protected Overrides Sub SetChildObjectExposers()

    End Sub

#End Region

    Public ReadOnly Property ReportEstimatedSteps() As String()
        Get

            ' The list is built on the first read only; later changes to RenderMethod, RunAddins
            ' or PostMacros on the same instance are not reflected.
            If Not mblnsetStepInfo Then
                Dim rm As New CReportManager
                Dim intChildSteps As Int16 = 1

                ' A union report gets one pair of refresh and render steps per child report; any
                ' other report gets a single pair.
                If rm.IsUnionReport(ID) Then
                    intChildSteps = CType(rm.GetUnionReportChildrenIDs(ID).Length, Int16)
                End If

                mblnsetStepInfo = True
                mlstEstimatedReportSteps = New List(Of String)

                ' Example: no RenderMethod, a non-union report, RunAddins "A;B" and PostMacros "M"
                ' give eight steps: summary, parameters, formulae, data, Add-In A, Add-In B, Macro
                ' M, then WorkBook Closed.
                If Not RenderMethod.HasValue Then
                    mlstEstimatedReportSteps.Add("Workbook Summary Information Written")
                    mlstEstimatedReportSteps.Add("Parameter Sheet Written")

                    For i As Int16 = 1 To intChildSteps
                        mlstEstimatedReportSteps.Add("Formulae Refreshed")
                        mlstEstimatedReportSteps.Add("Data Rendered")
                    Next

                    'Now Add any addins and macros to run
                    If RunAddins IsNot Nothing AndAlso Trim(RunAddins) <> "" Then
                        ' Split keeps empty pieces, so a trailing or doubled semicolon adds a step
                        ' with an empty name in the brackets.
                        Dim addins As String() = Split(RunAddins, ";")
                        If addins.Length > 0 Then

                            For Each addIn In addins
                                mlstEstimatedReportSteps.Add("Add-In: [" & addIn & "] Completed")
                            Next

                        End If
                    End If


                    If PostMacros IsNot Nothing AndAlso Trim(PostMacros) <> "" Then
                        Dim macros As String() = Split(PostMacros, ";")
                        If macros.Length > 0 Then

                            For Each macro In macros
                                mlstEstimatedReportSteps.Add("Macro: [" & macro & "] Completed")
                            Next

                        End If

                    End If

                    mlstEstimatedReportSteps.Add("WorkBook Closed")
                Else 'We are using O2 Base/BI

                    ' With a RenderMethod set, add-ins and macros are not listed, and a Data
                    ' Ranges Named step comes before the close.
                    mlstEstimatedReportSteps.Add("Workbook Summary Information Written")
                    mlstEstimatedReportSteps.Add("Parameter Sheet Written")

                    For i As Int16 = 1 To intChildSteps
                        mlstEstimatedReportSteps.Add("Formulae Refreshed")
                        mlstEstimatedReportSteps.Add("Data Rendered")
                    Next

                    mlstEstimatedReportSteps.Add("Data Ranges Named")
                    mlstEstimatedReportSteps.Add("WorkBook Closed")

                End If
            End If

            ' ToArray returns a new array each time, so callers cannot alter the cached list
            ' through it.
            Return mlstEstimatedReportSteps.ToArray
        End Get
    End Property
    Private mblnsetStepInfo As Boolean

#Region "CSAASReport Data Exchange Functions"

    ''' <summary>
    ''' Column names differ from property names here: consolidator holds ReportType and published
    ''' holds Hidden. SystemType is not in this map but appears in SetForeignObjectExposers.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        'Add Field to Object Properties mapping
        MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("output_template", "Template", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("functional_guid", "FunctionalGUID", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("consolidator", "ReportType", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("published", "Hidden", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("post_macros", "PostMacros", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("run_addins", "RunAddins", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("render_method", "RenderMethod", CData.SQLFormatEnum.eNumber)

    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
        'Add Foreign Object to Exposure properties
        MyBase.AddForeignObjectExposer("SystemTypeID", "SystemType", GUIEditMethodEnum.eNone, New CSAASSystemType(Me.ConnectionString))
    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
        Return Nothing
    End Function

#End Region

    ReadOnly Property IsViewableReport() As Boolean

        Get

            ' Only normal, consolidation, union and cube reports count as viewable; cube
            ' definitions and every ETL type return False.
            Select Case ReportType
                Case CSAASReport.enumReportTypes.eNormalReport,
                 CSAASReport.enumReportTypes.eConsolidationReport,
                 CSAASReport.enumReportTypes.eUnionReport,
                 CSAASReport.enumReportTypes.eCubeReport
                    Return True

                Case Else
                    Return False

            End Select

        End Get

    End Property


    Public Function GetByGUID(ByVal GUID As String) As CSAASReport
        ' A 2-by-1 array: row 0 holds the property name to search on and row 1 holds the value to
        ' match.
        Dim Fields(,) As Object = New Object(1, 0) {}

        Fields(0, 0) = "FunctionalGUID"
        Fields(1, 0) = GUID

        Dim reportList As ArrayList = MyBase.GetSearchedListOf(Fields)

        ' Returns the first match from the search list rather than loading it into this instance;
        ' with no match the result is Nothing.
        If reportList.Count > 0 Then
            GetByGUID = reportList.Item(0)
        Else
            GetByGUID = Nothing
        End If


    End Function

End Class
