''' <summary>
''' A task-pane control with a header of tab labels that switches between a tools panel and a
''' settings panel, with an ellipsis tab for tabs that overflow the pane's width. The header order
''' lives in _ll. Choosing a tab rotates that list so the chosen tab comes first, and
''' RefreshHeaderTabs lays the labels out from it. HandleEllipsisBehaviour then measures the tabs
''' against the width and fills _llRemoved, which ShowEllipsis lists in a drop-down. Handlers report
''' exceptions through ErrorOccurred instead of rethrowing them, and the host sees view and height
''' changes through ViewChanged and AfterSetHeightNeededForGoodViewing.
''' </summary>
Friend Class IntelligenceBudetingTaskPane
    Private functions As New GeneralFunctions

    Public Enum ActiveBudgetViews
        Tools = 1
        Settings = 2
    End Enum

    Public Event BackClicked As EventHandler
    Public Event ErrorHasOccured As Action(Of ErrorOccured)
    Private Sub loaded() Handles Me.Load
        settings.Dock = DockStyle.Fill
        tools.Dock = DockStyle.Fill

        ShowTools()
        resized()
    End Sub
    Private Sub resized() Handles Me.SizeChanged
        ' Keeps the panel 75 pixels shorter than the control, which leaves room above it for the
        ' header tabs.
        holdingPanel.Size = New Size(Me.Width, Me.Height - 75)

    End Sub
    Public Sub theSizeChanged() Handles Me.SizeChanged
    End Sub
    Public Sub SetActiveView(ByVal view As ActiveBudgetViews)
        If view = ActiveBudgetViews.Settings Then
            ShowSettings()
        ElseIf view = ActiveBudgetViews.Tools Then
            ShowTools()
        End If
    End Sub
    Private _tabactivecolor As Color = Color.Black
    Private _tabinactivecolor As Color = Color.FromArgb(200, 200, 200)

    ''' <summary>
    ''' _ll holds the header tabs in display order, with the active tab first and the ellipsis tab
    ''' last; _llRemoved holds the tabs that no longer fit.
    ''' </summary>
    Private _tabstack As New Stack(Of Label), _ll As New LinkedList(Of Label), _llRemoved As New LinkedList(Of Label)


    ''' <summary>
    ''' The list starts as Tools, Settings. ShowTools then calls ShiftTabsLeft, which appends the
    ''' ellipsis tab, so the list always ends with it after construction. The starting height of 500
    ''' is recorded as both the original and the minimum height.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        _tabstack.Push(lblToolsTab)
        _ll.AddFirst(New LinkedListNode(Of Label)(lblToolsTab))
        _ll.AddAfter(_ll.Last, New LinkedListNode(Of Label)(lblSettingsTab))
        Me.Height = 500

        _origheight = Me.Height

        _minheight = Me.Height
        ShowTools()
    End Sub


    Private _origheight As Integer, _minheight As Integer
    Friend ReadOnly Property OrigHeight As Integer
        Get
            Return _origheight
        End Get
    End Property

    Friend ReadOnly Property GoodViewHeight As Integer
        Get
            Return 500
        End Get
    End Property

    Private _activeview As ActiveBudgetViews
    Private _containersize As Size

    ''' <summary>
    ''' Hides the overflow drop-down and recomputes overflow from the current width before it
    ''' applies the new height and asks the host to resize for good viewing.
    ''' </summary>
    Friend Sub HandleContainerSize(ByVal size As Size)
        lbEllipsisListBox.Visible = False
        HandleEllipsisBehaviour()
        _containersize = size

        Me.Height = size.Height

        SetHeightNeededForGoodViewing()

    End Sub


    ''' <summary>
    ''' Sums the widths of the real tabs. Overflow starts when that sum minus half the last real
    ''' tab's width reaches Width - 50. Example: tabs of 80 and 90 with Width 120 give 170 - 45 =
    ''' 125 &gt;= 70, so the ellipsis shows. Walking back from index 1, 170 - 90 = 80 &gt;= 70 moves
    ''' Settings into _llRemoved, then 80 - 80 = 0 stops Tools.
    ''' </summary>
    Private Sub HandleEllipsisBehaviour()

        Dim switchwidth As Integer = Me.Width
        Dim ellipsiswidth As Integer = lblEllipsisTab.Width
        Dim myactualwidth As Integer = 0
        lblEllipsisTab.Visible = False

        For Each lbl In _ll
            If lbl IsNot lblEllipsisTab Then
                myactualwidth += lbl.Width
            End If
        Next
        ' Index count - 2 is the last real tab, which only holds while ShiftTabsLeft keeps the
        ' ellipsis at the end.
        Dim count As Integer = _ll.Count
        If ((myactualwidth - (_ll(count - 2).Width * 5 / 10)) >= (Me.Width - 50)) Then
            lblEllipsisTab.BringToFront()
            lblEllipsisTab.Visible = True
            ' The very wide label is brought to the front at Width - 50, so it covers any tabs
            ' drawn past that point.
            lblEllipsisTab.Size = New Size(10000, 40)
            lblEllipsisTab.Location = New Point(Me.Width - 50, 14)
            _llRemoved.Clear()
            For index = count - 2 To 0 Step -1
                If (myactualwidth - _ll(index).Width) >= (Me.Width - 50) Then
                    If Not _llRemoved.Contains(_ll(index)) Then
                        _llRemoved.AddLast(_ll(index))
                    End If
                    myactualwidth = myactualwidth - _ll(index).Width
                End If

            Next
        Else
            lblEllipsisTab.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Each tab sits 3 pixels left of the running position, and the position advances by width
    ''' minus 7, so neighbouring tabs overlap. Example: start 10 with 80-pixel tabs puts lefts at 7
    ''' and then 80.
    ''' </summary>
    Private Sub RefreshHeaderTabs()


        'we have to layout each tabs again 

        'we start with first label
        Dim currentrelativeleft As Integer = Me.mintFirstTabLeft
        Dim node As LinkedListNode(Of Label) = _ll.First
        While node IsNot Nothing

            node.Value.Left = currentrelativeleft - 3
            currentrelativeleft += (node.Value.Width - 7)
            node = node.Next
        End While

        HandleEllipsisBehaviour()

    End Sub
    ''' <summary>
    ''' Rotates the list until the chosen tab is first while keeping the relative order. The
    ''' Contains check stops the loop from spinning forever on a tab that is not in the list.
    ''' </summary>
    Private Sub ShiftTabsLeft(ByVal until As Label)
        If _ll.First.Value IsNot until AndAlso _ll.Contains(until) Then
            While _ll.First.Value IsNot until
                Dim node As LinkedListNode(Of Label) = _ll.First
                _ll.RemoveFirst()

                _ll.AddLast(node)
            End While
        End If

        ' Moves the ellipsis back to the end, where HandleEllipsisBehaviour expects it.
        _ll.Remove(lblEllipsisTab)
        _ll.AddLast(lblEllipsisTab)

        HandleEllipsisBehaviour()
    End Sub
    Public Event ViewChanged()
    Public Event AuthenticationRequired()

    Private Sub ShowTools()
        _activeview = ActiveBudgetViews.Tools
        lblSettingsTab.ForeColor = _tabinactivecolor
        lblToolsTab.ForeColor = _tabactivecolor
        lblEllipsisTab.ForeColor = _tabinactivecolor
        tools.Show()
        settings.Hide()
        lbEllipsisListBox.Visible = False
        ShiftTabsLeft(lblToolsTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()
        RaiseEvent ViewChanged()
    End Sub
    ''' <summary>
    ''' When not logged in, AuthenticationRequired is raised, but the switch to settings still goes
    ''' ahead.
    ''' </summary>
    Private Sub ShowSettings()
        If Not ThisAddIn.IsLoggedIn Then
            RaiseEvent AuthenticationRequired()
        End If
        _activeview = ActiveBudgetViews.Settings
        lblToolsTab.ForeColor = _tabinactivecolor
        lblSettingsTab.ForeColor = _tabactivecolor
        lblEllipsisTab.ForeColor = _tabinactivecolor
        tools.Hide()
        settings.Show()
        lbEllipsisListBox.Visible = False
        ShiftTabsLeft(lblSettingsTab)
        RefreshHeaderTabs()
        SetHeightNeededForGoodViewing()
        HandleEllipsisBehaviour()
        RaiseEvent ViewChanged()
    End Sub
    ''' <summary>
    ''' Shows the overflowed tab names in a drop-down sized at 20 pixels per entry plus 10.
    ''' </summary>
    Private Sub ShowEllipsis()
        _activeview = ActiveBudgetViews.Settings
        lblSettingsTab.ForeColor = _tabinactivecolor
        lblToolsTab.ForeColor = _tabinactivecolor
        lblEllipsisTab.ForeColor = _tabinactivecolor
        lbEllipsisListBox.Visible = True
        lbEllipsisListBox.Items.Clear()
        lbEllipsisListBox.Location = New Point(Me.Width - 80, 54)
        lbEllipsisListBox.Size = New Size(120, _llRemoved.Count * 20 + 10)
        For Each lbl In _llRemoved
            lbEllipsisListBox.Items.Add(lbl.Text)

        Next
        lbEllipsisListBox.BringToFront()
        RaiseEvent ViewChanged()
    End Sub

    Private Sub lbEllipsisDrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbEllipsisListBox.DrawItem
        Try
            ' Draw the background of the ListBox control for each item.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                ' For a selected item, the arguments are rebuilt with the Selected flag cleared by
                ' Xor and a light grey back colour, so the default highlight is replaced.
                e = New DrawItemEventArgs(e.Graphics, e.Font, _
                    e.Bounds, e.Index, e.State Xor DrawItemState.Selected, _
                    e.ForeColor, Color.LightGray)

            End If
            e.DrawBackground()

            ' Draw the current item text 
            e.Graphics.DrawString(lbEllipsisListBox.Items(e.Index), e.Font, Brushes.Gray, e.Bounds, StringFormat.GenericDefault)

            ' If the ListBox has focus, draw a focus rectangle around the selected item.
            e.DrawFocusRectangle()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Private Sub lbEllipsisListBox_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles lbEllipsisListBox.MeasureItem
        ' Text with two or more dots splits into more than two parts and gets 14 extra pixels,
        ' otherwise 7. Example: "a.b.c" gives 3 parts, so +14.
        Dim splitValue() = CStr(CType(sender, ListBox).Items(e.Index)).Split(".")


        If splitValue.Length > 2 Then
            e.ItemHeight += 14
        Else
            e.ItemHeight += 7
        End If
    End Sub

    Private Sub lbEllipsisListBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles lbEllipsisListBox.SelectedValueChanged
        Try
            Dim selectedValue As Object = lbEllipsisListBox.SelectedItem
            ' Matches the picked text against the tab captions. Any other text just reopens the
            ' overflow list.
            If selectedValue = lblSettingsTab.Text Then
                ShowSettings()
            ElseIf selectedValue = lblToolsTab.Text Then
                ShowTools()
            Else
                ShowEllipsis()
            End If
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Private Sub lblToolsTab_Click(sender As Object, e As EventArgs) Handles lblToolsTab.Click
        Try
            ShowTools()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Private Sub lblSettingsTab_Click(sender As Object, e As EventArgs) Handles lblSettingsTab.Click
        Try
            ' The settings tab opens only when isOnline(True) returns True; otherwise the click is
            ' ignored.
            If functions.isOnline(True) = False Then
                Exit Sub
            End If
            ShowSettings()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Private Sub lblEllipsisTab_Click(sender As Object, e As EventArgs) Handles lblEllipsisTab.Click
        Try
            ShowEllipsis()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the After event is raised here, leaving the actual resizing to whoever handles it.
    ''' </summary>
    Friend Sub SetHeightNeededForGoodViewing()
        RaiseEvent AfterSetHeightNeededForGoodViewing()

    End Sub


    Public Event BeforeSetHeightNeededForGoodViewing()
    Public Event AfterSetHeightNeededForGoodViewing()
    Public Event ErrorOccurred(ByVal ex As Exception)
    Public Sub SetPublishingDirectivesPath(ByVal publishingDirectivesPath As String)
        mstrPublishingDirectiveFilesPath = publishingDirectivesPath
    End Sub

    Public Sub SetExcelInstance(ByVal excelApplication As Object)
        mobjXL = excelApplication
    End Sub

    ''' <summary>
    ''' Wraps a heading and text in an ErrorOccured object for ErrorHasOccured, unlike
    ''' ErrorOccurred, which carries the exception itself.
    ''' </summary>
    Friend Sub ShowError(ByVal errorHeading As String, ByVal errorText As String)
        Dim e As New ErrorOccured
        e.ErrorHeading = errorHeading
        e.ErrorText = errorText
        RaiseEvent ErrorHasOccured(e)

    End Sub


    ''' <summary>
    ''' Sets the localised captions and then lays the tabs out again, since overflow depends on the
    ''' label widths.
    ''' </summary>
    Friend Sub Initialise()
        lblToolsTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_TOOLS")
        lblSettingsTab.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_TAB_SETTINGS")
        lblEllipsisTab.Text = "..."
        RefreshHeaderTabs()
    End Sub

    ''' <summary>
    ''' Null or empty paths come back unchanged. Otherwise a trailing backslash is added once, so
    ''' "C:\a" becomes "C:\a\" and "C:\a\" stays as it is.
    ''' </summary>
    Private Shared Function WrapPath(path As String) As String
        If String.IsNullOrEmpty(path) Then Return path
        If Not (path.EndsWith("\")) Then
            path += "\"
        End If
        Return path
    End Function

    Private Sub cmdBack_Click(sender As Object, e As EventArgs) Handles cmdBack.Click
        RaiseEvent BackClicked(sender, e)
    End Sub

    Private mstrPublishingDirectiveFilesPath As String
    Private mobjXL As Object
    Private mintFirstTabLeft As Integer
End Class
