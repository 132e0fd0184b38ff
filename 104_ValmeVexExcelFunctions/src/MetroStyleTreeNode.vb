''' <summary>
''' A tree node user control that shows a text label beside an optional plus or minus glyph and
''' turns mouse gestures into either a click or a copy drag of a string. Parent and sibling links
''' are plain references assigned through the setter methods, and children are kept in a list that
''' callers change directly. Mouse events from the label and the glyph pictures are passed on to the
''' control's own handlers, so one set of flags follows each press, move and release. HasAncestor
''' walks the parent links, comparing the per-instance identifier strings.
''' </summary>
Friend Class MetroStyleTreeNode

    ''' <summary>
    ''' Nodes hands out this same list, so children added through it are what Load counts when
    ''' deciding whether to show the plus glyph.
    ''' </summary>
    Private mlstNodes As New List(Of MetroStyleTreeNode)
    Private mblnExpanded As Boolean
    Private mobjParent As MetroStyleTreeNode
    Private mobjPreviousSibling As MetroStyleTreeNode
    Private mobjNextSibling As MetroStyleTreeNode

    ''' <summary>
    ''' Set to a new GUID string in the constructor, so every node gets a distinct value;
    ''' HasAncestor matches nodes by this string rather than by reference.
    ''' </summary>
    Private mstrInstanceGUID As String
    Private mstrDragData As String
    ''' <summary>
    ''' The press flag lives from MouseDown until MouseUp or a drag start; the dragging flag stops
    ''' the release that ends a drag from also raising Click.
    ''' </summary>
    Private mblnMouseDown As Boolean
    Private mblnDragging As Boolean
    Private mMouseDownLocation As Point

#Region "Properties"
    Public ReadOnly Property Nodes() As List(Of MetroStyleTreeNode)
        Get
            Return mlstNodes
        End Get
    End Property

    Public Property NodeText() As String
        Get
            Return lblNodeText.Text
        End Get
        Set(ByVal value As String)
            lblNodeText.Text = value
        End Set
    End Property

    Public Property DragData() As String
        Get
            Return mstrDragData
        End Get
        Set(value As String)
            mstrDragData = value
        End Set
    End Property

    Public Property LeftBorderVisible() As Boolean
        Get
            Return pnlLeftBorder.Visible
        End Get
        Set(ByVal value As Boolean)
            pnlLeftBorder.Visible = value
        End Set
    End Property

    Friend Property Expanded() As Boolean
        Get
            Return mblnExpanded
        End Get
        Set(ByVal value As Boolean)
            mblnExpanded = value
        End Set
    End Property

    Friend ReadOnly Property ParentNode() As MetroStyleTreeNode
        Get
            Return mobjParent
        End Get
    End Property
    Friend Sub SetParentNode(ByVal parentNode As MetroStyleTreeNode)
        mobjParent = parentNode
    End Sub

    ''' <summary>
    ''' No return type is declared, so this property and PreviousSibling give back Object rather
    ''' than a node.
    ''' </summary>
    Friend ReadOnly Property NextSibling()
        Get
            Return mobjNextSibling
        End Get
    End Property
    Friend Sub SetNextSibling(ByVal nextSibling As MetroStyleTreeNode)
        mobjNextSibling = nextSibling
    End Sub

    Friend ReadOnly Property PreviousSibling()
        Get
            Return mobjPreviousSibling
        End Get
    End Property
    Friend Sub SetPreviousSibling(ByVal previousSibling As MetroStyleTreeNode)
        mobjPreviousSibling = previousSibling
    End Sub

    Friend Sub SetTextColor(ByVal textColor As Color)
        lblNodeText.ForeColor = textColor
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Child controls only forward their events to the matching On methods, which raise this
    ''' control's events and so reach the itm handlers wired up here.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler Me.MouseDown, AddressOf itm_MouseDown
        AddHandler Me.MouseUp, AddressOf itm_MouseUp
        AddHandler Me.MouseMove, AddressOf itm_MouseMove

        AddHandler Me.lblNodeText.MouseDown, AddressOf lbl_MouseDown
        AddHandler Me.lblNodeText.MouseUp, AddressOf lbl_MouseUp
        AddHandler Me.lblNodeText.MouseHover, AddressOf lbl_MouseHover
        AddHandler Me.lblNodeText.MouseLeave, AddressOf lbl_MouseLeave
        AddHandler Me.lblNodeText.MouseEnter, AddressOf lbl_MouseEnter
        AddHandler Me.lblNodeText.MouseMove, AddressOf lbl_MouseMove

        AddHandler Me.picPlus.MouseDown, AddressOf lbl_MouseDown
        AddHandler Me.picPlus.MouseUp, AddressOf lbl_MouseUp
        AddHandler Me.picPlus.MouseHover, AddressOf lbl_MouseHover
        AddHandler Me.picPlus.MouseLeave, AddressOf lbl_MouseLeave
        AddHandler Me.picPlus.MouseEnter, AddressOf lbl_MouseEnter
        AddHandler Me.picPlus.MouseMove, AddressOf lbl_MouseMove
        AddHandler Me.picMinus.MouseDown, AddressOf lbl_MouseDown
        AddHandler Me.picMinus.MouseUp, AddressOf lbl_MouseUp
        AddHandler Me.picMinus.MouseHover, AddressOf lbl_MouseHover
        AddHandler Me.picMinus.MouseLeave, AddressOf lbl_MouseLeave
        AddHandler Me.picMinus.MouseEnter, AddressOf lbl_MouseEnter
        AddHandler Me.picMinus.MouseMove, AddressOf lbl_MouseMove

        mstrInstanceGUID = System.Guid.NewGuid.ToString

        ' Both glyphs start hidden; Load switches the plus on if children were already added by
        ' then.
        picPlus.Visible = False
        picMinus.Visible = False

    End Sub

    Public Sub showMinus()
        ' With a glyph showing, the text moves to x 22 to clear it; hidePlusMinus puts it back at
        ' x 4.
        lblNodeText.Location = New Size(22, 3)
        picPlus.Visible = False
        picMinus.Visible = True
    End Sub
    Public Sub showPlus()
        lblNodeText.Location = New Size(22, 3)
        picPlus.Visible = True
        picMinus.Visible = False
    End Sub
    Public Sub hidePlusMinus()
        lblNodeText.Location = New Size(4, 3)
        picPlus.Visible = False
        picMinus.Visible = False
    End Sub

    Public Sub setIconsToBlack()
        Me.picPlus.Image = My.Resources.Resources.plus
        Me.picMinus.Image = My.Resources.Resources.minus
    End Sub
    Public Sub setIconsToWhite()
        Me.picPlus.Image = My.Resources.Resources.plusInvert
        Me.picMinus.Image = My.Resources.Resources.minusInvert
    End Sub
    Public Sub setIconsToGrey()
        Me.picPlus.Image = My.Resources.Resources.plusGrey
        Me.picMinus.Image = My.Resources.Resources.minusGrey
    End Sub

    Public Sub itm_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        mblnMouseDown = True
        ' Each new press clears any earlier drag state, so a later plain release can raise Click
        ' again.
        mblnDragging = False
        mMouseDownLocation = e.Location
    End Sub

    Public Sub itm_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        mblnMouseDown = False
        ' Only a left-button release that did not start a drag counts as a click.
        If (e.Button = Windows.Forms.MouseButtons.Left AndAlso mblnDragging = False) Then
            Me.OnClick(e)
        End If
    End Sub

    Public Sub itm_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)

        If mblnMouseDown = True And mblnDragging = False Then

            ' A drag needs more than one pixel of travel on both axes and non-empty DragData: from
            ' a press at (10,10), a move to (12,12) starts one, but (20,10) does not, because Y is
            ' unchanged.
            If Math.Abs(CInt(e.Location.X - mMouseDownLocation.X)) > 1 Then
                If Math.Abs(CInt(e.Location.Y - mMouseDownLocation.Y)) > 1 AndAlso String.IsNullOrEmpty(DragData) = False Then
                    ' After the drag operation returns, the flags stop further moves from starting
                    ' another drag and stop the release from clicking.
                    Me.DoDragDrop(DragData, DragDropEffects.Copy)
                    mblnMouseDown = False
                    mblnDragging = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwarded arguments keep the child's own coordinates, so the press and move positions are
    ''' relative to whichever child received them.
    ''' </summary>
    Public Sub lbl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.OnMouseDown(e)
    End Sub

    Public Sub lbl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.OnMouseMove(e)
    End Sub

    Public Sub lbl_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.OnMouseUp(e)
    End Sub

    Public Sub lbl_MouseHover(ByVal sender As Object, ByVal e As EventArgs)
        Me.OnMouseHover(e)
    End Sub

    Public Sub lbl_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Me.OnMouseEnter(e)
    End Sub

    Public Sub lbl_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Me.OnMouseLeave(e)
    End Sub

    Friend ReadOnly Property InstanceGUID() As String
        Get
            Return mstrInstanceGUID
        End Get
    End Property

    Public Sub lbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblNodeText.Click
    End Sub

    Private Sub MetroStyleTreeNode_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The plus glyph is shown only when the node already has children when it loads; otherwise
        ' the glyph state set by the constructor or by earlier show calls stays as it is.
        If Nodes.Count > 0 Then
            showPlus()
        End If
    End Sub

    ''' <summary>
    ''' Climbs recursively to the root and returns False there; the node itself is not counted. For
    ''' C under B under A, C.HasAncestor(A) finds B does not match, then B's parent A matches,
    ''' giving True.
    ''' </summary>
    Public Function HasAncestor(ByVal PossibleAncestor As MetroStyleTreeNode) As Boolean

        If Me.ParentNode Is Nothing Then
            Return False
        Else
            If Me.ParentNode.InstanceGUID = PossibleAncestor.InstanceGUID Then
                Return True
            Else
                Return Me.ParentNode.HasAncestor(PossibleAncestor)
            End If
        End If
    End Function

#End Region

End Class
