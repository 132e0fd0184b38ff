' Runs a one-time auto-run on the root node at first activation and builds the ribbon once, on the
' first activation after Load. It also serves F1 help from the last-selected object fields and
' shows or removes a full-window cover panel held in gCoverPanel. Static locals in the Activated
' handler carry state between activations, while the empty-list shutdown check and menu
' positioning run on every activation.
Imports PLLIB

Partial Friend Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Passed with the type string below to the help lookup when F1 is released.
	''' </summary>
	Private mobjLastSelObject As Object
	Private mstrLastSelObjectType As String
	
	
	Private Sub frmIxsaNixAdmin_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		On Error GoTo LocalError
        'Covers catching stops Reactivating the form after start up. No new browser is invoked
        ' When launched via the Plugin the form can be called as many times as required.
        Static Handled As Boolean
        Static RibbonBuilt As Boolean
		Dim oSnapDetails As ISnapDetails
		If Not Handled Then
            'Re-Apply the currently selected report
            If TypeOf moIxsaNixRootNode Is ISnapDetails Then
                ' Only reached when the TypeOf check passed, so the cast applies to a node already
                ' known to be ISnapDetails.
                oSnapDetails = PLLIBICast_definst.CastXSnapDetails(moIxsaNixRootNode)
                If oSnapDetails.AutoRunRequested Then
                    status("Executing AutoRun", False, False, False)
                    oSnapDetails.AutoRun()
                    status("", False, False, False)
                End If
                oSnapDetails = Nothing
            End If
			
		End If
		
        ' An empty explorer list in snap-in mode calls ForceAppShutDown; other modes leave an
        ' empty list alone.
        If lstExplore.Items.Count > 0 Then

        Else
            If Mode = enumModes.eSnapIn Then
                ForceAppShutDown(False)
            End If
        End If

        ' Set after the auto-run block, so later activations skip auto-run but still run
        ' everything below.
        Handled = True

        ' The ribbon is built once, on the first activation after Load: Load clears the bars, and
        ' under Mono a child window can be activated before its Load has run.
        If Not RibbonBuilt AndAlso mblnFormLoadHit AndAlso IsRibbonAsOpposedToOldToolbarInUse() Then
            RibbonBuilt = True
			CommandBars.AttachToWindow(Me.Handle.ToInt32)
			LoadResources()
			CommandBars.Icons = ImageManager.Icons
            If eLaunchMode = eRunMode.eAdmin Then
                CreateConnectorMenu()
            ElseIf eLaunchMode = eRunMode.eClient Then
                CreateReportManagerMenu()
            End If
			CreateBackstageView()

            MainMenu1.Visible = False

			If lstExplore.SelectedItems.Count > 0 Then
				' Shows the context menu for the first selected item, using the object resolved
				' from its Tag.
				ShowContextMenu(GetBrowseableObjectFromTag(lstExplore.SelectedItems(0).Tag, True), Nothing, False)
			End If

        End If

        ' Not guarded by RibbonBuilt, so the menu bar is moved up on each activation while it is
        ' visible.
        If IsRibbonAsOpposedToOldToolbarInUse() Then
            If CommandBars.ActiveMenuBar IsNot Nothing Then
                If CommandBars.ActiveMenuBar.Visible Then
                    MoveMenuUp()
                End If
            End If
        End If

		If Mode = enumModes.ePropertyView Then
			moLastSelectedO = moIxsaNixRootNode
			ShowProperties(moIxsaNixRootNode)
			HideAllMenus(False, False, mnuWindow.Name, mnuWCascade.Name, mnuWTileH.Name, mnuWTileV.Name)
		End If

		Dim objPersist As New ListViewSelectionPersister(lstExplore)
		
		Exit Sub
LocalError: 
		' Retry resumes the failing statement; any other answer falls through to clearing the
		' status bar.
		If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False) = MsgBoxResult.Retry Then Resume
		
		
		status("", False, False, False) 'Clear Status Bar
	End Sub

	Private Function GetIxsaNixAdminFormsInMemory() As Short
		Dim oFrm As Form
		For	Each oFrm In My.Application.OpenForms
			' Matches by form Name, so each open instance counts; the result stays 0 when none are
			' open.
			If oFrm.Name = "frmIxsaNixAdmin" Then GetIxsaNixAdminFormsInMemory += 1
		Next oFrm
	End Function

	Private Sub frmIxsaNixAdmin_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Modifier flags sit above bit 16, so dividing by &H10000 turns Shift, Control and Alt
		' into 1, 2 and 4.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = Keys.F1 Then
			modIxsaNixAdmin.OpenHelpTopic("", Nothing, mstrLastSelObjectType, mobjLastSelObject)
		End If
		
	End Sub

	Private Sub OpenLoadingCover()
		gCoverPanel = New Panel
		With gCoverPanel
			.BackColor = SystemColors.ControlDark
			.Dock = DockStyle.Fill
			Me.Controls.Add(gCoverPanel)
			' Brings the fill-docked panel to the front so it hides the other controls until
			' CloseLoadingCover removes it.
			.BringToFront()
		End With
	End Sub
	Public Sub CloseLoadingCover()
        Me.Controls.Remove(gCoverPanel)
        If gCoverPanel IsNot Nothing Then gCoverPanel.Dispose()
	End Sub

End Class
