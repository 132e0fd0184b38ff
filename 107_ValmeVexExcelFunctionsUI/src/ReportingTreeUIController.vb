' Holds the context that the reporting-tree screens share: the Excel application, its active
' workbook, the wrapped folder paths, the companies, the accounts and the report database. The
' constructor builds a ReportTreeManager, either over the workbook or over a trees folder, and
' then registers the instance with Current. ShowManagerUI opens the manager form and passes this
' controller to it. OnTreesChanged lets other code raise TreesChanged. For dimensional trees, a
' preview type that the caller supplies is run to turn a unit's result set into a DataTable.
Option Explicit On

Imports System.Data
Imports ValmeVex.Data.MemoryDB
Imports Evdavia.NET

Friend Class ReportingTreeUIController
    Private mobjXL As Object
    Private mstrReportingTreesPath As String
    Private mstrPublishingDirectivePath As String
    Private mlstCompanies As List(Of String)
    Private mlstAccounts As List(Of Account)
    Private mblnIsDimensionalReportingTree As Boolean
    Private mobjDimensionalReportingTreePreviewClass As Type
    Private mobjReportDB As Database
    Private mobjWB As Object
    Private mobjRepTreeManager As Evdavia.NET.ReportTreeInterfaces.ReportTreeManager

    Friend Event TreesChanged()

    Public Sub New(ByVal excelApplication As Object,
                   ByVal reportingTreesPath As String,
                   ByVal publishingDirectivePath As String,
                   ByVal companies As List(Of String),
                   Optional ByVal isDimenensionalReportingTree As Boolean = False,
                   Optional ByVal dimensionalReportingTreePreviewClass As Type = Nothing,
                   Optional ByVal reportDB As Database = Nothing)
        mobjXL = excelApplication
        ' The workbook that is active when the controller is built is saved here, so switching to
        ' another workbook later does not change the one the controller uses.
        mobjWB = excelApplication.ActiveWorkbook

        ' An empty or null path is stored as "" instead of being wrapped, which makes the check at
        ' 107 choose the manager that works over the workbook.
        If Not String.IsNullOrEmpty(reportingTreesPath) Then
            mstrReportingTreesPath = modCommon.WrapPath(reportingTreesPath)
        Else
            mstrReportingTreesPath = ""
        End If
        ' Unlike the trees path, this path is wrapped even when it is empty.
        mstrPublishingDirectivePath = modCommon.WrapPath(publishingDirectivePath)
        mlstCompanies = companies

        mblnIsDimensionalReportingTree = isDimenensionalReportingTree
        mobjDimensionalReportingTreePreviewClass = Nothing

        ' The type is kept only when it implements IReportingTreeConfiguration, matched by
        ' interface name. Otherwise the field stays Nothing and no preview can be made.
        If _
            Not dimensionalReportingTreePreviewClass Is Nothing AndAlso _
            Not dimensionalReportingTreePreviewClass.GetInterface(GetType(IReportingTreeConfiguration).Name) _
            Is Nothing Then
            mobjDimensionalReportingTreePreviewClass = dimensionalReportingTreePreviewClass
        End If

        mobjReportDB = reportDB

        If String.IsNullOrEmpty(mstrReportingTreesPath) Then
            mobjRepTreeManager = New Evdavia.NET.ReportTreeInterfaces.ReportTreeManager(mobjWB)
        Else
            mobjRepTreeManager = New Evdavia.NET.ReportTreeInterfaces.ReportTreeManager(mstrReportingTreesPath)
        End If

        ' This call runs last, so the instance it registers already has every field set.
        Current.SetUIController(Me)
    End Sub

    Public Sub SetAccounts(ByVal accounts As Object)
        ' Accounts stays Nothing until this is called. An argument that is not a List(Of Account)
        ' raises an InvalidCastException.
        mlstAccounts = CType(accounts, List(Of Account))
    End Sub

    Public ReadOnly Property ExcelApplication As Object
        Get
            Return mobjXL
        End Get
    End Property

    Public ReadOnly Property ExcelWorkbook As Object
        Get
            Return mobjWB
        End Get
    End Property

    Public ReadOnly Property ReportTreeManager As Evdavia.NET.ReportTreeInterfaces.ReportTreeManager
        Get
            Return mobjRepTreeManager
        End Get
    End Property

    Public ReadOnly Property ReportingTreesPath As String
        Get
            Return mstrReportingTreesPath
        End Get
    End Property

    Public ReadOnly Property PublishingDirectivePath As String
        Get
            Return mstrPublishingDirectivePath
        End Get
    End Property

    Public ReadOnly Property Companies As List(Of String)
        Get
            Return mlstCompanies
        End Get
    End Property

    Public ReadOnly Property Accounts As List(Of Account)
        Get
            Return mlstAccounts
        End Get
    End Property

    Public Sub ShowManagerUI()
        Dim objManageReportingTreesUI As frmManageReportingTrees = _
        New frmManageReportingTrees(Me)
        objManageReportingTreesUI.Show()
    End Sub

    ''' <summary>
    ''' RaiseEvent can only be used inside the declaring class, so other classes raise TreesChanged
    ''' through this method.
    ''' </summary>
    Friend Sub OnTreesChanged()
        RaiseEvent TreesChanged()
    End Sub

    Friend ReadOnly Property IsDimensionalReportingTree As Boolean
        Get
            Return mblnIsDimensionalReportingTree
        End Get
    End Property

    Friend ReadOnly Property ReportDB As Database
        Get
            Return mobjReportDB
        End Get
    End Property

    Friend Function GetDimensionalReportTreeUnitPreview(ByVal dimensionalReportingTreeUnit As Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity) As DataTable
        Dim objPreviewTable As DataTable = Nothing

        ' With no valid preview type, Nothing is returned rather than an empty table, so callers
        ' need to check for it.
        If mobjDimensionalReportingTreePreviewClass Is Nothing Then Return Nothing
        objPreviewTable = New DataTable()
        ' A new instance is made on every call from the type's own assembly, using its
        ' parameterless constructor, and is then cast to IReportingTreeConfiguration.
        Dim objResultSet As IResultSet = _
            DirectCast(
                mobjDimensionalReportingTreePreviewClass.Assembly.CreateInstance(
                    mobjDimensionalReportingTreePreviewClass.FullName), _
                IReportingTreeConfiguration).GetPreviewForDimensionalReportingUnit _
                (mobjReportDB, dimensionalReportingTreeUnit)

        ' Every column is created as a String column. For example, result columns Unit and Amount
        ' become two String columns in the same order.
        For Each strColumn As String In objResultSet.ColumnNames
            objPreviewTable.Columns.Add(strColumn, GetType(String))
        Next

        For Each objRow As Global.ValmeVex.Data.MemoryDB.IResultSetRow In objResultSet.Rows
            ' Each row's values go into the columns by position, so their order has to match
            ' ColumnNames.
            objPreviewTable.Rows.Add(objRow.Values)
        Next
        Return objPreviewTable
    End Function
End Class
