' A movable table card for a join-designer surface, showing a name on a header button and its
' fields as rows of a single-column list. Dragging the header moves the control and raises Move.
' Scrolling the list raises Move too, since either changes where rows sit on screen. Dragging a
' row starts a copy drag carrying that ListViewItem. Entering a list raises BeginJoin and
' JoinPointFrom if it is the row's own list, or JoinPointTo otherwise. Dropping raises FinishJoin
' with the target row. StartMe must run after construction, and after the size is set, before
' anything else is used.
Imports System.Windows.Forms
Public Class ucJoinableEntity
    Private mstrName As String
    Private marrItemList() As String
    ''' <summary>
    ''' Set by the header's mouse-down and cleared by mouse-up, so header mouse-moves only relocate
    ''' the control between those two events.
    ''' </summary>
    Private mblnIsDragging As Boolean
    ''' <summary>
    ''' Holds the first row's Y position, taken once in StartMe.
    ''' </summary>
    Private mintLastY As Integer

    Public Event Move(ByVal objMySelf As ucJoinableEntity)
    Public Event BeginJoin(ByVal itmFrom As ListViewItem)
    Public Event FinishJoin(ByVal itmTo As ListViewItem)
    Public Event JoinPointFrom(ByVal pJoinPoint As Point)
    Public Event JoinPointTo(ByVal pJoinPoint As Point)
    ''' <summary>
    ''' Assigned only in StartMe, so methods that read it need StartMe to have run first.
    ''' </summary>
    Dim mlvwFields As ListView
    Public Sub New(ByVal strName As String, ByVal arrItemList() As String)
        mstrName = strName
        marrItemList = arrItemList

    End Sub

    Public ReadOnly Property EntityName() As String
        Get
            Return mstrName
        End Get
    End Property
    ''' <summary>
    ''' Does a linear scan and returns the first row whose text matches exactly and
    ''' case-sensitively, or Nothing if none matches.
    ''' </summary>
    Public Function GetEntityFieldListViewItem(ByVal strField As String) As ListViewItem
        With mlvwFields
            For intCount As Integer = 0 To .Items.Count - 1
                If strField = .Items(intCount).Text Then
                    Return .Items(intCount)
                End If
            Next
        End With
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the child controls from the current Width and Height, so the size must be set before
    ''' calling this. The header button and the list both take the full width. The list's only
    ''' column is as wide as the list.
    ''' </summary>
    Public Sub StartMe()
        Dim objButton As New Button
        Dim objListView As New ListView
        Me.BorderStyle = BorderStyle.FixedSingle

        objButton.Text = mstrName
        objButton.Width = Me.Width
        objButton.BackColor = Color.CornflowerBlue
        Me.Controls.Add(objButton)

        AddHandler objButton.MouseDown, AddressOf cmdHead_MouseDown
        AddHandler objButton.MouseUp, AddressOf cmdHead_MouseUp
        AddHandler objButton.MouseMove, AddressOf cmdHead_MouseMove

        Dim lvwFields As New xListView
        mlvwFields = lvwFields
        Me.Controls.Add(lvwFields)
        ' The list is named after the entity, and DragEnter compares these names to tell its own
        ' list from another. Two entities with the same name would therefore count as the same
        ' list.
        lvwFields.Name = mstrName
        lvwFields.Width = Me.Width
        lvwFields.Height = Me.Height
        lvwFields.View = View.Details
        lvwFields.Columns.Add(mstrName, lvwFields.Width, HorizontalAlignment.Left)
        lvwFields.GridLines = True
        lvwFields.FullRowSelect = True
        lvwFields.MultiSelect = False
        lvwFields.AllowDrop = True

        Dim iItemHeight As Short = objButton.Height
        Dim iLoopItems As Short

        ' Adds one row per string, in array order.
        For iLoopItems = 0 To marrItemList.GetLength(0) - 1
            lvwFields.Items.Add(marrItemList(iLoopItems))
        Next
        ' Reading Items(0) means the item array must hold at least one entry.
        mintLastY = lvwFields.Items(0).Position.Y
        AddHandler lvwFields.ItemSelectionChanged, AddressOf GetItemY

        AddHandler lvwFields.MouseDown, AddressOf lvwFields_MouseDown
        AddHandler lvwFields.DragEnter, AddressOf lvwFields_DragEnter
        AddHandler lvwFields.DragDrop, AddressOf lvwFields_DragDrop
        AddHandler lvwFields.ItemDrag, AddressOf lvwFields_ItemDrag
        AddHandler lvwFields.MouseDown, AddressOf lvwFields_MouseDown

        AddHandler lvwFields.ScrollEvent, AddressOf lvwFields_ScrollEvent

    End Sub

    Private Sub lvwFields_ScrollEvent()
        RaiseEvent Move(Me)
    End Sub

    Private Sub GetItemY(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        Dim i As Boolean
        i = e.IsSelected
    End Sub

    Private Sub lvwFields_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub


    ''' <summary>
    ''' e.X and e.Y are screen coordinates and go out unconverted. The effect is Copy whenever the
    ''' data holds a ListViewItem, whichever list it came from.
    ''' </summary>
    Private Sub lvwFields_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim itmTemp As ListViewItem
        If e.Data.GetDataPresent(GetType(ListViewItem)) Then
            itmTemp = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
            If itmTemp.ListView.Name = sender.name Then
                RaiseEvent BeginJoin(itmTemp)
                RaiseEvent JoinPointFrom(New Point(e.X, e.Y))
            Else
                RaiseEvent JoinPointTo(New Point(e.X, e.Y))
            End If
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub lvwFields_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim pPointFrom As Point
        Dim itmTemp As ListViewItem
        Dim itmTo As ListViewItem
        If e.Data.GetDataPresent(GetType(ListViewItem)) Then
            ' Drop coordinates arrive in screen space, so they are converted to list-client space
            ' before hit-testing the row.
            pPointFrom = sender.PointToClient(New Point(e.X, e.Y))
            itmTemp = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
            itmTo = sender.GetItemAt(pPointFrom.X, pPointFrom.Y)

            ' GetItemAt gives Nothing when the drop lands below the last row, and FinishJoin then
            ' receives Nothing.
            RaiseEvent FinishJoin(itmTo)

        End If

    End Sub

    Private Sub lvwFields_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        ' Runs the drag with the dragged ListViewItem itself as the data, which the DragEnter and
        ' DragDrop checks look for by type.
        sender.DoDragDrop(e.Item, DragDropEffects.Copy)
    End Sub

    Private Sub cmdHead_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mblnIsDragging = True
    End Sub

    Private Sub cmdHead_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mblnIsDragging = False
    End Sub
    Private Sub cmdHead_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If mblnIsDragging Then
            ' e.X and e.Y are relative to the button, so the grab point is pulled toward (10,10)
            ' on the button. For example, a control at (100,50) with the mouse at (25,12) moves to
            ' (115,52).
            Me.Location = New Point(Me.Location.X + e.X - 10, Me.Location.Y + e.Y - 10)
            RaiseEvent Move(Me)

        End If

    End Sub

    Private Sub ctlJoinableEntity_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick

    End Sub

    Private Sub ctlJoinableEntity_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

    End Sub

    Private Sub ctlJoinableEntity_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Me.Scroll

    End Sub

    Private Sub ctlJoinableEntity_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' A ListView that raises ScrollEvent for vertical scroll-bar messages and for arrow and page
    ''' keys.
    ''' </summary>
    Public Class xListView

        Inherits ListView
        Public Enum ScrollBarActions
            SB_LINEUP = 0
            SB_LINEDOWN = 1
            SB_PAGEUP = 2
            SB_PAGEDOWN = 3
            SB_THUMBPOSITION = 4
            SB_THUMBTRACK = 5
            SB_TOP = 6
            SB_BOTTOM = 7
            SB_ENDSCROLL = 8
        End Enum
        Const WM_VSCROLL As Integer = &H115
        Public Event ScrollEvent()
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' The event is raised before MyBase.WndProc handles the message, so for line and page
        ''' actions handlers run before the list has moved. ENDSCROLL arrives after the scroll and
        ''' also follows a thumb drag, which itself raises nothing.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As Message)
            Dim wParam As IntPtr = m.WParam
            If m.Msg.Equals(WM_VSCROLL) AndAlso wParam.ToInt32 = ScrollBarActions.SB_ENDSCROLL Then
                RaiseEvent ScrollEvent()
            End If
            If m.Msg.Equals(WM_VSCROLL) AndAlso wParam.ToInt32 = ScrollBarActions.SB_LINEUP Then
                RaiseEvent ScrollEvent()
            End If
            If m.Msg.Equals(WM_VSCROLL) AndAlso wParam.ToInt32 = ScrollBarActions.SB_LINEDOWN Then
                RaiseEvent ScrollEvent()
            End If
            If m.Msg.Equals(WM_VSCROLL) AndAlso wParam.ToInt32 = ScrollBarActions.SB_PAGEDOWN Then
                RaiseEvent ScrollEvent()
            End If
            If m.Msg.Equals(WM_VSCROLL) AndAlso wParam.ToInt32 = ScrollBarActions.SB_PAGEUP Then
                RaiseEvent ScrollEvent()
            End If
            MyBase.WndProc(m)
        End Sub
        Private Sub xListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            Select Case e.KeyCode
                ' Arrow and page keys move the selection and can scroll the list, so they are
                ' treated as scrolls too.
                Case Keys.Down, Keys.Up, Keys.PageDown, Keys.PageUp
                    RaiseEvent ScrollEvent()
            End Select
        End Sub
    End Class
End Class
