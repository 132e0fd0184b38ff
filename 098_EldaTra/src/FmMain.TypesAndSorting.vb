Partial Public Class FmMain

    ''' <summary>
    ''' Security models as the repository's master.security_paradigm stores them.
    ''' </summary>
    Public Enum eSecurityModel
        eAdvancedSecurity = 0
        eUserLevelSecurity = 1
        eWebReportingSecurity = 2
    End Enum

    ''' <summary>
    ''' What SetProperty changes on a control.
    ''' </summary>
    Private Enum PropertyTypes
        Text
        AddTreeNode
        AddTreeNodeAdmin
        InsertPriorityTreeNode
        AddListItem
        ClearList
        Enabled
        CheckboxTag
        CheckboxChecked
        Visible
        HideForm
        MinimizeBox
        TextboxTag
        Cursor
    End Enum

    ''' <summary>
    ''' Each sort button, checked by the user or by Load from the saved settings, sets the report
    ''' sort field (ID or NAME) and direction.
    ''' </summary>
    Private Sub rbSort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSortId.CheckedChanged, rbSortName.CheckedChanged, rbSortAsc.CheckedChanged, rbSortDesc.CheckedChanged
        gStrReportSortField = IIf(rbSortName.Checked, "NAME", "ID")
        gBlnReportSortDesc = rbSortDesc.Checked
    End Sub

    ''' <summary>
    ''' A click keeps the sort in the settings and lists the reports again, with the selected
    ''' role's ticks.
    ''' </summary>
    Private Sub rbSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSortId.Click, rbSortName.Click, rbSortAsc.Click, rbSortDesc.Click
        Try
            My.Settings.ReportSortField = IIf(rbSortName.Checked, 1, 0)
            My.Settings.ReportSortDesc = IIf(rbSortDesc.Checked, 1, 0)
            My.Settings.Save()
            LoadReportList()
            LoadReportListState(False, True)
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Delegate Sub SetCallback(ByRef controlObject As Control, ByVal propertyName As PropertyTypes, ByVal value As Object, ByVal value2 As Object)

End Class
