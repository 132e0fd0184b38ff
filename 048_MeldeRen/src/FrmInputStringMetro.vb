' Shows a modal dialog that asks for one text value and hands it to the caller through InputValue
' once the dialog closes with OK. The constructor fills the hosted input control. Load then wires
' its buttons and keys to this form's handlers, copies the description into the title and focuses
' the box. Both the OK button and the Enter key go through the same check, which rejects blank
' input and names that would make the combined reporting-trees path too long.
Imports System.Windows.Controls.TextChangedEventArgs
Imports System.Windows.Input
Public Class frmInputStringMetro
	Public ReadOnly Property InputValue() As String
		Get
			Return inputString.txtInput.Text
		End Get
	End Property
	Public Sub New(Optional ByVal Description As String = "", Optional ByVal DefaultValue As String = "")
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.
		inputString.txtInput.MaxLength = 190
		inputString.lblDescription.Content = Description
		inputString.txtInput.Text = DefaultValue
	End Sub

	Private Sub frmInputString_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		inputString.UpdateLayout()
	End Sub

	Private Sub frmInputString_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		ShowHelpFile()
	End Sub

	Private Sub frmInputString_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		AddHandler inputString.btnOK.Click, AddressOf btnOK_Click
		AddHandler inputString.btnCancel.Click, AddressOf btnCancel_Click
		AddHandler inputString.txtInput.TextChanged, AddressOf txtInputString_TextChanged
		AddHandler inputString.txtInput.KeyUp, AddressOf txtInputString_KeyUp
		Me.Text = inputString.lblDescription.Content
		' Selecting the prefilled default lets the first keystroke replace it.
		inputString.txtInput.SelectAll()
		inputString.txtInput.Focus()
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' Input that is only whitespace counts as empty, and the dialog stays open.
		If inputString.txtInput.Text.Trim.Length <= 0 Then
			AppInfoMessage(GetResValue("PLEASE_ENTER_A_VALUE_FRMINPUTSTRING_BTNOK_CLICK", "Please enter a value!"), GetResValue("ENTER_NAME_FRMINPUTSTRING_BTNOK_CLICK", "Enter Name"))
		ElseIf (GetReportingTreesPath.Length + inputString.txtInput.Text.Length > 260) Or (GetReportingTreesPath.Length > 248) Then
			AppInfoMessage(GetResValue("THE_SPECIFIED_PATH_FRMINPUTSTRING_BTNOK_CLICK", "The specified path, file name or both are too long. The fully qualified file name must be less than 260 characters, and the directory name must be less than 248 characters."), GetResValue("FILE_NAME_TOO_LONG_FRMINPUTSTRING_BTNOK_CLICK", "File Name too long"))
		Else
			' A modal caller sees OK here. Cancel closes without setting DialogResult, so
			' ShowDialog returns Cancel.
			Me.DialogResult = Windows.Forms.DialogResult.OK
			Me.Close()
		End If
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.Close()
	End Sub

	Private Sub txtInputString_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
	End Sub

	Private Sub txtInputString_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
		If e.Key = Key.Enter Then
			' Routes Enter through the same validation as the OK button.
			btnOK_Click(sender, e)
		End If
	End Sub
End Class
