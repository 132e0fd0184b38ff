' Shows a question panel with a header, a message and two buttons, and raises YesClick or NoClick
' for the owner to handle. AskQuestion fills the texts and records whether the button captions
' differ from the English defaults. Loaded uses that record to decide whether to replace the
' captions with translated ones. Pressing Enter in tbInput counts as Yes.
Imports FenlaVan
Imports System.Windows.Media.Animation
Partial Public Class QuestionControlMetro

	Public Event YesClick()
	Public Event NoClick()

	Private customCaptions As Boolean

	Public Sub New()
		InitializeComponent()
	End Sub

	Public Sub RemoveDefaultTheme()
		RemoveDefaultThemeFromDictionary(Resources)
	End Sub

	Public Sub AskQuestion(ByVal Question As String, Optional ByVal Header As String = "", Optional ByVal YesButtonText As String = "Yes", Optional ByVal NoButtonText As String = "No")
		tbMessage.Text = Question
		tbHeader.Text = Header
		btnMessageOk.Content = YesButtonText
		btnMessageCancel.Content = NoButtonText
		' For example, AskQuestion("Delete?", , "Delete") sets this to True, so Loaded keeps
		' "Delete".
		customCaptions = YesButtonText <> "Yes" OrElse NoButtonText <> "No"
	End Sub

	Private Sub RunAnimation(ByVal Animation As String)
		' The key must name a Storyboard in Resources. A missing key yields Nothing, and Begin
		' then throws.
		CType(Me.Resources(Animation), Storyboard).Begin()
	End Sub

	Private Sub btnMessageOk_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnMessageOk.Click
		RaiseEvent YesClick()
	End Sub

	Private Sub btnMessageCancel_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnMessageCancel.Click
		RaiseEvent NoClick()
	End Sub

	Private Sub tbInput_KeyDown(sender As System.Object, e As System.Windows.Input.KeyEventArgs) Handles tbInput.KeyDown
		If e.Key = Windows.Input.Key.Enter Then
			' Calls the handler directly, so YesClick fires without a real button click.
			btnMessageOk_Click(btnMessageOk, New Windows.RoutedEventArgs)
		End If
	End Sub

	Private Sub UserControl_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
		' Loaded can fire again whenever the control re-enters the visual tree; captions set
		' earlier by AskQuestion with custom texts are kept, otherwise the translated defaults apply.
		If Not customCaptions Then
			btnMessageOk.Content = GetResValue("YES_QUESTIONCONTROL", "Yes")
			btnMessageCancel.Content = GetResValue("NO_QUESTIONCONTROL", "No")
		End If
	End Sub
End Class
