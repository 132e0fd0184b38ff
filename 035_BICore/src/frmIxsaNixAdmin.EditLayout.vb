Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Listed in fraEdit_Resize among the edit methods whose text box leaves room for a cmdField
	''' button.
	''' </summary>
	Private Const MAX_SUPPORTED_CONSOLE_EDIT_METHOD As Integer = 65
	
	'Current Suffix (Field/Var)
	''' <summary>
	''' Pixel width of the button column. It is subtracted directly from pixel widths in both resize
	''' handlers.
	''' </summary>
	Private BUTTON_WIDTH As Integer
	
    ''' <summary>
    ''' Searches only one level deep: the drop-down items of each top-level menu. Top-level items
    ''' and deeper submenus are never matched, and the function returns Nothing when no name
    ''' matches.
    ''' </summary>
    Private Function FindMenuItem(ByVal Name As String) As ToolStripMenuItem
        For Each lMenu As Object In MainMenu1.Items
            If TypeOf lMenu Is ToolStripMenuItem Then
                For Each lSubMenu As Object In DirectCast(lMenu, ToolStripMenuItem).DropDownItems
                    If TypeOf lSubMenu Is ToolStripMenuItem Then
                        If DirectCast(lSubMenu, ToolStripMenuItem).Name = Name Then
                            Return DirectCast(lSubMenu, ToolStripMenuItem)
                        End If
                    End If
                Next lSubMenu
            End If
        Next lMenu
    End Function
	
	''' <summary>
	''' arrObAndID is a two-element pair. Element 0 is the browsable object and element 1 is the ID
	''' to seek to. The same object is returned whether the seek finds the ID or not.
	''' </summary>
	Private Function GetBrowseableObjectFromTag(ByVal arrObAndID As Object, Optional ByVal AttemptSave As Boolean = True) As PLLIB.IBrowsable
		'Save any changes first
		If AttemptSave Then SaveIfRequired(True, False)
		
		'Attempt to seek to the object
		With CType(arrObAndID(0), PLLIB.IBrowsable)
			.SSeek(arrObAndID(1))
			'Has the item just disappeared?
			If Not .EOF Then
				GetBrowseableObjectFromTag = arrObAndID(0)
				' Only objects that implement PLLIB.ITrace receive the form's Tracing setting, and
				' it is copied onto them on every fetch.
				If TypeOf GetBrowseableObjectFromTag Is PLLIB.ITrace Then
					UpgradeSupport.PLLIBICast_definst.CastXTrace(GetBrowseableObjectFromTag).TraceOn = Tracing
				End If
				' The last-selected pair is updated only when the seek finds the item. A vanished
				' item leaves the previous values in place.
				mstrLastSelObjectType = GetBrowseableObjectFromTag.TypeKEY
				mobjLastSelObject = GetBrowseableObjectFromTag
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object GLOB.AXLentAdmin.RaiseMe(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				GLOB.AXLentAdmin.Errors("ITEM_IS_GONE").RaiseMe()
				' This assignment is reached only if RaiseMe returns instead of throwing.
				GetBrowseableObjectFromTag = arrObAndID(0)
			End If
		End With
	End Function
	
	''' <summary>
	''' The list fills the frame except for a right-hand button column that is BUTTON_WIDTH plus 100
	''' twips wide. The buttons start 50 twips past the list, which centres the gap. At 96 DPI (15
	''' twips per pixel), a 600 px frame with a 75 px BUTTON_WIDTH gives a list about 518 px wide
	''' and buttons at about 521 px.
	''' </summary>
	Private Sub fraDisplay_Resize(ByVal Index As Short)
		'UPGRADE_WARNING: Couldn't resolve default property of object lstDisplay(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		With lstDisplay(Index)
			.Top = 0
			.Left = 0
			.Height = fraDisplay(Index).Height
			
			.Width = fraDisplay(Index).Width - BUTTON_WIDTH - TwipsToPixelsX(100)
		End With
		
		'UPGRADE_WARNING: Couldn't resolve default property of object cmdAdd(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        cmdAdd(Index).Left = lstDisplay(Index).Width + TwipsToPixelsX(50)
        'UPGRADE_WARNING: Couldn't resolve default property of object cmdRemove(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        cmdRemove(Index).Left = lstDisplay(Index).Width + TwipsToPixelsX(50)
        'UPGRADE_WARNING: Couldn't resolve default property of object cmdUP(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        cmdUp(Index).Left = lstDisplay(Index).Width + TwipsToPixelsX(50)
		'UPGRADE_WARNING: Couldn't resolve default property of object cmdDown(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		cmdDown(Index).Left = lstDisplay(Index).Width + TwipsToPixelsX(50)
		
		' Only display frame 1 carries the sort toggle, so it joins that frame's button column.
		If Index = 1 Then
			cmdToggleSort.Left = lstDisplay(Index).Width + TwipsToPixelsX(50)
		End If
	End Sub
	
	Private Sub fraEdit_Resize()
		Dim lngLoop As Integer
		Dim lngCounter As Integer
		
		'Use the controls that are available
		fraShowAdvanced.Height = chkShowAdvanced.Height
		fraShowAdvanced.Left = 0
		' Pins the advanced-options strip to the bottom edge of the edit frame.
		fraShowAdvanced.Top = TwipsToPixelsY((PixelsToTwipsY(fraEdit.Height) - PixelsToTwipsY(fraShowAdvanced.Height)))
		chkShowAdvanced.Left = 0
		chkShowAdvanced.Top = 0
		
		' The update button is right-aligned. fraScroll's width below is measured from this Left,
		' so this line must run first.
		cmdUpdate.Left = fraEdit.Width - BUTTON_WIDTH
		scrProps.Left = TwipsToPixelsX((PixelsToTwipsX(fraEdit.Width) - PixelsToTwipsX(scrProps.Width)))
		cmdUpdate.Top = TwipsToPixelsY(50)
		' The scroll bar starts 50 twips below the update button and runs to the bottom of the
		' frame.
		scrProps.Top = TwipsToPixelsY((PixelsToTwipsY(cmdUpdate.Top) + PixelsToTwipsY(cmdUpdate.Height) + 50))
		scrProps.Height = TwipsToPixelsY((PixelsToTwipsY(fraEdit.Height) - PixelsToTwipsY(scrProps.Top)))
		
		fraScroll.Left = 0
		'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		fraScroll.Width = TwipsToPixelsX(ValidControlWidth((PixelsToTwipsX(cmdUpdate.Left) - 50)))
		'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		fraShowAdvanced.Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width)))
		
		For lngLoop = lblField.LBound To lblField.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object lblField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			lblField(lngLoop).Left = 0
		Next 
		
		' Element LBound is not laid out here, and the same holds for the other text, rich-text
		' and picture arrays. Each laid-out box's Tag must convert to a valid index into
		' mclnCurrentEdit. An empty Tag becomes 0, which a Collection rejects.
		For lngLoop = txtField.LBound + 1 To txtField.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object txtField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtField(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object txtField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object mclnCurrentEdit(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emLinkButton) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emLookup) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emLookupNewWay) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emLookupDefaultBrowse) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emLookupIfSelectOnly) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emCodeFlags) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emImageSelector) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = eFieldTypeGeneral.eDate) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emMonthSelect) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = 63S) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = 64S) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = MAX_SUPPORTED_CONSOLE_EDIT_METHOD) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.eActivityType) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.eUserType) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emChooseTable) Or (mclnCurrentEdit.Item(CInt(txtField(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emChooseField) Then
                'UPGRADE_WARNING: Couldn't resolve default property of object txtField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                'UPGRADE_WARNING: Couldn't resolve default property of object cmdField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                txtField(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width) - PixelsToTwipsX(cmdField(0).Width)))
            Else

                'UPGRADE_WARNING: Couldn't resolve default property of object txtField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                txtField(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width)))
            End If
        Next
		
		For lngLoop = txtFieldDigits.LBound + 1 To txtFieldDigits.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object txtFieldDigits(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtFieldDigits(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object txtFieldDigits(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtFieldDigits(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width)))
		Next 
		
		For lngLoop = txtFieldDecimal.LBound + 1 To txtFieldDecimal.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object txtFieldDecimal(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtFieldDecimal(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object txtFieldDecimal(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtFieldDecimal(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width)))
		Next 
		
		For lngLoop = txtFieldMulti.LBound + 1 To txtFieldMulti.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object txtFieldMulti(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtFieldMulti(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object txtFieldMulti(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object mclnCurrentEdit(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If mclnCurrentEdit.Item(CInt(txtFieldMulti(lngLoop).Tag)).EditMethod = PLLIB.enumEditMethod.emChooseField Then
				'UPGRADE_WARNING: Couldn't resolve default property of object txtFieldMulti(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				'UPGRADE_WARNING: Couldn't resolve default property of object cmdField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				txtFieldMulti(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width) - PixelsToTwipsX(cmdField(0).Width)))
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object txtFieldMulti(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				txtFieldMulti(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width)))
			End If
		Next 
		
		' Multi-line rich-text boxes always leave room for a cmdField button, whatever their edit
		' method.
		For lngLoop = rtfFieldMulti.LBound + 1 To rtfFieldMulti.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object rtfFieldMulti(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			rtfFieldMulti(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object rtfFieldMulti(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object cmdField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			rtfFieldMulti(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width) - PixelsToTwipsX(cmdField(0).Width)))
		Next 
		
		For lngLoop = rtfField.LBound + 1 To rtfField.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object rtfField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			rtfField(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object rtfField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			rtfField(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width)))
		Next 
		
		For lngLoop = cboField.LBound To cboField.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object cboField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			cboField(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object cboField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			cboField(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width)))
		Next 
		
		' Lookup combos reserve a fixed 770 twips on the right. That space does not follow any
		' button's width.
		For lngLoop = cboLookup.LBound To cboLookup.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object cboLookup(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			cboLookup(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object cboLookup(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			cboLookup(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width) - 770))
		Next 
		
		For lngLoop = lstField.LBound To lstField.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object lstField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			lstField(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object lstField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object ValidControlWidth(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			lstField(lngLoop).Width = TwipsToPixelsX(ValidControlWidth(PixelsToTwipsX(fraScroll.Width)))
		Next 
		
		For lngLoop = cmdSelectSysVar.LBound To cmdSelectSysVar.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object cmdSelectSysVar(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			cmdSelectSysVar(lngLoop).Left = TwipsToPixelsX(PixelsToTwipsX(fraScroll.Width) - PixelsToTwipsX(cmdSelectSysVar(lngLoop).Width))
		Next 
		
		' Each field button is first made flush right. If a system-variable button shares its Tag,
		' the field button is then shifted left from that position by the other button's width
		' plus 10 twips. For example, with a 4500-twip area and 300-twip buttons, the
		' system-variable button sits at 4200 and the field button at 3890. The shift is relative,
		' so it must follow the flush-right step, and each matching Tag pushes the button further
		' left.
		For lngLoop = cmdField.LBound To cmdField.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object cmdField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			cmdField(lngLoop).Left = TwipsToPixelsX(PixelsToTwipsX(fraScroll.Width) - PixelsToTwipsX(cmdField(lngLoop).Width))
			For lngCounter = cmdSelectSysVar.LBound To cmdSelectSysVar.UBound
				'UPGRADE_WARNING: Couldn't resolve default property of object cmdSelectSysVar(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				'UPGRADE_WARNING: Couldn't resolve default property of object cmdField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If cmdSelectSysVar(lngCounter).Tag = cmdField(lngLoop).Tag Then
					'UPGRADE_WARNING: Couldn't resolve default property of object cmdSelectSysVar(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object cmdField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object cmdSelectSysVar(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					cmdField(lngLoop).Left = TwipsToPixelsX(PixelsToTwipsX(cmdField(lngLoop).Left) - PixelsToTwipsX(cmdSelectSysVar(lngCounter).Width) - 10)
				End If
			Next 
		Next 
		
		For lngLoop = cmdExec.LBound To cmdExec.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object cmdExec(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			cmdExec(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object cmdExec(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			cmdExec(lngLoop).Width = fraScroll.Width
		Next 
		
		' Setting AutoSize again when it is already AutoSize changes nothing. Stepping through
		' Normal makes the box re-fit its current image.
		For lngLoop = picField.LBound + 1 To picField.UBound
			'UPGRADE_WARNING: Couldn't resolve default property of object picField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			picField(lngLoop).Left = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object picField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not picField(lngLoop).Image Is Nothing Then
				'UPGRADE_WARNING: Couldn't resolve default property of object picField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				picField(lngLoop).SizeMode = PictureBoxSizeMode.Normal
				'UPGRADE_WARNING: Couldn't resolve default property of object picField(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				picField(lngLoop).SizeMode = PictureBoxSizeMode.AutoSize
			End If
		Next 
		' Sits one scroll-bar width to the left of the scroll bar, bottom-aligned with it, so it
		' depends on scrProps being placed above.
		With imgMoreProps
			.Left = TwipsToPixelsX(PixelsToTwipsX(scrProps.Left) - PixelsToTwipsX(scrProps.Width))
			.Top = TwipsToPixelsY((PixelsToTwipsY(scrProps.Top) + PixelsToTwipsY(scrProps.Height) - PixelsToTwipsY(.Height)))
		End With
		
		picAdmin.Top = TwipsToPixelsY(50)
		' Keeps the admin picture in the top-right corner of the client area with a 50-twip
		' margin.
		picAdmin.Left = TwipsToPixelsX((PixelsToTwipsX(Me.ClientRectangle.Width) - PixelsToTwipsX(picAdmin.Width) - 50))
	End Sub
	
	''' <summary>
	''' Hides every property editor and removes all edit tabs, leaving nothing from the previous
	''' selection visible.
	''' </summary>
	Private Sub ClearPropertiesView()
		Dim lngcounter As Integer
		
		txtEditBig.Visible = False
		tabEdit.Pages.Clear()
		
		For lngcounter = fraDisplay.LBound To fraDisplay.UBound
			fraDisplay(lngcounter).Visible = False
		Next 
		
		fraEdit.Visible = False
	End Sub
	
	''' <summary>
	''' A MoveStep of -1 moves up and 1 moves down. Any other non-zero value is passed to MoveMeTo
	''' and used as the list offset, and 0 does nothing.
	''' </summary>
	Private Sub ReorderObject(ByRef lstX As ListView, ByVal MoveStep As Integer) '1 or -1
		Dim objX As PLLIB.IReorderable
		Dim lstItemX As ListViewItem
		Dim lnclstItemXs As Collection
		Dim objItemX As ListViewItem
		Dim strName As String
		Dim lngCounter As Integer
        Dim lngCounter2 As Integer
		
		lnclstItemXs = New Collection
		
		If (MoveStep <> 0) Then
			'Set focus to the listview
			lstX.Focus()
			' Collects only the first contiguous run of selected items. Selected items after the
			' first unselected one are ignored.
			For Each objItemX In lstX.Items
				If objItemX.Selected Then
					lngCounter = lngCounter + 1
					lnclstItemXs.Add(objItemX)
				Else
					If lngCounter > 0 Then
						Exit For
					End If
				End If
			Next objItemX
			' With several items selected, a move down becomes a jump of the selection count. Each
			' item is reinserted past the rest of the block, so the whole block ends up one row
			' lower. With rows S, T and U at indices 2 to 4 and X at 5, the result is X, S, T, U.
			If MoveStep = 1 And lngCounter > 1 Then
				MoveStep = lngCounter
			End If
			' Items are processed top to bottom. lngCounter is reused here as the loop index after
			' counting the selection.
			For lngCounter = 1 To lnclstItemXs.Count
				objItemX = lnclstItemXs.Item(lngCounter)
				With objItemX
					' The top item cannot move up and the bottom item cannot move down. Those
					' items are skipped, and the rest still move.
					If (.Index > 0 And MoveStep < 0) Or (.Index < lstX.Items.Count - 1 And MoveStep >= 1) Then
						If Not objItemX Is Nothing Then
							' The Tag holds the object-and-ID pair. Fetching it also saves pending
							' edits and raises ITEM_IS_GONE if the item has vanished.
							objX = GetBrowseableObjectFromTag(objItemX.Tag)
							If MoveStep = -1 Then
								'UPGRADE_WARNING: Couldn't resolve default property of object objX.MoveMeUp(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								objX.MoveMeUp()
							ElseIf MoveStep = 1 Then 
								'UPGRADE_WARNING: Couldn't resolve default property of object objX.MoveMeDown(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								objX.MoveMeDown()
							Else
								'UPGRADE_WARNING: Couldn't resolve default property of object objX.MoveMeTo(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								objX.MoveMeTo(MoveStep)
							End If
							' Insert throws for an index beyond Count, so a jump past the end
							' appends instead.
							If MoveStep > 1 AndAlso (.Index + MoveStep + 1) > (lstX.Items.Count - 1) Then 
								lstItemX = lstX.Items.Add(.Text, .ImageKey)
							Else
								' When moving down, the old row is still in the list, hence the
								' extra 1. For example, an item at 2 moving down by 1 is inserted
								' at 4 and lands at 3 once index 2 is removed. Switch returns
								' Nothing only for MoveStep 0, which the check at the top already
								' excludes.
								lstItemX = lstX.Items.Insert(CInt(.Index + Switch(MoveStep < 0, MoveStep, MoveStep >= 1, MoveStep + 1)), .Text, .ImageKey)
							End If
							lstItemX.Tag = .Tag
							strName = .Name
							' Sub-item k holds column k+1. Every moved item must have a sub-item
							' for each column, or reading the source throws.
							If lstX.Columns.Count > 1 Then
								For lngCounter2 = 2 To lstX.Columns.Count
									If lstItemX.SubItems.Count > lngCounter2 - 1 Then
										lstItemX.SubItems(lngCounter2 - 1).Text = objItemX.SubItems(lngCounter2 - 1).Text
									Else
										lstItemX.SubItems.Insert(lngCounter2 - 1, New ListViewItem.ListViewSubItem(Nothing, objItemX.SubItems(lngCounter2 - 1).Text))
									End If
								Next lngCounter2
							End If
							' .Index is read after the insert, so it is the old row's current
							' position even when the new row was inserted above it.
							lstX.Items.RemoveAt(.Index)
							' The name is reapplied only after the old row is gone, so two rows
							' never share the key.
							lstItemX.Name = strName
							' Reselecting keeps the block selected, so the next click moves the
							' same rows again.
							lstItemX.Selected = True
						End If
					End If
				End With
			Next lngCounter
		End If
	End Sub
	
	Public Sub ToolHelp(ByVal Help As String)
	End Sub

End Class
