' A selection dialog: the caller fills the list through BuildList, shows the form, and after it
' hides reads Cancelled, SelectedID and SelectedDesc. BuildList keeps the source data in the
' list's Tag, so OK can take the ID from that data when item-data keys are requested; otherwise
' the displayed text doubles as the ID. The form hides rather than closes, so its public fields
' stay readable afterwards.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Friend Class frmSelector
	Inherits System.Windows.Forms.Form
	
	Private mstrEntity As String
	Private blnUseItemDataKey As Boolean
	Public SelectedID As Object
	Public SelectedDesc As Object
	Public Cancelled As Boolean

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		Form_Initialize()
	End Sub
	
	Public WriteOnly Property Entity() As String
		Set(ByVal Value As String)
			mstrEntity = Value
		End Set
	End Property
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error GoTo ErrHandler
		
		' Clears both results so a caller never sees a previous pick after cancelling.
		SelectedID = vbNullString
		SelectedDesc = vbNullString
		Cancelled = True

		Me.Hide()
		Exit Sub
		
ErrHandler: 
		ShowReady(Me)
		If CommonEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), True) = MsgBoxResult.Retry Then
			Resume
			ShowBusy(Me)
		End If
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		On Error GoTo ErrHandler
		
		Cancelled = False
		
		' With no selection a message is shown and the form stays open; SelectedID keeps its old
		' value.
		If lstSelect.SelectedIndex = -1 Then
			With GLOB.AXLentAdmin
				MsgBox(.GetMessage("MAKE_SELECTION", mstrEntity), MsgBoxStyle.Information, .GetLabel("SELECT_ITEM"))
			End With
		Else
			If blnUseItemDataKey Then
				' The ID comes from the first dimension's second index (LBound + 1, so 1 for a
				' zero-based array), at the list position; a null value becomes "[Null]".
				SelectedID = MapNull(lstSelect.Tag(LBound(lstSelect.Tag, 1) + 1, lstSelect.SelectedIndex), "[Null]")
			Else
				SelectedID = VB6.GetItemString(lstSelect, lstSelect.SelectedIndex)
			End If
			SelectedDesc = VB6.GetItemString(lstSelect, lstSelect.SelectedIndex)
			Me.Hide()
		End If

		ShowReady(Me)
		Exit Sub

ErrHandler: 
		ShowReady(Me)
		If CommonEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), True) = MsgBoxResult.Retry Then
			Resume
			ShowBusy(Me)
		End If
	End Sub
	
	Public Sub BuildList(ByVal Data As Object, Optional ByVal UseItemData As Boolean = False)
		PopulatSimpleList(lstSelect, Data, UseItemData)
		' Must be stored because cmdOk_Click reads the keys back from Tag.
		lstSelect.Tag = Data
		blnUseItemDataKey = UseItemData
	End Sub
	
	Private Sub Form_Initialize()
		On Error Resume Next
		Me.Text = GLL("SELECT_OBJECT")
		' The hook attached here is detached in frmSelector_Load under the same conditions.
		If GSesh("DisableFormsToTaskBar") = False Then
			If IsBIEngine() Or IsBICore() Then
				If IsThisWinVistaOrLater() Then HookAttach()
			End If
		End If

	End Sub
	
	Private Sub frmSelector_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		cmdCancel.Text = GLL("PICKER_CMDCANCEL")
		If GSesh("DisableFormsToTaskBar") = False Then
			If IsBIEngine() Or IsBICore() Then
				If IsThisWinVistaOrLater() Then HookDetach()
			End If
		End If
		
		On Error GoTo 0
	End Sub
	
	Private Sub lstSelect_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelect.DoubleClick
		cmdOk_Click(cmdOk, New System.EventArgs())
	End Sub

	Private Sub frmSelector_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' Dividing KeyData by &H10000 moves the modifier bits down, so Shift gives 1, Ctrl 2 and
		' Alt 4.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		On Error GoTo ErrHandler
		
		ActionKeyCode(KeyCode, Shift, Me, "")
		Exit Sub

ErrHandler: 
		If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
			Resume
		End If
	End Sub
End Class
