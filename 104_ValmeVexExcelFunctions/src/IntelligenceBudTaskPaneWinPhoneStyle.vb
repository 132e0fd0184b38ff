' Hosts a task pane whose header row of label tabs switches between a Lists view, a Functions
' view, a Tools view and an overflow list, and which can lay a classic reporting-tree view over
' everything at run time. The tab order lives in the linked list _ll: ShiftTabsLeft rotates it so
' the chosen tab comes first, RefreshHeaderTabs places the labels left to right, and
' HandleEllipsisBehaviour moves tabs that do not fit into _llRemoved for the "..." tab to list.
' Each Show method sets _activeview and toggles visibility, then recomputes _height through
' SetHeightNeededForGoodViewing, which the host reads via GoodViewHeight after
' AfterSetHeightNeededForGoodViewing. Initialise must run before the dropdown Init methods,
' because those add the localized texts it loads. Handlers catch their failures and report them by
' raising ErrorOccurred or ErrorHasOccured instead of letting them escape to the caller.
Option Explicit On
Imports System.Windows.Forms
Imports Evdavia.NET.ReportTreeInterfaces
Imports System.IO
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Collections
Imports ValmeVex.Diagnostics
Imports ValmeVex.ExcelFunctions.UI

Partial Friend Class IntelligenceBudTaskPaneWinPhoneStyle

    ''' <summary>
    ''' Kept in _activeview; SetHeightNeededForGoodViewing measures only Functions, Lists and
    ''' TreeView, and any other value leaves the height at -1.
    ''' </summary>
    Private Enum ActiveViews
        Lists = 1
        Functions = 2
        Trees = 3
        TreeView = 4
        Tools = 5
        Layouts = 6
    End Enum
    Public Event BackClicked As EventHandler
    ''' <summary>
    ''' Carries a heading/text object built by ShowError or the refresh handler, separate from
    ''' ErrorOccurred, which carries the raw exception.
    ''' </summary>
    Public Event ErrorHasOccured As Action(Of ErrorOccured)
    ''' <summary>
    ''' The constructor attaches ThisAddIn.ShowNotification to this event, so every push is shown by
    ''' the add-in.
    ''' </summary>
    Public Event NotificationPush As Action(Of NotificationPush)
    ''' <summary>
    ''' Set both by SetCompaniesDropDown and by a user pick in metcboCompanies; read through
    ''' SelectedCompany.
    ''' </summary>
    Private mstrSelectedCompany As String
    ''' <summary>
    ''' The sheet-scope texts below are loaded in Initialise, and the dropdown handlers compare the
    ''' selected text against them to choose an action, so items and comparisons must come from the
    ''' same fields.
    ''' </summary>
    Private mstrCurrentSheetText As String
    Private mstrAllSheetsText As String
    Private mstrNewAccountsCurrentSheetText As String
    Private mstrNewAccountsAllSheetsText As String
    ''' <summary>
    ''' Active tab is drawn black and every other tab light grey by the Show methods.
    ''' </summary>
    Private _tabactivecolor As Color = Color.Black
    Private _tabinactivecolor As Color = Color.FromArgb(200, 200, 200)
    ''' <summary>
    ''' Late-bound Excel application set by SetExcelInstance; GetReportingTreeManager reads its
    ''' ActiveWorkbook when no tree file path is set.
    ''' </summary>
    Private mobjXL As Object
    ''' <summary>
    ''' When null or empty, GetReportingTreeManager builds the tree manager from the active workbook
    ''' instead of from this path.
    ''' </summary>
    Private mstrReportingTreeFilesPath As String
    Private mstrPublishingDirectiveFilesPath As String
    ''' <summary>
    ''' X position of the first tab; RefreshHeaderTabs starts laying out from here.
    ''' </summary>
    Private mintFirstTabLeft As Integer
    Private _tabstack As New Stack(Of Label)
    ''' <summary>
    ''' Header tabs in display order; the first entry is the tab just selected, and ShiftTabsLeft
    ''' keeps lblEllipsisTab as the last entry.
    ''' </summary>
    Private _ll As New LinkedList(Of Label)
    ''' <summary>
    ''' Tabs that do not fit in the header row, rebuilt by HandleEllipsisBehaviour and listed by
    ''' ShowEllipsis.
    ''' </summary>
    Private _llRemoved As New LinkedList(Of Label)
    Private _reporttreecontrollers As New List(Of ReportingTreeUIController)
    Private _treetabcvisiblewidth As Integer
    ''' <summary>
    ''' Both set to 500 in the constructor.
    ''' </summary>
    Private _origheight As Integer
    Private _minheight As Integer
    Private _activeview As ActiveViews
    ''' <summary>
    ''' Last size handed in by HandleContainerSize.
    ''' </summary>
    Private _containersize As Size
    ''' <summary>
    ''' Content height worked out by SetHeightNeededForGoodViewing; -1 when the active view has no
    ''' measure.
    ''' </summary>
    Private _height As Integer

    ''' <summary>
    ''' Re-entrancy guards: the dropdown handlers write the heading back into SelectedText, which
    ''' can raise SelectionChanged again, and the flag turns that nested call into a no-op until
    ''' Finally clears it.
    ''' </summary>
    Private mblnMissingAccountsBusy As Boolean = False
    Private mblnNewAccountsBusy As Boolean = False

    Friend ReadOnly Property GoodViewHeight() As Integer
        Get
            ' Adds 50 for the header. Example: Lists at Top 40 needing 300 gives _height 340 and
            ' 390 here; with _height at -1 this returns 49.
            GoodViewHeight = _height + 50
        End Get
        'content height + header
    End Property

    Private Sub IntelligenceTaskPaneWinPhoneStyle_Click(sender As Object, e As EventArgs) _
        Handles MyBase.Click
        ' A click on the pane background gives each custom dropdown the chance to close its open
        ' list; most click handlers below repeat the same trio of calls.
        Try
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            metddlNewAccountsDetail.HandleMaybeClickAway()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tab order Lists, Functions, Tools, "..." and fixes the start height at 500 before
    ''' ShowLists, because ShowLists rotates and indexes into _ll and reads the view heights. Tab
    ''' texts are still empty here; Initialise sets them and lays the header out again.
    ''' </summary>
    Public Sub New()

        ' Et appel requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _tabstack.Push(lblListsTab)

        ' Each label is added once, so the list starts as Lists, Functions, Tools, then the
        ' ellipsis tab last.
        _ll.AddFirst(New LinkedListNode(Of Label)(lblListsTab))
        _ll.AddAfter(_ll.Last(), New LinkedListNode(Of Label)(lblFunctionsTab))
        _ll.AddAfter(_ll.Last(), New LinkedListNode(Of Label)(lblToolsTab))
        _ll.AddAfter(_ll.Last(), New LinkedListNode(Of Label)(lblEllipsisTab))

        Me.Height = 500
        _origheight = Me.Height
        _minheight = Me.Height
        ShowLists()

        metcboCompanies.HoverColor = Color.FromArgb(0, 190, 27)
        AddHandler NotificationPush, AddressOf ThisAddIn.ShowNotification
    End Sub

    Friend ReadOnly Property OrigHeight() As Integer
        Get
            OrigHeight = _origheight
        End Get
    End Property

    Friend Sub HandleContainerSize(size As System.Drawing.Size)
        ' The overflow list is hidden first because its position and contents came from the old
        ' width; the overflow pass is then redone before the new height is taken and the view
        ' height recomputed.
        lbEllipsisListBox.Visible = False
        HandleEllipsisBehaviour()
        _containersize = size
        Me.Height = size.Height
        metcboCompanies.RefreshForResize()
        SetHeightNeededForGoodViewing()
    End Sub

    ''' <summary>
    ''' Decides whether the header needs the "..." tab and which tabs go into _llRemoved. It needs
    ''' at least two entries in _ll, because it reads the one at Count - 2, which is the last real
    ''' tab while the ellipsis is kept last.
    ''' </summary>
    Private Sub HandleEllipsisBehaviour()
        Dim _currentwidth As Integer = Me.Width
        Dim _ellipsiswidth As Integer = lblEllipsisTab.Width
        ' Total width of the real tabs, leaving out the ellipsis label.
        Dim _tabswidth As Integer = 0
        lblEllipsisTab.Visible = False
        For Each obj As Label In _ll
            If obj IsNot lblEllipsisTab Then
                _tabswidth += obj.Width
            End If
        Next
        Dim theScount As Integer = _ll.Count
        'flow only if less than half of second last tab is visible
        If _tabswidth - (_ll(theScount - 2).Width * 5 / 10) >= (Me.Width - 50) Then
            lblEllipsisTab.BringToFront()
            lblEllipsisTab.Visible = True
            ' The 10000-wide label starting at Width - 50 covers every tab lying to its right, so
            ' tabs pushed past the limit are hidden behind it rather than moved.
            lblEllipsisTab.Size = New Size(10000, 40)
            lblEllipsisTab.Location = New Point(Me.Width - 50, 0)
            ' Rebuilt from scratch on each overflowing pass.
            _llRemoved.Clear()
            ' Walks from the last real tab back to the first, taking out a tab whenever the width
            ' left still reaches the limit. Continuing the example: 310 - 90 = 220 >= 200 takes
            ' out the 90 tab; 220 - 120 = 100 and 220 - 100 = 120 stay below 200, so only that one
            ' tab overflows.
            For i As Integer = (theScount - 2) To 0 Step -1
                If _tabswidth - _ll(i).Width >= Me.Width - 50 Then
                    ' Keeps a label from being listed twice in the overflow.
                    If Not _llRemoved.Contains(_ll(i)) Then
                        _llRemoved.AddLast(_ll(i))
                    Else
                        'skip
                    End If
                    _tabswidth -= _ll(i).Width
                End If
            Next
        Else
            lblEllipsisTab.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Places the tabs in _ll order, each overlapping the one before by 7 pixels. With
    ''' mintFirstTabLeft 0 and widths 100 and 120, the lefts are 0, 93 and 206. Overflow is
    ''' rechecked afterwards because it depends on the new positions.
    ''' </summary>
    Private Sub RefreshHeaderTabs()
        Dim _left As Integer = mintFirstTabLeft
        Dim current As LinkedListNode(Of Label) = _ll.First
        While current IsNot Nothing
            current.Value.Left = _left
            _left += current.Value.Width - 7
            current = current.Next
        End While
        HandleEllipsisBehaviour()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Rotates _ll until the given tab is first, then moves the ellipsis to the end. Example:
    ''' [Lists, Functions, Tools, ...] for Tools becomes [Functions, Tools, ..., Lists], then
    ''' [Tools, ..., Lists, Functions], and finally [Tools, Lists, Functions, ...].
    ''' </summary>
    Private Sub ShiftTabsLeft(until As Label)
        'if until is not first, shift tabs left.
        If _ll.First.Value IsNot until Then
            ' Rotation only runs when the tab is in the list; otherwise the While loop would never
            ' find it and would not end.
            If _ll.Contains(until) Then
                While _ll.First.Value IsNot until
                    Dim lln As LinkedListNode(Of Label) = _ll.First
                    _ll.RemoveFirst()
                    _ll.AddLast(lln)
                End While
            End If
        End If
        _ll.Remove(lblEllipsisTab)
        _ll.AddLast(lblEllipsisTab)
        HandleEllipsisBehaviour()
    End Sub

    ''' <summary>
    ''' Lists view with the company selector and without the Tools controls. State and visibility
    ''' change first, then the tabs are rotated and laid out, then the height is worked out, so
    ''' ViewChanged listeners see the final layout and height.
    ''' </summary>
    Private Sub ShowLists()
        'show things, shift tabs
        _activeview = ActiveViews.Lists
        lblListsTab.ForeColor = Me._tabactivecolor
        lblFunctionsTab.ForeColor = Me._tabinactivecolor
        lblToolsTab.ForeColor = Me._tabinactivecolor
        lblEllipsisTab.ForeColor = Me._tabinactivecolor
        Lists.Visible = True
        Functions.Visible = False
        cmdManageLayouts.Visible = False
        cmdManageTrees.Visible = False
        metcboCompanies.Visible = True
        lbEllipsisListBox.Visible = False
        hideTools()


        cmdAllSheets.Visible = False
        cmdCurrentSheet.Visible = False

        ShiftTabsLeft(lblListsTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()
        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' Hides the Tools view controls; the two sheet buttons are toggled separately by each Show
    ''' method.
    ''' </summary>
    Private Sub hideTools()
        'tools
        lblMissingAccountsHeading.Visible = False
        metddlMissingAccountsQueryType.Visible = False
        lblNewAccountsHeading.Visible = False
        metddlNewAccountsDetail.Visible = False
        cmdRefresh.Hide()
        lblRefresh.Hide()
    End Sub

    Private Sub UnhideTools()
        'tools
        lblMissingAccountsHeading.Visible = True
        metddlMissingAccountsQueryType.Visible = True
        lblNewAccountsHeading.Visible = True
        metddlNewAccountsDetail.Visible = True
        cmdRefresh.Show()
        lblRefresh.Show()

    End Sub

    ''' <summary>
    ''' Same sequence as ShowLists, with the Functions panel shown and the company selector hidden.
    ''' </summary>
    Private Sub ShowFunctions()
        'show things, shift tabs
        _activeview = ActiveViews.Functions
        lblListsTab.ForeColor = Me._tabinactivecolor
        lblFunctionsTab.ForeColor = Me._tabactivecolor
        lblToolsTab.ForeColor = Me._tabinactivecolor
        lblEllipsisTab.ForeColor = Me._tabinactivecolor
        Lists.Visible = False
        Functions.Visible = True
        cmdManageLayouts.Visible = False
        cmdManageTrees.Visible = False
        metcboCompanies.Visible = False
        lbEllipsisListBox.Visible = False
        hideTools()


        cmdAllSheets.Visible = False
        cmdCurrentSheet.Visible = False

        ShiftTabsLeft(lblFunctionsTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()
        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' The only view that shows the Tools controls and the current-sheet and all-sheets buttons.
    ''' </summary>
    Private Sub ShowTools()
        'show things, shift tabs
        _activeview = ActiveViews.Tools
        lblListsTab.ForeColor = Me._tabinactivecolor
        lblFunctionsTab.ForeColor = Me._tabinactivecolor
        lblToolsTab.ForeColor = Me._tabactivecolor
        lblEllipsisTab.ForeColor = Me._tabinactivecolor
        Lists.Visible = False
        Functions.Visible = False
        cmdManageLayouts.Visible = False
        cmdManageTrees.Visible = False
        metcboCompanies.Visible = False
        lbEllipsisListBox.Visible = False
        UnhideTools()


        cmdAllSheets.Visible = True
        cmdCurrentSheet.Visible = True

        ShiftTabsLeft(lblToolsTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()
        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' Opens the overflow list over the current panel without switching panels; its contents are
    ''' whatever the last HandleEllipsisBehaviour pass put in _llRemoved. Height is not recomputed
    ''' here, and every tab is drawn inactive.
    ''' </summary>
    Private Sub ShowEllipsis()
        _activeview = ActiveViews.Layouts
        lblListsTab.ForeColor = Me._tabinactivecolor
        lblFunctionsTab.ForeColor = Me._tabinactivecolor
        lblToolsTab.ForeColor = Me._tabinactivecolor
        lblEllipsisTab.ForeColor = Me._tabinactivecolor


        lbEllipsisListBox.Visible = True
        lbEllipsisListBox.Items.Clear()
        lbEllipsisListBox.Location = New Point(Me.Width - 80, 40)
        ' 20 pixels per hidden tab plus 10; two hidden tabs give a list 50 high.
        lbEllipsisListBox.Size = New Size(120, (_llRemoved.Count * 20) + 10)

        For Each lbl As Label In _llRemoved
            lbEllipsisListBox.Items.Add(lbl.Text)
        Next
        lbEllipsisListBox.BringToFront()
        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' Owner-drawn rows: for a selected row the event args are rebuilt with the Selected flag
    ''' removed and a light grey back colour, so the selection shows as grey instead of the system
    ''' highlight. Text is always drawn gray.
    ''' </summary>
    Private Sub lbEllipsisDrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) _
        Handles lbEllipsisListBox.DrawItem
        Try
            If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                e = New DrawItemEventArgs(e.Graphics,
                                          e.Font,
                                          e.Bounds,
                                          e.Index,
                                          e.State Xor DrawItemState.Selected,
                                          e.ForeColor,
                                          Color.LightGray)
            End If
            e.DrawBackground()
            e.Graphics.DrawString(CType(lbEllipsisListBox.Items(e.Index), String),
                                  e.Font,
                                  Brushes.Gray,
                                  e.Bounds,
                                  StringFormat.GenericDefault)
            e.DrawFocusRectangle()

            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            metddlNewAccountsDetail.HandleMaybeClickAway()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    Private Sub lbEllipsisListBox_MeasureItem(sender As Object, e As System.Windows.Forms.MeasureItemEventArgs) _
        Handles lbEllipsisListBox.MeasureItem
        ' Rows whose text splits into more than two parts on "." get 14 extra pixels, others 7.
        ' Example: "a.b.c" has three parts and gets 14.
        If CType(CType(sender, ListBox).Items(e.Index), String).Split(CChar(".")).Length > 2 Then
            e.ItemHeight += 14
        Else
            e.ItemHeight += 7
        End If

    End Sub

    ''' <summary>
    ''' Maps the chosen text back to a tab by comparing it with the tab labels' text, first match
    ''' winning; text matching no tab opens the overflow list again.
    ''' </summary>
    Private Sub lbEllipsisListBox_SelectedValueChanged(sender As Object, e As EventArgs) _
        Handles lbEllipsisListBox.SelectedValueChanged
        Try
            Dim thevalue As Object = lbEllipsisListBox.SelectedItem
            If thevalue = lblFunctionsTab.Text Then
                ShowFunctions()
            ElseIf thevalue = lblListsTab.Text Then
                ShowLists()
            ElseIf thevalue = lblToolsTab.Text Then
                ShowTools()
            Else
                'show ellipsis content
                ShowEllipsis()
            End If
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            metddlNewAccountsDetail.HandleMaybeClickAway()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    Private Sub lblListsTab_Click(sender As Object, e As EventArgs) _
        Handles lblListsTab.Click
        Try
            ShowLists()
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            metddlNewAccountsDetail.HandleMaybeClickAway()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    Private Sub lblFunctionsTab_Click(sender As Object, e As EventArgs) Handles lblFunctionsTab.Click
        Try
            ShowFunctions()
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            metddlNewAccountsDetail.HandleMaybeClickAway()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    ''' <summary>
    ''' ShowTools hides the company selector, so only the other two dropdowns are dismissed here.
    ''' </summary>
    Private Sub lblToolsTab_Click(sender As Object, e As EventArgs) Handles lblToolsTab.Click
        Try
            ShowTools()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            metddlNewAccountsDetail.HandleMaybeClickAway()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    Private Sub lblEllipsisTab_Click(sender As Object, e As EventArgs) Handles lblEllipsisTab.Click
        Try
            ShowEllipsis()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            metddlNewAccountsDetail.HandleMaybeClickAway()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    Public ReadOnly Property SelectedCompany As String
        Get
            Return Me.mstrSelectedCompany
        End Get
    End Property

    ''' <summary>
    ''' Refills the two sheet-scope choices from texts loaded in Initialise; called earlier, it
    ''' would add empty items that the handler could never match.
    ''' </summary>
    Public Sub InitMissingAccountsDropDown()
        'Clear the dropdown portion (but keep the header).
        metddlMissingAccountsQueryType.Items.Clear()
        metddlMissingAccountsQueryType.Items.Add(Me.mstrCurrentSheetText)
        metddlMissingAccountsQueryType.Items.Add(mstrAllSheetsText)
    End Sub

    ''' <summary>
    ''' The backing field is set directly, so SelectedCompany is correct before the user picks
    ''' anything. An empty list leaves the selector with no items but still showing selectedCompany.
    ''' </summary>
    Public Sub SetCompaniesDropDown(selectedCompany As String, companiesList As List(Of String))
        'Clear the dropdown portion (but keep the header)
        metcboCompanies.SelectedText = selectedCompany
        Me.mstrSelectedCompany = selectedCompany
        metcboCompanies.Items.Clear()
        ' -----------------------------------------------------------------------------------------------------
        'Add the list of companies in the BDA in the company dropdown in the task pane.
        For Each company As String In companiesList
            metcboCompanies.Items.Add(company)
        Next company
        metcboCompanies.RefreshForItems()
        ' -----------------------------------------------------------------------------------------------------
    End Sub

    Private Sub metcboCompanies_SelectionChanged(sender As Object, e As EventArgs) _
        Handles metcboCompanies.SelectionChanged

        Try
            ' Copies the shown text into the field before raising CompanyChanged, so listeners
            ' reading SelectedCompany see the new value. The event arguments are Nothing.
            mstrSelectedCompany = metcboCompanies.SelectedText
            RaiseEvent CompanyChanged(Me, Nothing)
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub


    ''' <summary>
    ''' Works as an action menu: the pick is read, the heading is written back, then the matching
    ''' scan runs. A selection matching neither text, such as the heading itself, does nothing.
    ''' </summary>
    Private Sub metddlMissingAccountsQueryType_SelectionChanged(sender As Object, e As EventArgs) _
        Handles metddlMissingAccountsQueryType.SelectionChanged

        If mblnMissingAccountsBusy Then
            'Prevent recursion in event.
        Else
            Try
                mblnMissingAccountsBusy = True
                Dim selection As String
                selection = metddlMissingAccountsQueryType.SelectedText
                'Reset the drop down 
                metddlMissingAccountsQueryType.SelectedText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWNHEADING")

                ' Exact string match against the localized item texts.
                If selection = Me.mstrCurrentSheetText Then
                    ThisAddIn.DetermineAccountsUsedInFormulasInCurrentWorksheet()
                ElseIf selection = Me.mstrAllSheetsText Then
                    ThisAddIn.DetermineAccountsUsedInFormulasInWorkBook()
                End If
            Catch ex As Exception
                RaiseEvent ErrorOccurred(ex)
            Finally
                mblnMissingAccountsBusy = False
            End Try
        End If

    End Sub

    Public Sub ClearLayoutsList()
    End Sub

    Public Sub ClearListsList()
        ' The methods below pass straight through to the Lists and Functions panels.
        Lists.ClearList()
    End Sub

    Public Sub ClearFunctionsList()
        Functions.ClearList()
    End Sub

    Public Sub AddLayoutsListItem(listItemText As String)
    End Sub

    Public Sub AddListsListItem(listItemText As String)
        Lists.AddRow(listItemText)
    End Sub

    Public Sub AddFunctionsListItem(listItemText As String)
        Functions.AddRow(listItemText)
    End Sub

    Public Sub SetMissingAccountsRowDragData(rowNumber As Integer, dragData As String)
        'set the drag data for the listview control.
        Lists.SetMissingAccountsRowDragData(rowNumber, dragData)
    End Sub

    Public Sub SetListsRowDragData(rowNumber As Integer, dragData As String)
        'set the drag data for the listview control.
        Lists.SetListsRowDragData(rowNumber, dragData)

    End Sub

    Public Sub SetFunctionsRowDragData(rowNumber As Integer, dragData As String)
        'set the drag data for the listview control.
        Functions.SetFunctionsRowDragData(rowNumber, dragData)

    End Sub

    ''' <summary>
    ''' Functions and Lists use the panel's Top plus its own required height. TreeView scans the
    ''' pane's Controls for both tree view types and takes the last of each in collection order, so
    ''' a classic view overrides a metro one when both are present; tree heights do not add a Top.
    ''' Every other view gives -1. AfterSetHeightNeededForGoodViewing is raised in every case.
    ''' </summary>
    Friend Sub SetHeightNeededForGoodViewing()
        Dim _newheight As Integer = -1
        If (_activeview = ActiveViews.Functions) Then
            _newheight = Functions.Top + Functions.GetHeightRequiredForFullView
        ElseIf (_activeview = ActiveViews.Lists) Then
            _newheight = Lists.Top + Lists.GetHeightRequiredForFullView
        ElseIf (_activeview = ActiveViews.TreeView) Then
            'reporting trees, depending upon type.
            Dim treesmetro As New List(Of IntelligenceReportingTreeView)
            Dim treesclassic As New List(Of IntelligenceReportingTreeViewClassic)
            For Each obj As Object In Me.Controls
                If TypeOf (obj) Is IntelligenceReportingTreeView Then
                    treesmetro.Add(CType(obj, IntelligenceReportingTreeView))
                End If
            Next

            For Each obj As Object In Me.Controls
                If TypeOf (obj) Is IntelligenceReportingTreeViewClassic Then
                    treesclassic.Add(CType(obj, IntelligenceReportingTreeViewClassic))
                End If
            Next

            If treesmetro.Count > 0 Then
                _newheight = treesmetro.Last.GetHeightRequiredForFullView
                ' to tell the tab which is visible in case of multiple, 
                ' to fit to that height if it is visible.
            End If

            If treesclassic.Count > 0 Then
                _newheight = treesclassic.Last.GetHeightRequiredForFullView
                ' to tell the tab which is visible in case of multiple, 
                ' to fit to that height if it is visible.
            End If


        End If
        _height = _newheight
        RaiseEvent AfterSetHeightNeededForGoodViewing()
    End Sub

    Public Sub SetPublishingDirectivesPath(publishingDirectivesPath As String)
        mstrPublishingDirectiveFilesPath = publishingDirectivesPath

    End Sub

    ''' <summary>
    ''' Must be set before a tree is selected while no tree file path is set, because
    ''' GetReportingTreeManager then reads mobjXL.ActiveWorkbook.
    ''' </summary>
    Public Sub SetExcelInstance(excelApplication As Object)
        mobjXL = excelApplication
    End Sub

    Friend Sub ShowError(errorHeading As String, errorText As String)
        'All exceptions occurring in the ribbon, formulas or the task pane - should be consistently logged and flagged to customers.
        Dim objError As ErrorOccured = New ErrorOccured
        objError.ErrorHeading = errorHeading
        objError.ErrorText = errorText
        RaiseEvent ErrorHasOccured(objError)
    End Sub

    Friend Sub ShowMissingAccountsNotification(errorHeading As String, errorText As String)
        'RDA can reference accounts not on the BDA which then causes a permanent busy cursor condition
        RaiseEvent NotificationPush(New NotificationPush(errorHeading, errorText))
    End Sub

    Friend Sub Initialise()
        'populate tab text
        lblListsTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_LISTS")
        lblFunctionsTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_FORMULAS")
        lblToolsTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_TOOLS")
        cmdManageLayouts.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_BUTTON_MANAGELAYOUTS")
        cmdManageTrees.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_BUTTON_MANAGETREES")
        ' The overflow tab text is fixed rather than taken from the resource table.
        lblEllipsisTab.Text = "..."


        metcboCompanies.ListHeaderText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_COMPANY_SELECTOR_DROPDOWNHEADING")
        lblMissingAccountsHeading.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_HEADING")
        metddlMissingAccountsQueryType.SelectedText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWNHEADING")
        lblNewAccountsHeading.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_HEADING")
        metddlNewAccountsDetail.SelectedText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_DROPDOWNHEADING")

        ' These texts are both the dropdown items and the values the selection handlers compare
        ' against.
        Me.mstrCurrentSheetText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWN_CURRENT_SHEET")
        Me.mstrAllSheetsText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWN_ALL_SHEETS")
        mstrNewAccountsCurrentSheetText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_DROPDOWN_CURRENT_SHEET")
        mstrNewAccountsAllSheetsText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_DROPDOWN_ALL_SHEETS")
        RefreshHeaderTabs()
    End Sub


    '---------------------------------------------------------
    'BDA Report Trees
    '---------------------------------------------------------


    Private Shared Function WrapPath(path As String) As String

        Dim result As String

        ' Appends a trailing backslash unless one is already there; null or empty input comes back
        ' unchanged. Example: C:\Trees becomes C:\Trees\.
        If (String.IsNullOrEmpty(path)) Then
            result = path
        Else
            result = path

            If (Not result.EndsWith("\")) Then
                result = String.Concat(result, "\")
            Else
                'Skip
            End If
        End If

        Return result

    End Function

    Private Shared Function GetReportTreeFileName(reportTreeName As String) As String

        Dim result As String

        ' Adds a .tre extension unless one is present in any letter case. Example: Sales becomes
        ' Sales.tre, Plan.TRE stays as it is, and null or empty gives "".
        If (String.IsNullOrEmpty(reportTreeName)) Then
            result = ""
        Else
            If (reportTreeName.EndsWith(".tre", StringComparison.OrdinalIgnoreCase)) Then
                result = reportTreeName
            Else
                result = String.Concat(reportTreeName, ".tre")
            End If
        End If

        Return result

    End Function

    Private Function GetReportingTreeManager() As ReportTreeManager

        Dim result As ReportTreeManager

        ' The file path wins when set; otherwise the manager works on the active workbook, read
        ' late-bound from mobjXL.
        If (Not String.IsNullOrEmpty(mstrReportingTreeFilesPath)) Then
            result = New ReportTreeManager(mstrReportingTreeFilesPath)
        Else
            result = New ReportTreeManager(mobjXL.ActiveWorkbook)
        End If

        Return result

    End Function

    Private Sub ReportingTrees_ReportTreeSelected(treeName As String)
        Try
            ' Any earlier classic tree view is removed first, so at most one is on the pane.
            RemoveReportTreeViewClassic()
            Dim objTreeManager As ReportTreeManager
            objTreeManager = GetReportingTreeManager()
            If (Not objTreeManager.DoesTreeExist(treeName)) Then
                ' A missing tree becomes an exception with a localized message, which the Catch
                ' below raises as ErrorOccurred.
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_VIEWREPORTTREE_TREE_DOESNT_EXIST", treeName))
            Else
                Dim objExistingTree As ReportTreeEntity
                objExistingTree = objTreeManager.GetExistingReportingTree(treeName)

                Dim reportTreeView As IntelligenceReportingTreeViewClassic
                reportTreeView = New IntelligenceReportingTreeViewClassic
                reportTreeView.SetTree(treeName, objExistingTree)
                ' The view starts at the pane's size and is anchored on all four sides so it
                ' resizes with the pane; BringToFront puts it over the tabs and panels.
                reportTreeView.Width = Me.Width
                reportTreeView.Height = Me.Height
                AddHandler reportTreeView.NavigateAwayFromReportingTreeView, AddressOf reptvw_NavigateAwayFromReportingTreeView
                AddHandler reportTreeView.TreeViewActivity, AddressOf reptvw_TreeViewActivity
                Me.Controls.Add(reportTreeView)
                reportTreeView.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
                reportTreeView.BringToFront()
                ' Listeners get two ViewChanged events here, one from RemoveReportTreeViewClassic
                ' with Trees and then this one with TreeView.
                _activeview = ActiveViews.TreeView
                RaiseEvent ViewChanged()
            End If
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    Private Sub reptvw_TreeViewActivity()
        ' Lets the tree view's activity change the reported height.
        SetHeightNeededForGoodViewing()
    End Sub

    ''' <summary>
    ''' Returns to Trees; the height recompute then gives -1, since Trees has no measure.
    ''' </summary>
    Private Sub reptvw_NavigateAwayFromReportingTreeView()
        RemoveReportTreeViewClassic()
        _activeview = ActiveViews.Trees
        SetHeightNeededForGoodViewing()
    End Sub

    ''' <summary>
    ''' Collects the views first and removes them in a second loop, because removing from
    ''' Me.Controls while looping over it would change the collection being enumerated. Sets Trees
    ''' and raises ViewChanged even when nothing was removed.
    ''' </summary>
    Private Sub RemoveReportTreeViewClassic()
        'Check if old tree visible and if so, remove
        Dim treesclassic As New List(Of IntelligenceReportingTreeViewClassic)
        For Each obj As Object In Me.Controls
            If TypeOf (obj) Is IntelligenceReportingTreeViewClassic Then
                treesclassic.Add(CType(obj, IntelligenceReportingTreeViewClassic))
            End If
        Next

        For Each reportTreeView As IntelligenceReportingTreeViewClassic In treesclassic
            Me.Controls.Remove(reportTreeView)
            reportTreeView.Dispose()
        Next

        _activeview = ActiveViews.Trees
        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' Same two-pass removal for metro-style tree views.
    ''' </summary>
    Private Sub RemoveReportTreeViewMetroStyle()
        'Check if metro tree visible and if so, remove
        Dim treesmetro As New List(Of IntelligenceReportingTreeView)
        For Each obj As Object In Me.Controls
            If TypeOf (obj) Is IntelligenceReportingTreeView Then
                treesmetro.Add(CType(obj, IntelligenceReportingTreeView))
            End If
        Next

        For Each reportTreeView As IntelligenceReportingTreeView In treesmetro
            Me.Controls.Remove(reportTreeView)
        Next

        _activeview = ActiveViews.Trees
        RaiseEvent ViewChanged()
    End Sub

    Private Sub cmdManageLayouts_Click(sender As Object, e As EventArgs) _
        Handles cmdManageLayouts.Click

        Try
            ' The IPC client reports failures through its Error property instead of throwing; a
            ' timeout is swapped for the add-in's own timeout error, and either one is thrown into
            ' the Catch so it reaches ErrorOccurred.
            Dim objIPCClient As RDAtoRDBridge.RDIPCClient = New RDAtoRDBridge.RDIPCClient
            objIPCClient.OpenManageLayouts()

            If (objIPCClient.Error IsNot Nothing) Then
                If (TypeOf objIPCClient.Error Is TimeoutException) Then
                    Throw ThisAddIn.GetRDBridgeTimeOutError()
                Else
                    Throw objIPCClient.Error
                End If
            End If

        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)

        End Try

    End Sub

    Private Sub cmdCurrentSheet_Click(sender As Object, e As EventArgs) _
        Handles cmdCurrentSheet.Click

        Try
            ' Same scan as the "current sheet" entry of the missing-accounts dropdown.
            ThisAddIn.DetermineAccountsUsedInFormulasInCurrentWorksheet()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    Private Sub cmdAllSheets_Click(sender As Object, e As EventArgs) _
        Handles cmdAllSheets.Click

        Try
            ' Same scan as the "all sheets" entry of the missing-accounts dropdown.
            ThisAddIn.DetermineAccountsUsedInFormulasInWorkBook()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub


    Private Sub cmdAllSheets_MouseEnter(sender As Object, e As EventArgs) _
        Handles cmdAllSheets.MouseEnter
        ' The sheet buttons and the refresh button turn white under the mouse and back to black
        ' when it leaves.
        Me.cmdAllSheets.ForeColor = Color.White
    End Sub


    Private Sub cmdAllSheets_MouseLeave(sender As Object, e As EventArgs) _
        Handles cmdAllSheets.MouseLeave
        Me.cmdAllSheets.ForeColor = Color.Black
    End Sub


    Private Sub cmdCurrentSheet_MouseEnter(sender As Object, e As EventArgs) _
        Handles cmdCurrentSheet.MouseEnter
        Me.cmdCurrentSheet.ForeColor = Color.White
    End Sub


    Private Sub cmdCurrentSheet_MouseLeave(sender As Object, e As EventArgs) _
        Handles cmdCurrentSheet.MouseLeave
        Me.cmdCurrentSheet.ForeColor = Color.Black
    End Sub

    Private Sub Lists_Click(sender As Object, e As EventArgs) _
    Handles Lists.Click
        Try
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            metddlNewAccountsDetail.HandleMaybeClickAway()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    Private Sub lblFinancialsHeading_Click(sender As Object, e As EventArgs)
        Try
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            metddlNewAccountsDetail.HandleMaybeClickAway()
        Catch exp As Exception
            RaiseEvent ErrorOccurred(exp)
        End Try
    End Sub

    Private Sub lblMissingAccountsHeading_Click(sender As Object, e As EventArgs) _
        Handles lblMissingAccountsHeading.Click

        ' Unlike most click handlers, these calls are not wrapped in Try.
        metddlMissingAccountsQueryType.HandleMaybeClickAway()
        metddlNewAccountsDetail.HandleMaybeClickAway()

    End Sub

    Private Sub cmdBack_Click(sender As Object, e As EventArgs) Handles cmdBack.Click
        ' Passes on the original sender and arguments.
        RaiseEvent BackClicked(sender, e)
    End Sub

    Private Sub cmdRefresh_Click(sender As Object, e As EventArgs) Handles cmdRefresh.Click

        Try
            ' A refresh failure is reported on ErrorHasOccured with a localized heading and the
            ' exception message, instead of on ErrorOccurred.
            Dim objGeneralFunctions As GeneralFunctions = New GeneralFunctions()
            objGeneralFunctions.Refresh()
        Catch objEx As Exception
            Dim objError As ErrorOccured = New ErrorOccured(StringResourceTable.GetStringByResourceID("BUDGETING_TOOLS_REFRESH_ERROR_HEADING"), objEx.Message)
            RaiseEvent ErrorHasOccured(objError)
        End Try
    End Sub

    Private Sub cmdRefresh_MouseEnter(sender As Button, e As EventArgs) Handles cmdRefresh.MouseEnter
        sender.ForeColor = Color.White
    End Sub


    Private Sub cmdRefresh_MouseLeave(sender As Button, e As EventArgs) Handles cmdRefresh.MouseLeave
        sender.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Fills the list with mstrCurrentSheetText and mstrAllSheetsText, the same fields
    ''' metddlNewAccountsDetail_SelectionChanged compares with, so a pick lands in one of its two
    ''' branches.
    ''' </summary>
    Public Sub InitNewAccountsDetailDropDown()
        'Clear the dropdown portion (but keep the header).
        metddlNewAccountsDetail.Items.Clear()
        metddlNewAccountsDetail.Items.Add(Me.mstrCurrentSheetText)
        metddlNewAccountsDetail.Items.Add(Me.mstrAllSheetsText)
    End Sub

    Private Sub metddlNewAccountsDetail_SelectionChanged(sender As Object, e As EventArgs) Handles metddlNewAccountsDetail.SelectionChanged
        ' Same action-menu pattern and busy flag as the missing-accounts dropdown. The formula
        ' dependencies are loaded at once, while the add and remove steps are queued with
        ' ExcelAsyncUtil.QueueAsMacro and so run after this handler returns, when Excel can take
        ' macro calls; the busy flag is already cleared by then.
        If mblnNewAccountsBusy Then
            'Prevent recursion in event.
        Else
            Try
                mblnNewAccountsBusy = True
                Dim selection As String
                selection = metddlNewAccountsDetail.SelectedText
                'Reset the drop down 
                metddlNewAccountsDetail.SelectedText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_DROPDOWNHEADING")
                If selection = Me.mstrCurrentSheetText Then
                    'Code below will load all formulas found to financial data to dependency list
                    FormulaTracker.LoadDynamicRangeFormulasAndTheirDependentFormulasForActiveWorksheet()
                    'Code below excutes calc request to determine which values are no 0 and adds missing accounts
                    ExcelDna.Integration.ExcelAsyncUtil.QueueAsMacro(AddressOf ThisAddIn.AddNewAccountsInCurrentWorksheet)
                    'Code below will remove all zero value missing accounts
                    ExcelDna.Integration.ExcelAsyncUtil.QueueAsMacro(AddressOf ThisAddIn.RemoveZeroValueAccountsInCurrentWorksheet)
                ElseIf selection = Me.mstrAllSheetsText Then
                    'Code below will load all formulas found to financial data to dependency list
                    FormulaTracker.LoadDynamicRangeFormulasAndTheirDependentFormulasForActiveWorkbook()
                    'Code below excutes calc request to determine which values are no 0 then adds missing accounts
                    ExcelDna.Integration.ExcelAsyncUtil.QueueAsMacro(AddressOf ThisAddIn.AddNewAccountsInCurrentWorkBook)
                    'Code below will remove all zero value missing accounts
                    ExcelDna.Integration.ExcelAsyncUtil.QueueAsMacro(AddressOf ThisAddIn.RemoveZeroValueAccountsInCurrentWorbook)
                End If
            Catch ex As Exception
                RaiseEvent ErrorOccurred(ex)
            Finally
                mblnNewAccountsBusy = False
            End Try
        End If
    End Sub

#Region "Events"
    Public Event ReportTreesChanged()
    ''' <summary>
    ''' Raised after each view switch and each tree view removal or addition.
    ''' </summary>
    Public Event ViewChanged()
    Public Event CompanyChanged As EventHandler
    Public Event BeforeSetHeightNeededForGoodViewing()
    Public Event AfterSetHeightNeededForGoodViewing()
    ''' <summary>
    ''' Carries the raw exception; most handlers here report failures through this event.
    ''' </summary>
    Public Event ErrorOccurred(ex As Exception)
#End Region

End Class
