' Runs the layout tab control and the row set area inside it, and keeps the row list of the layout
' in step with the row sets stored in the active workbook. Changing the outer tab highlights an
' area and animates a rectangle. On the first visit to the second tab it loads the row set manager
' into gridRowSets, and on a return to the first tab it checks the row set named by
' RowGroupingField1 against DataSource.DataRows. gridRowSets holds one child at a time, either the
' manager list or a row set editor, and each manager handler casts Children(0) to ucManageRowSets.
' Every row set action creates a fresh RowSetManager on the active workbook, then rebuilds the
' manager view to show the result.
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports Evdavia.NET.WPFUI.Metro
Imports Evdavia.NET.WpfUi.Publishing
Imports Evdavia.XLBI
Imports MeldeRen.Evdavia.Engines
Imports MeldeRen.Addins
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions

Imports Evdavia.NET.ReportTreeInterfaces

Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl
    Implements iMenuChild


#Region " Declares "
    ''' <summary>
    ''' Canvas.Top value at one end of the rectangle animation in ToggleRectColorRightExtension; the
    ''' other end is the literal 220.
    ''' </summary>
    Private Const dblValueItemWidth As Double = 120
    ''' <summary>
    ''' Read in tcLayout_SelectionChanged: while True, a return to the first tab skips the reverse
    ''' rectangle animation.
    ''' </summary>
    Private gBlnLoading As Boolean

    Friend WithEvents tcLayout As Global.System.Windows.Controls.TabControl
    ''' <summary>
    ''' Canvas of the row panels placed in the layout; UpdateRowSetChanges treats every child as a
    ''' dragPanelHoriz and finds one by matching RawData to a row item name.
    ''' </summary>
    Friend WithEvents ddcvHostRows As dragPanelCanvasVert
#End Region

#Region " Methods "

    ''' <summary>
    ''' Clears every placed row by unchecking each checked toggle in the data and custom lists and
    ''' then calling ClickToggleButton, so removal goes through the same path as a user click;
    ''' setting IsChecked alone would leave the panels in place.
    ''' </summary>
    Private Sub ddcvHostRows_RemoveAllPanels()
        ' A non-empty Tag on a grouping button marks its grouping border as open, and the border
        ' is closed before the panels are removed.
        If btnGrouping.Tag <> "" Then CloseBorderGrouping()
        If btnQuarters.Tag <> "" Then CloseBorderGroupingQ()

        For Each item As Object In lstRowDataItems.Items
            Dim tglBtn As ToggleButton = GetToggleButton(item, "RowGroup")
            If Not IsNothing(tglBtn) Then
                ' IsChecked is a nullable Boolean, so "= True" treats an indeterminate (Nothing)
                ' state as unchecked.
                If tglBtn.IsChecked = True Then
                    tglBtn.IsChecked = False
                    ClickToggleButton(tglBtn, "RowGroup")
                End If
            End If
        Next

        For Each item As Object In lstRowCustomItems.Items
            Dim tglBtn As ToggleButton = GetToggleButton(item, "RowGroupCustom")
            If Not IsNothing(tglBtn) Then
                If tglBtn.IsChecked = True Then
                    tglBtn.IsChecked = False
                    ClickToggleButton(tglBtn, "RowGroupCustom")
                End If
            End If
        Next

        Me.txtInfo.Text = ""
    End Sub

#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' The Checked and Unchecked handlers share one body that branches on the current IsChecked
    ''' value. Showing detail reveals the warning and enables the exclude-zero option; hiding detail
    ''' hides the warning and clears and disables that option, so it cannot stay on while detail is
    ''' off.
    ''' </summary>
    Private Sub chkShowAccountDetail_Checked(sender As Object, e As RoutedEventArgs)
        Try
            If Me.chkShowAccountDetail.IsChecked Then
                Me.gridShowAccountDetailWarning.Visibility = Visibility.Visible
                Me.chkExcludeZeroDetailRows.IsEnabled = True
            Else
                Me.gridShowAccountDetailWarning.Visibility = Visibility.Collapsed
                Me.chkExcludeZeroDetailRows.IsChecked = False
                Me.chkExcludeZeroDetailRows.IsEnabled = False
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same body as the Checked handler; after an uncheck the Else branch runs.
    ''' </summary>
    Private Sub chkShowAccountDetail_Unchecked(sender As Object, e As RoutedEventArgs)
        Try
            If Me.chkShowAccountDetail.IsChecked Then
                Me.gridShowAccountDetailWarning.Visibility = Visibility.Visible
                Me.chkExcludeZeroDetailRows.IsEnabled = True
            Else
                Me.gridShowAccountDetailWarning.Visibility = Visibility.Collapsed
                Me.chkExcludeZeroDetailRows.IsChecked = False
                Me.chkExcludeZeroDetailRows.IsEnabled = False
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Hovering an unchecked box previews the warning; a checked box already shows it.
    ''' </summary>
    Private Sub chkShowAccountDetail_MouseEnter(sender As Object, e As MouseEventArgs)
        Try
            If Not Me.chkShowAccountDetail.IsChecked Then Me.gridShowAccountDetailWarning.Visibility = Visibility.Visible
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the preview again, but only while unchecked, so a checked box keeps its warning
    ''' visible.
    ''' </summary>
    Private Sub chkShowAccountDetail_MouseLeave(sender As Object, e As MouseEventArgs)
        Try
            If Not Me.chkShowAccountDetail.IsChecked Then Me.gridShowAccountDetailWarning.Visibility = Visibility.Collapsed
        Catch ex As Exception
            AppErrorHandler(ex.Message)

        End Try
    End Sub

    Private Sub tcLayout_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles tcLayout.SelectionChanged
        Try
            If e.OriginalSource.Equals(Me.tcLayout) Then ' since SelectionChanged events can bubble up from child objects, this check make sure its this object not any child
                ' gBlnLoadingTabControl only suppresses the highlight and animation; the lazy
                ' manager load and the row set check below still run during loading.
                If Not gBlnLoadingTabControl Then
                    ' Outer tab 0 is the row/column layout, and its highlight follows the inner
                    ' tcRowColumns tab: 0 none, 1 text columns, 2 columns, 3 rows. Outer tab 1
                    ' highlights rows and runs the forward animation from 220 to 120.
                    Select Case Me.tcLayout.SelectedIndex
                        Case 0
                            Select Case Me.tcRowColumns.SelectedIndex
                                Case 0
                                    HighlightArea("NONE")
                                Case 2 'Columns
                                    HighlightArea("Columns")
                                Case 3 'Rows
                                    HighlightArea("Rows")
                                Case 1
                                    HighlightArea("TextColumns")
                            End Select
                            If gBlnLoading = False Then
                                ToggleRectColorRightExtension(False)
                            End If
                        Case 1 'Row/Column Grouping
                            HighlightArea("Rows")
                            ToggleRectColorRightExtension(True)
                    End Select
                End If
                ' An empty gridRowSets means the manager was never loaded, so it is built on the
                ' first visit to tab 1 only; later visits keep whichever child, manager or editor,
                ' is showing.
                If gridRowSets IsNot Nothing Then
                    If (tcLayout.SelectedIndex = 1) AndAlso (gridRowSets.Children.Count = 0) Then
                        ' the gridRowSets control has not yet been loaded. 
                        ' Lets go ahead and laod it now.
                        ShowRowSetManager()
                    End If
                End If

                ' VERIFY THAT ANY CONFIGURED ROWSETS DOES NOT CONTAIN CALC ROWS THAT HAVE BEEN REMOVED
                If (Me.tcLayout.SelectedIndex = 0) AndAlso (Not String.IsNullOrEmpty(Me.RowGroupingField1)) Then
                    ' The selected row set may have been deleted or edited in tab 1. If it is
                    ' gone, the inner tab switches to row layout (index 3) and a message is shown;
                    ' if it exists, its current rows are merged into the layout.
                    If DoesRowSetExist(Me.RowGroupingField1) = False Then
                        Me.tcRowColumns.SelectedIndex = 3 ' row layout
                        ShowMessage(GetResValue("EVDAVIAWIZARD_ROWSETMISSING", "The currently selected Row Set not longer exists and will be removed."), "RowSetMissing")
                    Else
                        UpdateRowSetChanges(Me.RowGroupingField1)
                    End If
                End If
            End If


        Catch ex As Exception
            AppErrorHandler(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Two-pass merge of a stored row set into DataSource.DataRows, matching Row.ID to
    ''' rowItem.Name. Pass one renames or appends an item for each data row; pass two removes items
    ''' whose name no longer occurs in the set. Example: set IDs {A, B} and items {A, C}: A's
    ''' display name is refreshed, B is appended, and C is unchecked and removed.
    ''' </summary>
    Private Sub UpdateRowSetChanges(rowsetName As String)
        Dim rowSetData As RowSet = New RowSetManager(Globals.ThisAddIn.Application.ActiveWorkbook).GetExistingRowset(rowsetName)
        ' An empty row set skips both passes, so existing items are neither added nor removed.
        If rowSetData.Rows.Count > 0 Then
            Dim bln As Boolean
            For Each Row As RowSetRowBase In rowSetData.Rows
                bln = False
                ' Only data rows are renamed or added here; calc rows are passed over in this
                ' pass.
                If TypeOf Row Is RowSetDataRow Then
                    ' append that to the datasource list of calc options as display REpl.RowName
                    For Each rowItem As cReportLayoutItemDataMetro In Me.DataSource.DataRows
                        If Row.ID = rowItem.Name Then
                            ' check to see if the rowitem.displayname = GetRowName(row)
                            ' if not we need to update it
                            If GetRowName(Row) <> rowItem.DisplayName Then
                                rowItem.DisplayName = GetRowName(Row)
                                ' ContainerFromItem returns Nothing when no container has been
                                ' generated for the item yet; then only the item's DisplayName
                                ' changes.
                                Dim container As ListBoxItem = CType(Me.lstRowDataItems.ItemContainerGenerator.ContainerFromItem(rowItem), ListBoxItem)
                                If container IsNot Nothing Then
                                    Dim tglButtn = FindVisualChild(Of ToggleButton)(container)
                                    If tglButtn IsNot Nothing Then
                                        ' A checked toggle means the row is placed as a panel in
                                        ' ddcvHostRows, so that panel's text is renamed too, found
                                        ' by its RawData equal to the item name.
                                        If tglButtn.IsChecked Then
                                            Dim lyoutNm = CStr(tglButtn.Tag)
                                            For Each ctrl As Object In Me.ddcvHostRows.Children
                                                Dim panelhoriz As dragPanelHoriz = DirectCast(ctrl, dragPanelHoriz)
                                                If panelhoriz.RawData = rowItem.Name Then
                                                    panelhoriz.Text = GetRowName(Row)
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                            ' Marks the row as already having an item; the scan stops at the first
                            ' match.
                            bln = True
                            Exit For
                        End If
                    Next

                    If bln = False Then
                        ' A row with no matching item gets a new one keyed by its ID, with trimmed
                        ' text, the "DataItem" kind and the row's SwitchSign and RowCode.
                        Me.DataSource.DataRows.Add(New cReportLayoutItemDataMetro(Row.ID, Trim(DirectCast(Row, RowSetDataRow).Text), "DataItem", "", DirectCast(Row, RowSetDataRow).SwitchSign, False, False, "", DirectCast(Row, RowSetDataRow).RowCode))
                    End If

                End If
            Next

            ' check to see if any rows that are currently loaded are missing from the rowset
            Dim rowsToRemove As New List(Of cReportLayoutItemDataMetro)
            ' Items to drop are gathered here and removed after this loop, not while DataRows is
            ' being enumerated.
            For Each rowitem As cReportLayoutItemDataMetro In Me.DataSource.DataRows
                bln = False
                For Each row As RowSetRowBase In rowSetData.Rows
                    ' Matches against every row in the set, calc rows included, so an item whose
                    ' name equals a calc row's ID is kept.
                    If row.ID = rowitem.Name Then bln = True : Exit For
                Next
                ' If NOT we need to remove this rowitem
                If bln = False Then
                    Dim container As ListBoxItem = CType(Me.lstRowDataItems.ItemContainerGenerator.ContainerFromItem(rowitem), ListBoxItem)
                    If container IsNot Nothing Then
                        Dim tglButtn = FindVisualChild(Of ToggleButton)(container)
                        If tglButtn IsNot Nothing Then
                            ' A placed row is unplaced first by unchecking its toggle and calling
                            ' RowToggleButton_Click directly, the same path as a user click, so
                            ' its panel does not outlive its item.
                            If tglButtn.IsChecked Then
                                tglButtn.IsChecked = False
                                Me.RowToggleButton_Click(tglButtn, New RoutedEventArgs())
                            End If
                        End If
                    End If
                    rowsToRemove.Add(rowitem)
                End If
            Next

            If rowsToRemove.Count > 0 Then
                For Each rowitem As cReportLayoutItemDataMetro In rowsToRemove
                    Me.DataSource.DataRows.Remove(rowitem)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Get the display value of a rowsetrow
    ''' </summary>
    ''' <param name="row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRowName(ByRef row As RowSetRowBase) As String
        If TypeOf row Is RowSetDataRow Then
            Return Trim(DirectCast(row, RowSetDataRow).Text)
        ElseIf TypeOf row Is RowSetCalcRow Then
            Return Trim(DirectCast(row, RowSetCalcRow).Text)
        End If
        ' Row types other than data and calc rows yield an empty string.
        Return ""
    End Function

    ''' <summary>
    '''  How to find List Box Item Child Elements
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="depObj"></param>
    ''' <returns></returns>
    Public Shared Function FindVisualChild(Of T As DependencyObject)(depObj As DependencyObject) As T
        ' Depth-first search that tests each child before descending into it and returns the first
        ' match, for example ListBoxItem, then Border, then ContentPresenter, then ToggleButton.
        Dim result As T = Nothing
        If (depObj Is Nothing) Then Return result
        For index As Integer = 0 To VisualTreeHelper.GetChildrenCount(depObj) - 1
            ' Iterate through children.
            Dim child As DependencyObject = VisualTreeHelper.GetChild(depObj, index)
            If (Not child Is Nothing) AndAlso (TypeOf child Is T) Then
                ' If the child is of the requested type, return it.
                Return DirectCast(child, T)
            Else
                ' Recursive call - look for child in the branch.
                result = FindVisualChild(Of T)(child)
                If result IsNot Nothing Then Return result
            End If
        Next
        ' Nothing when no descendant is of type T, or when depObj is Nothing.
        Return result
    End Function

    'Just an extra visual stimulation for the animation of effect
    Private Sub ToggleRectColorRightExtension(ByVal [switch] As Boolean)
        ' Animates Canvas.Top of rectColorRightExtension over 200 ms: True moves it from 220 to
        ' 120, False from 120 back to 220. BeginAnimation replaces any animation already running
        ' on that property, and the final value is held after it ends.
        Dim daAnimation As New DoubleAnimation
        If [switch] = True Then
            daAnimation.From = 220
            daAnimation.To = dblValueItemWidth
        Else
            daAnimation.From = dblValueItemWidth
            daAnimation.To = 220
        End If
        daAnimation.Duration = TimeSpan.FromMilliseconds(200)
        Me.rectColorRightExtension.BeginAnimation(Canvas.TopProperty, daAnimation)

    End Sub

    Private Sub ShowRowSetManager()
        ' Clearing before adding keeps exactly one child, which the manager handlers rely on when
        ' they cast Children(0). A new instance is built on every call, and this is how the list
        ' is refreshed after add, edit, delete, rename, duplicate, save or back.
        Me.gridRowSets.Children.Clear()
        Dim mngr As ucManageRowSets = New ucManageRowSets(Globals.ThisAddIn.Application.ActiveWorkbook)
        mngr.HorizontalAlignment = HorizontalAlignment.Stretch
        mngr.VerticalAlignment = VerticalAlignment.Stretch
        Me.gridRowSets.Children.Add(mngr)

        ' Handlers are wired to each new instance; the previous instance has already been removed
        ' from the grid.
        AddHandler mngr.AddClick, AddressOf manageRSAdd_Click
        AddHandler mngr.EditClick, AddressOf manageRSEdit_Click
        AddHandler mngr.DeleteClick, AddressOf manageRSDelete_Click
        AddHandler mngr.RenameClick, AddressOf manageRSRename_Click
        AddHandler mngr.DuplicateClick, AddressOf manageRSDuplicate_Click
        AddHandler mngr.HelpClick, AddressOf manageRSHelp_Click

    End Sub

    Private Sub manageRSAdd_Click(sender As Object, e As EventArgs)
        Try
            Dim frm As frmInputStringMetro = New frmInputStringMetro(GetResValue("EVDAVIAWIZARD_ENTER_ROWSETNAME", "Enter Row Set Name"), "")
            frm.ShowDialog()
            If frm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                Dim strRSname = frm.InputValue
                ' A cancelled dialog or an empty name ends silently without creating anything.
                If String.IsNullOrEmpty(strRSname) Then Exit Sub
                Dim mgr As New RowSetManager(Globals.ThisAddIn.Application.ActiveWorkbook)
                'Make sure it doesn't already exists
                If mgr.DoesRowSetExist(strRSname) Then
                    AppInfoMessage(GetResValue("EVDAVIAWIZARD_THEROWSET", "The RowSet """) & strRSname & GetResValue("EVDAVIA_ROWSET_DIFFERENTNAME", """ already exists. Please use a different name."), GetResValue("EVDAVIA_ROWSET_ALREADYEXISTS", "Rowset already exists"))
                    manageRSAdd_Click(sender, e)
                    Exit Sub
                End If
                ' An illegal name throws UserError, which the Catch reports, so no row set is
                ' created.
                AssertNoInvalidFileNameChars(strRSname)

                ' The new row set is opened in the editor, which replaces the manager in
                ' gridRowSets.
                Dim rs As RowSet = mgr.GetNewRowSet(strRSname)
                ShowRowSetEditor(rs)

            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub manageRSEdit_Click(sender As Object, e As EventArgs)
        Try
            ' The handler is wired only to manager instances, so the single child is expected to
            ' be the manager.
            Dim mngr As ucManageRowSets = DirectCast(Me.gridRowSets.Children(0), ucManageRowSets)
            Dim selectedRS As RowSetsMeta = mngr.SelectedRowSet
            If selectedRS Is Nothing Then Exit Sub

            Dim mgr As New RowSetManager(Globals.ThisAddIn.Application.ActiveWorkbook)

            'Make sure it already exists
            If mgr.DoesRowSetExist(selectedRS.Name) = False Then
                Exit Sub
            End If

            Dim rs As RowSet = mgr.GetExistingRowset(selectedRS.Name)
            ShowRowSetEditor(rs)
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub ShowRowSetEditor(ByVal selectedRowSet As RowSet)
        ' Replaces the manager with an editor for the given row set. Save rebuilds the manager and
        ' confirms, Back rebuilds the manager, and Help takes the same path as the manager's help
        ' button.
        Dim rowSetCtrl As New RowSetEditor(Globals.ThisAddIn.Application.ActiveWorkbook, selectedRowSet, GetRDAConfiguration)
        rowSetCtrl.Header = selectedRowSet.Name
        rowSetCtrl.Margin = New Thickness(10, 0, 0, 0)
        rowSetCtrl.HorizontalAlignment = HorizontalAlignment.Stretch
        rowSetCtrl.VerticalAlignment = VerticalAlignment.Stretch
        AddHandler rowSetCtrl.OnRowSetSave, AddressOf rowSetSaved
        AddHandler rowSetCtrl.OnBackClick, AddressOf backClicked
        AddHandler rowSetCtrl.ShowHelpFile, AddressOf doShowHelpFile
        Me.gridRowSets.Children.Clear()
        Me.gridRowSets.Children.Add(rowSetCtrl)
    End Sub

    Private Sub doShowHelpFile(ByVal sender As Object, ByVal e As EventArgs)
        manageRSHelp_Click(sender, e)
    End Sub

    Private Sub backClicked(sender As Object, e As EventArgs)
        ShowRowSetManager()
    End Sub

    ''' <summary>
    ''' The manager is rebuilt before the confirmation, so the list already shows the saved set.
    ''' </summary>
    Private Sub rowSetSaved(sender As Object, e As RowSetEventArgs)
        ShowRowSetManager()
        AppInfoMessage(GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_ROWSETSAVED", "Rowset Saved Successfully!"), GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_ROWSETSAVED_TITLE", "Rowset Saved"))
    End Sub

    Private Sub manageRSDelete_Click(sender As Object, e As EventArgs)
        Try
            Dim mngr As ucManageRowSets = DirectCast(Me.gridRowSets.Children(0), ucManageRowSets)
            Dim selectedRS As RowSetsMeta = mngr.SelectedRowSet
            If selectedRS Is Nothing Then Exit Sub

            Dim strMessage = String.Format(GetResValue("EVDAVIAWIZARD_DELETEROWSET_MESSAGE", "Deleting a Row Set will affect existing layouts that use the Row Sets. Are you sure you want to delete {0} Row Set?"), selectedRS.Name)
            ' Only a Yes answer deletes; any other answer leaves the row set untouched.
            Select Case MsgBox(strMessage, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, GetResValue("EVDAVIAWIZARD_DELETEROWSET", "Delete Row Set"))
                Case MsgBoxResult.Yes
                    Dim manager As New RowSetManager(Globals.ThisAddIn.Application.ActiveWorkbook)
                    manager.DeleteRowSet(selectedRS.Name, True)
                    ShowRowSetManager()
                Case Else
                    'Do nothing
            End Select

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Renames by copying the set under the new name, saving the copy to the workbook, then
    ''' deleting the old set. If the copy or the save throws, the Catch is reached before the
    ''' delete, so the old set remains.
    ''' </summary>
    Private Sub manageRSRename_Click(sender As Object, e As EventArgs)
        Try
            Dim mngr As ucManageRowSets = DirectCast(Me.gridRowSets.Children(0), ucManageRowSets)
            If mngr.SelectedRowSet Is Nothing Then Exit Sub
            Dim frm As frmInputStringMetro = New frmInputStringMetro(GetResValue("EVDAVIAWIZARD_ENTER_NEWROWSETNAME", "Enter New Row Set Name"), mngr.SelectedRowSet.Name)
            frm.ShowDialog()
            If frm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                Dim newname As String = frm.InputValue
                ' An illegal name throws UserError here, which the Catch reports, and nothing is
                ' renamed.
                AssertNoInvalidFileNameChars(newname)

                If String.IsNullOrEmpty(newname) Then Exit Sub

                Dim manager As New RowSetManager(Globals.ThisAddIn.Application.ActiveWorkbook)
                ' Unlike Add, a name in use only shows a message and does not re-prompt.
                If manager.DoesRowSetExist(newname) Then
                    AppInfoMessage(GetResValue("EVDAVIAWIZARD_ROWSETEXISTS", "Row Set name already exists!"), GetResValue("EVDAVIAWIZARD_NAMEINUSE", "Name in use"))
                Else
                    ' copy the rowset
                    manager.CopyRowSet(mngr.SelectedRowSet.Name, newname).SaveToWorkbook(Globals.ThisAddIn.Application.ActiveWorkbook)

                    ' delete the old rowset
                    manager.DeleteRowSet(mngr.SelectedRowSet.Name, True)

                    ' refresh the UI
                    ShowRowSetManager()
                End If


            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as rename but without deleting the source, and with the dialog prefilled as the
    ''' localized "Copy of " plus the selected name.
    ''' </summary>
    Private Sub manageRSDuplicate_Click(sender As Object, e As EventArgs)
        Try
            Dim mngr As ucManageRowSets = DirectCast(Me.gridRowSets.Children(0), ucManageRowSets)
            Dim selectedRS As RowSetsMeta = mngr.SelectedRowSet
            If selectedRS Is Nothing Then Exit Sub

            Dim frm As frmInputStringMetro = New frmInputStringMetro(GetResValue("EVDAVIAWIZARD_ENTER_NEWROWSETNAME", "Enter New Row Set Name"), GetResValue("EVDAVIAWIZARD_COPYOF", "Copy of ") & selectedRS.Name)
            frm.ShowDialog()
            If frm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                Dim newname As String = frm.InputValue
                AssertNoInvalidFileNameChars(newname)

                If String.IsNullOrEmpty(newname) Then Exit Sub

                Dim manager As New RowSetManager(Globals.ThisAddIn.Application.ActiveWorkbook)
                If manager.DoesRowSetExist(newname) Then
                    AppInfoMessage(GetResValue("EVDAVIAWIZARD_ROWSETEXISTS", "Row Set name already exists!"), GetResValue("EVDAVIAWIZARD_NAMEINUSE", "Name in use"))
                Else
                    ' copy the rowset
                    manager.CopyRowSet(mngr.SelectedRowSet.Name, newname).SaveToWorkbook(Globals.ThisAddIn.Application.ActiveWorkbook)

                    ' refresh the UI
                    ShowRowSetManager()
                End If
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub manageRSHelp_Click(sender As Object, e As EventArgs)
        ' Help is not handled locally; it is raised to the host as a ButtonClicked event with the
        ' "LAYOUT_GENERATOR_HELP" key.
        RaiseEvent ButtonClicked("LAYOUT_GENERATOR_HELP", "")
    End Sub

    Private Sub AssertNoInvalidFileNameChars(FileName As String)
        ' Rejects names with illegal file name characters or an "@" by throwing UserError with the
        ' name in the message; each caller relies on its own Catch to report it.
        If ContainsIllegalFileNameChars(FileName) Or FileName.Contains("@") Then
            Throw New UserError(String.Format(GetResValue("FILE_ILLGL_CHR_FRMMANAGEREPORTINGTREES_ASSERTNOINVALIDFILENAMECHARS", "The filename specified {0} contains illegal characters."), FileName))
        End If
    End Sub

    Private Sub btnLayoutLookup_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The clicked button's DataContext is the option item whose lookup is being edited.
            Dim arg As cReportOptionItemDataMetro = DirectCast(DirectCast(e.OriginalSource, Button).DataContext, cReportOptionItemDataMetro)

            ' Reporting tree lookups pick a tree name and save the resolved unit's path text.
            ' Single and multiple list lookups pick rows from the lookup result set and save the
            ' chosen indices. Other lookup types that have data do nothing.
            If arg.LookupType = ParameterLookup.LookupTypes.ReportingTreeLookup Then
                ' The Using block disposes the selection form once the dialog has closed.
                Using frmIS As New frmInputSelect(GetTreeNamesList(), GetResValue("SELECT_A_REPORTING_TREE_WIZARDREPORTLAYOUT_BTNSELECTREPORTINGTREE_CLICK", "Select a Reporting Tree"))
                frmIS.ShowDialog()
                If frmIS.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    Dim repUnit As ReportTreeEntity = GetUserSelectedReportTreeUnit(frmIS.InputValue)
                    ' When no unit resolves from the chosen name, nothing is saved.
                    If Not repUnit Is Nothing Then
                        arg.Save(GetReportingTreeUnitPathText(repUnit))
                    End If
                End If
                End Using

            Else
                ' With no lookup data there is nothing to list, so an information box is shown
                ' instead of a selector.
                If arg.LookupData Is Nothing Then
                    System.Windows.Forms.MessageBox.Show(GetResValue("EVDAVIAWIZARD_NOLOOKUPDATA", "No lookup data"), GetResValue("EVDAVIAWIZARD_DATA", "Data"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Else

                    Dim rs As ValmeVex.Data.MemoryDB.IResultSet = arg.LookupData.ResultSet
                    If arg.LookupType = ParameterLookup.LookupTypes.SingleListLookup Then
                        ' -1 stands for no current selection; only the first selected index is
                        ' used, because the selector is opened in single-select mode.
                        Dim intSelectedIndex As Integer = -1
                        If arg.SelectedIndices.Count > 0 Then
                            intSelectedIndex = arg.SelectedIndices(0)
                        End If

                        ' Enumerable.Repeat(x, 1).ToList() wraps the one index as a list, for
                        ' example [3], or [-1] when nothing is selected.
                        Dim frmDT As New frmDataTableListSelector(False, GetDataTableFromResultSet(rs), Enumerable.Repeat(intSelectedIndex, 1).ToList(), String.Format(GetResValue("EVDAVIAWIZARD_SELECTAVALUE", "Select a {0} Value"), arg.DisplayName))
                        frmDT.ShowDialog()
                        If frmDT.DialogResult = System.Windows.Forms.DialogResult.OK Then
                            arg.Save(frmDT.InputIndices)
                        End If
                    ElseIf arg.LookupType = ParameterLookup.LookupTypes.MultipleListLookup Then
                        ' Multiple selection starts from all currently selected indices, and the
                        ' dialog's indices replace them on OK.
                        Dim frmDT As New frmDataTableListSelector(True, GetDataTableFromResultSet(rs), arg.SelectedIndices, String.Format(GetResValue("EVDAVIAWIZARD_SELECTVALUES", "Select {0} Value(s)"), arg.DisplayName))
                        frmDT.ShowDialog()
                        If frmDT.DialogResult = System.Windows.Forms.DialogResult.OK Then
                            arg.Save(frmDT.InputIndices)
                        End If
                    End If
                End If

            End If



        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Copies a lookup result set into a DataTable for the list selector; every column is typed
    ''' String and each row's Values array becomes the row's ItemArray.
    ''' </summary>
    Private Function GetDataTableFromResultSet(ByVal rs As ValmeVex.Data.MemoryDB.IResultSet) As System.Data.DataTable
        Dim dt As New DataTable
        ' A Nothing result set yields an empty table with no columns, not an error.
        If rs Is Nothing Then Return dt

        For Each col As String In rs.ColumnNames
            dt.Columns.Add(col, GetType(String))
        Next

        For Each row As ValmeVex.Data.MemoryDB.IResultSetRow In rs.Rows
            Dim dr As DataRow = dt.NewRow
            dr.ItemArray = row.Values
            dt.Rows.Add(dr)
        Next
        Return dt
    End Function

#End Region

End Class
