''' <summary>
''' Shows a modal-style picker that lists caller-supplied IDs and descriptions as either radio
''' buttons (one choice) or check boxes (several), and hides itself on OK or Cancel so the caller
''' can read Cancelled, SelectedID, SelectedDesc or MultiSelectedOptions afterwards. Build must run
''' first: it clones each option from element 0 of a designer control array, records each clone's
''' top in a step table through CacheScroll, sizes the form, and configures the scroll bar. The
''' scroll bar's value indexes that step table, so scrolling moves the inner frame up by exactly one
''' option's offset per step.
''' </summary>
Friend Class frmOptionSelector
	Inherits System.Windows.Forms.Form
	
	Const CONTROL_GAP As Short = 4
	
	''' <summary>
	''' The IDs are typed as Object and stored in each option's Tag, so SelectedID takes whatever
	''' conversion to Integer that Tag allows.
	''' </summary>
	Dim maIDs() As Object
	Dim maDescs() As String
	Public Cancelled As Boolean
    Public SelectedID As Integer
    Public SelectedDesc As String

    ''' <summary>
    ''' Allocated only when Build runs in multi-select mode; element i reflects check box i + 1.
    ''' </summary>
    Dim mvntMultiOutputSelects() As Boolean
    ''' <summary>
    ''' Index 0 stays 0 and index n holds the top of the nth option, so scroll value 0 means
    ''' unscrolled.
    ''' </summary>
    Dim marrScrollPosSteps() As Integer
    ''' <summary>
    ''' Keeps its default of 0 unless a long caption is shown.
    ''' </summary>
    Dim lngOffset As Integer

	Public Sub Build(ByVal IDs() As Object, ByVal Descs() As String, ByVal Caption As String, Optional ByVal LongCaption As String = "", Optional ByRef MultiSelects As Boolean = False, Optional ByRef MultiSelectDefaults() As Boolean = Nothing, Optional ByVal InfoHyperlink As String = "")

		'  Passes arranys of IDs and Descriptions for default
		'  translation...
		Dim lngIDs As Integer
        Dim lngCount As Integer
        Dim lngTotalHeight As Integer
		Dim ctrlScroll As System.Windows.Forms.Control = Nothing
		
        Me.Text = Caption

        With lblLongCaption
            ' Only a non-empty long caption is shown; it pushes the option list down by its height
            ' plus its top margin.
            If LongCaption > "" Then
                .Top = 4
                lngOffset = .Height + .Top
                .Text = LongCaption
                .Visible = True
            End If
        End With
			
		maIDs = IDs
		maDescs = Descs
		
		lngCount = 1
		
		If MultiSelects Then
            ReDim mvntMultiOutputSelects(UBound(maIDs))
        End If

        ' Each pass loads a new array element at lngCount (starting at 1) and positions it from
        ' the height and tab index of the element before it, so element 0 must exist as the
        ' template.
        For lngIDs = 0 To UBound(maIDs)
            If MultiSelects Then
                chkOption.Load(lngCount)
                With chkOption.Item(lngCount)
                    .Top = lngOffset + lngIDs * chkOption.Item(lngCount - 1).Height
                    .Tag = maIDs(lngIDs)
                    .Text = maDescs(lngIDs)
                    .Visible = True
                    .TabIndex = chkOption.Item(lngCount - 1).TabIndex + 1
                    If Not IsNothing(MultiSelectDefaults) Then
                        If IsArray(MultiSelectDefaults) Then
                            ' A defaults array shorter than the ID list leaves the remaining boxes
                            ' in their template state.
                            If lngIDs <= UBound(MultiSelectDefaults) Then
                                If MultiSelectDefaults(lngIDs) Then
                                    .CheckState = System.Windows.Forms.CheckState.Checked
                                Else
                                    .CheckState = System.Windows.Forms.CheckState.Unchecked
                                End If
                            End If
                        End If
                    End If
                End With
                ctrlScroll = CacheScroll(chkOption.Item(lngCount))
            Else
                optContType.Load(lngCount)
                With optContType.Item(lngCount)
                    .Top = lngOffset + (lngIDs * optContType.Item(lngCount - 1).Height)
                    .Tag = maIDs(lngIDs)
                    .Text = maDescs(lngIDs)
                    .Visible = True
                    .TabIndex = optContType.Item(lngCount - 1).TabIndex + 1
                End With
                ctrlScroll = CacheScroll(optContType.Item(lngCount))
            End If
            lngCount = lngCount + 1
        Next lngIDs

        'Resize the form to fit the number of options
        If MultiSelects Then
            ' After the loop lngIDs equals the option count; for example 3 options of height 17
            ' with no long caption give 0 + 51 + 4 = 55.
            lngTotalHeight = lngOffset + (lngIDs * chkOption.Item(lngCount - 1).Height) + 4
        Else
            lngTotalHeight = lngOffset + (lngIDs * optContType.Item(lngCount - 1).Height) + 4
            ' Checking the first radio button fires CheckedChanged, so SelectedID and SelectedDesc
            ' start as the first option even if the user changes nothing.
            optContType.Item(1).Checked = True
        End If
        If InfoHyperlink > "" Then
            HyperlinkControlToEvdavia(imgInfo, InfoHyperlink)
            imgInfo.Visible = True
        Else
            imgInfo.Visible = False
        End If

        ' The 534 cap below keeps long lists on screen; the scroll bar then reaches the options
        ' that no longer fit.
        Me.Height = lngTotalHeight + fraCommand.Height + 4 + 34

        If Me.Height > 534 Then
			Me.Height = 534
		End If
			
		fraSelect.Top = lngOffset
		
		picSelect.Top = 0
		picSelect.Left = 0
		fraSelect.Height = Me.ClientRectangle.Height - 8 - lngOffset
        picSelect.Width = fraSelect.Width
        ' The inner frame spans from 0 to the last option's bottom: with tops 0, 17 and 34 and
        ' height 17 this is 34 + 17 = 51.
        fraScroll.Height = EditScrollValue(EditScrollMax) + ctrlScroll.Height
        picSelect.Height = fraScroll.Height

        With scrScroll
            .Minimum = EditScrollMin
            .Maximum = EditScrollMax
            ' EditScrollMax equals the option count, so each scroll position stops on one option's
            ' top.
            .Enabled = EditScrollMax <> 0
        End With

        If fraScroll.Height <= fraSelect.Height Then
            ' A zero-width scroll bar lets ResizeFrame give its width back to the option frame
            ' when everything fits.
            scrScroll.Width = 0
        End If

        scrScroll_Change(0)
        ResizeFrame()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Hide rather than Close keeps the form and its public results readable by the caller.
		Cancelled = True
		Me.Hide()
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		
		Cancelled = False
		Me.Hide()
		
	End Sub
	
	Private Sub Form_Initialize_Designer()
		On Error Resume Next

        ' Attaching here and detaching in Load pairs the two hook calls; errors are ignored so a
        ' failed hook never blocks the form.
        If GSesh("DisableFormsToTaskBar") = False Then
            If IsThisWinVistaOrLater() Then
                HookAttach()
            End If
        End If

    End Sub
	
	Private Sub frmOptionSelector_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
        If GSesh("DisableFormsToTaskBar") = False Then
            If IsThisWinVistaOrLater() Then
                HookDetach()
            End If
        End If
        On Error GoTo 0

        On Error Resume Next
        cmdCancel.Text = GLL("PICKER_CMDCANCEL", Nothing)

        picSelect.BorderStyle = BorderStyle.None

    End Sub
	
	Private Sub imgInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgInfo.Click
		On Error Resume Next
        Call LaunchWebPage(imgInfo.Tag)
    End Sub

    Private Sub optContType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optContType.CheckedChanged
        ' Unchecking also raises this event, so only the button becoming checked updates the
        ' selection.
        If eventSender.Checked Then
            Dim Index As Short = optContType.GetIndex(eventSender)
            With optContType.Item(Index)
                If .Checked Then

                    SelectedID = optContType.Item(Index).Tag
                    SelectedDesc = optContType.Item(Index).Text

                End If
            End With
        End If
    End Sub
	
	Public ReadOnly Property MultiSelectedOptions() As Boolean()
		Get
			
			'  FUNCTION    :   MultiSelectedOptions
			'
			'  DESCRIPTION :   Returns array of boolean values, indicating the
			'                  membership status of the array-index
			'
			'  RETURNS     :   True or False or empty
			
			Dim l_lngIDs As Integer
			Dim l_lngCount As Integer
			
			l_lngCount = 1
			
			' Re-reads every check box on each call, so the result reflects the current check
			' states rather than those set when Build ran.
			For l_lngIDs = 0 To UBound(mvntMultiOutputSelects)
				mvntMultiOutputSelects(l_lngIDs) = (chkOption.Item(l_lngCount).CheckState = System.Windows.Forms.CheckState.Checked)
				l_lngCount = l_lngCount + 1
			Next l_lngIDs
			
			MultiSelectedOptions = mvntMultiOutputSelects
			
		End Get
	End Property
	
	Private ReadOnly Property EditScrollMin() As Integer
		Get
			
			'*************************************************************
			' Zero until contradicted by configuration code..
			EditScrollMin = 0
		End Get
	End Property
	
	Private ReadOnly Property EditScrollMax() As Integer
		Get
			'*************************************************************
			If IsArray(marrScrollPosSteps) Then
				' Because CacheScroll leaves slot 0 unused for controls, the upper bound equals
				' the number of cached options.
				EditScrollMax = UBound(marrScrollPosSteps)
			Else
				EditScrollMax = 0
			End If
		End Get
	End Property
	
	Private ReadOnly Property EditScrollValue(ByVal Index As Integer) As Integer
		Get
			'*************************************************************
			If IsArray(marrScrollPosSteps) Then
				EditScrollValue = marrScrollPosSteps(Index)
			Else
				EditScrollValue = 0
			End If
		End Get
	End Property
	
	Private Function CacheScroll(ByRef ctrlX As System.Windows.Forms.Control) As System.Windows.Forms.Control
		
		'Redim the array to incorporate the current control
		If IsArray(marrScrollPosSteps) Then
			ReDim Preserve marrScrollPosSteps(UBound(marrScrollPosSteps) + 1)
		Else
			' The first call creates slots 0 and 1 so the first control lands at index 1.
			ReDim marrScrollPosSteps(1)
		End If
		
		'update the last item with the current control's top offset
		marrScrollPosSteps(UBound(marrScrollPosSteps)) = ctrlX.Top
		CacheScroll = ctrlX
	End Function
	
	Private Sub scrScroll_Change(ByVal newScrollValue As Integer)
		' A negative top slides the inner frame up inside fraSelect, bringing option n to the top
		' of the visible area.
		fraScroll.Top = -EditScrollValue(newScrollValue)
	End Sub
	
	Private Sub ResizeFrame()
		fraCommand.Left = 0
		fraCommand.Top = fraSelect.Height - fraCommand.Height
		scrScroll.Left = fraSelect.Width - scrScroll.Width
		scrScroll.Top = 0
		scrScroll.Height = fraSelect.Height - scrScroll.Top - fraCommand.Height
		fraScroll.Left = 0
		' The options fill the width left of the scroll bar minus one gap.
		fraScroll.Width = scrScroll.Left - CONTROL_GAP
		fraCommand.Width = fraSelect.Width
        Me.Width = fraSelect.Width + scrScroll.Width + CONTROL_GAP * 3
    End Sub
	
	Private Sub HyperlinkControlToEvdavia(ByRef oCtrl As System.Windows.Forms.Control, Optional ByVal SubPage As String = "", Optional ByRef Domain As String = "www.evdavia.net")
		' Establishes hyperlinks on a control, with the link shown as its tooltip
		' and the full address stored in the ".tag" of the control.
		
		Dim strX As String
		
		strX = Domain
		' The tooltip gets a scheme added only when a sub-page is given; the Tag always ends up
		' with one, because it is prefixed when the address lacks it.
		If SubPage > "" Then strX = strX & "/" & SubPage
		
		With oCtrl
			If SubPage > "" Then
				ToolTip1.SetToolTip(oCtrl, "http://" & strX)
			Else
				ToolTip1.SetToolTip(oCtrl, strX)
			End If
			.Cursor = System.Windows.Forms.Cursors.UpArrow
            .Tag = IIf(strX.Substring(0, 7) = "http://", "", "http://") & strX
        End With
	End Sub
	
	Private Sub frmOptionSelector_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' Integer division by &H10000 turns the Shift, Ctrl and Alt key flags into 1, 2 and 4 for
		' ActionKeyCode.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
        On Error GoTo PROC_ERR
        ActionKeyCode(KeyCode, Shift, Me, "")

PROC_EXIT:
		Exit Sub
		
PROC_ERR: 
        Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False)
            ' When the handler returns 4, Resume retries the failing call; any other result leaves
            ' the sub.
            Case 4
				Resume
		End Select
	End Sub
	
	Private Sub scrScroll_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrScroll.Scroll
		Dim EventType As System.Windows.Forms.ScrollEventType = eventArgs.Type
		Dim NewValue As Integer = eventArgs.NewValue
		
		Select Case EventType
			' The frame moves only when the drag or click finishes, using the final position.
			Case System.Windows.Forms.ScrollEventType.EndScroll
				scrScroll_Change((NewValue))
		End Select
	End Sub
End Class
