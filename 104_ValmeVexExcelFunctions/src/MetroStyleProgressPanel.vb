''' <summary>
''' Shows a heading, a status line and a progress bar in a panel that can slide down out of view and
''' back. SlideOut shrinks the height in 10-pixel steps while moving Top down by the same amount, so
''' the bottom edge stays put. On its first call it records the starting height and top. SlideIn
''' grows the panel back to that height. Both loops run on the UI thread and call DoEvents, so a
''' call to one can begin while the other is running. Each call sets the other's stop flag, and that
''' flag ends the running loop.
''' </summary>
Friend Class MetroStyleProgressPanel
    Inherits UserControl

#Region " Private Variables "
    Friend Enum SlideStates
        SlidedIn = 1
        SlidedOut = 2
    End Enum

    ''' <summary>
    ''' -1 means the size has not been recorded yet, and SlideOut checks for that value before
    ''' storing the first height and top.
    ''' </summary>
    Private mintOrigHeight As Integer = -1
    Private mintOrigTop As Integer = -1
    Private helpers As New GeneralHelperFunctions


#End Region

#Region " Private Properties "
    Private Property SlideState As SlideStates
    Private Property SlideInStop As Boolean
    Private Property SlideoutStop As Boolean
#End Region


#Region "Friend Functions "
    Friend Function GetSlideState() As SlideStates
        Return Me.SlideState
    End Function

    Private Property OrigHeight As Integer
        Get
            Return Me.mintOrigHeight
        End Get
        Set
            Me.mintOrigHeight = value
        End Set
    End Property

    Friend Property OrigTop As Integer
        Get
            Return Me.mintOrigTop
        End Get
        Set
            Me.mintOrigTop = value
        End Set
    End Property

#End Region

#Region " Public Functions "

    Public Property ProgressHeader As String
        Get
            Return Me.lblProgressHeading.Text
        End Get
        Set(value As String)
            Me.lblProgressHeading.Text = value
            helpers.labelWidth(lblProgressHeading, 10)
        End Set
    End Property
    Public Property ProgressHeaderTextColor As Color
        Get
            Return Me.lblProgressHeading.ForeColor
        End Get
        Set(value As Color)
            Me.lblProgressHeading.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Values outside 0 to 100 are clamped before they reach the bar, so 150 is stored as 100 and
    ''' -5 as 0.
    ''' </summary>
    Public Property ProgressPercent As Integer
        Get
            Return Me.pgbProgress.Value
        End Get
        Set(value As Integer)
            If value < 0 Then
                Me.pgbProgress.Value = 0
            ElseIf value > 100 Then
                Me.pgbProgress.Value = 100
            Else
                Me.pgbProgress.Value = value
            End If

        End Set
    End Property

    Public Property ProgressStatus As String
        Get
            Return Me.lblProgressStatus.Text
        End Get
        Set(value As String)
            Me.lblProgressStatus.Text = value
        End Set
    End Property
    Public Property ProgressStatusTextColor As Color
        Get
            Return Me.lblProgressStatus.ForeColor
        End Get
        Set(value As Color)
            Me.lblProgressStatus.ForeColor = value
        End Set
    End Property

    Public Property ProgressStyle As ProgressBarStyle
        Get
            Return Me.pgbProgress.Style
        End Get
        Set(value As ProgressBarStyle)
            Me.pgbProgress.Style = value
        End Set
    End Property

#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region " Public Routines "
    Public Sub SlideIn()
        If Me.SlideState <> SlideStates.SlidedIn Then
            Me.SlideInStop = False
            Me.SlideoutStop = True
            While Me.Height < OrigHeight And Me.SlideInStop = False
                ' The last step only adds what remains. For example, with OrigHeight 95 and a
                ' height of 90, Top moves up 5 and the height becomes 95.
                If Me.Height + 10 > OrigHeight Then
                    Me.Top = Me.Top - (OrigHeight - Me.Height)
                    Me.Height = OrigHeight
                Else
                    Me.Height = Me.Height + 10
                    Me.Top = Me.Top - 10
                End If

                ' DoEvents lets the panel repaint between steps and lets other events run,
                ' including a SlideOut call that sets SlideInStop and ends this loop.
                Application.DoEvents()
                Threading.Thread.Sleep(25)
            End While
            Me.SlideState = SlideStates.SlidedIn
        End If
    End Sub

    Public Sub SlideOut(Optional noDoEvents As Boolean = False)
        If Me.SlideState <> SlideStates.SlidedOut Then
            Me.SlideInStop = True
            Me.SlideoutStop = False


            ' The height and top are captured only on the first slide out, so later slides return
            ' to the size the panel had before it was first hidden.
            If OrigHeight = -1 Then
                OrigHeight = Me.Height
                OrigTop = Me.Top
            End If
            While Me.Height > 0 And Me.SlideoutStop = False
                ' The last step takes the exact remainder. For example, at height 7, Top moves
                ' down 7 and the height becomes 0.
                If Me.Height - 10 < 0 Then
                    Me.Top = Me.Top + Me.Height
                    Me.Height = 0
                Else
                    Me.Height = Me.Height - 10
                    Me.Top = Me.Top + 10
                End If
                ' With noDoEvents set, the loop runs without pauses or repaints, so the panel
                ' collapses in one go.
                If noDoEvents = False Then
                    Application.DoEvents()
                    Threading.Thread.Sleep(25)
                End If
            End While
            ' If a SlideIn set SlideoutStop during DoEvents, the state is not marked as slid out.
            If Me.SlideoutStop = False Then Me.SlideState = SlideStates.SlidedOut
        End If

    End Sub
#End Region

End Class
