' Event handlers for an admin form that edits a tree of objects through per-field control arrays,
' a tab strip and an explorer list. The advanced-options handler walks the fields in
' mclnCurrentEdit in order and matches each one to controls by a numeric Tag equal to its 1-based
' position. Most button arrays find their element from the sender, show a status message, call a
' helper and then clear the status. Every handler here that sets On Error sends failures to
' AppEventErrorHandler, which can retry the failing statement. GetObjectGUITag falls back to the
' root node when no explorer item has focus.
Partial Friend Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Holds whether the advanced checkbox was checked at its most recent change. In this file it
	''' is written only by chkShowAdvanced_CheckStateChanged.
	''' </summary>
	Private mblnShowAdvanedSelected As Boolean

	''' <summary>
	''' Shows or hides the controls of each field and tracks the lowest bottom edge in twips. A
	''' field's controls are found by their Tag in every control array. Controls of a non-advanced
	''' field stay visible, and controls of an advanced field show only while the box is checked.
	''' </summary>
	Private Sub chkShowAdvanced_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowAdvanced.CheckStateChanged
		
		Dim lngPos As Integer
		Dim lngPosY As Integer
		Dim iCount As Integer
		Dim oEdit As PLLIB.Cfield
		
		' Any error raised below, including CDbl on a Tag that is not numeric, goes to
		' ShowAdvancedError.
		On Error GoTo ShowAdvancedError
		
		mblnShowAdvanedSelected = chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked
		' Positions start at 1 and follow the enumeration order of mclnCurrentEdit, so each
		' control's Tag must hold the 1-based position of its field.
		iCount = 1
		For Each oEdit In mclnCurrentEdit
			Dim lngcounter As Integer
			
			With lblField
				' The loop starts one above the lower bound, so the element at LBound is never
				' changed or measured. If an array holds only that element, the loop body does not
				' run.
				For lngcounter = .LBound() + 1 To .UBound()
					' Tags are compared numerically, so "3" and "3.0" both match field 3, while an
					' empty Tag raises an error.
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						' The test reduces to (not advanced) or checked. For example, an advanced
						' field at position 3 with the box unchecked hides every control whose Tag
						' is 3.
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						' The bottom edge is Top plus Height, converted from pixels to twips.
						' lngPos starts at 0 and keeps the largest bottom edge seen across all
						' matched controls, visible or hidden.
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			' The same match, toggle and measure pass repeats for each remaining control array, so
			' a field's label and its editors with the same Tag change visibility together.
			With txtField
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With txtFieldDigits
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With txtFieldDecimal
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With rtfField
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With txtFieldMulti
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With rtfFieldMulti
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With chkField
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With cmdField
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With cboField
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With cboLookup
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With lstField
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			With picField
				For lngcounter = .LBound() + 1 To .UBound()
					If CDbl(.Item(lngcounter).Tag) = iCount Then
						.Item(lngcounter).Visible = (Not oEdit.Advanced) Or (oEdit.Advanced And chkShowAdvanced.CheckState = System.Windows.Forms.CheckState.Checked)
						lngPosY = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Item(lngcounter).Height)
						If lngPosY > lngPos Then
							lngPos = lngPosY
						End If
					End If
				Next lngcounter
			End With
			
			' The position advances once per field even when no control matched it, which keeps
			' later Tags aligned with their fields.
			iCount = iCount + 1
		Next oEdit
		
		If Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(chkShowAdvanced.Top) < lngPos Then
			Exit Sub
		End If
		
		Exit Sub
		
ShowAdvancedError: 
		' A Retry answer re-runs the failing statement through Resume. Any other answer lets the
		' method end.
		If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
			Resume
		End If
		
	End Sub
	
	''' <summary>
	''' The button's Tag is the key of a tab page, and that page's Tag identifies the object that
	''' receives a new child. After UserAdd, the page is selected and the tab click handler runs so
	''' the same code as a user click handles it.
	''' </summary>
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		
		Dim Index As Short = cmdAdd.GetIndex(CType(eventSender, System.Windows.Forms.Button))
		On Error GoTo cmdAddError
		
		Status(GLL("STAT_USER_ADD", Nothing), False, False, False)
		Dim oTarget As PLLIB.IAddChildren
		Dim sSelected As String
		
		sSelected = cmdAdd(Index).Tag
		' CType raises an error if the resolved object does not implement IAddChildren, and that
		' error goes to cmdAddError before anything is added.
		oTarget = CType(GetBrowseableObjectFromTag(tabEdit.Pages.Item(sSelected).Tag, True), PLLIB.IAddChildren)
		oTarget.UserAdd()
		
		tabEdit.SelectedPage = tabEdit.Pages.Item(sSelected)
		
		' The handler is called directly with a new EventArgs so it runs whether or not changing
		' SelectedPage raises a click.
		tabEdit_ClickEvent(tabEdit, New System.EventArgs())
		
		Status("", False, False, False)
		
		Exit Sub
cmdAddError: 
		If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
			Resume
		End If
		' The status is cleared on the non-retry path too, so the add message does not stay on
		' screen after a failure.
		Status("", False, False, False)
	End Sub
	
	
	''' <summary>
	''' The changed flag is cleared before Close, so any check of MyDataChanged during closing sees
	''' it as false.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		MyDataChanged = False
		Me.Close()
	End Sub
	
	''' <summary>
	''' The resize handler is called directly after the state changes so the layout code runs for
	''' the maximized size whenever this is called.
	''' </summary>
	Public Sub MaximizeForm()
		WindowState = System.Windows.Forms.FormWindowState.Maximized
		frmIxsaNixAdmin_Resize(Me, New System.EventArgs())
	End Sub
	
	''' <summary>
	''' Each cmdDown element moves the selection of the lstDisplay element with the same index by
	''' +1, so the two arrays must share indexes.
	''' </summary>
	Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click
		
		Dim Index As Short = cmdDown.GetIndex(CType(eventSender, System.Windows.Forms.Button))
		On Error GoTo cmdDownError
		
		Status(GLL("STAT_REORDER", Nothing), False, False, False)
		
		ReorderObject(lstDisplay(Index), 1)
		
		Status("", False, False, False)
		
		Exit Sub
cmdDownError: 
		If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
			Resume
		End If
		Status("", False, False, False)
	End Sub
	
	''' <summary>
	''' Runs the custom method named by the button's Tag on the last selected object. In property
	''' view, the edits are then rebuilt from the root node.
	''' </summary>
	Private Sub cmdExec_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExec.Click
		
		Dim Index As Short = cmdExec.GetIndex(CType(eventSender, System.Windows.Forms.Button))
		' The cmdAddError label belongs to this method, so errors here go to the handler below.
		On Error GoTo cmdAddError
		
		Dim sTag As String
		
		' The save step runs before the method executes and before the button Tag is read, so
		' pending edits are handled first.
		SaveIfRequired(True, False)
		
		sTag = cmdExec(Index).Tag
		
		Status(GLL("STAT_RUN_FUNC", Nothing), False, False, False)
		' The method name comes from the button's Tag, and moLastSelectedO must already refer to
		' an object that the cast accepts.
		PLLIBICast_definst.CastXCustomMethods(moLastSelectedO).ExecMethod(sTag)
		
		If Mode = enumModes.ePropertyView Then
			ShowEdits(moIxsaNixRootNode)
		End If
		
		Status("", False, False, False)
		
		Exit Sub
cmdAddError: 
		If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
			Resume
		End If
		Status("", False, False, False)
	End Sub
	
	''' <summary>
	''' The shape of the result depends on the branch: either the focused item's Tag as stored, or a
	''' new two-element array holding the root node and its ID.
	''' </summary>
	Private Function GetObjectGUITag() As Object
		
		' The root fallback applies whenever nothing is focused in the explorer.
		If lstExplore.FocusedItem Is Nothing Then
			Return New Object() {moIxsaNixRootNode, moIxsaNixRootNode.ID}
		Else
			Return lstExplore.FocusedItem.Tag
		End If
		
	End Function
End Class
