' Shows a message, optionally with a text input, and switches layout by starting a named
' storyboard kept in the control's resources. OK, from the button or Enter in the input, raises
' OkClick with the typed text, and Cancel raises CancelClick. Button captions are filled from
' resource lookups on load.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Animation

Public Class MessageControl

    Event OkClick(ByVal Input As String)
    Event CancelClick()

    Sub New()
        InitializeComponent()
    End Sub

    Public Sub RemoveDefaultTheme()
        RemoveDefaultThemeFromDictionary(Me.Resources)
    End Sub

    Public Sub GoToMessageMode(Message As String)
        tbMessage.Text = Message
        ' Clearing the input keeps text left from an earlier prompt out of the next OkClick.
        tbInput.Text = ""
        RunAnimation("GoMessageMode")
    End Sub

    Public Sub GoToInputMode(Message As String)
        tbMessage.Text = Message
        tbInput.Text = ""
        RunAnimation("GoInputMode")
    End Sub

    Private Sub RunAnimation(Animation As String)
        ' Fails if the key is missing or the resource is not a Storyboard.
        CType(Resources(Animation), Storyboard).Begin()
    End Sub

    Private Sub btnMessageOk_Click(sender As Object, e As RoutedEventArgs) Handles btnMessageOk.Click
        RaiseEvent OkClick(tbInput.Text)
    End Sub

    Private Sub btnMessageCancel_Click(sender As Object, e As RoutedEventArgs) Handles btnMessageCancel.Click
        RaiseEvent CancelClick()
    End Sub

    Private Sub tbInput_KeyDown(sender As Object, e As KeyEventArgs) Handles tbInput.KeyDown
        If e.Key = Key.Enter Then
            ' Enter reuses the OK handler, so both paths raise the same event.
            btnMessageOk_Click(btnMessageOk, New RoutedEventArgs)
        End If
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        btnMessageOk.Content = GetResValue("OK_MESSAGECONTROL", "OK")
        ' Each filler button gets the same caption as the button it matches.
        btnMessageOkFiller.Content = GetResValue("OK_MESSAGECONTROL", "OK")
        btnMessageCancel.Content = GetResValue("CANCEL_MESSAGECONTROL", "Cancel")
        btnMessageCancelFiller.Content = GetResValue("CANCEL_MESSAGECONTROL", "Cancel")
    End Sub

End Class
