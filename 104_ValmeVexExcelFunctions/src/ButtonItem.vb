' A user control that pairs a button with a heading label and a hint label, exposing their texts
' and the button's enabled state as properties. It re-raises the button's click as its own Clicked
' event. On load each text-bearing control goes through GetRealtext, and on every resize the hint
' label's width is capped relative to the control's width.
Imports System.ComponentModel

Public Class ButtonItem
    <Description("When the button is clicked")>
    Public Event Clicked As EventHandler
    Public initialheight As Integer

    <Description("Text on Button")>
    Public Property ButtonText As String
        Get
            Return btnClick.Text
        End Get
        Set(value As String)
            btnClick.Text = value
        End Set
    End Property
    <Description("Heading Text")>
    Public Property HeadingText As String
        Get
            Return lblHeading.Text
        End Get
        Set(value As String)
            lblHeading.Text = value
        End Set
    End Property
    <Description("Hint text")>
    Public Property HintText As String
        Get
            Return lblDescription.Text
        End Get
        Set(value As String)
            lblDescription.Text = value
        End Set
    End Property
    Public Property ButtonEnabled As Boolean
        Get
            Return btnClick.Enabled
        End Get
        Set(value As Boolean)
            btnClick.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Handles Load, so each of the three text-bearing controls is handed to GetRealtext once, and
    ''' the height at that moment is kept in initialheight.
    ''' </summary>
    Private Sub LoadTexts() Handles Me.Load
        Dim helper As New GeneralHelperFunctions
        helper.GetRealtext(lblHeading)
        helper.GetRealtext(lblDescription)
        helper.GetRealtext(btnClick)
        initialheight = Me.Height
    End Sub
    Private Sub resizing() Handles Me.Resize

    End Sub
    Private Sub cmdManageTrees_Click(sender As Object, e As EventArgs) Handles btnClick.Click
        ' Passes the inner button's sender along, so subscribers receive the button rather than
        ' this control as the sender.
        RaiseEvent Clicked(sender, e)
    End Sub
    ''' <summary>
    ''' A MaximumSize height of 0 means no height limit. For example, a 400-pixel-wide control with
    ''' lessWidth 100 caps the label at 300 pixels, so an AutoSize label wraps instead of widening.
    ''' </summary>
    Public Sub labelWidth(ByVal control As Control, ByVal lessWidth As UInt16)
        control.MaximumSize = New Size(Me.Width - lessWidth, 0)
    End Sub

    Private Sub ButtonItem_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        labelWidth(lblDescription, 100)
    End Sub

    Private Sub cmdManageTrees_MouseEnter(sender As Object, e As EventArgs) Handles btnClick.MouseEnter
        btnClick.ForeColor = Color.White
    End Sub

    Private Sub cmdManageTrees_MouseLeave(sender As Object, e As EventArgs) Handles btnClick.MouseLeave
        btnClick.ForeColor = Color.Black
    End Sub
End Class
