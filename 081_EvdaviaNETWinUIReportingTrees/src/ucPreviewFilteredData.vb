''' <summary>
''' A user control that lists, in a three-column grid, the worksheet rows matching the rule of an
''' entity from a linked reporting tree control. The tree's RuleChange and TreeEntitySelected events
''' drive LoadGridMatchFinder, which rebuilds the grid, and then UpdateColumnWidths. The worksheet
''' and tree info from the constructor resolve column addresses on every refresh. Widths are also
''' recomputed on load and on each resize.
''' </summary>
Public Class ucPreviewFilteredData

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to the tree assigned in the constructor.
    ''' </summary>
    Private WithEvents mucReportTree As ucReportingTree

    Private _worksheet As Object
    Private _info As Evdavia.XLBI.ReportTreeInfo

    Public Sub New(ByRef ucReportTree As ucReportingTree, ByRef DataWorkSheet As Object, ByRef Info As Evdavia.XLBI.ReportTreeInfo)
        InitializeComponent()
        _worksheet = DataWorkSheet
        _info = Info
        Me.mucReportTree = ucReportTree
    End Sub

    Private Sub frmPreviewData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            grdPreview.Font = GetSmallerGridFont(grdPreview.Font)
            ' Shrinks row headers to two thirds, rounded on assignment: 41 becomes 27.
            grdPreview.RowHeadersWidth = grdPreview.RowHeadersWidth / 1.5
            UpdateColumnWidths()

        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub LoadGridMatchFinder(ByRef Entity As NET.ReportTreeInterfaces.ReportTreeEntity)
        ' The worksheet is late bound; Range(address).Column yields the 1-based column number of
        ' each address held in the info.
        Dim ColToFilterFromOverall As Long = _worksheet.Range(_info.ColumnToApplyMatchRuleTo).Column
        Dim RowCountOverall As Long = CLng(Evdavia.XLBI.modExcelUtilities.GetUsedRowsIncludingUnusedFirstRows(_worksheet))

        ' Listed as company, account, description, the same order in which grid columns are added
        ' and detail cells filled.
        Dim columnToFilterForValue As New List(Of Integer)
        columnToFilterForValue.Add(_worksheet.Range(_info.ColumnToSimpleFilterForValue).Column)
        columnToFilterForValue.Add(ColToFilterFromOverall)
        columnToFilterForValue.Add(_worksheet.Range(_info.ColumnToDescribeAccount).Column)

        Dim columnsToFilterForValue As Integer() = columnToFilterForValue.ToArray
        Dim ShowOriginalRowNumbersColumn As Boolean = False
        Dim arMatchDetails As List(Of String())

        ' Columns are cleared too, so each call rebuilds headers keyed by the info's address
        ' strings.
        grdPreview.Rows.Clear()
        grdPreview.Columns.Clear()

        ' These header texts use the resource keys that UpdateColumnWidths matches on.
        grdPreview.Columns.Add(_info.ColumnToSimpleFilterForValue, modLangResource.GetResValue("WINUIREPTREE_PREVIEW_COMPANY", "Company"))
        grdPreview.Columns.Add(_info.ColumnToApplyMatchRuleTo, modLangResource.GetResValue("WINUIREPTREE_PREVIEW_ACCOUNTNUMBER", "Account Number"))
        grdPreview.Columns.Add(_info.ColumnToDescribeAccount, modLangResource.GetResValue("WINUIREPTREE_PREVIEW_ACCOUNTDESC", "Account Description"))

        If Not Entity Is Nothing Then
            ' The passed entity is modified: its simple filter value becomes its company code
            ' before searching.
            Entity.SimpleFilterValue = Entity.CompanyCode
            ' Searches from row 2 to the used row count. arMatchDetails is still Nothing here, so
            ' the loop relies on this call filling it with one detail array per matching row.
            Dim MatchingRows As List(Of String) = _
            Evdavia.NET.ReportingTrees.MatchFinder.FindWorksheetMatches(_worksheet, ColToFilterFromOverall, 2, RowCountOverall, _
            Entity, columnsToFilterForValue, arMatchDetails, ShowOriginalRowNumbersColumn, _info)

            ' With no matches the loop does not run and only the headers remain.
            For i = 0 To (MatchingRows.Count - 1)

                ' Cells are added by index 0 to 2 so each detail value lands under the column at
                ' that position.
                Dim rowItem As New DataGridViewRow
                Dim arMatchDetail As String() = arMatchDetails.Item(i)

                Dim CellAccountCode As New DataGridViewTextBoxCell
                CellAccountCode.Value = arMatchDetail(0)
                rowItem.Cells.Add(CellAccountCode)

                CellAccountCode = New DataGridViewTextBoxCell
                CellAccountCode.Value = arMatchDetail(1)
                rowItem.Cells.Add(CellAccountCode)

                CellAccountCode = New DataGridViewTextBoxCell
                CellAccountCode.Value = arMatchDetail(2)
                rowItem.Cells.Add(CellAccountCode)

                grdPreview.Rows.Add(rowItem)

            Next
        End If

    End Sub

    ''' <summary>
    ''' No null check here; LoadGridMatchFinder handles Nothing by leaving only the headers.
    ''' </summary>
    Private Sub mucReportTree_RuleChange(ByRef Entity As NET.ReportTreeInterfaces.ReportTreeEntity) Handles mucReportTree.RuleChange
        Try
            LoadGridMatchFinder(Entity)
            UpdateColumnWidths()
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub mucReportTree_TreeEntitySelected(ByRef Entity As NET.ReportTreeInterfaces.ReportTreeEntity) Handles mucReportTree.TreeEntitySelected
        Try
            If Not Entity Is Nothing Then
                LoadGridMatchFinder(Entity)
            Else
                ' With no selection only rows are cleared; the previous columns stay.
                grdPreview.Rows.Clear()
            End If
            UpdateColumnWidths()
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    Public Sub UpdateColumnWidths()
        Try
            ' Example: width 514 gives 500, which is split three ways to about 166.7 per column.
            Dim totalWidth As Double = grdPreview.Width - 14
            ' Determine the number of columns (should be 3)
            Dim numColumns As Integer = grdPreview.Columns.Count

            ' Calculate the width for each column (ensure it's at least 100)
            Dim columnWidth As Double = 0
            If numColumns > 0 Then
                columnWidth = totalWidth / numColumns
            End If
            ' Also covers zero columns, where the width stays 0 and is raised to 100.
            If columnWidth < 100 Then
                columnWidth = 100
            End If

            ' Loop through each column and set its width
            For Each column As DataGridViewColumn In grdPreview.Columns
                ' Headers are matched against freshly looked-up text, so sizing holds only while
                ' the handler returns the same strings used in LoadGridMatchFinder.
                Select Case column.HeaderText
                    Case modLangResource.GetResValue("WINUIREPTREE_PREVIEW_ACCOUNTNUMBER", "Account Number")
                        ' Account and company each take 32%: 160 of 500.
                        column.Width = totalWidth * 0.32
                        column.ReadOnly = True
                    Case modLangResource.GetResValue("WINUIREPTREE_PREVIEW_ACCOUNTDESC", "Account Description")
                        column.Width = columnWidth
                        ' AllCells auto-sizing then overrides the width just set to fit the
                        ' content.
                        column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                        column.Resizable = DataGridViewTriState.True
                    Case modLangResource.GetResValue("WINUIREPTREE_PREVIEW_COMPANY", "Company")
                        column.Width = totalWidth * 0.32
                    Case Else
                        column.Width = columnWidth
                End Select
            Next
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the column split in step with the control's size.
    ''' </summary>
    Private Sub ucPreviewFilteredData_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        Try
            UpdateColumnWidths()
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub
End Class
