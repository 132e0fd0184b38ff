#Region " Imports "

Imports Evdavia.NET.ReportTreeInterfaces
Imports System.ComponentModel
Imports ValmeVex.Data.MemoryDB
Imports System.Linq
#End Region

Friend Class ucPreviewFilteredData


#Region " Variables "
    ''' <summary>
    ''' WithEvents is required for the Handles clauses below.
    ''' </summary>
    Private WithEvents mucReportTree As ucReportingTree
    Private _Controller As ReportingTreeUIController
#End Region

#Region "Ctor"
    ''' <summary>
    ''' Overloaded constructor.
    ''' </summary>
    ''' <param name="controller">Ref. to the controller.</param>
    ''' <param name="ucReportTree">Ref. to the reportin tree control.</param>
    Public Sub New(ByVal controller As ReportingTreeUIController, ByRef ucReportTree As ucReportingTree)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Save reference to reporting tree control.
        mucReportTree = ucReportTree
        _Controller = controller
    End Sub
#End Region

#Region " Form Events "

    ''' <summary>
    ''' Form load handler.
    ''' </summary>
    ''' <param name="sender">Event sender.</param>
    ''' <param name="e">Event arguments.</param>
    Private Sub frmPreviewData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            grdPreview.Font = GetSmallerGridFont(grdPreview.Font)
            ' Row headers shrink to two thirds of their width, for example 60 becomes 40.
            grdPreview.RowHeadersWidth = grdPreview.RowHeadersWidth / 1.5
            grdPreview.Columns.Clear()
            UpdateColumnWidths()
        Catch ex As Exception
            ucErrorHandler(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Grid Events"
    ''' <summary>
    ''' When we select a tree entity from one of the tree controls, loads the list with
    ''' the corresponding data.
    ''' </summary>
    ''' <param name="Entity">The selection in the tree.</param>
    Private Sub mucReportTree_RuleChange(ByRef Entity As ReportTreeEntity) Handles mucReportTree.RuleChange
        Try
            LoadGridMatchFinder(Entity)
            UpdateColumnWidths()
        Catch ex As Exception
            ucErrorHandler(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the grid with accounts matching a given entity in the account tree (dot) path.
    ''' </summary>
    ''' <param name="Entity">The entity in the account tree.</param>
    Private Sub LoadGridMatchFinder(ByRef Entity As ReportTreeEntity)
        ' Unbinding first means a missing entity or a missing dimensional preview leaves an empty
        ' grid, not the previous unit's rows.
        grdPreview.DataSource = Nothing

        If Entity Is Nothing Then
            Exit Sub
        End If

        If Not _Controller.IsDimensionalReportingTree Then
            ' This writes to the caller's entity, so the filter value stays set after the preview.
            Entity.SimpleFilterValue = Entity.CompanyCode

            Dim accountsList As List(Of Account) = ReportingTreeUnitMatcher.GetAccountsMatchingReportingUnit(Entity, _Controller.Accounts)

            Dim bs As New BindingSource
            ' The projection limits the grid to these three columns; their property names are the
            ' keys used by the Columns lookups below.
            bs.DataSource = accountsList.Select(Function(acc) New With {.Company = acc.Company, .AccountNumber = acc.AccountNumber, .AccountDescription = acc.AccountDescription}).ToList()

            grdPreview.DataSource = bs

            grdPreview.Columns("AccountNumber").HeaderText = GetResValue("WINUIREPTREE_PREVIEW_ACCOUNTNUMBER", "Account Number")
            grdPreview.Columns("AccountDescription").HeaderText = GetResValue("WINUIREPTREE_PREVIEW_ACCOUNTDESC", "Account Description")
            grdPreview.Columns("Company").HeaderText = GetResValue("WINUIREPTREE_PREVIEW_COMPANY", "Company")
        Else
            Entity.SimpleFilterValue = Entity.CompanyCode

            Dim result As IResultSet = ThisAddIn.GetReportingTreesConfiguration().GetPreviewForDimensionalReportingUnit(_Controller.ReportDB, Entity)

            If result Is Nothing Then
                grdPreview.DataSource = Nothing
                Exit Sub
            End If

            Dim data As New DataTable()
            For Each col As String In result.ColumnNames
                ' Every column is typed as String, so all preview values show as text.
                data.Columns.Add(col, GetType(String))
            Next

            For Each row In result.Rows
                data.LoadDataRow(row.Values, True)
            Next

            grdPreview.DataSource = data
        End If

    End Sub

    ''' <summary>
    ''' When we select a tree entity from the trees control, loads the list with the corresponding data.
    ''' </summary>
    ''' <param name="Entity">The selection in the tree.</param>
    Private Sub mucReportTree_TreeEntitySelected(ByRef Entity As ReportTreeEntity) Handles mucReportTree.TreeEntitySelected
        Try
            If Not Entity Is Nothing Then
                LoadGridMatchFinder(Entity)
            ElseIf Not _Controller.IsDimensionalReportingTree Then
                grdPreview.DataSource = Nothing
            End If
            UpdateColumnWidths()
        Catch ex As Exception
            ucErrorHandler(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region " Column Width "

    ''' <summary>
    ''' This method updates the column widths to auto-size the grid.
    ''' </summary>
    Public Sub UpdateColumnWidths()
        ' _Controller is still Nothing if the designer's size assignment raises SizeChanged during
        ' construction. Dimensional grids keep the designer's all-cells auto-sizing.
        If _Controller Is Nothing OrElse _Controller.IsDimensionalReportingTree Then
            Exit Sub
        End If

        Dim controlWidth As Double = grdPreview.Width - 14   'Use 14 to accommodate the vertical scrollbar.
        Dim nColumns As Integer = grdPreview.Columns.Count

        Dim avgWidth As Double = 0
        If nColumns > 0 Then
            avgWidth = controlWidth / nColumns
        End If
        ' Each column gets at least 100 pixels: a 314-pixel grid leaves 300, so three columns get
        ' 100, while five would get 60, raised to 100.
        If avgWidth < 100 Then avgWidth = 100

        For Each col As DataGridViewColumn In grdPreview.Columns
            Dim sHeader As String = col.HeaderText
            ' Columns are recognised by header text, so these resource keys must match the ones
            ' used when the grid is loaded.
            If sHeader = GetResValue("WINUIREPTREE_PREVIEW_ACCOUNTNUMBER", "Account Number") Then
                ' Example: a 600-pixel grid gives 586 * 0.32 = 187.52, stored as 188 because Width
                ' is an Integer.
                col.Width = controlWidth * 0.32
                col.ReadOnly = True
            ElseIf sHeader = GetResValue("WINUIREPTREE_PREVIEW_ACCOUNTDESC", "Account Description") Then
                col.Width = avgWidth
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                col.Resizable = DataGridViewTriState.True
            ElseIf sHeader = GetResValue("WINUIREPTREE_PREVIEW_COMPANY", "Company") Then
                col.Width = controlWidth * 0.32
            Else
                col.Width = avgWidth
            End If
        Next col
    End Sub

    Private Sub ucPreviewFilteredData_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.SizeChanged
        Try
            UpdateColumnWidths()
        Catch ex As Exception
            ucErrorHandler(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
#End Region

End Class
