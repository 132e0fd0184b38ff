' Shows a reporting tree in a TreeView and lets the user drag any node out as its uppercase path
' string. SetTree sets the tree name, then recursively builds nodes from the root's children,
' storing each node's path in its Tag via GetPath. Expanding or collapsing raises
' TreeViewActivity, and GetHeightRequiredForFullView gives the pixel height that shows every
' visible row, since scrolling is turned off. The back button hides the control before raising
' NavigateAwayFromReportingTreeView.
Imports Evdavia.NET.ReportTreeInterfaces

Friend Class IntelligenceReportingTreeViewClassic

    Friend Event NavigateAwayFromReportingTreeView()

    Private mstrTreeName As String
    Private mblnDragMode As Boolean = False

    Friend Sub SetTree(ByVal treeName As String, ByVal treeRoot As Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity)
        lblTreeName.Text = treeName
        ' Must be set before BuildNodes, because GetPath reads it for every node's path.
        mstrTreeName = treeName
        ' The root itself gets no node; its children become the top-level nodes.
        BuildNodes(Nothing, treeRoot.Children)
    End Sub
    Private Function GetPath(ByVal unit As Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity) As String
        Dim unitChoiceLists As List(Of String) = New List(Of String)
        Dim parent As IEntityObject
        Dim Ret As String = ""
        Dim treeParts As Dictionary(Of String, List(Of ReportTreeEntity)) = New Dictionary(Of String, List(Of ReportTreeEntity))

        unitChoiceLists.Clear()
        unitChoiceLists.Add(unit.Name)
        parent = unit.Parent
        While Not parent Is Nothing
            unitChoiceLists.Add(parent.Name)

            parent = parent.Parent
        End While
        ' The last name collected is the root entity's, which the tree name then replaces.
        If unitChoiceLists.Count > 0 Then unitChoiceLists.RemoveAt(unitChoiceLists.Count - 1)
        unitChoiceLists.Add(mstrTreeName) ' Add the active tree name
        unitChoiceLists.Reverse()
        ' Example: "Sales" under "Europe" under the root, with tree name "Plan", gives [Sales,
        ' Europe, root], then [Sales, Europe, Plan], reversed and joined as "PLAN>EUROPE>SALES".
        Ret = String.Join(">", unitChoiceLists.ToArray)
        If Not String.IsNullOrEmpty(Ret) Then Ret = Ret.ToUpper
        Return Ret
    End Function
    Private Sub BuildNodes(ByVal parentNode As TreeNode, ByVal treeUnits As Evdavia.NET.ReportTreeInterfaces.TreeEntityCollection)

        Dim unit As ReportTreeEntity
        Dim tvNode As TreeNode
        If Not treeUnits Is Nothing Then
            For Each unit In treeUnits
                tvNode = New TreeNode
                tvNode.Text = unit.Name
                tvNode.Tag = GetPath(unit)
                If parentNode Is Nothing Then
                    tvwReportingTree.Nodes.Add(tvNode)
                Else
                    parentNode.Nodes.Add(tvNode)
                End If
                ' Recurses once per level, so each descendant gets a node nested under its parent.
                If Not unit.Children Is Nothing Then BuildNodes(tvNode, unit.Children)
            Next
        End If
    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        Me.Visible = False
        ' Lets pending window messages run so the hide takes effect before handlers of the event
        ' run.
        Application.DoEvents()
        RaiseEvent NavigateAwayFromReportingTreeView()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Shows an ampersand in the tree name literally instead of as an access-key marker.
        Me.lblTreeName.UseMnemonic = False
        Me.lblFinancialsHeading.Text = StringResourceTable.GetStringByResourceID("LABEL_REPORT_TREE_VIEW_HEADING")

        ' Without a scrollbar, the host relies on GetHeightRequiredForFullView to fit every
        ' visible row.
        Me.tvwReportingTree.Scrollable = False
        Me.tvwReportingTree.Cursor = Cursors.Hand
        Me.tvwReportingTree.HideSelection = True


    End Sub
    Friend Function GetHeightRequiredForFullView()

        ' Example: three top nodes with one expanded over two children gives 5 rows; at ItemHeight
        ' 16 and Top 40 the result is 120.
        Return GetDisplayedNodesCount * tvwReportingTree.ItemHeight + tvwReportingTree.Top

    End Function
    Private Function GetDisplayedNodesCount(Optional nodes As TreeNodeCollection = Nothing) As Integer
        Dim res As Integer = 0
        Dim node As TreeNode

        If nodes Is Nothing Then nodes = tvwReportingTree.Nodes
        For Each node In nodes
            res += 1
            ' Children of collapsed nodes are not on screen, so they are not counted.
            If node.IsExpanded Then res += GetDisplayedNodesCount(node.Nodes)
        Next

        Return res
    End Function
    Public Event TreeViewActivity()

    Private Sub tvwReportingTree_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReportingTree.AfterCollapse
        RaiseEvent TreeViewActivity()
    End Sub

    Private Sub tvwReportingTree_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReportingTree.AfterExpand
        RaiseEvent TreeViewActivity()
    End Sub

    Private Sub tvwReportingTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwReportingTree.MouseDown

        Dim tv As TreeView = CType(sender, TreeView)
        If Not tv Is Nothing Then

            ' Clicks on empty space give no node, so no drag starts.
            Dim node As TreeNode = tvwReportingTree.HitTest(e.Location).Node
            If Not node Is Nothing Then
                If Not node.Tag Is Nothing Then
                    tv.SelectedNode = node
                    ' Every mouse down on a tagged node starts a drag carrying its path string as
                    ' copy data.
                    tv.DoDragDrop(node.Tag, DragDropEffects.Copy)
                End If
            End If
        End If

    End Sub

    Private Sub tvwReportingTree_MouseHover(sender As Object, e As EventArgs) Handles tvwReportingTree.MouseHover
    End Sub

    Private Sub tvwReportingTree_MouseLeave(sender As Object, e As EventArgs) Handles tvwReportingTree.MouseLeave
    End Sub

    Private Sub IntelligenceReportingTreeViewClassic_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Focus is given on load.
        tvwReportingTree.Focus()    ' Mousewheel scrolling only works on the focused control
    End Sub
End Class
