''' <summary>
''' A tree of MetroStyleTreeNode rows stacked from the top. Child rows of a collapsed node are
''' hidden; clicking a node with children expands or collapses it.
''' </summary>
Friend Class MetroStyleTreeView
    Inherits UserControl

    Private Const INDENT As Integer = 14
    Private mlstNodes As New List(Of MetroStyleTreeNode)

    Public Event Expanded()
    Public Event Collapsed()

    Public Sub New()
        AutoScroll = True
    End Sub

    ''' <summary>
    ''' The top-level nodes; RefreshTreeView lays out what they and their children hold.
    ''' </summary>
    Public ReadOnly Property Nodes() As List(Of MetroStyleTreeNode)
        Get
            Return mlstNodes
        End Get
    End Property

    Public Property RowBackgroundColor As Color
    Public Property RowMouseHoverColor As Color

    ''' <summary>
    ''' Links parents and siblings, adds every node as a row and places the visible ones.
    ''' </summary>
    Public Sub RefreshTreeView()
        Controls.Clear()
        LinkNodes(Nothing, mlstNodes, 0)
        LayoutNodes()
    End Sub

    Private Sub LinkNodes(ByVal parent As MetroStyleTreeNode, ByVal nodes As List(Of MetroStyleTreeNode), ByVal level As Integer)
        For i As Integer = 0 To nodes.Count - 1
            Dim node As MetroStyleTreeNode = nodes(i)
            node.SetParentNode(parent)
            node.SetPreviousSibling(If(i > 0, nodes(i - 1), Nothing))
            node.SetNextSibling(If(i < nodes.Count - 1, nodes(i + 1), Nothing))
            node.Left = level * INDENT
            If Not RowBackgroundColor.IsEmpty Then node.BackColor = RowBackgroundColor
            RemoveHandler node.Click, AddressOf node_Click
            AddHandler node.Click, AddressOf node_Click
            Controls.Add(node)
            LinkNodes(node, node.Nodes, level + 1)
        Next
    End Sub

    Private Sub LayoutNodes()
        Dim nextTop As Integer = AutoScrollPosition.Y
        PlaceNodes(mlstNodes, True, nextTop)
    End Sub

    Private Sub PlaceNodes(ByVal nodes As List(Of MetroStyleTreeNode), ByVal visible As Boolean, ByRef nextTop As Integer)
        For Each node As MetroStyleTreeNode In nodes
            node.Visible = visible
            If visible Then
                node.Top = nextTop
                node.Width = Math.Max(0, ClientSize.Width - node.Left)
                nextTop += node.Height
            End If
            If node.Nodes.Count = 0 Then
                node.hidePlusMinus()
            ElseIf node.Expanded Then
                node.showMinus()
            Else
                node.showPlus()
            End If
            PlaceNodes(node.Nodes, visible AndAlso node.Expanded, nextTop)
        Next
    End Sub

    ''' <summary>
    ''' The height of all the rows now shown.
    ''' </summary>
    Public Function GetTotalNodesOnTreeViewHeight() As Integer
        Return CountHeight(mlstNodes)
    End Function

    Private Function CountHeight(ByVal nodes As List(Of MetroStyleTreeNode)) As Integer
        Dim total As Integer = 0
        For Each node As MetroStyleTreeNode In nodes
            total += node.Height
            If node.Expanded Then total += CountHeight(node.Nodes)
        Next
        Return total
    End Function

    Private Sub node_Click(sender As Object, e As EventArgs)
        Dim node As MetroStyleTreeNode = CType(sender, MetroStyleTreeNode)
        If node.Nodes.Count = 0 Then Return
        node.Expanded = Not node.Expanded
        LayoutNodes()
        If node.Expanded Then
            RaiseEvent Expanded()
        Else
            RaiseEvent Collapsed()
        End If
    End Sub
End Class
