' Handles the command buttons and command bars of an admin form that edits browsable objects shown
' in list views. Deletions, sort toggles and reorders act on the selected items of one list in the
' lstDisplay control array, and each sets a status message on entry and clears it on exit or
' error. Saving pushes the collected edits into the last selected object, clears the changed flag,
' refreshes the lists and, when the form was opened for a parent, copies the root node's persist
' string back into the parent control and asks the parent form to save. The explorer item is
' renamed after saving through a one-shot 10 ms timer.
Partial Friend Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Root node redisplayed by ShowEdits after a save in property view.
	''' </summary>
	Private moIxsaNixRootNode As PLLIB.IBrowsable
	''' <summary>
	''' Late-bound root whose Persiststring is copied into ParentFormUpdateControl after a save.
	''' </summary>
	Private mvntRootNode As Object
	''' <summary>
	''' Pending edits handed to the IEditable Update of moLastSelectedO.
	''' </summary>
	Private mclnCurrentEdit As Collection
	Public Mode As enumModes
	Private moLastSelectedO As PLLIB.IBrowsable
	''' <summary>
	''' Focus goes back to this control after a save only when it is lstExplore.
	''' </summary>
	Private mctrlWithFocus As Control
	Private ParentFormCaller As frmIxsaNixAdmin
	Private ParentFormUpdateControl As Object
	''' <summary>
	''' Timer behind the deferred rename; UpdateExplorerName replaces it, and Timer_Tick stops and
	''' disposes it.
	''' </summary>
	Private lstTimer As Timer
	
	''' <summary>
	''' The item selected before mLVILastSelectedItem; Timer_Tick refreshes its text when focus is
	''' on mLVILastSelectedItem.
	''' </summary>
	Private mLVILastLastSelectedItem As ListViewItem
	Private mLVILastSelectedItem As ListViewItem
	
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' Saves pending edits first so closing does not discard them.
		If MyDataChanged Then
			cmdUpdate_Click(cmdUpdate, New System.EventArgs())
		End If
		Me.Close()
	End Sub

    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        Dim enumO As Object
        Dim flgToEndAll As Boolean
        Dim oDeletable As PLLIB.IDeletable
        Dim oBrowseable As PLLIB.IBrowsable
        Dim iLVI As ListViewItem

        Dim iCmd As Integer = 0

        If TypeOf eventSender Is System.Windows.Forms.ListView Then
            ' The sender's index picks which list in the lstDisplay array is acted on, whether the
            ' event came from the list or from a remove button.
            iCmd = lstDisplay.GetIndex(eventSender)
        Else
            iCmd = cmdRemove.GetIndex(eventSender)
        End If

        On Error GoTo L0

        Status(GLL("STAT_USER_DEL", Nothing), False, False, False)

        With lstDisplay.Item(iCmd)
            Dim lngListCount As Integer
            Dim i As Integer

            lngListCount = 0
            For Each iLVI In .Items
                If iLVI.Selected Then
                    ' Get the object from the Id recorded in the Tag property.
                    oDeletable = GetBrowseableObjectFromTag(iLVI.Tag, True)
                    oBrowseable = oDeletable
                    ' The confirmation is asked once, for the first selected item; answering
                    ' anything but Yes exits before any deletion.
                    If Not flgToEndAll Then
                        ' Does the user want to continue?
                        If GLOB.AXLentAdmin.AskYesNoQuestion("CONFIRM_DELETE_MULTIPLE", New Object() {oBrowseable.TypeName}, "") <> MsgBoxResult.Yes Then
                            Status("", False, False, False)
                            Exit Sub
                        End If
                        ' Prevent asking for every selected option if delete specified.
                        flgToEndAll = True
                    End If
                    If oDeletable IsNot Nothing Then
                        oDeletable.Delete()
                        lngListCount = lngListCount + 1
                        ' enumO is 1-based with slot 0 unused, so it grows one slot per deleted
                        ' item and holds each deleted item's list index.
                        If IsArray(enumO) Then
                            ReDim Preserve enumO(lngListCount)
                        Else
                            ReDim enumO(1)
                        End If
                        enumO(lngListCount) = iLVI.Index
                    End If
                End If
            Next
            ' Removing in reverse keeps the stored indices valid: with items 2 and 5 deleted, 5
            ' goes first, whereas removing 2 first would shift the old item 5 to index 4.
            For i = lngListCount To 1 Step -1
                .Items.RemoveAt(enumO(i))
            Next i
        End With

        Status("", False, False, False)

        Exit Sub

L0:
        ' Retry resumes at the statement that failed; any other answer just clears the status.
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        Status("", False, False, False)
    End Sub
	
    Private Sub cmdSelectSysVar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectSysVar.Click
        Dim indexd As Short = cmdSelectSysVar.GetIndex(eventSender)
        Dim sSysVar As Object
        Dim j As Integer
        Dim i As Short
        ' Finds the lookup combo whose Tag matches the button's Tag; with no match j keeps its
        ' default of 0.
        For i = cboLookup.LBound To cboLookup.UBound
            If cboLookup(i).Tag = cmdSelectSysVar(indexd).Tag Then
                j = i
                Exit For
            End If
        Next i
        sSysVar = SubstituteSysVars("", False, True, False, Nothing, Nothing, False)
        cboLookup(j).Text = sSysVar
    End Sub

    Private Sub cmdToggleSort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToggleSort.Click
        Dim rpt As CXLentRptEntity
        Dim brw As PLLIB.IBrowsable
        Dim iLVI As ListViewItem

        On Error GoTo L0

        Status(GLL("STAT_TOGGLE_SORT", Nothing), False, False, False)

        ' Only the second list of the lstDisplay array is toggled, whatever control raised the
        ' event.
        With lstDisplay.Item(1)
            For Each iLVI In .Items
                If iLVI.Selected Then
                    rpt = GetBrowseableObjectFromTag(iLVI.Tag, True)
                    brw = rpt
                    rpt.ToggleSortOrder()
                    ' The icon is reassigned after toggling so it reflects the object's new state.
                    AssignIcon(iLVI, brw, (.SmallImageList))
                End If
            Next
        End With

        Status("", False, False, False)

        Exit Sub

L0:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        Status("", False, False, False)
    End Sub

    Private Sub cmdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUp.Click
        Dim indexd As Short = cmdUp.GetIndex(eventSender)

        On Error GoTo L0

        Status(GLL("STAT_REORDER", Nothing), False, False, False)

        ' Passes an offset of -1 to ReorderObject for the list matching the button's index.
        ReorderObject(lstDisplay.Item(indexd), 1 * -1)

        Status("", False, False, False)

        Exit Sub

L0:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        Status("", False, False, False)

    End Sub

    Public Sub cmdUpdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdate.Click
        Dim o As Object

        On Error GoTo L0

        Status(GLL("STAT_UPDATING", Nothing), False, False, False)

        ' Assumes the last selected object implements IEditable; the cast is what the update goes
        ' through.
        With CType(moLastSelectedO, PLLIB.IEditable)
            .Update(mclnCurrentEdit)
            MyDataChanged = False
            ' Only schedules the rename, which runs after this handler finishes.
            UpdateExplorerName()
            Status("", False, False, False)
            ' Update lst box with description.
            mnuRefresh_Click(mnuRefresh, New System.EventArgs())
            txtEditBig_Leave(txtEditBig, New System.EventArgs())
            ' Set focus to the explorer.
            If mctrlWithFocus Is lstExplore Then
                ' Odd code required to set focus on ListViews.
                On Error Resume Next
                mctrlWithFocus.Focus()
                On Error GoTo L0
            End If
            'UPGRADE_WARNING: Couldn't resolve default property of object o. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If ParentFormUpdateControl IsNot Nothing Then
                o = mvntRootNode
                ' Writes the whole root's persist string, not just the edited object's, into the
                ' parent control.
                ParentFormUpdateControl.Text = o.Persiststring
                If ParentFormCaller IsNot Nothing Then
                    ' Lets the calling form save once its control holds the new text.
                    ParentFormCaller.SaveIfRequired(False, False)
                End If
            End If
            If Mode = enumModes.ePropertyView Then
                ShowEdits(moIxsaNixRootNode)
            End If
        End With

        Exit Sub

L0:
        Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
            ' 4 is the value of MsgBoxResult.Retry, so Retry resumes the failed statement.
            Case 4
                Resume
        End Select
        Status("", False, False, False)
    End Sub
	
	Private Sub UpdateExplorerName()
		' Detaching and disposing the previous timer means repeated saves leave only one tick
		' pending.
		If lstTimer IsNot Nothing Then
			lstTimer.Stop()
			RemoveHandler lstTimer.Tick, AddressOf Me.Timer_Tick
			lstTimer.Dispose()
		End If
		lstTimer = New Timer()
		lstTimer.Interval = 10
		AddHandler lstTimer.Tick, AddressOf Me.Timer_Tick
		lstTimer.Start()
	End Sub
	
	Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim brw As PLLIB.IBrowsable
        ' Stopping and disposing on the first tick makes the timer fire once.
        lstTimer.Stop()
        lstTimer.Dispose()
        If lstExplore.FocusedItem IsNot Nothing Then
            ' The focused item's Tag is turned back into its object so the list shows the object's
            ' current Name.
            brw = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
            If lstExplore.FocusedItem IsNot Nothing Then
                lstExplore.FocusedItem.Text = brw.Name
            End If
        End If
		'UPGRADE_WARNING: Screen property lstExplore.FocusedItem has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F3F4BA9-7C2B-4949-9949-0B0E5C96C09D"'
		If Not lstExplore.FocusedItem Is Nothing Then
            'UPGRADE_WARNING: Screen property lstExplore.FocusedItem has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F3F4BA9-7C2B-4949-9949-0B0E5C96C09D"'
            If lstExplore.FocusedItem.Equals(mLVILastSelectedItem) Then
                With mLVILastLastSelectedItem
                    If DoesTagObjectHaveSameID(.Tag) Then
                        RefreshExplorerItem(mLVILastLastSelectedItem)
                    End If
                End With
            End If
        End If
	End Sub
	
	Private Function DoesTagObjectHaveSameID(ByRef tag As Object) As Boolean
		
		' The tag is indexed as a pair, the object at 0 and its recorded ID at 1; only
		' CXLentReport objects are checked, and any other type counts as unchanged.
		If TypeOf tag(0) Is CXLentReport Then
			With CType(tag(0), CXLentReport)
				' A report at EOF, or positioned on a different ID from the recorded one, no
				' longer matches its list item.
				If (.EOF) Or (.ID <> tag(1)) Then
					Return False
				End If
			End With
		End If
		
		Return True
		
	End Function
	
	Private Sub RefreshExplorerItem(ByRef listViewItem As ListViewItem)
		Dim brw As PLLIB.IBrowsable
		
		' Re-reads the object from the item's Tag and copies its current Name into the item text.
		brw = GetBrowseableObjectFromTag(listViewItem.Tag, True)
        If listViewItem IsNot Nothing Then
            listViewItem.Text = brw.Name
        End If
		
	End Sub
	
	Private Sub CommandBars_ControlSelected(ByVal sender As Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_ControlSelectedEvent) Handles CommandBars.ControlSelected
		
		' Resets the cursor whenever a command bar control is chosen.
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		If IsRibbonAsOpposedToOldToolbarInUse Then
			' In ribbon mode a visible menu bar is moved up.
			If CommandBars.ActiveMenuBar.Visible Then MoveMenuUp()
		End If
		
	End Sub
End Class
