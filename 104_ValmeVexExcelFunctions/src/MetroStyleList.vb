''' <summary>
''' A vertical list control that stacks MetroStyleListItem rows inside pnlContainer and scrolls them
''' with a thumb, VerticalScrollBar1, that moves inside the track pnlScrollBar. AddRow and AddRow2
''' build each row from the current styling properties, place it at the running offset mintNextTop
''' and keep every row in mlstRows. The wheel, a click on the track and dragging the thumb only move
''' the thumb's Top. RepositionRowsToScroller then turns that position into a negative offset for
''' all rows. Row height, grid lines, colours and cursor are read when a row is added, so set them
''' before adding rows.
''' </summary>
Friend Class MetroStyleList

    ''' <summary>
    ''' Height given to each new row and used by GetTotalRowsHeight; changing it does not resize
    ''' rows already added.
    ''' </summary>
    Private mintRowHeight As Integer = 30
    ''' <summary>
    ''' Top for the next added row; it grows by row height minus 2, so with height 30 the rows sit
    ''' at 0, 28, 56 and each pair overlaps by 2 pixels.
    ''' </summary>
    Private mintNextTop As Integer = 0
    ''' <summary>
    ''' True from a mouse down on the thumb until its mouse up; only while it is set does mouse
    ''' movement drag the thumb.
    ''' </summary>
    Private mblnDragScroller As Boolean = False
    ''' <summary>
    ''' Rows in insertion order; GetRow indexes this list and repositioning stacks rows in this
    ''' order.
    ''' </summary>
    Private mlstRows As New List(Of MetroStyleListItem)

    Private mclrRowMouseHoverColor As Color
    Private mclrRowBackgroundColor As Color
    Private mclrRowBorderColor As Color
    Private mclrBorderColor As Color
    Private mclrRowTextColor As Color

    Private mblnNoBorder As Boolean
    Private mRowCursor As Cursor

    ''' <summary>
    ''' Arrow put back on a row when the mouse leaves it; ArrowInvertedImage is shown while the
    ''' mouse is over the row.
    ''' </summary>
    Private mArrowImage As Arrow
    Private mArrowInvertedImage As Arrow

    Public Sub New()
        InitializeComponent()

        ' set rows to use scroll bar by default

        UseScrollBar = True
        ' The track stays hidden until an added row extends below the bottom of the control.
        pnlScrollBar.Visible = False

        Me.RowBackgroundColor = Color.White
        Me.RowMouseHoverColor = Color.White

        Me.ScrollBarColor = Color.FromArgb(0, 192, 0)
        Me.RowBorderColor = Color.FromArgb(0, 192, 0)
        Me.RowTextColor = Color.FromArgb(0, 192, 0)

        Me.ArrowImage = Arrow.Black
        Me.ArrowInvertedImage = Arrow.BlackInverted

        AddHandler Me.MouseWheel, AddressOf Me.ME_MouseWheel
    End Sub

    ''' <summary>
    ''' A positive Delta (wheel turned away from the user) scrolls up; each event moves the thumb 5
    ''' pixels whatever the size of Delta.
    ''' </summary>
    Public Sub ME_MouseWheel(sender As Object, e As MouseEventArgs)

        If e.Delta > 0 Then

            ScrollUp()

        ElseIf e.Delta < 0 Then

            ScrollDown()

        End If

    End Sub

    Private Sub ScrollUp()

        ' Moves the thumb up 5 pixels and clamps it at 0; rows are repositioned even when the
        ' thumb was already at the top.
        If Me.VerticalScrollBar1.Top > 0 Then

            VerticalScrollBar1.Top -= 5

            If VerticalScrollBar1.Top < 0 Then
                VerticalScrollBar1.Top = 0
            End If
        End If

        RepositionRowsToScroller()

    End Sub

    Private Sub ScrollDown()

        ' Keeps the thumb's bottom inside the track: with track 200 and thumb 50, Top 148 becomes
        ' 153 and is clamped to 150.
        If VerticalScrollBar1.Top + VerticalScrollBar1.Height < pnlScrollBar.Height Then

            VerticalScrollBar1.Top += 5

            If VerticalScrollBar1.Top + VerticalScrollBar1.Height > pnlScrollBar.Height Then
                VerticalScrollBar1.Top = pnlScrollBar.Height - VerticalScrollBar1.Height
            End If
        End If

        RepositionRowsToScroller()

    End Sub

    ''' <summary>
    ''' Highlights the hovered row with white text and resets every other row, so at most one row
    ''' stays highlighted.
    ''' </summary>
    Public Sub Row_MouseHover(sender As Object, e As System.EventArgs)
        Dim hoverRow As MetroStyleListItem = CType(sender, MetroStyleListItem)
        hoverRow.BackColor = Me.RowMouseHoverColor
        hoverRow.TextColor = Color.White

        For Each row As MetroStyleListItem In mlstRows
            If row IsNot hoverRow Then
                row.BackColor = Me.RowBackgroundColor
                row.TextColor = Me.RowTextColor
            End If
        Next
    End Sub

    Public Sub Row_MouseEnter(sender As Object, e As System.EventArgs)
        Dim hoverRow As MetroStyleListItem = CType(sender, MetroStyleListItem)
        hoverRow.BackColor = Me.RowMouseHoverColor
        hoverRow.TextColor = Color.White
        ' Also switches to the inverted arrow, which Row_MouseLeave swaps back.
        hoverRow.ChangeArrow(mArrowInvertedImage)

        For Each row As MetroStyleListItem In mlstRows
            If row IsNot hoverRow Then
                row.BackColor = Me.RowBackgroundColor
                row.TextColor = Me.RowTextColor
            End If
        Next
    End Sub

    Public Sub Row_MouseLeave(sender As Object, e As System.EventArgs)
        Dim hoverRow As MetroStyleListItem = CType(sender, MetroStyleListItem)
        hoverRow.BackColor = Me.RowBackgroundColor
        hoverRow.TextColor = Me.RowTextColor
        hoverRow.ChangeArrow(mArrowImage)
        ' Passes the row's leave on as the list's own MouseLeave.
        Me.OnMouseLeave(e)
    End Sub

    Public Sub Row_Click(sender As Object, e As System.EventArgs)
        ' The clicked row becomes the sender of ItemSelected.
        RaiseEvent ItemSelected(CType(sender, MetroStyleListItem), e)
    End Sub

    Public Property NoBorder As Boolean
        Get
            Return mblnNoBorder
        End Get
        Set(value As Boolean)
            mblnNoBorder = value
            pnlContainer.NoBorder = value
        End Set
    End Property


    ''' <summary>
    ''' Read when a row is added: true gives the row RowBorderColor, false hides its border.
    ''' </summary>
    Public Property GridLines As Boolean

    ''' <summary>
    ''' Decides whether new rows leave room for the track and whether adding a row checks for
    ''' overflow.
    ''' </summary>
    Public Property UseScrollBar As Boolean

    Public Property BorderColor As Color
        Get
            Return mclrBorderColor
        End Get
        Set(value As Color)
            mclrBorderColor = value
            pnlContainer.BorderColor = value
        End Set
    End Property

    ''' <summary>
    ''' The colour setters only store values; rows already added pick up hover, background and text
    ''' colours when the mouse handlers next run, and border colour only when they are added.
    ''' </summary>
    Public Property RowMouseHoverColor As Color
        Get
            Return mclrRowMouseHoverColor
        End Get
        Set(value As Color)
            mclrRowMouseHoverColor = value
        End Set
    End Property

    Public Property RowBackgroundColor As Color
        Get
            Return mclrRowBackgroundColor
        End Get
        Set(value As Color)
            mclrRowBackgroundColor = value
        End Set
    End Property

    Public Property RowBorderColor As Color
        Get
            Return mclrRowBorderColor
        End Get
        Set(value As Color)
            mclrRowBorderColor = value
        End Set
    End Property

    Public Property RowTextColor As Color
        Get
            Return mclrRowTextColor
        End Get
        Set(value As Color)
            mclrRowTextColor = value
        End Set
    End Property

    Public Property RowHeight As Integer
        Get
            Return mintRowHeight
        End Get
        Set(value As Integer)
            mintRowHeight = value
        End Set
    End Property

    Public Property RowCursor As Cursor
        Get
            Return mRowCursor
        End Get
        Set(value As Cursor)
            mRowCursor = value
        End Set
    End Property

    ''' <summary>
    ''' Not stored here; reads and writes the thumb's own colour.
    ''' </summary>
    Public Property ScrollBarColor As Color
        Get
            Return VerticalScrollBar1.ScrollBarColor
        End Get
        Set(value As Color)
            VerticalScrollBar1.ScrollBarColor = value
        End Set
    End Property

    Public Property RowCount As Integer
        Get
            Return mlstRows.Count
        End Get
        Set(value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Disposes each row, empties the container and resets the offset so the next row starts at 0
    ''' again.
    ''' </summary>
    Public Sub ClearRows()
        For Each row As MetroStyleListItem In mlstRows
            row.Dispose()
        Next
        pnlContainer.Controls.Clear()
        mlstRows.Clear()
        mintNextTop = 0
        pnlScrollBar.Visible = False
    End Sub

    Public Property ArrowImage As Arrow
        Get
            Return mArrowImage
        End Get
        Set(value As Arrow)
            mArrowImage = value
        End Set
    End Property

    Public Property ArrowInvertedImage As Arrow
        Get
            Return mArrowInvertedImage
        End Get
        Set(value As Arrow)
            mArrowInvertedImage = value
        End Set
    End Property

    Public Event ItemSelected As EventHandler

    ''' <summary>
    ''' Uses text as both the shown text and the Value, then hands off to AddRow2.
    ''' </summary>
    Public Sub AddRow(ByVal text As String, ByVal key As String, Optional ByVal dragData As String = "", Optional ByVal showArrow As Boolean = False)
        AddRow2(text, text, key, dragData, showArrow)
    End Sub

    ''' <summary>
    ''' Builds the row with a given arrow; Value equals text and DragData is empty.
    ''' </summary>
    Public Sub AddRow(ByVal text As String, ByVal key As String, ByVal arrow As Arrow)
        Dim newRow As MetroStyleListItem = New MetroStyleListItem(arrow)

        newRow.Text = text
        newRow.Value = text

        ' With the scroll bar on, the row is narrower by the track width less 4 pixels; the anchor
        ' lets it stretch when the list is resized.
        newRow.Width = Me.Width - If(UseScrollBar, Me.pnlScrollBar.Width - 4, 0)
        newRow.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top

        newRow.DragData = ""

        newRow.Cursor = mRowCursor
        pnlContainer.Controls.Add(newRow)

        If GridLines Then
            newRow.BorderColor = Me.RowBorderColor
        Else
            newRow.HideBorder()
        End If

        newRow.TextColor = Me.RowTextColor

        AddHandler newRow.MouseHover, AddressOf Row_MouseHover
        AddHandler newRow.MouseEnter, AddressOf Row_MouseEnter
        AddHandler newRow.MouseLeave, AddressOf Row_MouseLeave
        AddHandler newRow.Click, AddressOf Row_Click

        newRow.Top = If(mintNextTop = 0, mintNextTop, mintNextTop)

        newRow.Height = mintRowHeight

        mlstRows.Add(newRow)

        ' Puts the new row on top so it covers the 2-pixel overlap with the row above.
        newRow.BringToFront()

        If UseScrollBar Then
            ' Runs after the row is in mlstRows, because the overflow check reads the last row.
            SetupScrollerIfRowsMoreThanHeight()
        End If

        mintNextTop += mintRowHeight - 2

    End Sub

    ''' <summary>
    ''' Same steps as the arrow overload, but the Value can differ from the shown text, and dragData
    ''' and showArrow are passed through.
    ''' </summary>
    Public Sub AddRow2(ByVal value As String, ByVal text As String, ByVal key As String, Optional ByVal dragData As String = "", Optional ByVal showArrow As Boolean = False)
        Dim newRow As MetroStyleListItem = New MetroStyleListItem(showArrow)

        newRow.Text = text
        newRow.Value = value

        newRow.Width = Me.Width - If(UseScrollBar, Me.pnlScrollBar.Width - 4, 0)
        newRow.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top

        newRow.DragData = dragData

        newRow.Cursor = mRowCursor
        pnlContainer.Controls.Add(newRow)

        If GridLines Then
            newRow.BorderColor = Me.RowBorderColor
        Else
            newRow.HideBorder()
        End If

        newRow.TextColor = Me.RowTextColor

        AddHandler newRow.MouseHover, AddressOf Row_MouseHover
        AddHandler newRow.MouseEnter, AddressOf Row_MouseEnter
        AddHandler newRow.MouseLeave, AddressOf Row_MouseLeave
        AddHandler newRow.Click, AddressOf Row_Click

        newRow.Top = If(mintNextTop = 0, mintNextTop, mintNextTop)

        newRow.Height = mintRowHeight

        mlstRows.Add(newRow)

        newRow.BringToFront()

        If UseScrollBar Then
            SetupScrollerIfRowsMoreThanHeight()
        End If

        mintNextTop += mintRowHeight - 2
    End Sub

    Public Function GetRow(ByVal rowNumber As Integer) As MetroStyleListItem
        ' Zero-based; any index that is negative or not below the row count throws, including
        ' every index when the list is empty.
        If rowNumber < 0 OrElse mlstRows.Count = 0 OrElse rowNumber > mlstRows.Count - 1 Then
            Throw New Exception("Invalid row number")
        Else
            Return mlstRows(rowNumber)
        End If
    End Function

    Public Sub DeleteRow(ByVal key As String)

    End Sub

    Private Sub SetupScrollerIfRowsMoreThanHeight()
        ' Needs at least one row; the track is shown only when the last row's bottom is below the
        ' control's height.
        Dim lastRow As MetroStyleListItem = mlstRows.Item(mlstRows.Count - 1)

        If lastRow.Top + lastRow.Height > Me.Height Then
            pnlScrollBar.Visible = True
        Else
            pnlScrollBar.Visible = False
        End If

        SetScrollerBarHeight()
    End Sub

    Private Function IsScrollBarVisible() As Boolean
        Return pnlScrollBar.Visible
    End Function

    Friend Function GetTotalRowsHeight() As Integer
        ' Counts a full row height for each row, without the 2-pixel overlap used when rows are
        ' placed.
        Return (Me.mintRowHeight * mlstRows.Count)
    End Function

    Private Sub SetScrollerBarHeight()
        If mlstRows.Count = 0 Then
            Exit Sub
        End If
        Dim totalRowsHeight As Integer = GetTotalRowsHeight()

        ' Thumb height is the control height times the visible fraction: height 200 and 10 rows of
        ' 30 give 300, so 200/300 x 200 = 133, but never less than 5.
        If totalRowsHeight > Me.Height Then
            Dim ratio As Double = Me.Height / totalRowsHeight
            Dim newHeight As Integer = CInt(ratio * Me.Height)
            If newHeight < 5 Then newHeight = 5
            VerticalScrollBar1.Height = newHeight
        Else
            VerticalScrollBar1.Height = Me.Height
        End If
    End Sub

    Private Sub RepositionRowsToScroller()
        Dim totalRowsHeight As Integer = GetTotalRowsHeight()
        ' Scales thumb Top from control height to total row height: Top 50, height 200, total 300
        ' gives 75, negated to -75.
        Dim nextTop As Double = VerticalScrollBar1.Top / Me.Height * totalRowsHeight
        nextTop *= -1

        For Each row As MetroStyleListItem In mlstRows
            row.Top = CInt(nextTop)
            ' Rows follow with the same 2-pixel overlap, so with height 30 they land at -75, -47,
            ' -19 and so on.
            nextTop += row.Height - 2
        Next
    End Sub

    ''' <summary>
    ''' A click on the track jumps the thumb's top to the click point, clamped so the thumb stays
    ''' inside the track.
    ''' </summary>
    Private Sub pnlScrollBar_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnlScrollBar.MouseDown
        Dim mouseLoc As Point = e.Location
        If mouseLoc.Y >= 0 And mouseLoc.Y + VerticalScrollBar1.Height <= pnlScrollBar.Height Then
            VerticalScrollBar1.Top = mouseLoc.Y
        ElseIf mouseLoc.Y < 0 Then
            VerticalScrollBar1.Top = 0
        ElseIf mouseLoc.Y + VerticalScrollBar1.Height > pnlScrollBar.Height Then
            VerticalScrollBar1.Top = pnlScrollBar.Height - VerticalScrollBar1.Height
        End If
        RepositionRowsToScroller()
    End Sub

    Private Sub VerticalScrollBar1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VerticalScrollBar1.MouseDown
        mblnDragScroller = True
    End Sub

    Private Sub VerticalScrollBar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VerticalScrollBar1.MouseMove

        If mblnDragScroller = True Then
            ' Converts the pointer from thumb coordinates to track coordinates through the screen,
            ' since the thumb itself moves under the pointer.
            Dim pnlScrollBarMouseLoc As Point = pnlScrollBar.PointToClient(VerticalScrollBar1.PointToScreen(e.Location))

            If pnlScrollBarMouseLoc.Y >= 0 And pnlScrollBarMouseLoc.Y + VerticalScrollBar1.Height <= pnlScrollBar.Height Then
                ' The thumb's top edge jumps to the pointer, so the point where it was grabbed
                ' does not stay under the cursor.
                VerticalScrollBar1.Top = pnlScrollBarMouseLoc.Y
            ElseIf pnlScrollBarMouseLoc.Y < 0 Then
                VerticalScrollBar1.Top = 0
            ElseIf pnlScrollBarMouseLoc.Y + VerticalScrollBar1.Height > pnlScrollBar.Height Then
                VerticalScrollBar1.Top = pnlScrollBar.Height - VerticalScrollBar1.Height
            End If

            RepositionRowsToScroller()
        End If
    End Sub

    Private Sub VerticalScrollBar1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VerticalScrollBar1.MouseUp
        mblnDragScroller = False
    End Sub

    Private Sub MetroStyleList_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub pnlContainer_Click(sender As Object, e As EventArgs) Handles pnlContainer.Click
        ' Passes clicks on empty container space on as the list's own Click.
        Me.OnClick(e)
    End Sub

    Private Sub pnlContainer_Paint(sender As Object, e As PaintEventArgs) Handles pnlContainer.Paint

    End Sub
End Class
