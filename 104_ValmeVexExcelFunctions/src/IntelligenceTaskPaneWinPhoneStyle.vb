''' <summary>
''' A task pane control that shows one of several docked views at a time (a home panel, a designer
''' with financials and budgeting panes, budgeting, budget codes, budgeting security and sign-in),
''' switching by hiding all the others and showing one. Each view switch, child view change and size
''' change ends in SetHeightNeededForGoodViewing. That method takes the preferred height of the
''' visible child, raises it to at least the container height, and moves three sliding overlays
''' (progress, error, notification) to the container's bottom edge. HandleContainerSize supplies the
''' container size those steps rely on, so it should run before layout matters; until then the
''' stored size is 0 by 0. Sign-in runs as a chain: the budgeting pane raises
''' AuthenticationRequired, which calls ShowSignIn; the sign-in control then raises
''' PasswordAccepted, which calls Authenticated and returns to budgeting.
''' </summary>
Class IntelligenceTaskPaneWinPhoneStyle

    Public Event ErrorOccurred(ByVal ex As Exception)
    Public Event BeforeSetHeightNeededForGoodViewing()
    Public Event AfterSetHeightNeededForGoodViewing()

    ''' <summary>
    ''' Both height fields hold the constructor's starting height of 500; only _origheight is
    ''' exposed, through OrigHeight.
    ''' </summary>
    Private _origheight As Integer
    Private _minheight As Integer
    ''' <summary>
    ''' Holds the last size given to HandleContainerSize. It is the lower limit for the pane's
    ''' height and the bottom edge for the slide panels, and it stays 0 by 0 until that method is
    ''' first called.
    ''' </summary>
    Private _containersize As Size
    ''' <summary>
    ''' The two heading labels swap this bold and regular pair to mark which designer pane is
    ''' active.
    ''' </summary>
    Private FontNoBold As New Font("Segoe UI", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
    Private FontBold As New Font("Segoe UI", 9.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
    Private functions As New GeneralFunctions()

    Public Sub New()
        InitializeComponent()

        ' The height is set before it is stored, so OrigHeight reports 500 whatever height the
        ' designer gave the control.
        Me.Height = 500
        _origheight = Me.Height
        _minheight = Me.Height


        ' Every view fills the whole pane, so only visibility decides which one the user sees.
        panHome.Dock = DockStyle.Fill
        tblDesigner.Dock = DockStyle.Fill
        tblBudgeting.Dock = DockStyle.Fill
        tblSignIn.Dock = DockStyle.Fill
        tblBudgetCodes.Dock = DockStyle.Fill
        tblBudgetingSecurity.Dock = DockStyle.Fill

        BudgetCodes.Dock = DockStyle.Fill
        BudgetingSecurity.Dock = DockStyle.Fill

        ' Initialise runs after docking so the overlays start hidden and all child events are
        ' wired before any view can be shown.
        Initialise()
    End Sub
    ''' <summary>
    ''' Goes to the financials designer through its click handler, which ignores its null arguments.
    ''' It then hides the financials pane's back button and the budgets heading, whose click would
    ''' open the budgeting designer.
    ''' </summary>
    Public Sub DisableBudgetingModule()
        cmdDesigner_Click(Nothing, Nothing)
        intelliFinTaskPane.cmdBack.Visible = False
        lblBudgetsHeading.Visible = False
    End Sub
    Public Sub MarkButtonsEnabled(shouldEnable As Boolean)
        cmdBudgeting.Enabled = shouldEnable
        cmdDesigner.Enabled = shouldEnable
    End Sub

    Private Sub Initialise()
        ' All three overlays start slid out; the other calls in this class pass False instead.
        meterrError.SlideOut(True)
        metpgbProgress.SlideOut(True)
        NotificationPanel.SlideOut(True)

        ' The labels sit on top of their buttons with transparent backgrounds, so the button
        ' colour shows through. This is why the labels' mouse enter and leave events recolour the
        ' parent buttons.
        lblDesigner.Parent = cmdDesigner
        lblDesigner.BackColor = Color.Transparent
        lblBudgeting.Parent = cmdBudgeting
        lblBudgeting.BackColor = Color.Transparent

        ' Back on any child pane returns to the home panel.
        AddHandler intelliBudTaskPane.BackClicked, AddressOf intelliTaskPane_BackClicked
        AddHandler intelliFinTaskPane.BackClicked, AddressOf intelliTaskPane_BackClicked

        ' View and size changes in the children recalculate this pane's height.
        AddHandler intelliFinTaskPane.ViewChanged, AddressOf SetHeightNeededForGoodViewing
        AddHandler intelliBudTaskPane.ViewChanged, AddressOf SetHeightNeededForGoodViewing

        AddHandler intelliBudgetingTaskPane.AuthenticationRequired, AddressOf Authenticate

        AddHandler intelliBudgetingTaskPane.BackClicked, AddressOf intelliTaskPane_BackClicked
        AddHandler BudgetingSignInSettings.PasswordAccepted, AddressOf Authenticated
        AddHandler BudgetingSignInSettings.BackClicked, AddressOf SignInCancelled

        AddHandler BudgetCodes.BudgetViewChanged, AddressOf SetHeightNeededForGoodViewing
        AddHandler BudgetCodes.BudgetSizeChanged, AddressOf SetHeightNeededForGoodViewing

        AddHandler BudgetingSecurity.SecuritySizeChanged, AddressOf SetHeightNeededForGoodViewing

        lblFinancialsHeading.Text = StringResourceTable.GetStringByResourceID("LABEL_HOMEPANE_MENUOPTION_FINANCIALS")
        lblBudgetsHeading.Text = StringResourceTable.GetStringByResourceID("LABEL_HOMEPANE_MENUOPTION_BUDGETS")
        cmdBudgeting.Text = StringResourceTable.GetStringByResourceID("LABEL_HOMEPANE_BUTTON_BUDGETING")
        cmdDesigner.Text = StringResourceTable.GetStringByResourceID("LABEL_HOMEPANE_BUTTON_DESIGNER")
    End Sub
    Friend Property IsLoggedIn As Boolean
    Friend ReadOnly Property OrigHeight As Integer
        Get
            Return _origheight
        End Get
    End Property

    ''' <summary>
    ''' Stores the container size and matches this control's height to it. The budgeting panes
    ''' receive the full container size, but the financials pane receives the designer table's size.
    ''' The recalculation at the end may then make the control taller than the container.
    ''' </summary>
    Friend Sub HandleContainerSize(size As Size)

        _containersize = size

        Me.Height = size.Height

        intelliBudTaskPane.HandleContainerSize(size)

        intelliFinTaskPane.HandleContainerSize(tblDesigner.Size)

        intelliBudgetingTaskPane.HandleContainerSize(size)

        SetHeightNeededForGoodViewing()

    End Sub
    Friend Sub LoadingProgressStart(Optional ByVal heading As String = "")
        metpgbProgress.ProgressStyle = ProgressBarStyle.Continuous
        meterrError.SlideOut(False)
        ' IIf evaluates both branches, so the default resource string is looked up even when a
        ' heading is passed.
        metpgbProgress.ProgressHeader = IIf(heading = "", StringResourceTable.GetStringByResourceID("LABEL_DATALOAD_START"), heading)
        metpgbProgress.ProgressHeaderTextColor = Color.FromArgb(73, 75, 80)
        metpgbProgress.ProgressPercent = 0
        metpgbProgress.ProgressStatus = ""
        metpgbProgress.Visible = True
        ' DoEvents lets the panel paint in front of the other controls before it slides in.
        metpgbProgress.BringToFront()
        Application.DoEvents()
        metpgbProgress.SlideIn()
    End Sub
    Friend Sub UpdateLoadingProgress(percentage As Integer, status As String)
        ' DoEvents pumps messages so each new percentage and status paints even while the caller
        ' keeps the UI thread busy.
        metpgbProgress.ProgressPercent = percentage
        metpgbProgress.ProgressStatus = status
        Application.DoEvents()
    End Sub
    Friend Sub LoadingProgressComplete(Optional slidein As Boolean = True, Optional ByVal heading As String = "")
        ' Keeps the current header colour so it can be restored after the green completion header.
        Dim origheaderColor As Color = metpgbProgress.ProgressHeaderTextColor
        metpgbProgress.ProgressHeaderTextColor = Color.FromArgb(0, 176, 80)
        metpgbProgress.ProgressHeader = IIf(heading = "", StringResourceTable.GetStringByResourceID("LABEL_DATALOAD_COMPLETE"), heading)
        metpgbProgress.ProgressStatus = ""
        Application.DoEvents()

        ' Busy-waits until DateDiff reports one second. DateDiff counts second boundaries crossed,
        ' so the wait can be far shorter: a start at 10:00:00.9 ends at 10:00:01.0. Messages are
        ' not pumped during the loop.
        Dim mydate As Date = Date.Now
        Do
        Loop Until DateDiff(DateInterval.Second, mydate, Date.Now) >= 1

        ' Despite its name, slidein = True slides the panel out, and False leaves the completion
        ' message on screen.
        If (slidein = True) Then
            metpgbProgress.SlideOut(False)
        End If

        metpgbProgress.ProgressHeaderTextColor = origheaderColor
        Application.DoEvents()
    End Sub
    Public Sub ChangeButtonBackColors_Enter(sender As Label, e As EventArgs) Handles lblBudgeting.MouseEnter, lblDesigner.MouseEnter
        ' Any sender other than lblDesigner is treated as lblBudgeting.
        If sender Is lblDesigner Then cmdDesigner.BackColor = Color.Black Else cmdBudgeting.BackColor = Color.Black
    End Sub

    Public Sub ChangeButtonBackColors_Leave(sender As Label, e As EventArgs) Handles lblBudgeting.MouseLeave, lblDesigner.MouseLeave
        ' Restores each button's resting colour: dark grey for the designer and RoyalBlue for
        ' budgeting.
        If sender Is lblDesigner Then cmdDesigner.BackColor = Color.FromArgb(64, 64, 64) Else cmdBudgeting.BackColor = Color.RoyalBlue
    End Sub

    ''' <summary>
    ''' Builds the error text by exception type. A COM exception gives its message, then its inner
    ''' message, then each Data entry as "key:value" on a new line. For example, "Failed" with Data
    ''' {Sheet: A1} becomes "Failed", a line break and "Sheet:A1". Out-of-memory uses a resource
    ''' message, and any other exception uses only its Message.
    ''' </summary>
    Friend Sub LoadingProgressError(ByVal ex As Exception)

        Dim strErrMessage As String = ""

        metpgbProgress.SlideOut(False)
        Application.DoEvents()

        If TypeOf (ex) Is System.Runtime.InteropServices.COMException Then
            Dim CustomException As System.Runtime.InteropServices.COMException = ex
            strErrMessage = CustomException.Message
            If CustomException.InnerException IsNot Nothing Then
                strErrMessage = strErrMessage + vbCrLf + CustomException.InnerException.Message
            End If
            If CustomException.Data IsNot Nothing Then
                For Each entry As System.Collections.DictionaryEntry In CustomException.Data
                    strErrMessage = strErrMessage + vbCrLf + entry.Key.ToString() + ":" + entry.Value.ToString()
                Next
            End If

        ElseIf TypeOf (ex) Is OutOfMemoryException Then
            strErrMessage = StringResourceTable.GetStringByResourceID("ERR_FUNCTIONERROR_EXCEL_OUTOFMEMORY_MESSAGE", "")
        Else
            strErrMessage = ex.Message
        End If

        ShowError(StringResourceTable.GetStringByResourceID("LABEL_DATALOAD_ERROR_TITLE"), strErrMessage)

    End Sub

    ''' <summary>
    ''' Relays errors raised by both designer panes to the error overlay.
    ''' </summary>
    Friend Sub ShowError(ByVal theError As ErrorOccured) Handles intelliFinTaskPane.ErrorHasOccured, intelliBudTaskPane.ErrorHasOccured
        ShowError(theError.ErrorHeading, theError.ErrorText)
    End Sub

    Friend Sub ShowError(ByVal errorHeading As String, ByVal errorText As String)
        meterrError.ErrorHeading = errorHeading
        meterrError.ErrorText = errorText
        meterrError.SlideIn()
    End Sub
    Friend Sub ShowNotification(ByVal NotificationHeading As String, ByVal NotificationText As String)
        NotificationPanel.ErrorHeading = NotificationHeading
        NotificationPanel.ErrorText = NotificationText
        NotificationPanel.SlideIn()
    End Sub
    ''' <summary>
    ''' Timeout is in seconds, and -1 keeps the notification until something else hides it. The
    ''' timer restarts on every notification, so a new one resets the countdown; a Timeout of 5 sets
    ''' a 5000 ms interval.
    ''' </summary>
    Friend Sub ShowNotification(Notification As NotificationPush)
        ShowNotification(Notification.Heading, Notification.Text)
        If Notification.Timeout <> -1 Then
            tmrSlideOut.Stop()
            tmrSlideOut.Interval = Notification.Timeout * 1000
            tmrSlideOut.Start()
        Else
            tmrSlideOut.Stop()
        End If
    End Sub
    ''' <summary>
    ''' Stopping the timer makes each countdown fire only once.
    ''' </summary>
    Private Sub SlideOutAfterTick() Handles tmrSlideOut.Tick
        NotificationPanel.SlideOut(False)
        tmrSlideOut.Stop()
    End Sub
    Friend Sub ShowBusy(ByVal busyHeading As String)
        ' Marquee style suits work of unknown length; the percentage is reset but not shown by
        ' this style.
        metpgbProgress.ProgressStyle = ProgressBarStyle.Marquee
        metpgbProgress.ProgressHeader = busyHeading
        metpgbProgress.ProgressStatus = ""
        metpgbProgress.ProgressPercent = 0
        metpgbProgress.SlideIn()
    End Sub
    Friend Sub HideBusy()
        metpgbProgress.SlideOut(False)
    End Sub
    Public Sub SetExcelInstance(ByVal excelApplication As Object)
    End Sub
    Private Sub lblFinancialsHeading_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFinancialsHeading.Click
        ShowFinancialsDesigner()
    End Sub
    Private Sub lblBudgetsHeading_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBudgetsHeading.Click
        ShowBudgetingDesigner()
    End Sub
    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowHome()
    End Sub
    Private Sub cmdDesigner_Click(ByVal sender As Object, e As EventArgs) Handles cmdDesigner.Click, lblDesigner.Click
        ShowDesigner()
    End Sub

    Private Sub cmdBudgeting_Click(ByVal sender As Object, e As EventArgs) Handles cmdBudgeting.Click, lblBudgeting.Click
        ' Budgeting opens only when the online check passes, and nothing happens otherwise. When
        ' the workbook store was last offline, the drag data is reloaded if needed and the flag is
        ' cleared, so the reload happens once per return online.
        If functions.isOnline(True) Then
            If ThisAddIn.CurrentWBMemStore.wasOffline Then
                If ThisAddIn.NeedToLoadBudgetingLists Then
                    ThisAddIn.SetBudgetingListsDragData()
                End If
                ThisAddIn.CurrentWBMemStore.wasOffline = False
            End If
            ShowBudgeting()
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Always opens the financials pane of the designer, whichever designer pane was shown last.
    ''' </summary>
    Private Sub ShowDesigner()
        Try
            tblDesigner.Show()
            panHome.Hide()
            tblBudgetCodes.Hide()
            tblBudgetingSecurity.Hide()
            tblSignIn.Hide()

            ShowFinancialsDesigner()

        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub
    Private Sub ShowFinancialsDesigner()
        Try
            intelliFinTaskPane.Show()
            intelliBudTaskPane.Hide()
            lblFinancialsHeading.Font = FontBold
            lblBudgetsHeading.Font = FontNoBold
            ' Uses the designer table's size, as HandleContainerSize does for this pane.
            intelliFinTaskPane.HandleContainerSize(tblDesigner.Size)
            SetHeightNeededForGoodViewing()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub
    Public Sub ShowBudgetingDesigner()
        Try
            intelliBudTaskPane.Show()
            intelliFinTaskPane.Hide()
            lblFinancialsHeading.Font = FontNoBold
            lblBudgetsHeading.Font = FontBold
            ' The budgeting designer pane is sized from this whole control rather than from the
            ' designer table.
            intelliBudTaskPane.HandleContainerSize(Me.Size)
            SetHeightNeededForGoodViewing()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Public Sub Authenticate()
        ShowSignIn()
    End Sub

    ''' <summary>
    ''' Clears any error still showing from the sign-in attempt before returning to budgeting as a
    ''' logged-in user.
    ''' </summary>
    Public Sub Authenticated()
        meterrError.SlideOut(False)
        IsLoggedIn = True
        ShowBudgeting()
    End Sub

    Private Sub SignInCancelled(sender As Object, e As EventArgs)
        ShowBudgeting()
        ' A cancelled sign-in returns to budgeting with the Tools view forced active.
        intelliBudgetingTaskPane.SetActiveView(IntelligenceBudetingTaskPane.ActiveBudgetViews.Tools)
    End Sub

    Private Sub ShowBudgeting() Handles BudgetCodes.BackClicked, BudgetingSecurity.BackClicked
        Try
            tblBudgeting.Show()
            panHome.Hide()
            tblBudgetCodes.Hide()
            tblBudgetingSecurity.Hide()
            tblSignIn.Hide()

            ' Dropping the height to 0 raises SizeChanged, which runs the height calculation. The
            ' explicit call after it then sets the final height from the visible view.
            Me.Height = 0
            SetHeightNeededForGoodViewing()

        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Sub ShowBudgetCodes()
        tblBudgeting.Hide()
        panHome.Hide()
        tblDesigner.Hide()
        tblBudgetingSecurity.Hide()
        tblSignIn.Hide()
        tblBudgetCodes.Show()
        Me.Height = 0
        SetHeightNeededForGoodViewing()

    End Sub

    Sub ShowBudgetingSecurity()
        tblBudgeting.Hide()
        panHome.Hide()
        tblDesigner.Hide()

        tblBudgetCodes.Hide()
        tblSignIn.Hide()
        tblBudgetingSecurity.Show()
        SetHeightNeededForGoodViewing()

    End Sub

    Public Sub ShowSignIn()
        tblBudgeting.Hide()
        panHome.Hide()
        tblDesigner.Hide()
        tblBudgetCodes.Hide()
        tblBudgetingSecurity.Hide()
        tblSignIn.Show()
        SetHeightNeededForGoodViewing()
    End Sub

    Public Sub OfflineWasTriggered()
        ShowHome()
        ' Returns to home first, so the offline error overlay appears over the home panel.
        ShowError(New ErrorOccured("{IMDB_IS_OFFLINE_HEADING}", "{IMDB_IS_OFFLINE_TEXT}"))
    End Sub

    ''' <summary>
    ''' Both headings go back to regular weight because no designer pane is active on the home
    ''' panel.
    ''' </summary>
    Private Sub ShowHome()
        Try
            tblDesigner.Hide()
            tblBudgeting.Hide()
            tblBudgetCodes.Hide()
            tblBudgetingSecurity.Hide()
            tblSignIn.Hide()
            lblFinancialsHeading.Font = FontNoBold
            lblBudgetsHeading.Font = FontNoBold
            panHome.Show()
            SetHeightNeededForGoodViewing()
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Setting Me.Height inside SetHeightNeededForGoodViewing can raise this event again.
    ''' </summary>
    Private Overloads Sub IntelligenceTaskPaneWinPhoneStyle_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        SetHeightNeededForGoodViewing()
    End Sub

    ''' <summary>
    ''' The first visible view in this order supplies the preferred height; the designer is checked
    ''' per pane. On the home panel no branch matches, so goodheight stays -1 and the height is left
    ''' alone. Otherwise the height is at least the container's: with a container of 600, a view
    ''' asking 450 gets 600 and one asking 900 gets 900. Panel positions and
    ''' AfterSetHeightNeededForGoodViewing happen in every case.
    ''' </summary>
    Friend Sub SetHeightNeededForGoodViewing()
        Dim goodheight As Integer = -1

        If tblBudgeting.Visible = True Then
            goodheight = intelliBudgetingTaskPane.GoodViewHeight
        ElseIf tblBudgetCodes.Visible = True Then
            goodheight = BudgetCodes.GoodViewHeight
        ElseIf tblBudgetingSecurity.Visible = True Then
            goodheight = BudgetingSecurity.GoodViewHeight
        ElseIf tblDesigner.Visible = True And intelliFinTaskPane.Visible = True Then
            goodheight = intelliFinTaskPane.GoodViewHeight
        ElseIf tblDesigner.Visible = True And intelliBudTaskPane.Visible = True Then
            goodheight = intelliBudTaskPane.GoodViewHeight
        ElseIf tblSignIn.Visible = True Then
            goodheight = BudgetingSignInSettings.GoodViewHeight
        End If

        If goodheight <> -1 Then
            If goodheight < _containersize.Height() Then
                goodheight = _containersize.Height
            End If
            Me.Height = goodheight
        End If

        SetSlidePanelPositions()

        RaiseEvent AfterSetHeightNeededForGoodViewing()
    End Sub

    ''' <summary>
    ''' Slid-in panels are placed with their bottom on the container's bottom edge, for example Top
    ''' 480 for a 120-high panel in a 600 container. Other panels sit just below it, at the
    ''' container height. The container height is used rather than Me.Height because the control can
    ''' be taller than the visible area.
    ''' </summary>
    Private Sub SetSlidePanelPositions()

        If metpgbProgress.GetSlideState() = MetroStyleProgressPanel.SlideStates.SlidedIn Then
            metpgbProgress.Top = _containersize.Height - metpgbProgress.Height
        Else
            metpgbProgress.Top = _containersize.Height
        End If

        If meterrError.GetSlideState() = MetroStyleErrorPanel.SlideStates.SlidedIn Then
            meterrError.Top = _containersize.Height - meterrError.Height
        Else
            meterrError.Top = _containersize.Height
        End If

        If NotificationPanel.GetSlideState() = MetroStyleNotificationPanel.SlideStates.SlidedIn Then
            NotificationPanel.Top = _containersize.Height - NotificationPanel.Height
        Else
            NotificationPanel.Top = _containersize.Height
        End If
    End Sub

    Private Sub intelliTaskPane_BackClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowHome()
    End Sub
    Private Sub lblBudgetingHeading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The help topic depends only on the financials pane's selected tab, even while
            ' another view is showing. Tab 1 maps to 802, tab 2 to 801, tabs 3 and 4 to 803, and
            ' tabs 5, 6 and any other value to 800.
            Dim strTopicID As String = "800"

            If intelliFinTaskPane.TabSelected = 6 Then
                strTopicID = "800"
            ElseIf intelliFinTaskPane.TabSelected = 2 Then
                strTopicID = "801"
            ElseIf intelliFinTaskPane.TabSelected = 1 Then
                strTopicID = "802"
            ElseIf intelliFinTaskPane.TabSelected = 5 Then
                strTopicID = "800"
            ElseIf intelliFinTaskPane.TabSelected = 3 Then
                strTopicID = "803"
            ElseIf intelliFinTaskPane.TabSelected = 4 Then
                strTopicID = "803"
            End If

            modHelp.ShowHelpByTopicID(Me, strTopicID)
        Catch ex As Exception
            ' Help failures are shown in a message box instead of the error overlay.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnHelp_MouseEnter(sender As System.Object, e As System.EventArgs) Handles btnHelp.MouseEnter
        ' Swaps in the hover image while the pointer is over the help button; MouseLeave puts the
        ' normal image back.
        btnHelp.Image = My.Resources.Resources.help_large_hover2
    End Sub

    Private Sub btnHelp_MouseLeave(sender As System.Object, e As System.EventArgs) Handles btnHelp.MouseLeave
        btnHelp.Image = My.Resources.Resources.help_large
    End Sub

End Class
