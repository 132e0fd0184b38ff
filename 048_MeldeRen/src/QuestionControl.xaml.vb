' Shows a question text with a Yes and a No button as a WPF user control and reports the answer
' through the YesClick and NoClick events. Pressing Enter in tbInput is treated the same as
' clicking Yes. On Loaded, the button captions are filled from GetResValue, which is passed a key
' and a default text. RemoveDefaultTheme and RunAnimation act on the control's own resource
' dictionary.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation


Partial Public Class QuestionControl
    Inherits System.Windows.Controls.UserControl

    Public Delegate Sub YesClickEventHandler()
    Public Event YesClick As YesClickEventHandler
    Public Delegate Sub NoClickEventHandler()
    Public Event NoClick As NoClickEventHandler

    ''' <summary>
    ''' Passes the control's dictionary to RemoveDefaultThemeFromDictionary, then assigns it back to
    ''' Resources.
    ''' </summary>
    Public Sub RemoveDefaultTheme()
        Dim mRes As ResourceDictionary = Me.Resources
        RemoveDefaultThemeFromDictionary(mRes)
        Me.Resources = mRes
    End Sub

    Public Sub AskQuestion(ByVal Question As String)
        tbMessage.Text = Question
    End Sub

    ''' <summary>
    ''' The key must name a Storyboard resource, or the cast fails.
    ''' </summary>
    Private Sub RunAnimation(ByVal Animation As String)
        CType(Me.Resources(Animation), Storyboard).Begin()
    End Sub

    Private Sub btnMessageOk_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnMessageOk.Click
        RaiseEvent YesClick()
    End Sub

    Private Sub btnMessageCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnMessageCancel.Click
        RaiseEvent NoClick()
    End Sub

    ''' <summary>
    ''' Enter goes through the same handler as the Yes button, so listeners only ever receive
    ''' YesClick, whichever way the user answers.
    ''' </summary>
    Private Sub tbInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles tbInput.KeyDown
        If e.Key = Key.Enter Then
            btnMessageOk_Click(btnMessageOk, New RoutedEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Each button and its filler button get the same caption text.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        btnMessageOk.Content = GetResValue("YES_QUESTIONCONTROL", "Yes")
        btnMessageOkFiller.Content = GetResValue("YES_QUESTIONCONTROL", "Yes")
        btnMessageCancel.Content = GetResValue("NO_QUESTIONCONTROL", "No")
        btnMessageCancelFiller.Content = GetResValue("NO_QUESTIONCONTROL", "No")
    End Sub
End Class
