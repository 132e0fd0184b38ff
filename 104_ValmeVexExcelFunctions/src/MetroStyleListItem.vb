''' <summary>
''' Provides a list row that shows text in a label, with an optional arrow picture to its left and
''' four border panels around it. Mouse events from the label and arrow go to the item's own
''' handlers or are raised again as item events, so a parent can treat the whole row as one control
''' for hover, enter, leave, click and drag. A press records the pointer position, and a later move
''' with a button held starts a copy drag of the DragData string. Colours, font and text are passed
''' on to the inner label and border panels.
''' </summary>
Friend Class MetroStyleListItem
    Inherits UserControl

#Region " Private Variables "

    Private mclrBorderColor As Color
    Private mclrTextColor As Color
    Private mstrDragData As String
    Private mclrRowMouseHoverColor As Color
    Private mptMouseDown As Point
#End Region

#Region " Constructors"
    ''' <summary>
    ''' ShowArrow shows the arrow picture with the image it already has and moves the label from x 4
    ''' to x 26 to make room for it.
    ''' </summary>
    Public Sub New(Optional ShowArrow As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()
        ' Both colours go through their properties so that the border panels and the label get the
        ' same green default.
        Me.BorderColor = Color.FromArgb(0, 192, 0)
        Me.TextColor = Color.FromArgb(0, 192, 0)
        ' With mnemonics off, an ampersand in the item text is shown as itself and does not
        ' underline the next letter.
        Me.lblItemText.UseMnemonic = False
        Me.pbArrow.Visible = ShowArrow
        If ShowArrow Then
            Me.lblItemText.Location = New Point(26, 3)
        Else
            Me.lblItemText.Location = New Point(4, 3)
        End If


        ' Add any initialization after the InitializeComponent() call.
        AddHandler Me.MouseDown, AddressOf itm_MouseDown
        AddHandler Me.MouseUp, AddressOf itm_MouseUp
        AddHandler Me.MouseMove, AddressOf itm_MouseMove
        AddHandler Me.lblItemText.MouseUp, AddressOf itm_MouseUp
        AddHandler Me.lblItemText.MouseMove, AddressOf itm_MouseMove
        AddHandler Me.lblItemText.MouseDown, AddressOf lbl_MouseDown
        AddHandler Me.lblItemText.MouseHover, AddressOf lbl_MouseHover
        AddHandler Me.lblItemText.MouseLeave, AddressOf lbl_MouseLeave
        AddHandler Me.lblItemText.MouseEnter, AddressOf lbl_MouseEnter
        AddHandler Me.lblItemText.Click, AddressOf lbl_Click
        AddHandler Me.pbArrow.MouseUp, AddressOf itm_MouseUp
        AddHandler Me.pbArrow.MouseDown, AddressOf lbl_MouseDown
        AddHandler Me.pbArrow.MouseMove, AddressOf itm_MouseMove
        AddHandler Me.pbArrow.MouseLeave, AddressOf lbl_MouseLeave
        AddHandler Me.pbArrow.MouseEnter, AddressOf lbl_MouseEnter
        AddHandler Me.pbArrow.Click, AddressOf lbl_Click
    End Sub

    ''' <summary>
    ''' This constructor always shows the arrow and takes its image from Arrow, then places the
    ''' label at x 26 as in the first constructor.
    ''' </summary>
    Public Sub New(Arrow As Arrow)

        ' This call is required by the designer.
        InitializeComponent()
        Me.BorderColor = Color.FromArgb(0, 192, 0)
        Me.TextColor = Color.FromArgb(0, 192, 0)
        Me.lblItemText.UseMnemonic = False
        Me.pbArrow.Visible = True

        Me.pbArrow.Image = GetArrowImage(Arrow)
        Me.lblItemText.Location = New Point(26, 3)


        ' Add any initialization after the InitializeComponent() call.
        AddHandler Me.MouseDown, AddressOf itm_MouseDown
        AddHandler Me.MouseUp, AddressOf itm_MouseUp
        AddHandler Me.MouseMove, AddressOf itm_MouseMove
        AddHandler Me.lblItemText.MouseUp, AddressOf itm_MouseUp
        AddHandler Me.lblItemText.MouseMove, AddressOf itm_MouseMove
        AddHandler Me.lblItemText.MouseDown, AddressOf lbl_MouseDown
        AddHandler Me.lblItemText.MouseHover, AddressOf lbl_MouseHover
        AddHandler Me.lblItemText.MouseLeave, AddressOf lbl_MouseLeave
        AddHandler Me.lblItemText.MouseEnter, AddressOf lbl_MouseEnter
        AddHandler Me.lblItemText.Click, AddressOf lbl_Click
        AddHandler Me.pbArrow.MouseUp, AddressOf itm_MouseUp
        AddHandler Me.pbArrow.MouseDown, AddressOf lbl_MouseDown
        AddHandler Me.pbArrow.MouseMove, AddressOf itm_MouseMove
        AddHandler Me.pbArrow.MouseLeave, AddressOf lbl_MouseLeave
        AddHandler Me.pbArrow.MouseEnter, AddressOf lbl_MouseEnter
        AddHandler Me.pbArrow.Click, AddressOf lbl_Click
    End Sub
#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Maps each Arrow value to one of four resource images, and a value of 0 gets the plain
    ''' ForwardArrow. A value that matches none of the cases returns Nothing, which leaves the
    ''' picture with no image.
    ''' </summary>
    Private Function GetArrowImage(Arrow As Arrow) As Image

        Dim imgReturn As Image = Nothing

        If CInt(Arrow) = 0 Then
            imgReturn = My.Resources.ForwardArrow
        ElseIf Arrow = Global.ValmeVex.ExcelFunctions.Arrow.BlackInverted Then
            imgReturn = My.Resources.ForwardArrowInvert
        ElseIf Arrow = Global.ValmeVex.ExcelFunctions.Arrow.Green Then
            imgReturn = My.Resources.ForwardArrowGreen
        ElseIf Arrow = Global.ValmeVex.ExcelFunctions.Arrow.GreenInverted Then
            imgReturn = My.Resources.ForwardArrowGreenInvert
        End If

        Return imgReturn

    End Function

    ''' <summary>
    ''' This overload only switches between the two black arrow images, and the overload below
    ''' covers all four.
    ''' </summary>
    Public Sub ChangeArrow(ByRef Invert As Boolean)
        If Invert Then
            Me.pbArrow.Image = My.Resources.ForwardArrowInvert
        Else
            Me.pbArrow.Image = My.Resources.ForwardArrow
        End If
    End Sub
    Public Sub ChangeArrow(Arrow As Arrow)
        Me.pbArrow.Image = GetArrowImage(Arrow)
    End Sub

    Public Sub itm_MouseDown(sender As Object, e As MouseEventArgs)

        Dim sender1 As MetroStyleListItem = DirectCast(sender, MetroStyleListItem)

        ' The press is only noted here, in screen coordinates so that the label and arrow serve
        ' as well; the drag starts in itm_MouseMove, so a press and release without moving stays
        ' a Click.
        mptMouseDown = Control.MousePosition

    End Sub
    Public Sub itm_MouseMove(sender As Object, e As MouseEventArgs)

        ' A drag starts on any mouse button held down, once the pointer has moved past the system
        ' drag size, whenever DragData is non-empty. DoDragDrop does not return until the drop
        ' ends, and the release it takes raises no Click.
        If e.Button <> MouseButtons.None AndAlso Not String.IsNullOrEmpty(Me.DragData) AndAlso
            (Math.Abs(Control.MousePosition.X - mptMouseDown.X) > SystemInformation.DragSize.Width \ 2 OrElse
             Math.Abs(Control.MousePosition.Y - mptMouseDown.Y) > SystemInformation.DragSize.Height \ 2) Then
            DoDragDrop(Me.DragData, DragDropEffects.Copy)
        End If

    End Sub
    Public Sub itm_MouseUp(sender As Object, e As MouseEventArgs)

        ' Only releases that come from the label or the arrow become a Click here. A release on
        ' the item's own surface goes through the control's normal click handling, so it is not
        ' raised twice.
        If (e.Button = MouseButtons.Left AndAlso sender IsNot Me) Then

            ' The MouseEventArgs object itself is passed on, so a Click handler can cast it back
            ' to read the button and position.
            Me.OnClick(CType(e, EventArgs))

            Return
        End If

    End Sub
    Public Sub lbl_MouseDown(sender As Object, e As MouseEventArgs)

        ' Raising MouseDown on the item lets a press on the label or arrow also be noted in
        ' itm_MouseDown as where a drag may start.
        Me.OnMouseDown(e)

    End Sub
    ''' <summary>
    ''' Hover, enter and leave on the label or arrow are raised again on the item, so a parent's
    ''' highlight handlers react to the whole row.
    ''' </summary>
    Public Sub lbl_MouseHover(sender As Object, e As EventArgs)
        Me.OnMouseHover(e)
    End Sub
    Public Sub lbl_MouseEnter(sender As Object, e As EventArgs)

        Me.OnMouseEnter(e)

    End Sub
    Public Sub lbl_MouseLeave(sender As Object, e As EventArgs)
        Me.OnMouseLeave(e)
    End Sub
    Public Sub lbl_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The colour is stored and also pushed to all four border panels, so the getter returns the
    ''' value last set.
    ''' </summary>
    Public Property BorderColor As Color
        Get
            Return Me.mclrBorderColor
        End Get
        Set(value As Color)
            Me.mclrBorderColor = value
            Me.pnlTopBorder.BackColor = value
            Me.pnlBottomBorder.BackColor = value
            Me.pnlLeftBorder.BackColor = value
            Me.pnlRightBorder.BackColor = value
        End Set
    End Property
    ''' <summary>
    ''' Hides the border panels without changing their colour, and no member here shows them again.
    ''' </summary>
    Public Sub HideBorder()
        Me.pnlTopBorder.Visible = False
        Me.pnlBottomBorder.Visible = False
        Me.pnlLeftBorder.Visible = False
        Me.pnlRightBorder.Visible = False
    End Sub
    Public Property TextColor As Color
        Get
            Return Me.mclrTextColor
        End Get
        Set(value As Color)
            Me.mclrTextColor = value
            Me.lblItemText.ForeColor = value
        End Set
    End Property
#End Region

#Region " Overridable Base Properties "
    ''' <summary>
    ''' The item's Font and Text are those of its label, so setting Text on the item changes what
    ''' the label shows.
    ''' </summary>
    Public Overrides Property Font As Font
        Get
            Return Me.lblItemText.Font
        End Get
        Set(value As Font)
            Me.lblItemText.Font = value
        End Set
    End Property
    Public Overrides Property Text As String
        Get
            Return Me.lblItemText.Text
        End Get
        Set(value As String)
            Me.lblItemText.Text = value
        End Set
    End Property
#End Region

#Region " Properties "
    Public Property Value As String

    ''' <summary>
    ''' A null or empty value turns dragging off, because itm_MouseMove checks it before calling
    ''' DoDragDrop.
    ''' </summary>
    Public Property DragData As String
        Get
            Return Me.mstrDragData
        End Get
        Set(value As String)
            Me.mstrDragData = value
        End Set
    End Property
#End Region


End Class
