' Builds a chooser that lays out one radio button or one checkbox for each ID and description
' pair, stacked under an optional heading. The caller reads back either the single chosen ID and
' text, or one Boolean per option. Build must run before the form is shown. It loads control-array
' elements from index 1, records each element's Top in marrScrollPosSteps through CacheScroll,
' sizes the form, and sets the scrollbar range from that list. OK and Cancel only set Cancelled
' and hide the form, so the results can still be read afterwards.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmOptionSelector
	Inherits System.Windows.Forms.Form
	'
	'
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Constants
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Const CONTROL_GAP As Short = 4
	'
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Private vars
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private maIDs() As Object
	Private maDescs() As String
	'
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Public vars
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Public Cancelled As Boolean
	'
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Return value(s)
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Public SelectedID As Integer
	Public SelectedDesc As String
	''' <summary>
	''' Allocated in Build only in multi-select mode, with one slot per ID; MultiSelectedOptions
	''' refills it from the checkboxes on each read.
	''' </summary>
	Private mvntMultiOutputSelects() As Boolean
	''' <summary>
	''' Slot 0 stays 0 for the unscrolled view, and slot k holds the Top of the k-th loaded option,
	''' so a scroll value indexes this array directly.
	''' </summary>
	Private marrScrollPosSteps() As Integer
	''' <summary>
	''' Height taken by the heading plus the gap; it stays 0 when no heading is given, so the
	''' options start at the top.
	''' </summary>
	Private lngOffset As Integer
	
	Public Sub Build(ByVal IDs() As Object, ByVal Descs() As String, ByVal Caption As String, Optional ByVal LongCaption As String = "", Optional ByRef MultiSelects As Boolean = False, Optional ByRef MultiSelectDefaults As Boolean() = Nothing, Optional ByVal InfoHyperlink As String = "")
		
		Dim intIDX As Integer
		Dim intOptIDX As Integer
		Dim optionsBottom As Integer
		Dim lastOption As System.Windows.Forms.Control
		'
		' ensure our up down controls are correctly sized and alligned
		'
		Me.Text = Caption
		With lblLongCaption
			If LongCaption > "" Then
				.Top = CONTROL_GAP
				lngOffset = .Height + .Top
				.Text = LongCaption
				.Visible = True
			End If
		End With
		maIDs = IDs
		maDescs = Descs

		' Element 0 of each control array is the designer template; new elements start at 1 and
		' copy height and tab order from the element before them.
		intIDX = 1
		Dim oCtrl3 As System.Windows.Forms.Control
		If MultiSelects Then
			ReDim mvntMultiOutputSelects(UBound(maIDs))
		End If
		For intOptIDX = 0 To UBound(maIDs)
			If MultiSelects Then
				chkOption.Load(intIDX)
				With chkOption.Item(intIDX)
					' Example: with no heading and a template height of 41, options 0, 1 and 2 get
					' Top 0, 41 and 82.
					.Top = lngOffset + (intOptIDX * chkOption(intIDX - 1).Height)
					.Tag = maIDs(intOptIDX)
					.Text = maDescs(intOptIDX)
					.Visible = True
					.TabIndex = chkOption(intIDX - 1).TabIndex + 1
					' Defaults apply only where the array has an entry; options past its end keep
					' the check state they were loaded with.
					If Not IsNothing(MultiSelectDefaults) Then
						If IsArray(MultiSelectDefaults) Then
							If intOptIDX <= UBound(MultiSelectDefaults) Then
								If MultiSelectDefaults(intOptIDX) Then
									.CheckState = System.Windows.Forms.CheckState.Checked
								Else
									.CheckState = System.Windows.Forms.CheckState.Unchecked
								End If
							End If
						End If
					End If
				End With
				oCtrl3 = chkOption.Item(intIDX)
				lastOption = CacheScroll(oCtrl3)
			Else
				optContType.Load(intIDX)
				With optContType.Item(intIDX)
					.Top = lngOffset + (intOptIDX * optContType(intIDX - 1).Height)
					.Tag = maIDs(intOptIDX)
					.Text = maDescs(intOptIDX)
					.Visible = True
					.TabIndex = optContType(intIDX - 1).TabIndex + 1
				End With
				oCtrl3 = optContType.Item(intIDX)
				lastOption = CacheScroll(oCtrl3)
			End If
			intIDX = intIDX + 1
		Next intOptIDX
		'
		' if we are creating radio buttons then mark the first one checked
		'
		If MultiSelects Then
			' After the loop intOptIDX is one past the last index, so optionsBottom is the bottom of the last
			' option plus a gap: 3 options of height 41 with no heading give 127.
			optionsBottom = lngOffset + (intOptIDX * chkOption(intIDX - 1).Height) + CONTROL_GAP
		Else
			optionsBottom = lngOffset + (intOptIDX * optContType(intIDX - 1).Height) + CONTROL_GAP
			' Checking the first radio button goes through CheckedChanged, so SelectedID and
			' SelectedDesc already describe it if the user changes nothing.
			optContType.Item(1).Checked = True
		End If
		'
		'
		'
		If InfoHyperlink > "" Then
			oCtrl3 = imgInfo
			' Sets the control's tooltip and stores the full address in its Tag, which
			' imgInfo_Click later opens.
			HyperlinkControlToEvdavia(oCtrl3, InfoHyperlink, "www.evdavia.net")
			imgInfo = oCtrl3
			imgInfo.Visible = True
		Else
			imgInfo.Visible = False
		End If
		'
		' assign the form/frame sizes/positions
		'
		Me.Height = optionsBottom + fraCommand.Height + CONTROL_GAP + 34
		If Me.Height > 534 Then Me.Height = 534
		fraSelect.Top = lngOffset
		picSelect.Top = 0
		picSelect.Left = 0
		'
		fraSelect.Height = (Me.ClientRectangle.Height - (CONTROL_GAP * 2)) - lngOffset
		picSelect.Width = fraSelect.Width
		' The Top of the last option plus its height gives the bottom of the stacked options, so
		' fraScroll exactly holds them all.
		fraScroll.Height = Me.EditScrollValue(Me.EditScrollMax) + lastOption.Height
		picSelect.Height = fraScroll.Height
		With scrScroll
			.Minimum = Me.EditScrollMin
			.Maximum = Me.EditScrollMax
			' The maximum equals the number of options, so three options give scroll values 0 to
			' 3.
			.Enabled = (Me.EditScrollMax <> 0)
		End With
		With scrScroll
			' The bar keeps its width only when the options are taller than the visible frame; a
			' zero width lets ResizeFrame give the options the full width.
			If fraScroll.Height > fraSelect.Height Then
			Else
				scrScroll.Width = 0
			End If
		End With
		' Step 0 puts fraScroll back at Top 0 before the first display.
		scrScroll_Change(0)
		ResizeFrame()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Cancelled = True
		Me.Hide()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Cancelled = False
		Me.Hide()
	End Sub
	
	
	Private Sub Form_Initialize_Designer()
		
		
	End Sub
	
	Private Sub frmOptionSelector_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		picSelect.BorderStyle = System.Windows.Forms.BorderStyle.None
	End Sub
	
	Private Sub imgInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgInfo.Click
		' just use online help for now
		On Error Resume Next
		' The Tag holds the full address built by HyperlinkControlToEvdavia; any error from the
		' launch is ignored.
		LaunchWebPage(imgInfo.Tag)
	End Sub
	
	Private Sub optContType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optContType.CheckedChanged
		' Unchecking the previous radio button also raises this event, so only the newly checked
		' button updates the results.
		If eventSender.Checked Then
			Dim Index As Short = optContType.GetIndex(CType(eventSender, System.Windows.Forms.RadioButton))
			' hit save link to scroll boxes
			If optContType.Item(Index).Checked Then
				
				' The Tag holds an Object; with Option Strict Off it is converted to Integer
				' implicitly.
				SelectedID = optContType.Item(Index).Tag
				SelectedDesc = optContType.Item(Index).Text
				
			End If
		End If
	End Sub
	
	Public ReadOnly Property MultiSelectedOptions() As Boolean()
		Get
			Dim intOptIDX As Integer
			Dim intIDX As Integer
			'
			intIDX = 1
			'
			For intOptIDX = 0 To UBound(mvntMultiOutputSelects)
				' The checkbox index runs one ahead of the array index because element 0 is the
				' template.
				mvntMultiOutputSelects(intOptIDX) = (Me.chkOption.Item(intIDX).CheckState = System.Windows.Forms.CheckState.Checked)
				intIDX = intIDX + 1
			Next intOptIDX
			MultiSelectedOptions = mvntMultiOutputSelects
		End Get
	End Property
	
	Private ReadOnly Property EditScrollMin() As Integer
		Get
			EditScrollMin = 0
		End Get
	End Property
	
	Private ReadOnly Property EditScrollMax() As Integer
		Get
			If IsArray(marrScrollPosSteps) Then
				EditScrollMax = UBound(marrScrollPosSteps)
			Else
				EditScrollMax = 0
			End If
		End Get
	End Property
	
	Private ReadOnly Property EditScrollValue(ByVal Index As Integer) As Integer
		Get
			If IsArray(marrScrollPosSteps) Then
				EditScrollValue = marrScrollPosSteps(Index)
			Else
				EditScrollValue = 0
			End If
		End Get
	End Property
	
	Private Function CacheScroll(ByRef ctrlX As System.Windows.Forms.Control) As System.Windows.Forms.Control
		'
		If IsArray(marrScrollPosSteps) Then
			' Each later call appends one slot, keeping the earlier Top values.
			ReDim Preserve marrScrollPosSteps(0 To UBound(marrScrollPosSteps) + 1)
		Else
			' The first call creates two slots, leaving slot 0 at 0 as the unscrolled position.
			ReDim marrScrollPosSteps(1)
		End If
		marrScrollPosSteps(UBound(marrScrollPosSteps)) = ctrlX.Top
		CacheScroll = ctrlX
		'
	End Function
	
	' called by form code
	
	Private Sub scrScroll_Change(ByVal newScrollValue As Integer)
		' Example: with option Tops 0 and 41, the steps are 0, 0, 41, so scroll value 2 sets
		' fraScroll.Top to -41.
		fraScroll.Top = -EditScrollValue(newScrollValue)
	End Sub
	
	
	Private Sub ResizeFrame()
		
		fraCommand.Left = 0
		' The command frame sits at the bottom of fraSelect, and the scrollbar height below stops
		' just above it.
		fraCommand.Top = fraSelect.Height - fraCommand.Height
		scrScroll.Left = fraSelect.Width - scrScroll.Width
		scrScroll.Top = 0
		scrScroll.Height = fraSelect.Height - scrScroll.Top - fraCommand.Height
		fraScroll.Left = 0
		fraScroll.Width = scrScroll.Left - CONTROL_GAP
		fraCommand.Width = fraSelect.Width
		' A zero-width scrollbar from Build narrows the form to the frame plus 12.
		Me.Width = fraSelect.Width + scrScroll.Width + 12
		
	End Sub
	
	Private Sub HyperlinkControlToEvdavia(ByRef oCtrl As System.Windows.Forms.Control, Optional ByVal SubPage As String = "", Optional ByRef Domain As String = "www.evdavia.net")
		'
		' if address and tip passed, use those, else use evdavia
		'
		Dim strDomain As String
		Dim oC As System.Windows.Forms.Control
		'
		strDomain = Domain
		If SubPage > "" Then strDomain = strDomain & "/" & SubPage
		'
		oC = oCtrl
		'
		If SubPage > "" Then
			ToolTip1.SetToolTip(oCtrl, "http://" & strDomain)
		Else
			ToolTip1.SetToolTip(oCtrl, strDomain)
		End If
		oC.Cursor = System.Windows.Forms.Cursors.UpArrow
		oC.Tag = IIf(strDomain.Substring(0, 7) = "http://", "", "http://") & strDomain
		
		oC = Nothing
	End Sub
	
	' called by form code
	
	Private Sub scrScroll_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrScroll.Scroll
		
		' Only EndScroll moves the content, so the view jumps once dragging ends rather than
		' following the thumb.
		Select Case eventArgs.Type

			Case System.Windows.Forms.ScrollEventType.EndScroll
				scrScroll_Change(eventArgs.NewValue)
		End Select
		
	End Sub
End Class
