Imports Excel = Microsoft.Office.Interop.Excel
Imports ValmeVex.ExcelFunctions.ExceptionHandling
Imports ValmeVex.ExcelFunctions.UI
Imports ExcelDna.Integration
Imports Evdavia.NET.ReportTreeInterfaces

''' <summary>
''' Intelligence task pane custom control
''' </summary>
Partial Class IntelligenceFinTaskPaneWinPhoneStyle

#Region " EVENTS "

    ''' <summary>
    ''' Raised from cmdBack with the button's own sender and arguments passed through unchanged.
    ''' </summary>
    Public Event BackClicked As EventHandler
    ''' <summary>
    ''' Carries a heading and text pair built by ShowError, whereas ErrorOccurred carries the
    ''' exception caught inside a handler.
    ''' </summary>
    Public Event ErrorHasOccured As Action(Of ErrorOccured)
    Public Event PushNotification As Action(Of NotificationPush)
    Public Event CompanyChanged As EventHandler
    ''' <summary>
    ''' Raised after the tree list has been reloaded because a tree manager window reported changes.
    ''' </summary>
    Public Event ReportTreesChanged()
    ''' <summary>
    ''' Raised at the end of every Show* method, when the ellipsis list opens, and when a tree
    ''' overlay is added or removed.
    ''' </summary>
    Public Event ViewChanged()
    Public Event BeforeSetHeightNeededForGoodViewing()
    ''' <summary>
    ''' Raised once _height has been updated, so a handler can read GoodViewHeight and resize the
    ''' host.
    ''' </summary>
    Public Event AfterSetHeightNeededForGoodViewing()
    ''' <summary>
    ''' Handlers in this class catch their exceptions and raise this event instead of letting the
    ''' exception escape into Windows Forms event dispatch.
    ''' </summary>
    Public Event ErrorOccurred(ex As Exception)
    ''' <summary>
    ''' Raised after the tree overlay reports activity and the ideal height has been recomputed.
    ''' </summary>
    Public Event ReportingTreeSizeChanged()

#End Region

#Region " MEMBERS "

    ''' <summary>
    ''' Set by SetCompaniesDropDown and by the company combo's selection; read by the host through
    ''' SelectedCompany.
    ''' </summary>
    Private mstrSelectedCompany As String

    ''' <summary>
    ''' Localised item texts filled in by Initialise. They are used both as the dropdown items and
    ''' to recognise which item was picked, so Initialise must run before
    ''' InitMissingAccountsDropDown.
    ''' </summary>
    Private mstrCurrentSheetText As String
    Private mstrAllSheetsText As String

    Private mstrNewAccountsCurrentSheetText As String
    Private mstrNewAccountsAllSheetsText As String
    ''' <summary>
    ''' When this is null or empty, GetReportingTreeManager reads trees from the active workbook
    ''' instead of a folder.
    ''' </summary>
    Private mstrReportingTreeFilesPath As String
    Private mstrPublishingDirectiveFilesPath As String
    ''' <summary>
    ''' X position of the first tab, captured at construction; RefreshHeaderTabs lays all tabs out
    ''' from this point.
    ''' </summary>
    Private mintFirstTabLeft As Integer
    Private _tabactivecolor As Color = Color.Black
    Private _tabinactivecolor As Color = Color.FromArgb(200, 200, 200)
    Private _tabstack As New Stack(Of Label)
    ''' <summary>
    ''' Display order of the header tabs, leftmost first. ShiftTabsLeft keeps the ellipsis tab last,
    ''' and a label missing from this list is not positioned or counted for overflow.
    ''' </summary>
    Private _ll As New LinkedList(Of Label)
    ''' <summary>
    ''' Tabs that overflow the width, listed by text in the ellipsis dropdown. It is rebuilt only
    ''' when HandleEllipsisBehaviour finds an overflow.
    ''' </summary>
    Private _llRemoved As New LinkedList(Of Label)
    ''' <summary>
    ''' Keeps every tree manager controller opened by cmdManageTrees referenced, together with its
    ''' TreesChanged subscription.
    ''' </summary>
    Private _reporttreecontrollers As New List(Of ReportingTreeUIController)
    ''' <summary>
    ''' Designer width of the trees tab. It is captured before SetReportingTreesEnabled(False) can
    ''' shrink the tab to 0, so that width can be restored.
    ''' </summary>
    Private _treetabcvisiblewidth As Integer
    Private _origheight As Integer
    Private _minheight As Integer
    ''' <summary>
    ''' Drives which child's height SetHeightNeededForGoodViewing measures. TreeView means a tree
    ''' overlay is open, not that a tab is selected.
    ''' </summary>
    Private _activeview As ActiveViews
    Private _containersize As Size
    ''' <summary>
    ''' Ideal content height from SetHeightNeededForGoodViewing; -1 when no view case matched, as in
    ''' the Tools view.
    ''' </summary>
    Private _height As Integer
    ''' <summary>
    ''' Re-entrancy guard for the query-type handler, which itself assigns SelectedText on the same
    ''' dropdown.
    ''' </summary>
    Private mblnMissingAccountsBusy As Boolean = False
    Private mblnNewAccountsBusy As Boolean = False
    Private _tabSelected As Object = "Layouts"

#End Region

#Region " PROPERTIES "

    ''' <summary>
    ''' The height that gives the best viewing experience.
    ''' </summary>
    Friend ReadOnly Property GoodViewHeight As Integer
        Get
            ' Adds a fixed 50 px margin, e.g. _height 390 gives 440. With _height -1 (Tools view)
            ' the result is 49.
            Return _height + 50
        End Get
    End Property

    Friend ReadOnly Property TabSelected As Integer
        Get
            ' Exposes the enum's numeric value, e.g. Tools gives 5 and an open tree overlay gives
            ' 4.
            Return Convert.ToInt32(_activeview)
        End Get
    End Property

    Private Shared _idr As IntelligenceDynamicRanges

#End Region

    ''' <summary>
    ''' Registers the tab order before ShowLayouts runs, because ShiftTabsLeft and
    ''' HandleEllipsisBehaviour walk _ll and read its second-to-last node.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        _tabstack.Push(lblLayoutsTab)
        ' Initial order is Layouts, Lists, Functions, Trees, Tools, then the ellipsis tab last,
        ' which the overflow logic relies on.
        _ll.AddFirst(New LinkedListNode(Of Label)(lblLayoutsTab))
        _ll.AddAfter(_ll.Last, New LinkedListNode(Of Label)(lblListsTab))
        _ll.AddAfter(_ll.Last, New LinkedListNode(Of Label)(lblFunctionsTab))
        _ll.AddAfter(_ll.Last, New LinkedListNode(Of Label)(lblReportingTreesTab))
        _ll.AddAfter(_ll.Last, New LinkedListNode(Of Label)(lblToolsTab))
        _ll.AddAfter(_ll.Last, New LinkedListNode(Of Label)(lblEllipsisTab))

        ' Captured before anything can set the trees tab width to 0.
        _treetabcvisiblewidth = lblReportingTreesTab.Width
        mintFirstTabLeft = lblLayoutsTab.Left

        ' Starts at a fixed 500 px, and that value is recorded as both the original and the
        ' minimum height.
        Me.Height = 500
        _origheight = Me.Height
        _minheight = Me.Height

        ' The ViewChanged raised here has no outside subscribers yet, since callers can only
        ' attach handlers after New returns.
        ShowLayouts()

        metcboCompanies.HoverColor = Color.FromArgb(0, 190, 27)

        ' Wired by AddHandler rather than a Handles clause; the handler opens the tree overlay for
        ' the chosen tree.
        AddHandler ReportingTrees.ReportTreeSelected, AddressOf ReportingTrees_ReportTreeSelected
        AddHandler DynamicRanges.BackClicked, AddressOf DynamicRanges_BackClicked

        DynamicRangesTooltip.SetToolTip(cmdNewAccountsRefresh, StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_DYNAMIC_RANGES_REFRESH_TOOLTIP"))
        DynamicRangesTooltip.SetToolTip(cmdNewAccountsSetup, StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_DYNAMIC_RANGES_SETUP_TOOLTIP"))
    End Sub

    ''' <summary>
    ''' Values start at 1, so TabSelected never returns 0. TreeView is the overlay state and has no
    ''' tab of its own.
    ''' </summary>
    Friend Enum ActiveViews
        Lists = 1
        Functions = 2
        Trees = 3
        TreeView = 4
        Tools = 5
        Layouts = 6
    End Enum

    Friend ReadOnly Property OrigHeight As Integer
        Get
            Return _origheight
        End Get
    End Property

    ''' <summary>
    ''' Called by the host when its container resizes. The overflow recomputation is skipped while
    ''' the dynamic-ranges setup panel is open, since it would make the ellipsis tab visible again
    ''' over a pane whose tabs are all hidden.
    ''' </summary>
    Friend Sub HandleContainerSize(size As Size)
        lbEllipsisListBox.Visible = False
        If DynamicRanges.Visible = False Then
            HandleEllipsisBehaviour()
        End If

        _containersize = size
        Me.Height = size.Height
        ' Only Height follows the container; the overflow test uses the control's current Width.
        metcboCompanies.RefreshForResize()

        ' Recomputes _height and raises AfterSetHeightNeededForGoodViewing so the host can react
        ' to the new size.
        SetHeightNeededForGoodViewing()
    End Sub

    ''' <summary>
    ''' Decides whether the tab strip overflows. The widths of every tab in _ll except the ellipsis
    ''' are summed, and overflow is assumed once that sum, less half the width of the last real tab,
    ''' reaches Width - 50.
    ''' </summary>
    Private Sub HandleEllipsisBehaviour()

        Dim curwidth As Integer = Width
        Dim ellipsiswidth As Integer = lblEllipsisTab.Width
        Dim total As Integer = 0
        lblEllipsisTab.Visible = False
        For Each l As Label In _ll
            If l IsNot lblEllipsisTab Then
                total = total + l.Width
            End If
        Next

        Dim tabcount As Integer = _ll.Count()
        ' Index tabcount - 2 is the last real tab because the ellipsis tab is kept last. For
        ' example, five 80 px tabs give total 400 and untilwidth 40.
        Dim untilwidth As Double = _ll.ElementAtOrDefault(tabcount - 2).Width * 5 / 10
        ' Continuing the example with Width 300, the threshold is 250 and 400 - 40 = 360 reaches
        ' it, so the ellipsis branch runs.
        If total - untilwidth >= Width - (50) Then
            lblEllipsisTab.BringToFront()
            lblEllipsisTab.Visible = True
            ' A 10000 px width with BringToFront makes the ellipsis label cover everything from
            ' Width - 50 rightwards, hiding the tail of the strip without moving the tabs
            ' underneath.
            lblEllipsisTab.Size = New Size(10000, 40)
            lblEllipsisTab.Location = New Point(Width - 50, 0)
            _llRemoved.Clear()
            ' Walks from the last real tab back to the first, listing a tab when the total without
            ' it still reaches the threshold. In the example Tools is listed (400 - 80 = 320),
            ' then each other tab is skipped because 320 - 80 = 240 falls short.
            For i As Integer = tabcount - 2 To 0 Step -1
                If total - _ll.ElementAtOrDefault(i).Width >= Width - 50 Then
                    If _llRemoved.Contains(_ll.ElementAtOrDefault(i)) = False Then
                        _llRemoved.AddLast(_ll.ElementAtOrDefault(i))
                    End If
                    total = total - _ll.ElementAtOrDefault(i).Width
                End If
            Next
        Else
            ' With no overflow, _llRemoved keeps its old contents, but the ellipsis tab that would
            ' open it is hidden.
            lblEllipsisTab.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Lays tabs out left to right in _ll order, each starting 7 px before the previous one ends so
    ''' neighbours overlap. For example, with a first left of 10 and widths 80 and 90, the lefts are
    ''' 10, 83 and 166.
    ''' </summary>
    Private Sub RefreshHeaderTabs()
        Dim node As LinkedListNode(Of Label)
        Dim collop As Integer = mintFirstTabLeft
        node = _ll.First
        Do Until node Is Nothing
            node.Value.Left = collop
            ' A zero-width trees tab still subtracts 7, so the next tab sits 7 px left of where
            ' the trees tab starts.
            collop += node.Value.Width - 7
            node = node.Next
        Loop


        ' Overflow depends on the current widths and Width, so it is recomputed after every
        ' re-layout.
        HandleEllipsisBehaviour()

    End Sub

    ''' <summary>
    ''' Rotates _ll so the chosen tab comes first while keeping the cyclic order. Choosing Functions
    ''' from [Layouts, Lists, Functions, Trees, Tools, ellipsis] gives [Functions, Trees, Tools,
    ''' ellipsis, Layouts, Lists], and moving the ellipsis to the end then gives [Functions, Trees,
    ''' Tools, Layouts, Lists, ellipsis].
    ''' </summary>
    Private Sub ShiftTabsLeft(until As Label)
        ' A tab not in _ll, such as one removed by a Hide*Tab call, leaves the order unchanged,
        ' which also prevents an endless rotation.
        If _ll.First.Value IsNot until AndAlso _ll.Contains(until) Then
            Do Until _ll.First.Value Is until
                Dim t As LinkedListNode(Of Label) = _ll.First
                _ll.RemoveFirst()
                _ll.AddLast(t)
            Loop
        End If
        ' Removing and re-adding by value puts the ellipsis last whether or not it was in the
        ' list.
        _ll.Remove(lblEllipsisTab)
        _ll.AddLast(lblEllipsisTab)
        HandleEllipsisBehaviour()
    End Sub


    ''' <summary>
    ''' Switches to the Layouts view. The other Show* methods follow the same order; ViewChanged
    ''' comes last so listeners see the final tabs, visibility and height.
    ''' </summary>
    Private Sub ShowLayouts()
        _activeview = ActiveViews.Layouts
        lblLayoutsTab.ForeColor = _tabactivecolor
        lblListsTab.ForeColor = _tabinactivecolor
        lblFunctionsTab.ForeColor = _tabinactivecolor
        lblReportingTreesTab.ForeColor = _tabinactivecolor
        lblToolsTab.ForeColor = _tabinactivecolor
        lblEllipsisTab.ForeColor = _tabinactivecolor

        Lists.Visible = False
        Functions.Visible = False
        ReportingTrees.Visible = False
        ' Only Layouts among the list views is shown, and it is the only view with the
        ' manage-layouts button.
        Layouts.Visible = True
        cmdManageLayouts.Visible = True
        cmdManageTrees.Visible = False
        metcboCompanies.Visible = False
        lbEllipsisListBox.Visible = False

        lblMissingAccountsHeading.Visible = False
        lblMissingAccountsDescription.Visible = False
        metddlMissingAccountsQueryType.Visible = False

        lblNewAccountsHeading.Visible = False
        lblNewAccountsDescription.Visible = False
        cmdNewAccountsRefresh.Visible = False
        cmdNewAccountsSetup.Visible = False
        cmdManageLayouts.Visible = True
        cmdAllSheets.Visible = False
        cmdCurrentSheet.Visible = False

        DynamicRanges.Visible = False

        ' Rotates the strip before laying it out, so RefreshHeaderTabs positions the tabs in their
        ' new order.
        ShiftTabsLeft(lblLayoutsTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()

        RaiseEvent ViewChanged()
    End Sub


    ''' <summary>
    ''' Lists is the only view that shows the company selector.
    ''' </summary>
    Private Sub ShowLists()
        _activeview = ActiveViews.Lists
        lblListsTab.ForeColor = _tabactivecolor
        lblFunctionsTab.ForeColor = _tabinactivecolor
        lblReportingTreesTab.ForeColor = _tabinactivecolor
        lblToolsTab.ForeColor = _tabinactivecolor
        lblLayoutsTab.ForeColor = _tabinactivecolor
        lblEllipsisTab.ForeColor = _tabinactivecolor

        Lists.Visible = True
        Functions.Visible = False
        ReportingTrees.Visible = False
        Layouts.Visible = False
        cmdManageLayouts.Visible = False
        cmdManageTrees.Visible = False
        metcboCompanies.Visible = True
        ' Brought to front so the selector draws above the Lists control, which it may overlap.
        metcboCompanies.BringToFront()
        lbEllipsisListBox.Visible = False

        lblMissingAccountsHeading.Visible = False
        lblMissingAccountsDescription.Visible = False
        metddlMissingAccountsQueryType.Visible = False

        lblNewAccountsHeading.Visible = False
        lblNewAccountsDescription.Visible = False
        cmdNewAccountsRefresh.Visible = False
        cmdNewAccountsSetup.Visible = False
        cmdAllSheets.Visible = False
        cmdCurrentSheet.Visible = False

        DynamicRanges.Visible = False


        ShiftTabsLeft(lblListsTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()

        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' Same sequence as ShowLayouts, with only the Functions control visible and no manage buttons
    ''' or selector.
    ''' </summary>
    Private Sub ShowFunctions()
        _activeview = ActiveViews.Functions
        lblListsTab.ForeColor = _tabinactivecolor
        lblLayoutsTab.ForeColor = _tabinactivecolor
        lblFunctionsTab.ForeColor = _tabactivecolor
        lblReportingTreesTab.ForeColor = _tabinactivecolor
        lblToolsTab.ForeColor = _tabinactivecolor
        lblEllipsisTab.ForeColor = _tabinactivecolor


        Lists.Visible = False
        Functions.Visible = True
        ReportingTrees.Visible = False
        Layouts.Visible = False
        cmdManageLayouts.Visible = False
        cmdManageTrees.Visible = False
        metcboCompanies.Visible = False
        lbEllipsisListBox.Visible = False

        lblMissingAccountsHeading.Visible = False
        lblMissingAccountsDescription.Visible = False
        metddlMissingAccountsQueryType.Visible = False

        lblNewAccountsHeading.Visible = False
        lblNewAccountsDescription.Visible = False
        cmdNewAccountsRefresh.Visible = False
        cmdNewAccountsSetup.Visible = False
        cmdAllSheets.Visible = False
        cmdCurrentSheet.Visible = False

        DynamicRanges.Visible = False

        ShiftTabsLeft(lblFunctionsTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()

        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' Same sequence as ShowLayouts, showing the tree list and the manage-trees button. It does not
    ''' remove an open tree overlay.
    ''' </summary>
    Private Sub ShowReportingTrees()
        _activeview = ActiveViews.Trees
        lblListsTab.ForeColor = _tabinactivecolor
        lblLayoutsTab.ForeColor = _tabinactivecolor
        lblFunctionsTab.ForeColor = _tabinactivecolor
        lblReportingTreesTab.ForeColor = _tabactivecolor
        lblToolsTab.ForeColor = _tabinactivecolor
        lblEllipsisTab.ForeColor = _tabinactivecolor


        Lists.Visible = False
        Functions.Visible = False
        ReportingTrees.Visible = True
        Layouts.Visible = False
        cmdManageLayouts.Visible = False
        cmdManageTrees.Visible = True
        metcboCompanies.Visible = False
        lbEllipsisListBox.Visible = False

        lblMissingAccountsHeading.Visible = False
        lblMissingAccountsDescription.Visible = False
        metddlMissingAccountsQueryType.Visible = False

        lblNewAccountsHeading.Visible = False
        lblNewAccountsDescription.Visible = False
        cmdNewAccountsRefresh.Visible = False
        cmdNewAccountsSetup.Visible = False
        cmdAllSheets.Visible = False
        cmdCurrentSheet.Visible = False

        DynamicRanges.Visible = False


        ShiftTabsLeft(lblReportingTreesTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()

        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' The Tools view's sections depend on two feature flags read from ThisAddIn each time the view
    ''' is shown.
    ''' </summary>
    Private Sub ShowTools()
        _activeview = ActiveViews.Tools
        lblListsTab.ForeColor = _tabinactivecolor
        lblFunctionsTab.ForeColor = _tabinactivecolor
        lblReportingTreesTab.ForeColor = _tabinactivecolor
        lblLayoutsTab.ForeColor = _tabinactivecolor
        lblToolsTab.ForeColor = _tabactivecolor
        lblEllipsisTab.ForeColor = _tabinactivecolor

        Lists.Visible = False
        Functions.Visible = False
        ReportingTrees.Visible = False
        Layouts.Visible = False
        cmdManageLayouts.Visible = False
        cmdManageTrees.Visible = False
        metcboCompanies.Visible = False
        lbEllipsisListBox.Visible = False

        If ThisAddIn.IsMissingAccountsEnabled Then
            lblMissingAccountsHeading.Visible = True
            lblMissingAccountsDescription.Visible = True
            metddlMissingAccountsQueryType.Visible = True
            metddlMissingAccountsQueryType.BringToFront()
        Else
            ' When missing-accounts is off, the new-accounts block moves up into its place. For
            ' example, headings at Y 60 and 180 give a difference of 120; after that the headings
            ' share a Y, so later calls compute 0 and move nothing.
            Dim difference As Integer = lblNewAccountsHeading.Location.Y - lblMissingAccountsHeading.Location.Y
            lblNewAccountsHeading.Top -= difference
            lblNewAccountsDescription.Top -= difference
            cmdNewAccountsSetup.Top -= difference
            cmdNewAccountsRefresh.Top -= difference
        End If


        If ThisAddIn.IsDynamicAccountsEnabled Then
            lblNewAccountsHeading.Visible = True
            lblNewAccountsDescription.Visible = True
            cmdNewAccountsSetup.Visible = True
            cmdNewAccountsRefresh.Visible = True
            cmdNewAccountsRefresh.BringToFront()
            cmdNewAccountsSetup.BringToFront()
        End If

        ' The current-sheet and all-sheets buttons are shown whatever the feature flags are.
        cmdAllSheets.Visible = True
        cmdCurrentSheet.Visible = True

        ' Hiding the setup panel here lets DynamicRanges_BackClicked return to the normal Tools
        ' layout by calling this method.
        DynamicRanges.Visible = False

        ShiftTabsLeft(lblToolsTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()

        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' Re-inserts Layouts just before Lists, restoring its original place. This requires
    ''' lblListsTab to still be in _ll, since Find returns Nothing otherwise.
    ''' </summary>
    Public Sub ShowLayoutsTab()
        lblLayoutsTab.Visible = True
        If _ll.Contains(lblLayoutsTab) = False Then
            _ll.AddBefore(_ll.Find(lblListsTab), lblLayoutsTab)
        End If
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()

        HandleEllipsisBehaviour()
    End Sub

    ''' <summary>
    ''' Takes Layouts out of the strip. If it was the active view, Lists becomes active so that a
    ''' hidden tab is not left selected.
    ''' </summary>
    Public Sub HideLayoutsTab()
        lblLayoutsTab.Visible = False
        If _ll.Contains(lblLayoutsTab) = True Then
            _ll.Remove(lblLayoutsTab)
        End If

        If _activeview = ActiveViews.Layouts Then
            ShowLists()
        End If
    End Sub

    ''' <summary>
    ''' Re-inserts the trees tab just before Tools. This requires lblToolsTab to be in _ll, which
    ''' the Load handler removes when both account features are off.
    ''' </summary>
    Public Sub ShowReportingTreesTab()
        lblReportingTreesTab.Visible = True
        If _ll.Contains(lblReportingTreesTab) = False Then
            _ll.AddBefore(_ll.Find(lblToolsTab), lblReportingTreesTab)
        End If
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()

        HandleEllipsisBehaviour()
    End Sub

    Public Sub HideReportingTreesTab()
        lblReportingTreesTab.Visible = False
        If _ll.Contains(lblReportingTreesTab) = True Then
            _ll.Remove(lblReportingTreesTab)
        End If

        ' If the trees view was active, the pane falls back to Tools; otherwise only the overflow
        ' is recomputed.
        If _activeview = ActiveViews.Trees Then
            ShowTools()
        Else
            HandleEllipsisBehaviour()
        End If
    End Sub

    ''' <summary>
    ''' Opens the overflow dropdown without changing _activeview, so height logic keeps measuring
    ''' the current view, although every tab is drawn inactive while the list is open.
    ''' </summary>
    Private Sub ShowEllipsis()
        lblListsTab.ForeColor = _tabinactivecolor
        lblFunctionsTab.ForeColor = _tabinactivecolor
        lblReportingTreesTab.ForeColor = _tabinactivecolor
        lblToolsTab.ForeColor = _tabinactivecolor
        lblLayoutsTab.ForeColor = _tabinactivecolor
        lblEllipsisTab.ForeColor = _tabinactivecolor

        lbEllipsisListBox.Visible = True
        lbEllipsisListBox.Items.Clear()
        lbEllipsisListBox.Location = New Point(Width - 80, 40)
        ' Height is 25 px per hidden tab plus 20, e.g. two hidden tabs give 70 px.
        lbEllipsisListBox.Size = New Size(120, _llRemoved.Count * 25 + 20)

        For Each l As Label In _llRemoved
            ' Items are tab texts, which lbEllipsisListBox_SelectedValueChanged maps back to views
            ' by comparing with the label texts.
            lbEllipsisListBox.Items.Add(l.Text)
        Next

        lbEllipsisListBox.BringToFront()
        RaiseEvent ViewChanged()

    End Sub

    ''' <summary>
    ''' Draws the selected item on light grey instead of the system highlight by rebuilding the
    ''' event arguments with the Selected flag cleared. Xor is used because the flag is known to be
    ''' set.
    ''' </summary>
    Private Sub lbEllipsisDrawItem(sender As Object, e As DrawItemEventArgs) Handles lbEllipsisListBox.DrawItem
        Try
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                e = New DrawItemEventArgs(e.Graphics, e.Font, _
                    e.Bounds, e.Index, e.State Xor DrawItemState.Selected, _
                    e.ForeColor, Color.LightGray)
            End If

            e.DrawBackground()
            If e.Index <> -1 Then
                e.Graphics.DrawString(lbEllipsisListBox.Items(e.Index), e.Font, Brushes.Gray, e.Bounds, StringFormat.GenericDefault)
            End If
            e.DrawFocusRectangle()

            ' Painting an item also closes the other dropdowns, so opening the ellipsis list
            ' dismisses them.
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Items with more than two dot-separated parts, i.e. at least two dots, get 21 extra pixels;
    ''' others get 14. For example "..." splits into four parts and takes 21.
    ''' </summary>
    Private Sub lbEllipsisListBox_MeasureItem(sender As Object, e As MeasureItemEventArgs) Handles lbEllipsisListBox.MeasureItem
        If CStr(DirectCast(sender, ListBox).Items(e.Index)).Split(".").Length > 2 Then
            e.ItemHeight += 21
        Else
            e.ItemHeight += 14
        End If
    End Sub

    ''' <summary>
    ''' Maps the picked text back to a view by comparing it with each tab label's text, checked in
    ''' the order listed. Text matching no label reopens the ellipsis list.
    ''' </summary>
    Private Sub lbEllipsisListBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles lbEllipsisListBox.SelectedValueChanged
        Try
            Select Case lbEllipsisListBox.SelectedItem
                Case lblLayoutsTab.Text
                    ShowLayouts()
                Case lblFunctionsTab.Text
                    ShowFunctions()
                Case lblListsTab.Text
                    ShowLists()
                Case lblReportingTreesTab.Text
                    ShowReportingTrees()
                Case lblToolsTab.Text
                    ShowTools()
                Case Else
                    ShowEllipsis()
            End Select
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each tab click switches view and then closes any open dropdown, all inside a try that
    ''' reports failures through ErrorOccurred.
    ''' </summary>
    Private Sub lblLayoutsTab_Click(sender As Object, e As EventArgs) Handles lblLayoutsTab.Click
        Try
            ShowLayouts()
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    Private Sub lblListsTab_Click(sender As Object, e As EventArgs) Handles lblListsTab.Click
        Try
            ShowLists()
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Private Sub lblFunctionsTab_Click(sender As Object, e As EventArgs) Handles lblFunctionsTab.Click
        Try
            ShowFunctions()
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    Private Sub lblToolsTab_Click(sender As Object, e As EventArgs) Handles lblToolsTab.Click
        Try
            ShowTools()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    Private Sub lblReportingTreesTab_Click(sender As Object, e As EventArgs) Handles lblReportingTreesTab.Click
        Try
            ShowReportingTrees()
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    Private Sub lblEllipsisTab_Click(sender As Object, e As EventArgs) Handles lblEllipsisTab.Click
        Try
            ShowEllipsis()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    Public ReadOnly Property SelectedCompany() As String
        Get
            Return mstrSelectedCompany
        End Get
    End Property

    ''' <summary>
    ''' Requires Initialise to have run, since the items are the localised texts that the selection
    ''' handler later compares against.
    ''' </summary>
    Public Sub InitMissingAccountsDropDown()
        metddlMissingAccountsQueryType.Items.Clear()
        metddlMissingAccountsQueryType.Items.Add(mstrCurrentSheetText)
        metddlMissingAccountsQueryType.Items.Add(mstrAllSheetsText)
    End Sub

    ''' <summary>
    ''' Sets the shown text and stored company before refilling the items. RefreshForItems lets the
    ''' combo adjust to the new list. This method does not raise CompanyChanged itself.
    ''' </summary>
    Public Sub SetCompaniesDropDown(selectedCompany As String, companiesList As List(Of String))

        metcboCompanies.SelectedText = selectedCompany
        mstrSelectedCompany = selectedCompany

        metcboCompanies.Items.Clear()
        For Each company As String In companiesList
            metcboCompanies.Items.Add(company)
        Next

        metcboCompanies.RefreshForItems()

    End Sub

    ''' <summary>
    ''' Copies the combo's text into mstrSelectedCompany before raising CompanyChanged with no
    ''' arguments, so handlers read the choice through SelectedCompany.
    ''' </summary>
    Private Sub metcboCompanies_SelectionChanged(sender As Object, e As EventArgs) Handles metcboCompanies.SelectionChanged

        Try
            mstrSelectedCompany = metcboCompanies.SelectedText
            RaiseEvent CompanyChanged(Me, Nothing)
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The dropdown acts as a command menu: the choice is read, the shown text is reset to the
    ''' heading, and then the matching scan runs. Any other text, including the heading itself, does
    ''' nothing.
    ''' </summary>
    Private Sub metddlMissingAccountsQueryType_SelectionChanged(sender As Object, e As EventArgs) Handles metddlMissingAccountsQueryType.SelectionChanged

        If Me.mblnMissingAccountsBusy = False Then
            Try
                ' While the flag is set, a nested SelectionChanged caused by resetting
                ' SelectedText below is ignored; Finally clears the flag even when a scan throws.
                Me.mblnMissingAccountsBusy = True
                Dim lstrChoice As String
                lstrChoice = metddlMissingAccountsQueryType.SelectedText
                metddlMissingAccountsQueryType.SelectedText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWNHEADING")
                If lstrChoice = mstrCurrentSheetText Then
                    ThisAddIn.DetermineAccountsUsedInFormulasInCurrentWorksheet()
                ElseIf lstrChoice = mstrAllSheetsText Then
                    ThisAddIn.DetermineAccountsUsedInFormulasInWorkBook()
                End If
            Catch ex As Exception
                RaiseEvent ErrorOccurred(ex)
            Finally
                Me.mblnMissingAccountsBusy = False
            End Try

        End If
    End Sub

    ''' <summary>
    ''' These pass-throughs forward rows and drag data to the child view controls, which define what
    ''' rowNumber refers to.
    ''' </summary>
    Public Sub ClearLayoutsList()
        Layouts.ClearList()
    End Sub

    Public Sub ClearListsList()
        Lists.ClearList()
    End Sub

    Public Sub ClearFunctionsList()
        Functions.ClearList()
    End Sub

    Public Sub AddLayoutsListItem(listItemText As String)
        Layouts.AddRow(listItemText)
    End Sub

    Public Sub AddListsListItem(listItemText As String)
        Lists.AddRow(listItemText)
    End Sub

    Public Sub AddFunctionsListItem(listItemText As String)
        Functions.AddRow(listItemText)
    End Sub

    Public Sub SetLayoutsRowDragData(rowNumber As Integer, dragData As String)
        Layouts.SetLayoutsRowDragData(rowNumber, dragData)
    End Sub

    ''' <summary>
    ''' Missing-accounts drag data goes to the Lists control, not to a separate view.
    ''' </summary>
    Public Sub SetMissingAccountsRowDragData(rowNumber As Integer, dragData As String)
        Lists.SetMissingAccountsRowDragData(rowNumber, dragData)
    End Sub

    Public Sub SetListsRowDragData(rowNumber As Integer, dragData As String)
        Lists.SetListsRowDragData(rowNumber, dragData)
    End Sub

    Public Sub SetFunctionsRowDragData(rowNumber As Integer, dragData As String)
        Functions.SetFunctionsRowDragData(rowNumber, dragData)
    End Sub

    ''' <summary>
    ''' Stores the folder and reloads the tree list at once. SetExcelInstance must be called first,
    ''' because mobjXL.ActiveWorkbook is read here through late binding.
    ''' </summary>
    Public Sub SetReportingTreesPath(treesPath As String)

        mstrReportingTreeFilesPath = treesPath
        ReportingTrees.LoadTrees(mstrReportingTreeFilesPath, mobjXL.ActiveWorkbook)

    End Sub

    Public Sub SetReportingTreesConfigInstance(treeConfigInstance As IReportingTreeConfiguration)
        ReportingTrees.SetReportingTreeConfigInstance(treeConfigInstance)
    End Sub

    ''' <summary>
    ''' Sets _height from the active view. For a tab view it is the child's Top plus the height the
    ''' child needs, e.g. Top 90 plus 300 gives 390. For an open overlay it is the overlay's own
    ''' required height with no Top offset. Tools matches no case and leaves -1.
    ''' </summary>
    Friend Sub SetHeightNeededForGoodViewing()
        Dim ideal As Integer = -1

        If _activeview = ActiveViews.Trees Then
            ideal = ReportingTrees.Top + ReportingTrees.GetHeightRequiredForFullView()
        ElseIf _activeview = ActiveViews.Functions Then
            ideal = Functions.Top + Functions.GetHeightRequiredForFullView()
        ElseIf _activeview = ActiveViews.Lists Then
            ideal = Lists.Top + Lists.GetHeightRequiredForFullView()
        ElseIf _activeview = ActiveViews.Layouts Then
            ideal = Layouts.Top + Layouts.GetHeightRequiredForFullView()
        ElseIf _activeview = ActiveViews.TreeView Then
            Dim reptvws As New List(Of IntelligenceReportingTreeView)
            Dim metrotvws As New List(Of IntelligenceReportingTreeViewClassic)

            ' The overlay controls are found by scanning this control's Controls, because they are
            ' added at run time.
            For Each c As Object In Controls
                If TypeOf c Is IntelligenceReportingTreeView Then
                    reptvws.Add(c)
                End If
            Next

            For Each c As Object In Controls
                If TypeOf c Is IntelligenceReportingTreeViewClassic Then
                    metrotvws.Add(c)
                End If
            Next

            If reptvws.Count > 0 Then
                ideal = reptvws.Last.GetHeightRequiredForFullView()
            End If

            ' When both overlay kinds are present, the classic one wins because it is checked
            ' second; the last one found in each list is used.
            If metrotvws.Count > 0 Then
                ideal = metrotvws.Last.GetHeightRequiredForFullView()
            End If

        End If

        _height = ideal

        RaiseEvent AfterSetHeightNeededForGoodViewing()

    End Sub

    Public Sub SetPublishingDirectivesPath(publishingDirectivesPath As String)
        mstrPublishingDirectiveFilesPath = publishingDirectivesPath
    End Sub

    ''' <summary>
    ''' Late-bound Excel application object, so ActiveWorkbook is resolved at run time and fails if
    ''' SetExcelInstance was never called.
    ''' </summary>
    Private mobjXL As Object
    Public Sub SetExcelInstance(excelApplication As Object)
        mobjXL = excelApplication
    End Sub

    ''' <summary>
    ''' Disabling shrinks the trees tab to 0 px instead of removing it from _ll, so its place in the
    ''' order is kept, and any open tree overlay is closed. Enabling restores the captured designer
    ''' width.
    ''' </summary>
    Public Sub SetReportingTreesEnabled(enabled As Boolean)
        If enabled Then
            lblReportingTreesTab.Width = _treetabcvisiblewidth
        Else
            lblReportingTreesTab.Width = 0
            RemoveReportTreeViewClassic()
        End If
        RefreshHeaderTabs()
    End Sub

    ''' <summary>
    ''' Packs the heading and text into an ErrorOccured for hosts listening to ErrorHasOccured.
    ''' </summary>
    Friend Sub ShowError(errorHeading As String, errorText As String)
        Dim ex As New ErrorOccured
        ex.ErrorHeading = errorHeading
        ex.ErrorText = errorText

        RaiseEvent ErrorHasOccured(ex)

    End Sub

    Friend Sub ShowNotification(NotificationHeading As String, NotificationText As String)
        RaiseEvent PushNotification(New NotificationPush(NotificationHeading, NotificationText))
    End Sub

    ''' <summary>
    ''' Loads every localised text; it must run before InitMissingAccountsDropDown and before any
    ''' query-type selection. It ends by re-laying out the tabs, because positions are computed from
    ''' the labels' current widths.
    ''' </summary>
    Friend Sub Initialise()

        lblLayoutsTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_LAYOUTS")
        lblListsTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_LISTS")
        lblFunctionsTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_FORMULAS")
        lblReportingTreesTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_TREES")
        lblToolsTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_TOOLS")

        cmdManageLayouts.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_BUTTON_MANAGELAYOUTS")
        cmdManageTrees.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_BUTTON_MANAGETREES")

        lblEllipsisTab.Text = "..."

        metcboCompanies.ListHeaderText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_COMPANY_SELECTOR_DROPDOWNHEADING")

        lblMissingAccountsHeading.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_HEADING")
        lblMissingAccountsDescription.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_DESCRIPTION")
        ' The query-type dropdown shows this heading as its text, and the selection handler
        ' restores the same heading after every pick.
        metddlMissingAccountsQueryType.SelectedText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWNHEADING")
        lblNewAccountsHeading.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_HEADING")
        lblNewAccountsDescription.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_DESCRIPTION")
        cmdNewAccountsRefresh.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_DROPDOWNHEADING")
        cmdNewAccountsSetup.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_DYNAMIC_RANGES_SETUP")

        mstrCurrentSheetText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWN_CURRENT_SHEET")
        mstrAllSheetsText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWN_ALL_SHEETS")

        mstrNewAccountsCurrentSheetText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_DROPDOWN_CURRENT_SHEET")
        mstrNewAccountsAllSheetsText = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_NEW_ACCOUNTS_DROPDOWN_ALL_SHEETS")

        RefreshHeaderTabs()
    End Sub

    Private Shared Function WrapPath(path As String) As String
        If String.IsNullOrEmpty(path) Then
            Return path
        Else
            Dim pathredzione As String = path
            If Not pathredzione.EndsWith("\") Then
                pathredzione = pathredzione + "\"
            End If
            Return pathredzione
        End If
    End Function

    Private Shared Function GetReportTreeFileName(reportTreeName As String) As String
        If String.IsNullOrEmpty(reportTreeName) Then
            Return ""
        Else
            If reportTreeName.EndsWith(".tre", StringComparison.OrdinalIgnoreCase) Then
                Return reportTreeName
            Else
                Return reportTreeName & ".tre"
            End If

        End If
    End Function

    ''' <summary>
    ''' Builds a folder-based manager when a tree path is set, and otherwise one that reads trees
    ''' from the active workbook.
    ''' </summary>
    Private Function GetReportingTreeManager() As ReportTreeManager
        If Not String.IsNullOrEmpty(mstrReportingTreeFilesPath) Then
            Return New ReportTreeManager(mstrReportingTreeFilesPath)
        Else
            Return New ReportTreeManager(mobjXL.ActiveWorkbook)
        End If
    End Function

    ''' <summary>
    ''' Opens a tree as an overlay. Any existing classic overlay is removed first so only one is
    ''' shown, and a tree that does not exist raises a localised error naming it, reported through
    ''' ErrorOccurred.
    ''' </summary>
    Private Sub ReportingTrees_ReportTreeSelected(treeName As String)
        Try
            RemoveReportTreeViewClassic()

            Dim treemanager As ReportTreeManager = GetReportingTreeManager()
            If treemanager.DoesTreeExist(treeName) = False Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_VIEWREPORTTREE_TREE_DOESNT_EXIST", treeName))
            End If
            Dim existingReportingTree As ReportTreeEntity = treemanager.GetExistingReportingTree(treeName)


            ' The overlay is sized to this pane and anchored on all four sides so it follows later
            ' resizes.
            Dim reptvw As New IntelligenceReportingTreeViewClassic
            reptvw.SetTree(treeName, existingReportingTree)
            reptvw.Width = Width
            reptvw.Height = Height
            ' These subscriptions are detached in RemoveReportTreeViewClassic before the overlay
            ' is disposed.
            AddHandler reptvw.NavigateAwayFromReportingTreeView, AddressOf reptvw_NavigateAwayFromReportingTreeView
            AddHandler reptvw.TreeViewActivity, AddressOf reptvw_TreeViewActivity
            Controls.Add(reptvw)
            reptvw.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            reptvw.BringToFront()

            ' Set after RemoveReportTreeViewClassic has switched the view to Trees, so ViewChanged
            ' is raised twice when a tree is opened. The ideal height is recomputed only when the
            ' overlay reports activity.
            _activeview = ActiveViews.TreeView

            RaiseEvent ViewChanged()

        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Overlay activity can change its required height, so _height is recomputed before telling the
    ''' host the size changed.
    ''' </summary>
    Private Sub reptvw_TreeViewActivity()
        SetHeightNeededForGoodViewing()
        RaiseEvent ReportingTreeSizeChanged()
    End Sub

    ''' <summary>
    ''' Closes the overlay and recomputes the height for the tree list that is now showing again.
    ''' </summary>
    Private Sub reptvw_NavigateAwayFromReportingTreeView()
        RemoveReportTreeViewClassic()
        _activeview = ActiveViews.Trees
        SetHeightNeededForGoodViewing()
    End Sub

    ''' <summary>
    ''' Collects the overlays first and then removes them, because removing items from Controls
    ''' while enumerating it would break the enumeration. Each one is unhooked and disposed.
    ''' </summary>
    Private Sub RemoveReportTreeViewClassic()
        Dim reptvws As New List(Of IntelligenceReportingTreeViewClassic)
        For Each c As Object In Controls
            If TypeOf c Is IntelligenceReportingTreeViewClassic Then
                reptvws.Add(c)
            End If
        Next
        For Each r As IntelligenceReportingTreeViewClassic In reptvws
            Controls.Remove(r)
            RemoveHandler r.NavigateAwayFromReportingTreeView, AddressOf reptvw_NavigateAwayFromReportingTreeView
            RemoveHandler r.TreeViewActivity, AddressOf reptvw_TreeViewActivity
            r.Dispose()
        Next
        ' Sets Trees and raises ViewChanged whether or not any overlay was found.
        _activeview = ActiveViews.Trees
        RaiseEvent ViewChanged()
    End Sub

    Private Sub RemoveReportTreeViewMetroStyle()
        Dim reptvws As New List(Of IntelligenceReportingTreeView)
        For Each c As Object In Controls
            If TypeOf c Is IntelligenceReportingTreeView Then
                reptvws.Add(c)
            End If
        Next
        For Each r As IntelligenceReportingTreeView In reptvws
            Controls.Remove(r)
        Next
        _activeview = ActiveViews.Trees
        RaiseEvent ViewChanged()
    End Sub

    ''' <summary>
    ''' Asks the IPC client to open the layout manager. The client reports failure through its Error
    ''' property instead of throwing, so the error is rethrown here to reach the catch, with a
    ''' timeout replaced by the add-in's own timeout error.
    ''' </summary>
    Private Sub cmdManageLayouts_Click(sender As Object, e As EventArgs) Handles cmdManageLayouts.Click
        Try

            Dim rdapython As New RDAtoRDBridge.RDIPCClient

            rdapython.OpenManageLayouts()
            If rdapython.Error IsNot Nothing Then
                If TypeOf rdapython.Error Is TimeoutException Then
                    Throw ThisAddIn.GetRDBridgeTimeOutError
                Else
                    Throw rdapython.Error

                End If
            End If

        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Builds a tree manager controller from the current workbook's stored companies, tree
    ''' configuration, report database and accounts, then shows its UI. Trees are reloaded through
    ''' ReportTreesChangedHandler whenever that controller raises TreesChanged.
    ''' </summary>
    Private Sub cmdManageTrees_Click(sender As Object, e As EventArgs) Handles cmdManageTrees.Click
        Try
            Dim treecontroller As ReportingTreeUIController = Nothing
            treecontroller = New ReportingTreeUIController(mobjXL, mstrReportingTreeFilesPath, mstrPublishingDirectiveFilesPath, ThisAddIn.CurrentWBMemStore.Companies, ThisAddIn.CurrentWBMemStore.Config.ReportingTrees.Type = ReportingTreeConfig.ReportingTreeType.dimensional, ThisAddIn.CurrentWorkbookRDAReportingTreeConfigType, ThisAddIn.CurrentWBMemStore.ReportDB)
            treecontroller.SetAccounts(ThisAddIn.CurrentWBMemStore.Accounts)
            treecontroller.ShowManagerUI()
            AddHandler treecontroller.TreesChanged, AddressOf ReportTreesChangedHandler
            _reporttreecontrollers.Add(treecontroller)
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the current-worksheet accounts scan directly, with no dropdown involved.
    ''' </summary>
    Private Sub cmdCurrentSheet_Click(sender As Object, e As EventArgs) Handles cmdCurrentSheet.Click
        Try
            ThisAddIn.DetermineAccountsUsedInFormulasInCurrentWorksheet()

        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    Private Sub cmdAllSheets_Click(sender As Object, e As EventArgs) Handles cmdAllSheets.Click

        Try
            ThisAddIn.DetermineAccountsUsedInFormulasInWorkBook()

        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Reloads the tree list from the same folder and active workbook used by
    ''' SetReportingTreesPath, then notifies the host.
    ''' </summary>
    Private Sub ReportTreesChangedHandler()
        Try
            ReportingTrees.LoadTrees(mstrReportingTreeFilesPath, mobjXL.ActiveWorkbook)
            RaiseEvent ReportTreesChanged()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Manage and sheet buttons turn their text white on hover and back to black on leave.
    ''' </summary>
    Private Sub cmdManageLayouts_MouseEnter(sender As Object, e As EventArgs) Handles cmdManageLayouts.MouseEnter
        cmdManageLayouts.ForeColor = System.Drawing.Color.White
    End Sub

    Private Sub cmdManageLayouts_MouseLeave(sender As Object, e As EventArgs) Handles cmdManageLayouts.MouseLeave
        cmdManageLayouts.ForeColor = System.Drawing.Color.Black
    End Sub

    Private Sub cmdManageTrees_MouseEnter(sender As Object, e As EventArgs) Handles cmdManageTrees.MouseEnter
        cmdManageTrees.ForeColor = System.Drawing.Color.White
    End Sub

    Private Sub cmdManageTrees_MouseLeave(sender As Object, e As EventArgs) Handles cmdManageTrees.MouseLeave
        cmdManageTrees.ForeColor = System.Drawing.Color.Black
    End Sub

    Private Sub cmdAllSheets_MouseEnter(sender As Object, e As EventArgs) Handles cmdAllSheets.MouseEnter
        cmdAllSheets.ForeColor = System.Drawing.Color.White
    End Sub

    Private Sub cmdAllSheets_MouseLeave(sender As Object, e As EventArgs) Handles cmdAllSheets.MouseLeave
        cmdAllSheets.ForeColor = System.Drawing.Color.Black
    End Sub

    Private Sub cmdCurrentSheet_MouseEnter(sender As Object, e As EventArgs) Handles cmdCurrentSheet.MouseEnter
        cmdCurrentSheet.ForeColor = System.Drawing.Color.White
    End Sub

    Private Sub cmdCurrentSheet_MouseLeave(sender As Object, e As EventArgs) Handles cmdCurrentSheet.MouseLeave
        cmdCurrentSheet.ForeColor = System.Drawing.Color.Black
    End Sub

    ''' <summary>
    ''' A click on the pane background closes both dropdowns and the ellipsis list; the Lists and
    ''' Layouts handlers below do the same.
    ''' </summary>
    Private Sub IntelligenceTaskPaneWinPhoneStyle_Click(sender As Object, e As EventArgs) Handles Me.Click
        Try
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            lbEllipsisListBox.Visible = False
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try

    End Sub

    Private Sub Lists_Click(sender As Object, e As EventArgs) Handles Lists.Click

        Try
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            lbEllipsisListBox.Visible = False
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)

        End Try
    End Sub

    Private Sub Layouts_Click(sender As Object, e As EventArgs) Handles Layouts.Click

        Try
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            lbEllipsisListBox.Visible = False
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)

        End Try
    End Sub

    Private Sub lblFinancialsHeading_Click(sender As Object, e As EventArgs)

        Try
            metcboCompanies.HandleMaybeClickAway()
            metddlMissingAccountsQueryType.HandleMaybeClickAway()
            lbEllipsisListBox.Visible = False
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)

        End Try
    End Sub

    ''' <summary>
    ''' When both account features are off, the Tools tab leaves the strip, so it is no longer
    ''' positioned or counted for overflow. And evaluates both flags.
    ''' </summary>
    Private Sub IntelligenceTaskPaneWinPhoneStyle_Load(sender As Object, e As EventArgs) Handles Me.Load
        If ThisAddIn.IsMissingAccountsEnabled = False And ThisAddIn.IsDynamicAccountsEnabled = False Then _ll.Remove(lblToolsTab)

    End Sub

    Private Sub IntelligenceTaskPaneWinPhoneStyle_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Clicks on the Tools labels close the query-type dropdown.
    ''' </summary>
    Private Sub lblMissingAccountsHeading_Click(sender As Object, e As EventArgs) Handles lblMissingAccountsHeading.Click
        metddlMissingAccountsQueryType.HandleMaybeClickAway()
    End Sub

    Private Sub lblMissingAccountsDescription_Click(sender As Object, e As EventArgs) Handles lblMissingAccountsDescription.Click
        metddlMissingAccountsQueryType.HandleMaybeClickAway()
    End Sub

    Private Sub cmdBack_Click(sender As Object, e As EventArgs) Handles cmdBack.Click
        RaiseEvent BackClicked(sender, e)

    End Sub

#Region "New Accounts"

    Public Sub InitNewAccountsDetailDropDown()
    End Sub

    Private Sub lblNewAccountsHeading_Click(sender As Object, e As EventArgs) Handles lblNewAccountsHeading.Click
        metddlMissingAccountsQueryType.HandleMaybeClickAway()
    End Sub

    Private Sub lblNewAccountsDescription_Click(sender As Object, e As EventArgs) Handles lblNewAccountsDescription.Click
        metddlMissingAccountsQueryType.HandleMaybeClickAway()
    End Sub

    ''' <summary>
    ''' Opens the dynamic-ranges setup panel and hides every tab label and Tools control.
    ''' _activeview stays Tools and ViewChanged is not raised.
    ''' </summary>
    Private Sub cmdNewAccountsSetup_Click(sender As Object, e As EventArgs) Handles cmdNewAccountsSetup.Click
        DynamicRanges.Visible = True
        lblMissingAccountsHeading.Visible = False
        lblMissingAccountsDescription.Visible = False
        metddlMissingAccountsQueryType.Visible = False
        lblNewAccountsHeading.Visible = False
        lblNewAccountsDescription.Visible = False
        cmdNewAccountsRefresh.Visible = False
        cmdNewAccountsSetup.Visible = False
        cmdAllSheets.Visible = False
        cmdCurrentSheet.Visible = False
        lblListsTab.Visible = False
        lblFunctionsTab.Visible = False
        lblReportingTreesTab.Visible = False
        lblLayoutsTab.Visible = False
        lblToolsTab.Visible = False
        lblEllipsisTab.Visible = False
        lbEllipsisListBox.Visible = False
    End Sub

    ''' <summary>
    ''' Leaving setup makes the five tab labels visible again, then ShowTools hides the panel and
    ''' rebuilds the Tools layout.
    ''' </summary>
    Private Sub DynamicRanges_BackClicked(sender As Object, e As EventArgs)
        lblListsTab.Visible = True
        lblFunctionsTab.Visible = True
        lblReportingTreesTab.Visible = True
        lblLayoutsTab.Visible = True
        lblToolsTab.Visible = True
        ShowTools()
    End Sub

    Private Sub cmdNewAccountsSetup_MouseEnter(sender As Object, e As EventArgs) Handles cmdNewAccountsSetup.MouseEnter
        cmdNewAccountsSetup.ForeColor = System.Drawing.Color.White
    End Sub

    Private Sub cmdNewAccountsSetup_MouseLeave(sender As Object, e As EventArgs) Handles cmdNewAccountsSetup.MouseLeave
        cmdNewAccountsSetup.ForeColor = System.Drawing.Color.Black
    End Sub

    ''' <summary>
    ''' Loads the active worksheet's dynamic-range formulas into FormulaTracker, validates the
    ''' sheet, and only on a pass queues the updates. A failed validation's message is reported
    ''' through ErrorOccurred.
    ''' </summary>
    Private Sub cmdNewAccountsRefresh_Click(sender As Object, e As EventArgs) Handles cmdNewAccountsRefresh.Click
        Try
        FormulaTracker.LoadDynamicRangeFormulasAndTheirDependentFormulasForActiveWorksheet()

        ' ExcelDnaUtil.Application returns the Excel instance the add-in is running in.
        Dim excelapp As Excel.Application = ExcelDnaUtil.Application
        Dim result As ValidationResult = DynamicRangeValidator.PerformValidation(excelapp.ActiveSheet)
        If result.Status = Status.Passed Then
            ' The updates are queued in this order as macros, so they run later in Excel's macro
            ' context rather than inside this click handler.
            ExcelAsyncUtil.QueueAsMacro(AddressOf ThisAddIn.AddNewAccountsInCurrentWorksheet)
            ExcelAsyncUtil.QueueAsMacro(AddressOf ThisAddIn.UpdateFormulasDependentOnDynamicRangesInCurrentWorksheet)
            ' Zero-value account removal is queued only when FormulaTracker holds dynamic-range
            ' formulas for the active sheet's name.
            If FormulaTracker.GetDynamicRangeFormulasByWorksheetName(excelapp.ActiveSheet.Name).Count > 0 Then
                ExcelAsyncUtil.QueueAsMacro(AddressOf ThisAddIn.RemoveZeroValueAccountsInCurrentWorksheet)
            End If
        Else
            RaiseEvent ErrorOccurred(New Exception(result.Message))
        End If
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Private Sub cmdNewAccountsRefresh_MouseEnter(sender As Object, e As EventArgs) Handles cmdNewAccountsRefresh.MouseEnter
        cmdNewAccountsRefresh.ForeColor = System.Drawing.Color.White
    End Sub

    Private Sub cmdNewAccountsRefresh_MouseLeave(sender As Object, e As EventArgs) Handles cmdNewAccountsRefresh.MouseLeave
        cmdNewAccountsRefresh.ForeColor = System.Drawing.Color.Black
    End Sub

#End Region

End Class
