' Shows an error heading and message in a panel that collapses by shrinking its height in 10-pixel
' steps while moving its top down, so the bottom edge stays put. It reopens by reversing those
' steps. SlideOut stores the current height and top before collapsing, and SlideIn grows back to
' that stored height, so SlideIn only animates after a SlideOut. SlideState starts unset, so the
' first call of either method runs. Both close controls collapse the panel, and the text box's
' caret is hidden whenever it gets focus.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

Friend Class MetroStyleErrorPanel

    ''' <summary>
    ''' Win32 call that hides the caret of the given window, so the message box shows no blinking
    ''' cursor.
    ''' </summary>
    Private Declare Function HideCaret Lib "user32.dll" (ByVal hWnd As IntPtr) As Boolean
    Private Sub HideTheCaret()
        HideCaret(txtErrorText.Handle)
    End Sub

    Friend Enum SlideStates
        SlidedIn = 1
        SlidedOut = 2
    End Enum

    ''' <summary>
    ''' Stays -1 until the first SlideOut stores a real height; while it is -1 the SlideIn loop
    ''' never runs.
    ''' </summary>
    Private mintOrigHeight As Integer = -1
    Private mintOrigTop As Integer = -1
    Private scrollWasActive As Boolean = False

    Private Property SlideState() As SlideStates
    Friend Function GetSlideState() As SlideStates
        Return SlideState
    End Function

    Private Property OrigHeight() As Integer
        Get
            Return mintOrigHeight
        End Get
        Set(ByVal value As Integer)
            mintOrigHeight = value
        End Set
    End Property

    Friend Property OrigTop() As Integer
        Get
            Return mintOrigTop
        End Get
        Set(ByVal value As Integer)
            mintOrigTop = value
        End Set
    End Property


    Public Property ErrorHeading() As String
        Get
            Return lblErrorHeading.Text
        End Get
        Set(ByVal value As String)
            lblErrorHeading.Text = value
        End Set
    End Property

    Public Property ErrorText() As String
        Get
            Return txtErrorText.Text
        End Get
        Set(ByVal value As String)
            txtErrorText.Text = value
        End Set
    End Property


    ''' <summary>
    ''' Border allowance in pixels: 14 for a Fixed3D border, else 10. The setter discards its value.
    ''' </summary>
    Private Property Padding() As Integer
        Get
            If txtErrorText.BorderStyle <> BorderStyle.Fixed3D Then
                Return If(txtErrorText.BorderStyle <> BorderStyle.Fixed3D, 10, 14)
            End If
            Return 14
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Private Sub SetScrollbars()
        Dim scrollActive As Boolean = False
        Using g As Graphics = txtErrorText.CreateGraphics()
            Dim size As SizeF = g.MeasureString(txtErrorText.Text, txtErrorText.Font, _
                                                txtErrorText.Bounds.Width - Padding)
            ' MeasureString gives no height for a trailing line break, so one line's height is
            ' added to count the empty last line.
            If txtErrorText.Text.EndsWith(Environment.NewLine) Then
                size.Height += g.MeasureString("A", txtErrorText.Font).Height
            End If

            ' For example, with a Fixed3D border and a 100-pixel-high box, the scrollbar appears
            ' once the measured height rounds up to 86 or more.
            scrollActive = Math.Ceiling(size.Height) >= txtErrorText.Height - Padding
            txtErrorText.ScrollBars = If(scrollActive, ScrollBars.Vertical,
                                         ScrollBars.None)
        End Using
    End Sub

    Public Sub SlideIn()
        If SlideState <> SlideStates.SlidedIn Then
            Visible = True
            BringToFront()
            While Height < OrigHeight
                ' The last step is clipped so Height lands exactly on OrigHeight; going from 0
                ' toward 25, the heights are 10, 20, then 25.
                If Height + 10 > OrigHeight Then
                    Top -= (OrigHeight - Height)
                    Height = OrigHeight
                Else
                    Height += 10
                    Top -= 10
                End If
                ' DoEvents repaints between steps and the 25 ms sleep sets the pace; the caller is
                ' held until the animation ends.
                Application.DoEvents()
                Thread.Sleep(25)
            End While
            SetScrollbars()
            SlideState = SlideStates.SlidedIn
        End If
    End Sub

    ''' <summary>
    ''' Collapses the Error Panel
    ''' </summary>
    ''' <param name="noDoEvents">if True, AppliCation.DoEvents is not called. This is because
    ''' if called via LastPanMouseMove callstack, then calling Application.DoEvents leads 
    ''' indirectly into a call of LastPanMouseMove which than re-expands the Error panel...this
    ''' then throws off the animation here. So only skip the DoEvents if called from the 
    ''' LastPanMouseMove call-stack.
    ''' </param>
    Public Sub SlideOut(Optional noDoEvents As Boolean = False)
        If SlideState <> SlideStates.SlidedOut Then
            OrigHeight = Height
            OrigTop = Top
            While Height > 0
                If Height - 10 < 0 Then
                    ' Moves Top down by the remaining Height; from 25 the heights go 15, 5, then
                    ' 0.
                    Top += (10 + (Height - 10))
                    Height = 0
                Else
                    Height -= 10
                    Top += 10
                End If
                If Not noDoEvents Then
                    Application.DoEvents()
                    Thread.Sleep(25)
                End If
            End While

            If scrollWasActive Then
                Top += Padding
            End If
            SlideState = SlideStates.SlidedOut
        End If
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        SlideOut()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles pbX.Click
        SlideOut()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub txtErrorText_GotFocus(sender As Object, e As EventArgs) Handles txtErrorText.GotFocus
        HideTheCaret()
    End Sub

    Private Sub pbX_MouseEnter(sender As Object, e As EventArgs) Handles pbX.MouseEnter
        pbX.Image = My.Resources.greyX
    End Sub

    Private Sub pbX_MouseLeave(sender As Object, e As EventArgs) Handles pbX.MouseLeave
        pbX.Image = My.Resources.lightGreyX
    End Sub
End Class
