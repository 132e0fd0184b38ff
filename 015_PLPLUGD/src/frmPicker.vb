Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Mode decides which single input control is shown and sized. Callers set the public fields before
''' showing, then read Cancelled and the control returned by List, or the time and date properties.
''' </summary>
Friend Class frmPicker
    Inherits System.Windows.Forms.Form
    Public Cancelled As Boolean

    Private BUTTON_HEIGHT As Integer
    Private BUTTON_WIDTH As Integer
    Private FORM_CAPTION_HEIGHT As Integer
    Private mblnStillLoading As Boolean = True


    Public Mode As enumSelectMode

    Public LookupConnectionString As String
    Public LookupSQL As String
    Public LookupLimit As Integer
    Public LookupTimeout As Integer

    Public DataType As Integer
    Public UseTimeControlWithDates As Boolean

    Public UseSQLPlannerOnLookup As Boolean
    Public SQLPlannerObject As Object

    Public CustomSize As Object
    Public LongPrompt As String

    Public eLookupButtonMode As modPLGUI.LookupButtonMode
    Public MaxInputLength As Integer
    Private mblnSystemLocalDoubleByteChars As Boolean

    Private lvwColumnSorter As ListViewColumnSorter


    ''' <summary>
    ''' Returns Nothing for the input, date-time and path modes, so a caller that casts it must know
    ''' the mode.
    ''' </summary>
    Public ReadOnly Property List() As Object
        Get
            '// Return the list box that is appropriate to the selection mode
            If Me.Mode = enumSelectMode.eMultiple Then

                List = Me.lstSelect

            ElseIf Me.Mode = enumSelectMode.eSingle Then

                List = Me.lstSelectSingle

            ElseIf Me.Mode = enumSelectMode.eInputSingle Or Me.Mode = enumSelectMode.eInputSinglePassword Then

            ElseIf Me.Mode = enumSelectMode.eSelectExtra Or Me.Mode = enumSelectMode.eSelectMultipleExtra Then

                List = Me.lvwSelect

            ElseIf Me.Mode = enumSelectMode.eComboInput Then

                List = Me.cboSelect

            ElseIf Me.Mode = enumSelectMode.ePickDate Then

                List = Me.calSelect

            ElseIf Me.Mode = enumSelectMode.ePickTime Then

                List = Me.picTime

            End If

        End Get
    End Property

    Public ReadOnly Property SelectedTime As String
        Get
            ' Joins the boxes as typed. A single typed digit stays single, so "9:05:00" is
            ' possible.
            SelectedTime = Me.txtHour.Text & ":" & Me.txtMin.Text & ":" & Me.txtSec.Text
        End Get
    End Property

    Public ReadOnly Property SelectedDateTime As String
        Get
            ' Gives e.g. "5-March-2024 09:30:00". With no day chosen, Tag is empty and the result
            ' starts with a space.
            Return Me.calSelect.Tag & " " & Me.SelectedTime
        End Get
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Cancelled = True
        Me.Close()
    End Sub

    Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click
        Dim strSelectPath As String

        Dim strNewPath As String
        strSelectPath = GLOB.AXLentAdmin.GetLabel("SELECT_REPOS_FOLDER", Nothing)
        ' An empty result leaves the current path unchanged.
        strNewPath = GetUserSelectPath(strSelectPath, 0, 1, True)
        If strNewPath <> "" Then Me.txtLockedInput.Text = strNewPath
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        If Me.Mode = enumSelectMode.eSelectExtra Then
            With DirectCast(Me.List, System.Windows.Forms.ListView)
                If .SelectedItems.Count = 0 Then
                    MsgBox(GLOB.AXLentAdmin.GetLabel("ASK_FOR_SELECTION", Nothing), MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("NO_ITEM_SELECTED", Nothing))
                    Exit Sub
                End If
            End With
        ElseIf Me.Mode = enumSelectMode.eSingle Then
            With DirectCast(Me.List, System.Windows.Forms.ListBox)
                If .SelectedItem Is Nothing Then
                    MsgBox(GLOB.AXLentAdmin.GetLabel("ASK_FOR_SELECTION", Nothing), MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("NO_ITEM_SELECTED", Nothing))
                    Exit Sub
                End If
            End With
        End If


        ' Cancelled is the only way to tell OK from Cancel. This button sets no DialogResult, and
        ' closing a form shown with ShowDialog through Close leaves DialogResult at Cancel.
        Cancelled = False
        Me.Close()
    End Sub

    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click
        Dim i As Integer
        If Me.Mode = enumSelectMode.eMultiple Then
            ' Disabling the form and hiding the list while every item is checked avoids a repaint
            ' per item. Focus goes to OK before the list reappears.
            Me.Enabled = False
            Me.lstSelect.Visible = False
            For i = 0 To Me.lstSelect.Items.Count - 1
                Me.lstSelect.SetItemChecked(i, True)
            Next
            Me.Enabled = True
            cmdOk.Focus()
            Me.lstSelect.Visible = True
        ElseIf Me.Mode = enumSelectMode.eSelectMultipleExtra Then
            For Each oItem As System.Windows.Forms.ListViewItem In Me.lvwSelect.Items
                oItem.Checked = True
            Next
        End If
    End Sub

    Private Sub cmdUnselectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUnselectAll.Click
        Dim i As Integer
        If Me.Mode = enumSelectMode.eMultiple Then
            For i = 0 To Me.lstSelect.Items.Count - 1
                Me.lstSelect.SetItemChecked(i, False)
            Next
        ElseIf Me.Mode = enumSelectMode.eSelectMultipleExtra Then
            For Each oItem As System.Windows.Forms.ListViewItem In Me.lvwSelect.Items
                oItem.Checked = False
            Next
        End If
    End Sub

    Private Sub frmPicker_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        '// give focus to the appropriate control based on the picker mode
        If Me.Mode = enumSelectMode.eMultiple Then
            Me.lstSelect.Focus()
        ElseIf Me.Mode = enumSelectMode.eSingle Then
            Me.lstSelectSingle.Focus()
        ElseIf Me.Mode = enumSelectMode.eInputSingle Then
            Me.txtInput.Focus()
        ElseIf Me.Mode = enumSelectMode.eInputSinglePassword Then
            Me.txtInput.Focus()
        ElseIf Me.Mode = enumSelectMode.eSelectExtra Or Me.Mode = enumSelectMode.eSelectMultipleExtra Then
            Me.lvwSelect.Focus()
        ElseIf Me.Mode = enumSelectMode.eComboInput Then
            Me.cboSelect.Focus()
        ElseIf Me.Mode = enumSelectMode.ePickDate Then
            Me.calSelect.Focus()
        ElseIf Me.Mode = enumSelectMode.ePickTime Then
            Me.picTime.Focus()
        ElseIf Me.Mode = enumSelectMode.ePickDateTime Then
            Me.calSelect.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs from the constructor right after InitializeComponent, so these defaults are in place
    ''' before a caller sets the public fields.
    ''' </summary>
    Private Sub Form_Initialize()
        Me.eLookupButtonMode = LookupButtonMode.eLookupCombo
        ' -1 means keep txtInput's designer MaxLength; Load applies any other value.
        Me.MaxInputLength = -1
    End Sub


    Private Sub frmPicker_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim viewControl As System.Windows.Forms.Control
        Dim ogroup As Object
        Dim intAdjustment As Integer
        Me.mblnStillLoading = True

        '//[#12818, 26/07/2004]

        '//first store the height of the form's caption bar
        '//this will be used later when the form is resized
        Me.FORM_CAPTION_HEIGHT = VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(Me.ClientRectangle.Height)

        '//store the height of our command buttons - 
        '//this will allow us to resize all controls 
        Me.BUTTON_HEIGHT = VB6.PixelsToTwipsY(Me.cmdOk.Height)

        ' This is set before the view control's height is read below. The date panel's 2175 twips
        ' (145 px at 15 twips per pixel) therefore drives the initial form height.
        If Me.Mode = modPLGUI.enumSelectMode.ePickDate Then
            Me.calSelect.Height = VB6.TwipsToPixelsY(2175)
        End If

        '//Enable/disable the appropriate selection mode controls
        Me.lstSelectSingle.Visible = (Me.Mode = modPLGUI.enumSelectMode.eSingle)
        Me.lstSelect.Visible = (Me.Mode = modPLGUI.enumSelectMode.eMultiple)
        Me.calSelect.Visible = modCommonExtensions.IsIn(New Object() {modPLGUI.enumSelectMode.ePickDate, modPLGUI.enumSelectMode.ePickDateTime}, Me.Mode)
        Me.picTime.Visible = modCommonExtensions.IsIn(New Object() {modPLGUI.enumSelectMode.ePickTime, modPLGUI.enumSelectMode.ePickDateTime}, Me.Mode)

        ' A first letter of January that Asc reports as 63 ("?") or as a negative code sets the
        ' flag that switches day and month names to the fixed English lists. The flag must be set
        ' before ShowDayNames and DefaultDate run below.
        If Asc(VB.Left(MonthName(1), 1)) = 63 Then
            '// [#13655|01/10/04] Set flag to VB-safe month and day names
            '// if the system's locale is using a double-byte character set.
            Me.mblnSystemLocalDoubleByteChars = True
        End If

        If Asc(VB.Left(MonthName(1), 1)) < 0 Then
            '// [#13655|01/10/04] Set flag to VB-safe month and day names
            '// if the system's locale is using a double-byte character set.
            Me.mblnSystemLocalDoubleByteChars = True
        End If
        '// Populate the days, months and years for any date selection
        If modCommonExtensions.IsIn(New Object() {modPLGUI.enumSelectMode.ePickDate, modPLGUI.enumSelectMode.ePickDateTime}, Me.Mode) Then

            '// Add the day names along the top
            ShowDayNames()

            '// [#13655|01/10/04] Use safe list of month names if system
            '// locale is set to a double-byte character set
            PopulateCombo(cboMonth, GetMonthNames)

            '// Add the data
            PopulateCombo(cboYear, GetYears)

            '// Default the date
            DefaultDate(Now)
        End If

        '//enable/disable the SELECT ALL and UNSELECT ALL buttons
        Me.cmdSelectAll.Visible = (Me.Mode = modPLGUI.enumSelectMode.eMultiple) Or (Me.Mode = modPLGUI.enumSelectMode.eSelectMultipleExtra)
        Me.cmdUnselectAll.Visible = (Me.Mode = modPLGUI.enumSelectMode.eMultiple) Or (Me.Mode = modPLGUI.enumSelectMode.eSelectMultipleExtra)
        Me.txtInput.Visible = (Me.Mode = modPLGUI.enumSelectMode.eInputSingle) Or (Me.Mode = modPLGUI.enumSelectMode.eInputSinglePassword)
        If Me.Mode = modPLGUI.enumSelectMode.eInputSinglePassword Then
            Me.txtInput.PasswordChar = "*"
        End If
        Me.lvwSelect.Visible = (Me.Mode = modPLGUI.enumSelectMode.eSelectExtra) Or (Me.Mode = modPLGUI.enumSelectMode.eSelectMultipleExtra)
        Me.cboSelect.Visible = (Me.Mode = modPLGUI.enumSelectMode.eComboInput)
        Me.cmdSelect.Visible = (Me.Mode = modPLGUI.enumSelectMode.eComboInput)
        Me.cmdSelectSysVar.Visible = (Me.Mode = modPLGUI.enumSelectMode.eComboInput)
        Me.lvwSelect.CheckBoxes = (Me.Mode = modPLGUI.enumSelectMode.eSelectMultipleExtra)

        Me.txtLockedInput.Visible = (Me.Mode = modPLGUI.enumSelectMode.ePickPath)
        Me.cmdChange.Visible = (Me.Mode = modPLGUI.enumSelectMode.ePickPath)

        ' Setting Value from code raises no Scroll event, so the boxes keep the designer text "00"
        ' and only the bars move.
        Me.scrHour.Value = 0
        Me.scrMin.Value = 0
        Me.scrSec.Value = 0

        ' Mode must be one of these values. Otherwise Switch yields Nothing and reading
        ' viewControl.Height fails, since Load has no error handler.
        ogroup = Switch(
            (Me.Mode = modPLGUI.enumSelectMode.eMultiple), CType(Me.lstSelect, Object),
            (Me.Mode = modPLGUI.enumSelectMode.eSingle), CType(Me.lstSelectSingle, Object),
            (Me.Mode = modPLGUI.enumSelectMode.eInputSingle), CType(Me.txtInput, Object),
            (Me.Mode = modPLGUI.enumSelectMode.eInputSinglePassword), CType(Me.txtInput, Object),
            (Me.Mode = modPLGUI.enumSelectMode.eSelectExtra), CType(Me.lvwSelect, Object),
            (Me.Mode = modPLGUI.enumSelectMode.eSelectMultipleExtra), CType(Me.lvwSelect, Object),
            (Me.Mode = modPLGUI.enumSelectMode.eComboInput), CType(Me.cboSelect, Object),
            (Me.Mode = modPLGUI.enumSelectMode.ePickDate), CType(Me.calSelect, Object),
            (Me.Mode = modPLGUI.enumSelectMode.ePickTime), CType(Me.picTime, Object),
            (Me.Mode = modPLGUI.enumSelectMode.ePickDateTime), CType(Me.calSelect, Object),
            (Me.Mode = modPLGUI.enumSelectMode.ePickPath), CType(Me.txtLockedInput, Object))

        viewControl = DirectCast(ogroup, System.Windows.Forms.Control)
        intAdjustment = viewControl.Height

        ' CustomSize holds width then height in twips, from its lower bound. {6000, 3000} gives a
        ' 400 by 200 px view at 15 twips per pixel. The form width is taken from it next, and
        ' Resize then fits the control back inside with 50-twip margins.
        If IsArray(Me.CustomSize) Then
            viewControl.Width = VB6.TwipsToPixelsX(Me.CustomSize(LBound(Me.CustomSize)))
            viewControl.Height = VB6.TwipsToPixelsY(Me.CustomSize(LBound(Me.CustomSize) + 1))
            intAdjustment = VB6.TwipsToPixelsY(Me.CustomSize(LBound(Me.CustomSize) + 1))
        End If

        '//the appropriate selection mode controls are enabled/disabled
        '//above - now, resize the window appropriately
        '//these are only constant values, 200, 100 and 50 since
        '//TwipsToPixels conversion cause the window to grow sideways
        Me.Width = viewControl.Width

        ' Form height in twips is 200 for margins (50 above the view area, 100 between it and the
        ' buttons, 50 below them), plus the view area, the button row, and the caption and
        ' borders. At 15 twips per pixel, a 265 px view, 25 px buttons and a 30 px frame give 200
        ' + 3975 + 375 + 450 = 5025 twips, 335 px.
        Me.Height = VB6.TwipsToPixelsY(200 + VB6.PixelsToTwipsY(intAdjustment) + Me.BUTTON_HEIGHT + Me.FORM_CAPTION_HEIGHT)

        ' An unset LongPrompt compares equal to "" in VB, so no prompt is shown.
        If LongPrompt > "" Then
            With Me.lblLongPrompt
                .Text = LongPrompt
                .Visible = True
                .Top = VB6.TwipsToPixelsY(50)
                .Left = VB6.TwipsToPixelsX(50)
                .Width = Me.Width
            End With

            If Me.Mode = enumSelectMode.ePickPath Then
                ' Only path mode grows the form for the prompt; other modes shrink the view area
                ' in Resize instead.
                Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) + VB6.PixelsToTwipsY(Me.lblLongPrompt.Height) + 50)
            End If
        End If

        If Me.MaxInputLength <> -1 Then Me.txtInput.MaxLength = Me.MaxInputLength

        Me.cmdOk.Text = GRES.GetValue("CMDOK", "OK", Nothing)
        Me.cmdCancel.Text = GRES.GetValue("CMDCANCEL", "Cancel", Nothing)
        Me.cmdSelectAll.Text = GRES.GetValue("CMDSELECTALL", "&Select All", Nothing)
        Me.cmdUnselectAll.Text = GRES.GetValue("CMDUNSELECTALL", "&UnSelect All", Nothing)


        ' Assigning the sorter makes the ListView sort the items already loaded; later column
        ' clicks reuse it.
        Me.lvwColumnSorter = New ListViewColumnSorter()
        Me.lvwSelect.ListViewItemSorter = Me.lvwColumnSorter
        Me.lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending

        Me.mblnStillLoading = False

        frmPicker_Resize(eventSender, eventArgs)
    End Sub

    Private Sub frmPicker_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Dim oViewArea As System.Windows.Forms.Control
        Dim ogroup As Object
        Dim oControl As System.Windows.Forms.Control
        Dim intNextLeft As Integer
        Dim lngCount As Integer
        Dim bolShowLongPrompt As Boolean


        ' Every statement that raises an error here is skipped and the next one runs. A layout
        ' failure leaves controls partly moved rather than stopping the dialog.
        On Error Resume Next

        ' The flag starts True as a field value. Resize events raised by InitializeComponent and
        ' by the Width and Height assignments in Load are therefore ignored. Load clears the flag
        ' and then calls this handler once itself.
        If Me.mblnStillLoading Then Exit Sub

        bolShowLongPrompt = Me.LongPrompt > ""
        '// have to do a little formatting for the options selector
        ogroup = Switch(
            (Me.Mode = enumSelectMode.eMultiple), CType(Me.lstSelect, Object),
            (Me.Mode = enumSelectMode.eSingle), CType(Me.lstSelectSingle, Object),
            (Me.Mode = enumSelectMode.eInputSingle), CType(Me.txtInput, Object),
            (Me.Mode = enumSelectMode.eInputSinglePassword), CType(Me.txtInput, Object),
            (Me.Mode = enumSelectMode.eSelectExtra), CType(Me.lvwSelect, Object),
            (Me.Mode = enumSelectMode.eSelectMultipleExtra), CType(Me.lvwSelect, Object),
            (Me.Mode = enumSelectMode.eComboInput), CType(Me.cboSelect, Object),
            (Me.Mode = enumSelectMode.ePickDate), CType(Me.calSelect, Object),
            (Me.Mode = enumSelectMode.ePickTime), CType(Me.picTime, Object),
            (Me.Mode = enumSelectMode.ePickDateTime), CType(Me.calSelect, Object),
            (Me.Mode = enumSelectMode.ePickPath), CType(Me.txtLockedInput, Object))

        oViewArea = DirectCast(ogroup, System.Windows.Forms.Control)
        ' Leaves a 50-twip margin on each side.
        oViewArea.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 100)
        ' View height is the client height less 150 twips (the 50 top margin plus the 100 gap),
        ' the button row and any long prompt. At 15 twips per pixel, a 300 px client and 25 px
        ' buttons give 4500 - 150 - 375 = 3975 twips, 265 px.
        oViewArea.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - 150 - Me.BUTTON_HEIGHT - IIf(bolShowLongPrompt, VB6.PixelsToTwipsY(Me.lblLongPrompt.Height), 0))

        If Me.Mode = enumSelectMode.ePickPath Then
            oViewArea.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(oViewArea.Height) - 50)
        End If

        oViewArea.Top = VB6.TwipsToPixelsY(50 + IIf(bolShowLongPrompt, VB6.PixelsToTwipsY(Me.lblLongPrompt.Height) + 50, 0))
        oViewArea.Left = VB6.TwipsToPixelsX(50)

        If bolShowLongPrompt Then
            Me.lblLongPrompt.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(oViewArea.Width))
        End If

        '// Once we have resized the view area, reposition and resize controls
        '// contained therein as necessary to fit, and shift the OK, Cancel,
        '// Select All and Unselect All buttons as appropriate.

        Me.cboSelect.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.cboSelect.Width) - VB6.PixelsToTwipsX(Me.cmdSelect.Width) - VB6.PixelsToTwipsX(Me.cmdSelectSysVar.Width))
        Me.cmdSelect.Top = VB6.TwipsToPixelsY(50)
        Me.cmdSelectSysVar.Top = VB6.TwipsToPixelsY(50)

        Me.cmdSelect.Left = VB6.TwipsToPixelsX(50 + VB6.PixelsToTwipsX(Me.cboSelect.Width))
        Me.cmdSelectSysVar.Left = VB6.TwipsToPixelsX(50 + VB6.PixelsToTwipsX(Me.cboSelect.Width) + VB6.PixelsToTwipsX(Me.cmdSelect.Width))

        Me.txtLockedInput.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.txtLockedInput.Width) - VB6.PixelsToTwipsX(Me.cmdChange.Width))
        Me.cmdChange.Top = VB6.TwipsToPixelsY(50 + IIf(bolShowLongPrompt, VB6.PixelsToTwipsY(Me.lblLongPrompt.Height) + 50, 0))
        Me.cmdChange.Left = VB6.TwipsToPixelsX(50 + VB6.PixelsToTwipsX(Me.txtLockedInput.Width))

        intNextLeft = VB6.PixelsToTwipsX(Me.ClientRectangle.Width)

        ' Controls are walked from the last added to the first, and each visible button is placed
        ' to the left of the one before it. The designer's add order therefore decides the row:
        ' Cancel lands at the right edge, then OK, Select All and UnSelect All. Reordering the
        ' Controls.Add calls reorders the buttons.
        For lngCount = Me.Controls.Count - 1 To 0 Step -1
            oControl = Me.Controls.Item(lngCount)

            If TypeOf oControl Is System.Windows.Forms.Button Then
                If (oControl.Visible = True) And
                    (oControl.Name <> "cmdSelect") And
                    (oControl.Name <> "cmdSelectSysVar") And
                    (oControl.Name <> "cmdChange") Then
                    oControl.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(oViewArea.Height) + 100 + IIf(bolShowLongPrompt, VB6.PixelsToTwipsY(Me.lblLongPrompt.Height) + 50, 0))
                    oControl.Left = VB6.TwipsToPixelsX(intNextLeft - VB6.PixelsToTwipsX(oControl.Width) - 50)
                    intNextLeft = VB6.PixelsToTwipsX(oControl.Left)
                End If
            End If

        Next lngCount
    End Sub

    Private Sub lstSelectSingle_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelectSingle.DoubleClick
        ' Double-click goes through the same check as OK, so it cannot close the dialog without a
        ' selection.
        Me.cmdOk_Click(Me.cmdOk, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Clicking the sorted column again flips the direction; a new column starts ascending.
    ''' </summary>
    Private Sub lvwSelect_ColumnClick(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvwSelect.ColumnClick
        '// Determine whether the clicked column is already the column that is being sorted.
        If (eventArgs.Column = Me.lvwColumnSorter.SortColumn) Then
            '// Reverse the current sort direction for this column.
            If Me.lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending Then
                Me.lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending
            Else
                Me.lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
            End If
        Else
            '// Set the column number that is to be sorted; default to ascending.
            Me.lvwColumnSorter.SortColumn = eventArgs.Column
            Me.lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
        End If

        '// Perform the sort with these new sort options.
        Me.lvwSelect.Sort()
    End Sub

    Private Sub cboMonth_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboMonth.SelectedIndexChanged
        '// Whenever the Month is changed, rebuild the days grid
        If cboYear.SelectedIndex >= 0 And cboMonth.SelectedIndex >= 0 Then
            BuildDays(cboYear.Text, cboMonth.Text)
            ' Day 1 exists in every month. Clicking it puts a date for the new month in
            ' calSelect.Tag, which ClearControls blanked.
            Call lblDay_Click(Me.lblDay.Item(1), New System.EventArgs())
        End If
    End Sub

    Private Sub cboYear_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboYear.SelectedIndexChanged
        '// Whenever the Year is changed, rebuild the days grid
        If cboYear.SelectedIndex >= 0 And cboMonth.SelectedIndex >= 0 Then
            BuildDays(cboYear.Text, cboMonth.Text)
            Call lblDay_Click(Me.lblDay.Item(1), New System.EventArgs())
        End If
    End Sub

    Private Sub BuildDays(Optional ByVal TheYear As Integer = 2000, Optional ByVal TheMonth As String = "January")
        Dim lblX As System.Windows.Forms.Label
        Dim intX As Integer
        Dim intY As Integer
        Dim intHPos As Integer
        Dim intVPos As Integer
        Dim intDaysInWeek As Integer
        Dim lngColourA As Integer
        Dim lngColourB As Integer
        Dim lngCount As Integer
        Dim intColour As Integer
        Dim intMaxDay As Integer

        '// Clear all controls and reset
        ClearControls()

        lngColourA = &HD0D0D0
        lngColourB = &H80000005

        '// Get the last number of days in the month
        intMaxDay = MonthUpperDay(CStr(TheYear), TheMonth)

        intHPos = VB6.PixelsToTwipsX(Me.lblDay(0).Left)
        intVPos = VB6.PixelsToTwipsY(Me.lblDay(0).Top)

        intDaysInWeek = 7

        '// Work out which column to begin at
        '// if the first day is not a Sunday
        intY = GetFirstMonthDay(TheYear, TheMonth) - 1
        ' intY is the column (0 for Sunday, since GetFirstMonthDay counts from Sunday) and intX
        ' the row. A month starting on a Wednesday gets 4 - 1, column 3.
        intX = 0

        intColour = lngColourA

        For lngCount = 1 To intMaxDay
            '// Create a new control and give it the correct properties
            If lngCount > Me.lblDay.UBound Then
                Me.lblDay.Load(CShort(lngCount))
            End If
            lblX = Me.lblDay(CShort(lngCount))
            With lblX
                .Text = CStr(lngCount)
                .BackColor = System.Drawing.ColorTranslator.FromOle(intColour)
                ' Each label is offset from template label 0 by whole label widths and heights;
                ' with 25 px labels, column 3 sits 75 px to the right of it.
                .Left = VB6.TwipsToPixelsX(intHPos + (intY * VB6.PixelsToTwipsX(.Width)))
                .Top = VB6.TwipsToPixelsY(intVPos + (intX * VB6.PixelsToTwipsY(.Height)))

                intY = intY + 1

                If intY >= intDaysInWeek Then
                    intY = 0
                    intX = intX + 1
                End If

                .Visible = True
            End With

            '// Flip the colour
            If intColour = lngColourA Then
                ' Adjacent days alternate between the two colours.
                intColour = lngColourB
            Else
                intColour = lngColourA
            End If
        Next lngCount

        '//do we need to end up at 1st august cause console off was timing out
        DefaultDate(CDate("01-" & TheMonth & "-" & CStr(TheYear)))
    End Sub

    ''' <summary>
    ''' If any of the twelve locale month names starts with "?" or has a negative Asc code, the
    ''' whole fixed English list is returned instead, so the combo never mixes the two sources.
    ''' </summary>
    Private Function GetMonthNames() As Object
        Dim intX As Integer
        Dim bolInternational As Boolean
        Dim varMonths(11) As Object
        Dim rtnvarMonths() As Object


        '// Populate the month name array with values from the System locale
        For intX = 1 To 12
            If Asc(VB.Left(MonthName(intX), 1)) = 63 Then
                '// [#13655|01/10/04] Set flag to VB-safe month and day names
                '// if the system's locale is using a double-byte character set.
                bolInternational = True
            ElseIf Asc(VB.Left(MonthName(intX), 1)) < 0 Then
                '// [#13655|01/10/04] Set flag to VB-safe month and day names
                '// if the system's locale is using a double-byte character set.
                bolInternational = True
            Else
                varMonths(intX - 1) = MonthName(intX)
            End If
        Next intX

        '// [#13655|01/10/04] If using a double-byte character set, then
        '// use the "internationally safe" month and day names, UK English.
        If bolInternational Then
            Return GetMonthNamesInternational()
        End If

        '// To return a dynamic array, copy the static array to the dynamic one
        rtnvarMonths = VB6.CopyArray(varMonths)
        Return rtnvarMonths
    End Function

    Private Function GetMonthNamesInternational() As Object
        '// [#13655|01/10/04] Use list of month names instead of
        '// relying on the VB function if using a double-byte character set
        Dim varMonths(11) As Object
        Dim rtnvarMonths() As Object

        '// Populate the month name array UK English locale
        varMonths(0) = "January"
        varMonths(1) = "February"
        varMonths(2) = "March"
        varMonths(3) = "April"
        varMonths(4) = "May"
        varMonths(5) = "June"
        varMonths(6) = "July"
        varMonths(7) = "August"
        varMonths(8) = "September"
        varMonths(9) = "October"
        varMonths(10) = "November"
        varMonths(11) = "December"
        '// To return a dynamic array, copy the static array to the dynamic one
        rtnvarMonths = VB6.CopyArray(varMonths)
        Return rtnvarMonths
    End Function

    ''' <summary>
    ''' 201 entries, years 1900 through 2100. A date outside this range finds no year in
    ''' DefaultDate.
    ''' </summary>
    Private Function GetYears() As Object
        Dim lngCount As Integer
        Dim strYears(200) As Object
        Dim rtnstrYears() As Object
        For lngCount = LBound(strYears) To UBound(strYears)
            strYears(lngCount) = 1900 + lngCount
        Next
        rtnstrYears = VB6.CopyArray(strYears)
        Return rtnstrYears
    End Function

    Private Function DayNames() As Object
        Dim intX As Integer
        Dim varDays(6) As Object
        Dim rtnvarDays() As Object

        '// Populate the day name array with values from the System locale
        If Me.mblnSystemLocalDoubleByteChars Then
            Return DayNamesInternational()
        Else
            For intX = LBound(varDays) To UBound(varDays)
                varDays(intX) = UCase(VB.Left(WeekdayName(intX + 1, , FirstDayOfWeek.Sunday), 1))
            Next intX

            '// To return a dynamic array, copy the static array to the dynamic one
            rtnvarDays = VB6.CopyArray(varDays)
            Return rtnvarDays
        End If

    End Function

    Private Function DayNamesInternational() As Object
        '// [#13655|01/10/04] Use list of day names instead of
        '// relying on the VB function if using a double-byte character set
        Dim varDays(6) As Object
        Dim rtnvarDays() As Object

        '// Populate the day name array UK English locale
        varDays(0) = "S"
        varDays(1) = "M"
        varDays(2) = "T"
        varDays(3) = "W"
        varDays(4) = "T"
        varDays(5) = "F"
        varDays(6) = "S"


        '// To return a dynamic array, copy the static array to the dynamic one
        rtnvarDays = VB6.CopyArray(varDays)
        Return rtnvarDays
    End Function

    ''' <summary>
    ''' Appends without clearing and covers whatever bounds the array has.
    ''' </summary>
    Private Sub PopulateCombo(ByRef cboX As System.Windows.Forms.ComboBox, ByVal Data As Object)
        Dim lngCount As Integer
        For lngCount = LBound(Data) To UBound(Data)
            cboX.Items.Add(Data(lngCount))
        Next
    End Sub

    Private Sub ShowDayNames()
        '// Add the name of the days of a week across the top
        '// of the calendar control
        Dim strDayName As Object
        Dim intDay As Integer
        Dim lblX As System.Windows.Forms.Label
        Dim intHPos As Integer
        Dim intX As Integer

        strDayName = DayNames()

        intHPos = VB6.PixelsToTwipsX(Me.lblDayName(0).Left)

        intX = 0
        For intDay = LBound(strDayName) To UBound(strDayName)
            ' Seven new labels are loaded after the existing ones, so this must run only once per
            ' form. Index 0 stays as the hidden template.
            Me.lblDayName.Load(CShort(Me.lblDayName.UBound + 1))
            lblX = Me.lblDayName.Item(Me.lblDayName.UBound)

            With lblX
                .Text = strDayName(intDay)

                .Left = VB6.TwipsToPixelsX(intHPos + (intX * VB6.PixelsToTwipsX(.Width)))
                .Visible = True
            End With
            intX = intX + 1
        Next intDay
    End Sub

    Private Function MonthUpperDay(ByVal TheYear As String, ByVal TheMonth As String) As Integer
        '// This function retreives the maximum
        '// number of days in the month
        Dim intX As Integer
        Dim strDate As String
        Dim intDay As Integer

        ' Tries "31-February-2024" down to "27-February-2024" and returns the first that parses as
        ' the month's last day: 29 for February 2024. If none parses, the result stays 0 and no
        ' day labels are built.
        For intX = 31 To 27 Step -1
            strDate = CStr(intX) & "-" & TheMonth & "-" & TheYear
            If IsDate(strDate) Then
                intDay = intX
                Exit For
            End If
        Next intX

        Return intDay
    End Function

    Private Sub ClearControls()
        Dim lngCount As Integer
        '// the days shown in the calendar are out of date
        '// so remove them all
        For lngCount = Me.lblDay.UBound To CInt(Me.lblDay.LBound + 1) Step -1
            Me.lblDay(lngCount).Visible = False
        Next lngCount
        '// and remove the selected date data
        Me.calSelect.Tag = ""
        Me.lblSelector.Visible = False
    End Sub

    Private Function GetFirstMonthDay(ByVal TheYear As Integer, ByVal TheMonth As String) As String
        '// Out of the selected month find what day of the week the first day lays
        GetFirstMonthDay = Weekday(CDate("01-" & TheMonth & "-" & CStr(TheYear)), FirstDayOfWeek.Sunday)
    End Function

    ''' <summary>
    ''' Marks the clicked day with a border and clears the border on every other day. Stores the
    ''' date as day-Month-year text, e.g. "5-March-2024", in calSelect.Tag, which SelectedDateTime
    ''' reads.
    ''' </summary>
    Private Sub lblDay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblDay.Click
        Dim intIndex As Short
        Dim lblX As System.Windows.Forms.Label
        intIndex = Me.lblDay.GetIndex(eventSender)
        '// Remove selector from old place and put it on new
        For Each lblX In Me.lblDay
            lblX.BorderStyle = System.Windows.Forms.BorderStyle.None
        Next lblX
        Me.lblDay.Item(intIndex).BorderStyle = BorderStyle.FixedSingle
        '// Then place the selector over the selected day
        Me.calSelect.Tag = Me.lblDay.Item(intIndex).Text & "-" & Me.cboMonth.Text & "-" & Me.cboYear.Text
    End Sub

    Public Sub DefaultDate(ByVal DDate As Date)
        Dim intItem As Integer

        '// Default the date
        intItem = FindItem(Me.cboYear, CStr(Year(DDate)))
        ' The year is set before the month. The year change rebuilds nothing until a month is
        ' selected. The month change calls BuildDays, which calls back here with the first of the
        ' month. The nested call sets the same indexes, so no event fires and it stops there. The
        ' outer call then picks the real day.
        Me.cboYear.SelectedIndex = intItem
        intItem = FindItem(Me.cboMonth, SafeMonthName(Month(DDate)))
        Me.cboMonth.SelectedIndex = intItem

        If Me.cboYear.SelectedIndex >= 0 And Me.cboMonth.SelectedIndex >= 0 Then
            ' BuildDays gives day n the label index n, so Day(DDate) is also the label index; for
            ' 17 March the label with index 17 is clicked.
            Call lblDay_Click(Me.lblDay.Item(DateAndTime.Day(DDate)), New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the first item whose text equals value, or -1, which as a SelectedIndex
    ''' clears the selection.
    ''' </summary>
    Private Function FindItem(ByRef cboX As System.Windows.Forms.ComboBox, ByVal value As String) As Integer
        Dim intX As Integer
        Dim intPos As Integer

        intPos = -1

        For intX = 0 To cboX.Items.Count - 1
            If VB6.GetItemString(cboX, intX) = value Then
                intPos = intX
                Exit For
            End If
        Next intX

        Return intPos
    End Function

    Private Sub lvwSelect_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvwSelect.DoubleClick
        ' In eSelectMultipleExtra a double-click does not close the dialog.
        If Me.Mode = enumSelectMode.eSelectExtra Then
            Me.cmdOk_Click(Me.cmdOk, New System.EventArgs)
        End If
    End Sub

    Private Sub scrHour_Change(ByVal newScrollValue As Integer)
        ' Pads to two digits: 7 becomes "007", then "07". With LargeChange 1 the bars can reach
        ' their Maximum of 24 or 60. The resulting "24" or "60" is above the limit, so the
        ' TextChanged check turns it into "00" and moves the bar back to 0.
        Me.txtHour.Text = VB.Right("00" & newScrollValue, 2)
    End Sub
    Private Sub scrMin_Change(ByVal newScrollValue As Integer)
        Me.txtMin.Text = VB.Right("00" & newScrollValue, 2)
    End Sub
    Private Sub scrSec_Change(ByVal newScrollValue As Integer)
        Me.txtSec.Text = VB.Right("00" & newScrollValue, 2)
    End Sub

    Private Sub txtHour_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHour.TextChanged
        AllowOrDenyValues(Me.txtHour, Me.scrHour, 23, 0)
    End Sub

    Private Sub txtHour_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHour.Enter
        CoverText(Me.txtHour)
    End Sub

    Private Sub txtHour_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtHour.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only digits and control keys pass. Character 22 (Ctrl+V) is refused even though it is a
        ' control key, so text cannot be pasted with the keyboard.
        If (Not IsDigit(KeyAscii) And Not IsControlKey(KeyAscii)) Or KeyAscii = 22 Then
            KeyAscii = 0
        End If
        ' Chr(0) together with Handled drops the key.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub txtMin_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMin.TextChanged
        AllowOrDenyValues(Me.txtMin, Me.scrMin, 59, 0)
    End Sub

    Private Sub txtMin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMin.Enter
        CoverText(Me.txtMin)
    End Sub

    Private Sub txtMin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtMin.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (Not IsDigit(KeyAscii) And Not IsControlKey(KeyAscii)) Or KeyAscii = 22 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub txtSec_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSec.TextChanged
        AllowOrDenyValues(Me.txtSec, Me.scrSec, 59, 0)
    End Sub

    Private Sub txtSec_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSec.Enter
        CoverText(Me.txtSec)
    End Sub

    ''' <summary>
    ''' Keeps a time box in range and its scroll bar in step. A value above MaxVal, or any
    ''' non-numeric text including an emptied box, becomes "00" with the bar at 0. A value below
    ''' MinVal becomes MaxVal. Each reset assigns Text again, which re-raises TextChanged; the new
    ''' value is in range, so the second pass changes nothing.
    ''' </summary>
    Private Sub AllowOrDenyValues(ByRef txtX As System.Windows.Forms.TextBox, ByRef scrX As Object, ByVal MaxVal As Integer, ByVal MinVal As Integer)
        With txtX
            Dim varVal As Object = .Text
            If IsNumeric(varVal) Then
                varVal = CInt(varVal)
                If varVal > MaxVal Then
                    .Text = "00"
                    scrX.value = 0
                    CoverText(txtX)
                ElseIf varVal < MinVal Then
                    .Text = MaxVal
                    scrX.value = MaxVal
                    CoverText(txtX)
                End If
            Else
                .Text = "00"
                CoverText(txtX)
                scrX.value = 0
            End If
        End With
    End Sub

    Private Sub txtSec_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtSec.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (Not IsDigit(KeyAscii) And Not IsControlKey(KeyAscii)) Or KeyAscii = 22 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' The result must match the cboMonth item text, or FindItem returns -1 and the month selection
    ''' is cleared.
    ''' </summary>
    Private Function SafeMonthName(ByVal TheMonth As Integer) As String
        '// [#13655|01/10/04] Added to prevent error when populating
        '// combo box with month names while using double-byte character sets
        '// Also, comments added here
        If Me.mblnSystemLocalDoubleByteChars = True Then
            SafeMonthName = GetMonthNames()(TheMonth - 1)
        Else
            SafeMonthName = MonthName(TheMonth)
        End If
    End Function

    ''' <summary>
    ''' Highlights the first entry of the current list if there is one. Modes for which List returns
    ''' Nothing are left alone. Errors are swallowed and cleared.
    ''' </summary>
    Public Sub SetDefaultFirstItem()
        Dim oList As Object

        On Error Resume Next

        oList = Me.List
        ' CheckedListBox derives from ListBox, so in eMultiple mode this highlights the first item
        ' without checking it.
        If TypeOf oList Is System.Windows.Forms.ListBox Then
            '// select the first item by default
            '// amended to only select first item if there IS an item to select 18/07/2006
            If DirectCast(oList, System.Windows.Forms.ListBox).Items.Count > 0 Then
                DirectCast(oList, System.Windows.Forms.ListBox).SelectedIndex = 0
            End If
        ElseIf TypeOf oList Is System.Windows.Forms.ListView Then
            '// select the first item by default
            '// amended to only select first item if there IS an item to select 18/07/2006
            If DirectCast(oList, System.Windows.Forms.ListView).Items.Count > 0 Then
                DirectCast(oList, System.Windows.Forms.ListView).Items(0).Selected = True
            End If
        End If
        oList = Nothing

        Err.Clear()
    End Sub

    ''' <summary>
    ''' The text follows the bar only when a scroll action ends, not on each intermediate step.
    ''' </summary>
    Private Sub scrHour_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrHour.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                scrHour_Change(eventArgs.NewValue)
        End Select
    End Sub
    Private Sub scrMin_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrMin.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                scrMin_Change(eventArgs.NewValue)
        End Select
    End Sub
    Private Sub scrSec_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrSec.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                scrSec_Change(eventArgs.NewValue)
        End Select
    End Sub
End Class
