Imports System.Runtime.InteropServices

Partial Class MetroStyleNotificationPanel
    Inherits System.Windows.Forms.UserControl

    Friend Enum SlideStates
        SlidedIn = 1
        SlidedOut = 2
    End Enum

    ''' <summary>
    ''' A value of -1 means not captured yet. SlideOut records the full height and top on its first
    ''' run only, and SlideIn grows back to that height.
    ''' </summary>
    Dim mintOrigHeight As Integer = -1 'Height when slided in 
    Dim mintOrigTop As Integer = -1 'Absolute co-ordinates when slidein

    ''' <summary>
    ''' HideCaret acts on the caret owned by the given window, so it is called from GotFocus.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function HideCaret(haxHand As IntPtr) As Boolean

    End Function

    ''' <summary>
    ''' Hides the text box caret.
    ''' </summary>
    Private Sub HideTheCaret()
        HideCaret(txtErrorText.Handle)
    End Sub

    ''' <summary>
    ''' Current State  
    ''' </summary>
    Private _SlideState As SlideStates

    ''' <summary>
    ''' Each slide loop checks its own stop flag at every step. Starting the opposite slide sets
    ''' that flag, so a slide that is pumping DoEvents can be cut short.
    ''' </summary>
    Private _SlideInStop As Boolean
    Private Property SlideInStop() As Boolean
        Get
            Return _SlideInStop
        End Get
        Set(ByVal value As Boolean)
            _SlideInStop = value
        End Set
    End Property

    Private _SlideoutStop As Boolean
    Private Property SlideoutStop() As Boolean
        Get
            Return _SlideoutStop
        End Get
        Set(ByVal value As Boolean)
            _SlideoutStop = value
        End Set
    End Property


    Private Property SlideState() As SlideStates
        Get
            Return _SlideState
        End Get
        Set(ByVal value As SlideStates)
            _SlideState = value
        End Set
    End Property

    Friend Function GetSlideState() As SlideStates
        Return SlideState
    End Function

    ''' <summary>
    ''' Gets the (maximum) height of this control. 
    ''' </summary>
    Private Property OrigHeight() As Integer
        Get
            Return mintOrigHeight
        End Get
        Set(ByVal value As Integer)
            mintOrigHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the top position of this control when slided in. 
    ''' </summary>
    Friend Property OrigTop() As Integer
        Get
            Return mintOrigTop
        End Get
        Set(ByVal value As Integer)
            mintOrigTop = value
        End Set
    End Property

    ''' <summary>
    ''' Notification heading to show
    ''' </summary>
    ''' <value>Heading to show</value>
    ''' <returns>Current heading</returns>
    Public Property ErrorHeading() As String
        Get
            Return lblErrorHeading.Text
        End Get
        Set
            lblErrorHeading.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Notification text to show 
    ''' </summary>
    ''' <value>Text to show</value>
    ''' <returns>Text shown</returns>
    Public Property ErrorText() As String
        Get
            Return txtErrorText.Text
        End Get
        Set
            txtErrorText.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the vertical scrollbar based on whether the text would fit in the current size of the box 
    ''' without scrolling.  It turns out, the code below tends to underestimate the free space in the box.
    ''' Therefore, AutoSized boxes still get a scroll bar, but since the underlining range is now properly
    ''' sized, this is not a real problem.  
    ''' </summary>
    Private Sub SetScrollbars()

        ' This is the allowance in pixels for the scroll bar and border: 10 normally, 14 with a 3D
        ' border.
        Dim VScroll As Integer = 10
        Dim NeedsVScroll As Boolean = False


        If txtErrorText.BorderStyle = BorderStyle.Fixed3D Then VScroll = 14


        Using g As Graphics = txtErrorText.CreateGraphics

            ' Fetch with and height required to actually display everything.
            Dim SizeRequired As SizeF = g.MeasureString(txtErrorText.Text, txtErrorText.Font, txtErrorText.Bounds.Width - VScroll)
            ' A trailing newline starts an empty last line, so one extra line height, measured
            ' from "A", is added for it.
            If txtErrorText.Text.EndsWith(Environment.NewLine) Then
                SizeRequired.Height += g.MeasureString("A", txtErrorText.Font).Height
            End If

            ' Example: a measured height of 80.2 rounds up to 81. In a 95-pixel box with an
            ' allowance of 10, 81 is less than 85, so no scroll bar is shown. Equality counts as
            ' needing one.
            NeedsVScroll = Math.Ceiling(SizeRequired.Height) >= txtErrorText.Height - VScroll

            txtErrorText.ScrollBars = If(NeedsVScroll, ScrollBars.Vertical, ScrollBars.None)

        End Using

    End Sub

    ''' <summary>
    ''' Slides the notification back in view with a lovely slide (may go weird when resized bigger than screen!)
    ''' </summary>
    Public Sub SlideIn()

        ' If SlideOut has never run, the state is 0, which is neither value, and OrigHeight is -1.
        ' The loop then does nothing and only the state changes.
        If SlideState = SlideStates.SlidedIn Then Exit Sub 'Already slided in, don't do anything.

        'Restore...
        Me.Visible = True
        Me.BringToFront()

        SlideInStop = False
        SlideoutStop = True 'Do this so that if I get slided out, I'm not stopped halfway through from that event.

        ' Each step adds 10 to Height and moves Top up 10. The last step sets OrigHeight and
        ' moves Top up by the remainder: going from 0 to 132 takes 14 steps, and the last one adds 2.
        While Me.Height < OrigHeight
            If SlideInStop Then Exit While
            'Nice slide out effect...
            If Me.Height + 10 > OrigHeight Then
                Me.Top -= OrigHeight - Me.Height
                Me.Height = OrigHeight
            Else
                Me.Height += 10
                Me.Top -= 10
            End If
            ' Between steps, DoEvents lets clicks run, so SlideOut can execute inside this loop
            ' and set SlideInStop.
            Application.DoEvents()
            System.Threading.Thread.Sleep(25)
        End While

        'First of all figure out if we will need a scroll bar and if so make sure it is visible (including figure out the height requirement to
        'make sure the text is really visible and if not make sure we show the scroll bar - this problem happens at high DPI where line spacings bigger to fit the text
        'and vb.net padding sizes estimate smaller for text boxes than actually requirred at high DPI.
        SetScrollbars()

        'Update the state...
        SlideState = SlideStates.SlidedIn

    End Sub

    ''' <summary>
    ''' Slides the form into hiding
    ''' </summary>
    Public Sub SlideOut(Optional noDoEvents As Boolean = False)
        ' Setting SlideInStop makes any slide-in that is running further up the stack via DoEvents
        ' stop at its next step.
        If SlideState <> SlideStates.SlidedOut Then

            SlideInStop = True : SlideoutStop = False
            If OrigHeight = -1 Then
                OrigHeight = Me.Height
                OrigTop = Me.Top
            End If

            Do While Me.Height > 0

                If SlideoutStop Then Exit Do

                'Nice slide up effect.
                If Me.Height - 10 < 0 Then
                    ' The final step moves Top by the remaining height rather than 10. For
                    ' example, a height of 2 moves Top down 2.
                    Me.Top += 10 + (Me.Height - 10)
                    Me.Height = 0
                Else
                    Me.Height -= 10
                    Me.Top += 10
                End If

                ' With noDoEvents, the panel collapses in one pass with no repaint or delay
                ' between steps.
                If Not noDoEvents Then
                    ' noDoEvents skips this when calling from Dispose method or from code running on different thread (i.e. AddIn_OnStartupComplete event handler)
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(25)
                End If

            Loop

            'Update the state...
            If Not SlideoutStop Then SlideState = SlideStates.SlidedOut

        End If
    End Sub

    ''' <summary>
    ''' Common all slide out routine
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        SlideOut()

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles pbX.Click
        SlideOut()
    End Sub

    Public Sub New()


        ' This call is required by the Windows Form Designer.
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
