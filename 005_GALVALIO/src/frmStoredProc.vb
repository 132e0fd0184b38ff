' Dialog that collects a stored procedure name and a comma-separated argument list, and previews
' the resulting call text as either box changes. OK and Cancel set the public Cancelled flag and
' only hide the form, so the form and its entered values stay available to the caller. Captions
' come from modResource.GRES, with English fallbacks, when the form loads. F1 help and error
' reporting go through Parent_Renamed.ParentForm, and both are skipped when that chain is Nothing.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Friend Class frmStoredProc
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Stays True until the form is first activated, so checkbox state changes made during setup do
	''' not resize the form.
	''' </summary>
	Private _loading As Object = True
	''' <summary>
	''' Cancel sets this to True and OK sets it to False; if the form is hidden any other way it
	''' keeps its last value.
	''' </summary>
	Public Cancelled As Boolean
	
	
	Public Parent_Renamed As CStoredProc
	
	Private Sub chkShowinstructions_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowinstructions.CheckStateChanged
		
		If _loading Then Exit Sub
		
		If chkShowinstructions.CheckState = System.Windows.Forms.CheckState.Checked Then
			' Works in twips: the form is widened to the tip box's right edge plus 200 twips, then
			' converted back to pixels.
			Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtTip.Left) + VB6.PixelsToTwipsX(txtTip.Width) + 200)
		Else
			' Narrows the form to 100 twips past the tip box's left edge, which hides the
			' instructions.
			Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtTip.Left) + 100)
		End If
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Cancelled = True
		Me.Hide()
		
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		
		Cancelled = False
		Me.Hide()
		
	End Sub
	
	Private Sub frmStoredProc_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Modifier keys sit above the low 16 bits of KeyData, so integer division by &H10000
		' leaves only them.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		On Error GoTo ErrHandler
		
		If KeyCode = System.Windows.Forms.Keys.F1 Then OpenHelp()
		
		Exit Sub
		
ErrHandler: 
		If Not Parent_Renamed Is Nothing Then
			If Not Parent_Renamed.ParentForm Is Nothing Then
				' A Retry answer re-runs the failing statement through Resume; any other answer
				' ends the handler with the error swallowed.
				If Parent_Renamed.ParentForm.EvdaviaErrorHandler(Err.Number, "GALVALIO", Err.Description, "", "", False) = MsgBoxResult.Retry Then
					Resume 
				End If
			End If
		End If
		
	End Sub
	
	Private Sub OpenHelp()
		
		If Not Parent_Renamed Is Nothing Then
			If Not Parent_Renamed.ParentForm Is Nothing Then
				Parent_Renamed.ParentForm.OpenHelpTopic("TOPICREFERENCE_CONTAINER_STOREDPROCEDURE")
			End If
		End If
		
	End Sub
	
	
	Private Sub frmStoredProc_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim lblTip As String
		
		Me.Text = modResource.GRES.GetValue("FORM_HEADER_TEXT_FRMSTOREDPROC", "Specify Stored Procedure Details", Nothing)
		lblName.Text = modResource.GRES.GetValue("LBL_STOREDPROCNAME", "Stored Procedure &Name:", Nothing)
		lblArguments.Text = modResource.GRES.GetValue("LBL_INPUTARGS", "Input Arguments:", Nothing)
		lblCallSyntax.Text = modResource.GRES.GetValue("LBL_CALLSYNTAX", "Call Syntax:", Nothing)
		chkShowinstructions.Text = modResource.GRES.GetValue("CHK_SHOWINSTR", "Show instructions", Nothing)
		lblTip = modResource.GRES.GetValue("LBLTIP", "1. Enter the name of the Database Stored Procedure \n\l\n\l2. Enter a comma delimited list of input parameters. This list \n\lmust match those expected by the Stored Procedure. e.g. \n\l1,3,'abc','01 Nov 2004'. Leave blank if the Stored Procedure \n\lexpects no arguments. \n\l\n\l3. Delimit Non-numeric arguments in the list with single \n\lquotation marks (e.g. 'abc'). \n\l\n\l4. Note : Use Pass Through Container Variables  to \n\ldynamically parameterise the Stored Procedure at report run \n\ltime. e.g. '@STARTDATE@','@ENDDATE@',@CUSTID@ \n\l\n\l(see help file for more details)", Nothing)
		' The "\n\l" marker, used in both the fallback and the resource value, becomes a CRLF line
		' break.
		lblTip = Replace(lblTip, "\n\l", vbCrLf)
		txtTip.Text = lblTip
		cmdOk.Text = modResource.GRES.GetValue("CMDOK", "OK", Nothing)
		cmdCancel.Text = modResource.GRES.GetValue("CMDCANCEL", "Cancel", Nothing)
		
	End Sub
	
	
	Private Sub txtArgs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtArgs.TextChanged
		SetCallSyntax()
	End Sub
	
	
	Private Sub txtName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged
		SetCallSyntax()
	End Sub
	
	Private Sub SetCallSyntax()
		Dim strArgs As String
		Dim strName As String
		
		strName = Trim(txtName.Text)
		strArgs = Trim(txtArgs.Text)
		
		' Only non-empty arguments are bracketed: "usp_X" with "1,'a'" gives "usp_X (1,'a')",
		' while empty arguments give "usp_X".
		If strArgs > "" Then
			strArgs = " (" & strArgs & ")"
		End If
		
		txtCallSyntax.Text = strName & strArgs
		
	End Sub
	
	Private Sub frmStoredProc_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		' Activated fires on every activation, but only the first one changes anything.
		_loading = False
	End Sub
End Class
