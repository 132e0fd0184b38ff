' Handles the admin form's tab, toolbar, timer and large-text-box events. A tab click hides every
' display frame, shows the frame for the selected page and tags its add button. It then loads the
' page's data: the browsable object behind the page's Tag gives its Children, which are refreshed
' and shown in the matching lstDisplay list view, or are shown as edit controls on the PROPERTY
' page. The toolbar sends clicks either to a form method found by name or to a custom menu
' handler. The large text box copies its text back to the small txtField it stands in for.
Option Strict Off
Option Explicit On

Imports PLLIB
Partial Friend Class frmIxsaNixAdmin

  Inherits System.Windows.Forms.Form

  'Collection of controls currently being edited

  Private mitmDragging As ListViewItem

  ''' <summary>
  ''' Name of the tab page selected most recently, written on each tab click.
  ''' </summary>
  Dim mstrLastSelectedTab As String

#Region "Off The Shelf"

  ''' <summary>
  ''' Shows the frame and data for the newly selected tab page. Page names pick the frame and list
  ''' index. Each data branch repeats the same order: resolve the object, take its children,
  ''' refresh, lock, clear the list, fill it, relabel headers, autosize and unlock.
  ''' </summary>
  Private Sub tabEdit_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tabEdit.Click
' Set only by the dimension and measure pages, to the shared index of their frame, add button and
' list view. It is read only in the branch for those pages.
Dim lintTabIndex As Integer
Dim lstrTabName As String
    On Error GoTo Err_Renamed

    ' Drops any list item being dragged so a drag cannot carry over from the previous page.
    mitmDragging = Nothing

    status(GLL("STAT_SHOW_FRAMES", Nothing), False, False, False)

    ' The property edit frame is visible only on the PROPERTY page; the display frames below cover
    ' the other pages.
    fraEdit.Visible = (tabEdit.SelectedPage.Name = "PROPERTY")

    Dim lbrwInput As IBrowsable
    Dim lbrwChildren As IBrowsable
    Dim i As Integer

    ' Hides every display frame first, so that at most one is left visible after the checks below.
    For i = fraDisplay.LBound To fraDisplay.UBound
      fraDisplay.item(i).Visible = False
    Next i

    ' Frame, add button and list view share one index per page, for example SORT uses index 1. The
    ' add button's Tag records which page it adds to.
    fraDisplay.item(0).Visible = (tabEdit.SelectedPage.Name = "DISPLAY")
    If tabEdit.SelectedPage.Name = "DISPLAY" Then cmdAdd.item(0).Tag = "DISPLAY"
    fraDisplay.item(1).Visible = (tabEdit.SelectedPage.Name = "SORT")
    If tabEdit.SelectedPage.Name = "SORT" Then cmdAdd.item(1).Tag = "SORT"
    fraDisplay.item(2).Visible = (tabEdit.SelectedPage.Name = "FILTER")
    If tabEdit.SelectedPage.Name = "FILTER" Then cmdAdd.item(2).Tag = "FILTER"
    fraDisplay.item(3).Visible = (tabEdit.SelectedPage.Name = "PARAMETER")
    If tabEdit.SelectedPage.Name = "PARAMETER" Then cmdAdd.item(3).Tag = "PARAMETER"
    fraDisplay.item(4).Visible = (tabEdit.SelectedPage.Name = "AGGFILTER")
    If tabEdit.SelectedPage.Name = "AGGFILTER" Then cmdAdd.item(4).Tag = "AGGFILTER"
    fraDisplay.item(5).Visible = (tabEdit.SelectedPage.Name = "UNIONLINK")
    If tabEdit.SelectedPage.Name = "UNIONLINK" Then cmdAdd.item(5).Tag = "UNIONLINK"
    fraDisplay.item(11).Visible = (tabEdit.SelectedPage.Name = "ROWDIMENSION")
    ' The dimension and measure pages also keep their index and a localized caption. The caption
    ' is appended to the retrieving status message later on.
    If tabEdit.SelectedPage.Name = "ROWDIMENSION" Then cmdAdd.item(11).Tag = "ROWDIMENSION" : lintTabIndex = 11 : lstrTabName = GLL("OBJ_ROW_DIMS", Nothing)
    fraDisplay.item(10).Visible = (tabEdit.SelectedPage.Name = "COLDIMENSION")
    If tabEdit.SelectedPage.Name = "COLDIMENSION" Then cmdAdd.item(10).Tag = "COLDIMENSION" : lintTabIndex = 10 : lstrTabName = GLL("OBJ_COL_DIMS", Nothing)
    fraDisplay.item(12).Visible = (tabEdit.SelectedPage.Name = "MEASURE")
    If tabEdit.SelectedPage.Name = "MEASURE" Then cmdAdd.item(12).Tag = "MEASURE" : lintTabIndex = 12 : lstrTabName = GLL("OBJ_MEASURES", Nothing)
    fraDisplay.item(13).Visible = (tabEdit.SelectedPage.Name = "CUBEDEFDIMENSION")
    If tabEdit.SelectedPage.Name = "CUBEDEFDIMENSION" Then cmdAdd.item(13).Tag = "CUBEDEFDIMENSION" : lintTabIndex = 13 : lstrTabName = GLL("OBJ_CUBE_DIMS", Nothing)
    fraDisplay.item(14).Visible = (tabEdit.SelectedPage.Name = "CUBEDEFMEASURE")
    If tabEdit.SelectedPage.Name = "CUBEDEFMEASURE" Then cmdAdd.item(14).Tag = "CUBEDEFMEASURE" : lintTabIndex = 14 : lstrTabName = GLL("OBJ_CUBE_MEASURES", Nothing)
    fraDisplay.item(16).Visible = (tabEdit.SelectedPage.Name = "PAGEDIMENSION")
    If tabEdit.SelectedPage.Name = "PAGEDIMENSION" Then cmdAdd.item(16).Tag = "PAGEDIMENSION" : lintTabIndex = 16 : lstrTabName = GLL("OBJ_PAGE_DIMS", Nothing)

    ' Switch gives the button-set index for ToggleTabCommandButtons, a numbering separate from the
    ' frame indexes. For example, COLDIMENSION gives 7 here but uses frame 10. PAGEDIMENSION and
    ' PROPERTY match no pair, so Switch returns Null and MapNull turns that into -1.
    i = MapNull(Switch(tabEdit.SelectedPage.Name = "DISPLAY", 0, tabEdit.SelectedPage.Name = "SORT", 1, tabEdit.SelectedPage.Name = "FILTER", 2, tabEdit.SelectedPage.Name = "PARAMETER", 3, tabEdit.SelectedPage.Name = "AGGFILTER", 4, tabEdit.SelectedPage.Name = "UNIONLINK", 5, tabEdit.SelectedPage.Name = "AGGPARAMETER", 6, tabEdit.SelectedPage.Name = "ROWDIMENSION", 7, tabEdit.SelectedPage.Name = "COLDIMENSION", 7, tabEdit.SelectedPage.Name = "MEASURE", 8, tabEdit.SelectedPage.Name = "CUBEDEFDIMENSION", 9, tabEdit.SelectedPage.Name = "CUBEDEFMEASURE", 10), -1)

    ' Only pages that have a button-set index have their command buttons toggled.
    If i > -1 Then
      ToggleTabCommandButtons(i, False)
    End If

    If (Not tabEdit.SelectedPage Is Nothing) Then
      mstrLastSelectedTab = tabEdit.SelectedPage.Name
    End If

    ' Sends the tab control behind sibling controls so the visible frame is not covered.
    tabEdit.SendToBack()

    If tabEdit.SelectedPage.Name = "DISPLAY" Then

      status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
      ' The page's Tag identifies the object whose contents the page lists.
      lbrwInput = GetBrowseableObjectFromTag(tabEdit.SelectedPage.Tag, True)
      lbrwChildren = lbrwInput.Children
      ' The child collection is given its owner before Refresh, so the refresh runs in the context
      ' of the input object.
      lbrwChildren.Parent = lbrwInput

      status(GLL("STAT_RETRIEVING", Nothing), False, False, False)

      ' Every LockMe here is matched by UnLockMe at the end of its branch, and also in the error
      ' handler.
      LockMe()

      lbrwChildren.Refresh()

      ' The list is cleared of columns as well as items, because DisplayData rebuilds the columns
      ' for this page.
      With lstDisplay.item(0)
        .Columns.Clear()
        .Items.Clear()
        .Cursor = System.Windows.Forms.Cursors.Arrow
      End With

      ' The list gets a Name column followed by one column for each property path in the array.
      ' Here that is one extra column, which is relabelled below.
      DisplayData(lbrwChildren, lstDisplay.item(0), "USE_TYPE", New Object() {".AggregateFunction"}, Nothing, "[Null]", "Name", Nothing, Nothing)

      ' Headers are renamed with GRR, which takes the English text as its last text argument. This
      ' is skipped when DisplayData produced no columns.
      If lstDisplay.item(0).Columns.Count > 0 Then
        lstDisplay.item(0).Columns(0).Text = GRR("RPTENTITY", "NAME", "Name", Nothing)
        lstDisplay.item(0).Columns(1).Text = GRR("RPTENTITY", "AGGREGATE_FUNCTION", "Aggregate Function", Nothing)
      End If
      lvAutosizeControl(lstDisplay.item(0))

      UnLockMe()


    ElseIf tabEdit.SelectedPage.Name = "SORT" Then

      status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
      lbrwInput = GetBrowseableObjectFromTag(tabEdit.SelectedPage.Tag, True)
      lbrwChildren = lbrwInput.Children
      lbrwChildren.Parent = lbrwInput

      status(GLL("STAT_RETRIEVING", Nothing), False, False, False)

      lbrwChildren.Refresh()

      LockMe()

      With lstDisplay.item(1)
        .Columns.Clear()
        .Items.Clear()
        .Cursor = System.Windows.Forms.Cursors.Arrow
      End With

      DisplayData(lbrwChildren, lstDisplay.item(1), "USE_TYPE", New Object() {".AggregateFunction"}, Nothing, "[Null]", "Name", Nothing, Nothing)

      If lstDisplay.item(1).Columns.Count > 0 Then
        lstDisplay.item(1).Columns(0).Text = GRR("RPTENTITY", "NAME", "Name", Nothing)
        lstDisplay.item(1).Columns(1).Text = GRR("RPTENTITY", "AGGREGATE_FUNCTION", "Aggregate Function", Nothing)
      End If
      lvAutosizeControl(lstDisplay.item(1))

      UnLockMe()

    ElseIf tabEdit.SelectedPage.Name = "FILTER" Then

      status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
      lbrwInput = GetBrowseableObjectFromTag(tabEdit.SelectedPage.Tag, True)
      lbrwChildren = lbrwInput.Children
      lbrwChildren.Parent = lbrwInput

      status(GLL("STAT_RETRIEVING", Nothing), False, False, False)

      lbrwChildren.Refresh()

      LockMe()

      With lstDisplay.item(2)
        .Columns.Clear()
        .Items.Clear()
        .Cursor = System.Windows.Forms.Cursors.Arrow
      End With

      ' Four property paths give five columns, 0 to 4, and headers 1 to 4 follow the order of the
      ' array.
      DisplayData(lbrwChildren, lstDisplay.item(2), "USE_TYPE", New Object() {".Operator_Name", ".Comparator", ".Use_OR_Logic", ".Logic_Expression"}, Nothing, "[Null]", "Name", Nothing, Nothing)

      If lstDisplay.item(2).Columns.Count > 0 Then
        lstDisplay.item(2).Columns(0).Text = GRR("RPTENTITY", "NAME", "Name", Nothing)
        lstDisplay.item(2).Columns(1).Text = GRR("RPTENTITY", "COMPARISON_OPERATOR", "Comparison Operator", Nothing)
        lstDisplay.item(2).Columns(2).Text = GRR("RPTENTITY", "COMPARATOR", "Comparator", Nothing)
        lstDisplay.item(2).Columns(3).Text = GRR("RPTENTITY", "USE_'OR'_LOGIC", "Use Or Logic", Nothing)
        lstDisplay.item(2).Columns(4).Text = GRR("RPTENTITY", "LOGIC_EXPRESSION", "Logic Expression", Nothing)
      End If

      lvAutosizeControl(lstDisplay.item(2))

      UnLockMe()

    ElseIf tabEdit.SelectedPage.Name = "PARAMETER" Then

      status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
      lbrwInput = GetBrowseableObjectFromTag(tabEdit.SelectedPage.Tag, True)
      lbrwChildren = lbrwInput.Children
      lbrwChildren.Parent = lbrwInput

      status(GLL("STAT_RETRIEVING", Nothing), False, False, False)

      lbrwChildren.Refresh()

      LockMe()

      With lstDisplay.item(3)
        .Columns.Clear()
        .Items.Clear()
        .Cursor = System.Windows.Forms.Cursors.Arrow
      End With

      DisplayData(lbrwChildren, lstDisplay.item(3), "USE_TYPE", New Object() {".Operator_Name", ".Comparator", ".Use_OR_Logic", ".Logic_Expression"}, Nothing, "[Null]", "Name", Nothing, Nothing)

      If lstDisplay.item(3).Columns.Count > 0 Then
        lstDisplay.item(3).Columns(0).Text = GRR("RPTENTITY", "NAME", "Name", Nothing)
        lstDisplay.item(3).Columns(1).Text = GRR("RPTENTITY", "COMPARISON_OPERATOR", "Comparison Operator", Nothing)
        lstDisplay.item(3).Columns(2).Text = GRR("RPTENTITY", "COMPARATOR", "Comparator", Nothing)
        lstDisplay.item(3).Columns(3).Text = GRR("RPTENTITY", "USE_'OR'_LOGIC", "Use Or Logic", Nothing)
        lstDisplay.item(3).Columns(4).Text = GRR("RPTENTITY", "LOGIC_EXPRESSION", "Logic Expression", Nothing)
      End If

      lvAutosizeControl(lstDisplay.item(3))

        UnLockMe()

      ElseIf tabEdit.SelectedPage.Name = "AGGFILTER" Then

        status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
      lbrwInput = GetBrowseableObjectFromTag(tabEdit.SelectedPage.Tag, True)
      lbrwChildren = lbrwInput.Children
      lbrwChildren.Parent = lbrwInput

      status(GLL("STAT_RETRIEVING", Nothing), False, False, False)

      lbrwChildren.Refresh()

      LockMe()

      With lstDisplay.item(4)
        .Columns.Clear()
        .Items.Clear()
        .Cursor = System.Windows.Forms.Cursors.Arrow
      End With

      ' The aggregate filter adds the aggregate function in front of the filter columns, so its
      ' headers shift one place: Comparison Operator moves to column 2.
      DisplayData(lbrwChildren, lstDisplay.item(4), "USE_TYPE", New Object() {".AggregateFunction", ".Operator_Name", ".Comparator", ".Use_OR_Logic", ".Logic_Expression"}, Nothing, "[Null]", "Name", Nothing, Nothing)

      If lstDisplay.item(4).Columns.Count > 0 Then
        lstDisplay.item(4).Columns(0).Text = GRR("RPTENTITY", "NAME", "Name", Nothing)
        lstDisplay.item(4).Columns(1).Text = GRR("RPTENTITY", "AGGREGATE_FUNCTION", "Aggregate Function", Nothing)
        lstDisplay.item(4).Columns(2).Text = GRR("RPTENTITY", "COMPARISON_OPERATOR", "Comparison Operator", Nothing)
        lstDisplay.item(4).Columns(3).Text = GRR("RPTENTITY", "COMPARATOR", "Comparator", Nothing)
        lstDisplay.item(4).Columns(4).Text = GRR("RPTENTITY", "USE_'OR'_LOGIC", "Use Or Logic", Nothing)
        lstDisplay.item(4).Columns(5).Text = GRR("RPTENTITY", "LOGIC_EXPRESSION", "Logic Expression", Nothing)
        End If

        lvAutosizeControl(lstDisplay.item(4))

          UnLockMe()

      ElseIf tabEdit.SelectedPage.Name = "UNIONLINK" Then

        status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
      lbrwInput = GetBrowseableObjectFromTag(tabEdit.SelectedPage.Tag, True)
      lbrwChildren = lbrwInput.Children
      lbrwChildren.Parent = lbrwInput

      status(GLL("STAT_RETRIEVING", Nothing), False, False, False)

      LockMe()

      lbrwChildren.Refresh()

      With lstDisplay.item(5)
        .Columns.Clear()
        .Items.Clear()
        .Cursor = System.Windows.Forms.Cursors.Arrow
      End With

      ' ETL packages list only the default columns. Other reports add an Output Sheet column,
      ' which is why column 1 is relabelled only when it exists.
      If XCast.CastXReport(CType(lbrwInput.Parent, CXLentReport)).IsETLPackage() Then
        DisplayData(lbrwChildren, lstDisplay.item(5), "USE_TYPE", Nothing, Nothing, "[Null]", "Name", Nothing, Nothing)
      Else
        DisplayData(lbrwChildren, lstDisplay.item(5), "USE_TYPE", New Object() {".Output_Sheet"}, Nothing, "[Null]", "Name", Nothing, Nothing)
      End If

      If lstDisplay.item(5).Columns.Count > 0 Then
        lstDisplay.item(5).Columns(0).Text = GRR("RPTENTITY", "NAME", "Name", Nothing)
        If lstDisplay.item(5).Columns.Count > 1 Then lstDisplay.item(5).Columns(1).Text = GRR("RPTENTITY", "OUTPUT_SHEET", "Output Sheet", Nothing)
      End If
      lvAutosizeControl(lstDisplay.item(5))

          UnLockMe()

      ElseIf IsIn(New Object() {"CUBEDEFDIMENSION", "CUBEDEFMEASURE", "COLDIMENSION", "ROWDIMENSION", "MEASURE", "PAGEDIMENSION"}, tabEdit.SelectedPage.Name) Then

        status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
      lbrwInput = GetBrowseableObjectFromTag(tabEdit.SelectedPage.Tag, True)
      lbrwChildren = lbrwInput.Children
      lbrwChildren.Parent = lbrwInput

      ' The status text names the kind of object being loaded, using the caption saved for this
      ' page above.
      status(GLL("STAT_RETRIEVING", Nothing) & " " & lstrTabName, False, False, False)

      LockMe()

      lbrwChildren.Refresh()


      ' lintTabIndex selects the list view for whichever dimension or measure page is active.
      With lstDisplay.item(lintTabIndex)
        .Columns.Clear()
        .Items.Clear()
        .Cursor = System.Windows.Forms.Cursors.Arrow
      End With

      ' Only cube measures show the aggregate function. The other pages in this group get the
      ' default columns, and their headers are not relabelled.
      If tabEdit.SelectedPage.Name = "CUBEDEFMEASURE" Then
        DisplayData(lbrwChildren, lstDisplay.item(lintTabIndex), "USE_TYPE", New Object() {".AggregateFunction"}, Nothing, "[Null]", "Name", Nothing, Nothing)
    Else
        DisplayData(lbrwChildren, lstDisplay.item(lintTabIndex), "USE_TYPE", Nothing, Nothing, "[Null]", "Name", Nothing, Nothing)
      End If

      lvAutosizeControl(lstDisplay.item(lintTabIndex))

      UnLockMe()

    ElseIf tabEdit.SelectedPage.Name = "PROPERTY" Then
      status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
      lbrwInput = GetBrowseableObjectFromTag(tabEdit.SelectedPage.Tag, True)

      status(GLL("STAT_RETRIEVING", Nothing), False, False, False)
      LockMe()

      ' Old edit controls are removed before new ones are built, so a non-editable object leaves
      ' the frame empty.
      UnShowEdits()

      ' Edit controls are built only when the object implements IEditable.
      If TypeOf lbrwInput Is IEditable Then
        Dim editable As IEditable = DirectCast(lbrwInput, IEditable)
        ShowEdits(editable)
        lbrwInput = editable
      End If

      UnLockMe()

    End If

    status("", False, False, False)

    Exit Sub
Err_Renamed:
  ' Unlocks the form first, so that a failure anywhere in a branch does not leave it locked.
  UnLockMe()
  ' A Retry answer runs the failing statement again. Any other answer clears the status and leaves
  ' the sub.
  If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then Resume 'RESUME

    status("", False, False, False)

  End Sub

  Private Sub timAutoRefresh_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timAutoRefresh.Tick

    On Error Resume Next

    ' The flag marks this Ctrl+F5 as coming from the timer, not from the user, for as long as the
    ' key handler runs.
    mblnAutoRefreshing = True

    ' Reuses the list's manual refresh path by passing it the key event for Ctrl+F5.
    Call lstExplore_KeyUp(lstExplore, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F5 Or System.Windows.Forms.Keys.Control))

    mblnAutoRefreshing = False

  End Sub

  Private Sub tlbMain_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tlbMain.ItemClicked

    Dim btnButton As ToolStripItem = eventArgs.ClickedItem
    On Error GoTo Err_Renamed

    ' Late-bound comparison treats a Nothing Tag as equal to "", so buttons with no tag also take
    ' the by-name path.
    If btnButton.Tag = "" Then
      ' Calls the form method named after the button plus "_Click". For example, a button named
      ' Save runs Save_Click with the toolbar's sender and event args.
      CallByName(Me, btnButton.Name & "_Click", CallType.Method, eventSender, eventArgs)
    Else
      ' A tagged button stands for a custom menu item. The first character of the tag is dropped
      ' before the lookup, so a tag "xABC" looks up "ABC".
      mnuCustomX_Click(FindMenuItem(Mid(btnButton.Tag, 2)), eventArgs)
    End If

    Exit Sub
Err_Renamed:
   If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then Resume 'RESUME
  End Sub

  Private Sub txtEditBig_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEditBig.TextChanged
Dim lnpSmall As System.Windows.Forms.TextBox

    ' The big box's Tag holds the index of the small txtField it edits for. Each change is copied
    ' there, so the small field always holds the current text.
    lnpSmall = txtField.item(txtEditBig.Tag)

    lnpSmall.Text = txtEditBig.Text
  End Sub

  Private Sub txtEditBig_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEditBig.Enter

    On Error Resume Next

    ' For fields whose EditMethod is EditList or 60, cmdUpdate stops being the default button, so
    ' Enter inside the big box does not press it. If the lookup fails, On Error Resume Next skips
    ' this step.
    If IsIn(New Object() {enumEditMethod.EditList, 60S}, mclnCurrentEdit.item(CInt(txtField.item(txtEditBig.Tag).Tag)).EditMethod) Then
      Call Microsoft.VisualBasic.Compatibility.VB6.Support.SetDefault(cmdUpdate, False)
  End If

    ' Cleared on each entry, so the leave handling for this visit starts out as not yet done.
    mblnHandledtxtEditBigLeave = False

  End Sub

#End Region

End Class
