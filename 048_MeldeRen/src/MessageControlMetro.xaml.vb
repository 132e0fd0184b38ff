Imports System.Windows.Controls


Public Class MessageControlMetro

    Public Sub RemoveDefaultTheme()
        modCommon.RemoveDefaultThemeFromDictionary(Me.Resources)
    End Sub

    ''' <summary>
    ''' Shows the text and plays the "GoMessageMode" storyboard.
    ''' </summary>
    Sub GoToMessageMode(ByVal Message As String)
        tbMessage.Text = Message
        RunAnimation("GoMessageMode")
    End Sub

    ''' <summary>
    ''' Prefills and focuses the input box before playing "GoInputMode"; DefaultValue clears any
    ''' earlier input.
    ''' </summary>
    Sub GoToInputMode(ByVal Message As String, Optional DefaultValue As String = "")
        tbMessage.Text = Message
        tbInput.Text = DefaultValue
        tbInput.Focus()
        RunAnimation("GoInputMode")
    End Sub

    Public ReadOnly Property tbInputText() As String
        Get
            Return tbInput.Text
        End Get
    End Property

    ''' <summary>
    ''' The storyboard is looked up by key in the control's own Resources; a missing key makes Begin
    ''' throw a NullReferenceException.
    ''' </summary>
    Private Sub RunAnimation(ByVal Animation As String)
        Dim animationStoryboard As System.Windows.Media.Animation.Storyboard
        animationStoryboard = DirectCast(Resources(Animation), System.Windows.Media.Animation.Storyboard)
        animationStoryboard.Begin()
    End Sub

    Private Sub btnMessageOk_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnMessageOk.Click
        ' OkClick always carries the input box text, even in message mode.
        RaiseEvent OkClick(tbInput.Text)
    End Sub

    Private Sub btnMessageCancel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnMessageCancel.Click
        RaiseEvent CancelClick()
    End Sub

    ''' <summary>
    ''' Enter goes through the same OK handler, so it raises OkClick exactly as a button click does.
    ''' </summary>
    Private Sub tbInput_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles tbInput.KeyDown
        If e.Key = System.Windows.Input.Key.Enter Then
            btnMessageOk_Click(btnMessageOk, New System.Windows.RoutedEventArgs)
        End If
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Button captions come from resources, with defaults used as fallback.
        btnMessageOk.Content = GetResValue("OK_MESSAGECONTROL", "OK")
        btnMessageCancel.Content = GetResValue("CANCEL_MESSAGECONTROL", "Cancel")
    End Sub

    Public Event OkClick(ByVal Input As String)
    Public Event CancelClick()
End Class
