' Runs a multi-step wizard dialog. The caller sets a step with Step_Renamed, shows the form, and
' after it hides reads Cancel and Previous to decide what happens next. Step_Renamed picks one of
' two frames and reconfigures the list columns, labels and buttons for each step. The button
' handlers only set those flags and hide the form. Load stacks the second frame over the first so
' both occupy the same spot.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Friend Class frmVIPConfig
	Inherits System.Windows.Forms.Form
    Public Cancel As Boolean

	''' <summary>
	''' Current step as set by Step_Renamed; cmdOk_Click uses it to refuse an empty choice on step
	''' 1.
	''' </summary>
	Private mlngStep As Integer
	Public Previous As Boolean
	
	Private Sub Command1_Click()
		
		
	End Sub
	
	Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
		
		Previous = True
		Me.Hide()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Cancel = True
        Me.Hide()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		
		If optNothing.Checked = True Then
			
			Cancel = True
			Me.Hide()
			Exit Sub
			
		ElseIf optSelect.Checked = True Then 
			
			Cancel = False
			Me.Hide()
			Exit Sub
			
		Else
			
			' With neither option checked, step 1 keeps the form open and shows a prompt, while
			' any other step closes as a non-cancel.
			Cancel = False
			
			If mlngStep = 1 Then
                MsgBox((modIxsaNixAdmin.GLOB.AXLentAdmin.GetLabel("REQ_MAKE_SELECTION", Nothing)), MsgBoxStyle.Information, "", "", 0)
			Else
				Me.Hide()
			End If
			
		End If
		
	End Sub
	
	
	Private Sub frmVIPConfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Previous = False
		
		fraStep2.Visible = False
		
		fraStep1.BorderStyle = 0
		fraStep2.BorderStyle = 0
		fraStep2.Top = fraStep1.Top
		' Sizes the form to the OK button's bottom edge plus a 500-twip margin, converting through
		' twips so the margin stays in VB6 units.
		Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdOk.Top) + VB6.PixelsToTwipsY(cmdOk.Height) + 500)
		
		CentreFormOnScreen(Me)
		
		
	End Sub
	
	
	Public Sub Step_Renamed(ByVal value As Integer)
		
		mlngStep = value
		
		fraStep2.Visible = (value = 2 Or value = 3 Or value = 5 Or value = 6)
		fraStep1.Visible = (value = 1 Or value = 4)
		picQuestion.Visible = value = 1
		' Back ends up visible only on steps 3 and 4, because the step 5 block below hides it
		' again.
		cmdBack.Visible = value > 2 And value <> 6
		
		If value = 3 Then
			
			lblFiles.Text = "Other Files and Settings"
			lstFiles.Columns.Item(1).Text = "Install"
			lstFiles.Columns.Item(1).Width = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lstFiles.Width) / 2) - 100)
			lstFiles.Columns.Item(2).Text = "To"
			lstFiles.Columns.Item(2).Width = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lstFiles.Width) / 2) - 100)
			
			' The higher index is removed first so that index 3 still refers to the intended
			' column afterwards.
			If lstFiles.Columns.Count > 4 Then
				lstFiles.Columns.RemoveAt(4)
			End If
			If lstFiles.Columns.Count > 3 Then
				lstFiles.Columns.RemoveAt(3)
			End If
			
		End If
		
		If value = 4 Then
			
			lblMessage.Text = (modIxsaNixAdmin.GLOB.AXLentAdmin.GetLabel("INSTALL_WIZ_READY", Nothing))
			optNothing.Visible = False
			optSelect.Visible = False
			
		End If
		
		
		If value = 5 Then
			
			lblFiles.Visible = False
			lstFiles.CheckBoxes = False
			lstFiles.Columns.Item(1).Text = "Install Information"
			lstFiles.Columns.Item(1).Width = VB6.TwipsToPixelsX(1 * (VB6.PixelsToTwipsX(lstFiles.Width) / 3) - 150)
			lstFiles.Columns.Item(2).Text = "Action"
			lstFiles.Columns.Item(2).Width = VB6.TwipsToPixelsX(1 * (VB6.PixelsToTwipsX(lstFiles.Width) / 3) - 150)
			lstFiles.Columns.Item(3).Text = "Status"
			lstFiles.Columns.Item(3).Width = VB6.TwipsToPixelsX(1 * (VB6.PixelsToTwipsX(lstFiles.Width) / 3) - 150)
			
			If lstFiles.Columns.Count > 4 Then
				lstFiles.Columns.RemoveAt(4)
			End If
			
			' Step 5 hides every button, so the form cannot be closed through its own buttons
			' while it shows status.
			cmdBack.Visible = False
			cmdCancel.Visible = False
			cmdOk.Visible = False
			
		End If
		
		If value = 6 Then
			
			lblFiles.Visible = True
			
			lblFiles.Text = modCommonResources.MsgHeadComplete
			lblMessage.Text = (modIxsaNixAdmin.GLOB.AXLentAdmin.GetLabel("INSTALL_WIZ_READY", Nothing))
			optNothing.Visible = False
			optSelect.Visible = False
			
			' Finish reuses cmdCancel, so closing the last step sets Cancel to True.
			cmdCancel.Text = "Finish"
			cmdCancel.Visible = True
			VB6.SetDefault(cmdCancel, True)
			
		End If
		
	End Sub
End Class
