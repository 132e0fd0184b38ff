''' <summary>
''' Gives a panel a one-pixel border made from four thin child panels placed along its edges. The
''' Resize handler moves and sizes them again whenever the panel changes size. NoBorder shows or
''' hides all four at once, and BorderColor sets their back colour, with a green default.
''' </summary>
Friend Class MetroStylePanel
    Inherits Panel

    Private mclrBorderColor As Color
    Private mpnlTopBorder As Panel
    Private mpnlBottomBorder As Panel
    Private mpnlLeftBorder As Panel
    Private mpnlRightBorder As Panel
    Private mblnNoBorder As Boolean

    ''' <summary>
    ''' The border panels are first placed using the panel's default size and are added to Controls
    ''' before NoBorder and BorderColor are set, since both setters use all four panels.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'create borders
        'add to this control
        mpnlTopBorder = New Panel()
        mpnlTopBorder.Top = 0
        mpnlTopBorder.Height = 1
        mpnlTopBorder.Left = 0
        mpnlTopBorder.Width = Me.Width


        mpnlBottomBorder = New Panel()
        ' The bottom border sits on the last pixel row, so a panel 100 high puts it at Top 99.
        mpnlBottomBorder.Top = Me.Height - 1
        mpnlBottomBorder.Height = 1
        mpnlBottomBorder.Left = 0
        mpnlBottomBorder.Width = Me.Width

        mpnlLeftBorder = New Panel()
        mpnlLeftBorder.Top = 0
        mpnlLeftBorder.Height = Me.Height
        mpnlLeftBorder.Left = 0
        mpnlLeftBorder.Width = 1

        mpnlRightBorder = New Panel()
        mpnlRightBorder.Top = 0
        mpnlRightBorder.Height = Me.Height
        mpnlRightBorder.Left = Me.Width - 1
        mpnlRightBorder.Width = 1

        Me.Controls.Add(mpnlTopBorder)
        Me.Controls.Add(mpnlBottomBorder)
        Me.Controls.Add(mpnlLeftBorder)
        Me.Controls.Add(mpnlRightBorder)

        Me.NoBorder = False

        Me.BorderColor = Color.FromArgb(0, 192, 0)
    End Sub

    Public Property NoBorder As Boolean
        Get
            Return Me.mblnNoBorder
        End Get
        Set(value As Boolean)
            Me.mblnNoBorder = value
            Me.mpnlTopBorder.Visible = Not value
            Me.mpnlBottomBorder.Visible = Not value
            Me.mpnlLeftBorder.Visible = Not value
            Me.mpnlRightBorder.Visible = Not value
            ' Refresh repaints at once, so the change shows even while no other layout change is
            ' pending.
            Me.Refresh()
        End Set
    End Property
    Public Property BorderColor As Color
        Get
            Return Me.mclrBorderColor
        End Get
        Set(value As Color)
            Me.mclrBorderColor = value
            Me.mpnlTopBorder.BackColor = value
            Me.mpnlBottomBorder.BackColor = value
            Me.mpnlLeftBorder.BackColor = value
            Me.mpnlRightBorder.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Repeats the constructor's layout with the new size, so a panel 200 wide gets its right
    ''' border at Left 199 and a top border 200 long.
    ''' </summary>
    Private Sub MetroStylePanel_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        mpnlTopBorder.Top = 0
        mpnlTopBorder.Height = 1
        mpnlTopBorder.Left = 0
        mpnlTopBorder.Width = Me.Width
        mpnlBottomBorder.Top = Me.Height - 1
        mpnlBottomBorder.Height = 1
        mpnlBottomBorder.Left = 0
        mpnlBottomBorder.Width = Me.Width
        mpnlLeftBorder.Top = 0
        mpnlLeftBorder.Height = Me.Height
        mpnlLeftBorder.Left = 0
        mpnlLeftBorder.Width = 1
        mpnlRightBorder.Top = 0
        mpnlRightBorder.Height = Me.Height
        mpnlRightBorder.Left = Me.Width - 1
        mpnlRightBorder.Width = 1
    End Sub
End Class
