#Region "Imports"
Imports Evdavia.NET.ReportTreeInterfaces
#End Region

Friend Class IntelligenceReportingTreeView
    Inherits System.Windows.Forms.UserControl

    Friend Event NavigateAwayFromReportingTreeView()
    Private mstrTreeName As String

    Public Event TreeViewActivity()

    Friend Sub SetTree(ByVal treeName As String, ByVal treeRoot As ReportTreeEntity)
        lblTreeName.Text = treeName

        ' Keep the treename
        mstrTreeName = treeName
        ' Only the root's children become nodes, so the root itself is never shown. The nodes of
        ' an earlier tree go first.
        mettvwReportingTree.Nodes.Clear()
        BuildNodes(Nothing, treeRoot.Children)
        mettvwReportingTree.RefreshTreeView()
    End Sub

    ''' <summary>
    ''' Builds the drag path from the tree name down to the unit. For example, Sales under Europe
    ''' under Top in tree "Plan" gives "PLAN&gt;EUROPE&gt;SALES", with the topmost ancestor replaced
    ''' by the tree name.
    ''' </summary>
    Private Function GetPath(ByVal unit As ReportTreeEntity) As String
        Dim units As New List(Of String)
        Dim parent As IEntityObject
        Dim path As String = ""
        Dim pathUnits As New Dictionary(Of String, List(Of ReportTreeEntity))

        units.Clear()
        units.Add(unit.Name)
        parent = unit.Parent
        Do While parent IsNot Nothing
            units.Add(parent.Name)
            parent = parent.Parent
        Loop

        ' pop off the name of the node's parent unit (i.e. reporting tree/sheet name)
        If units.Count > 0 Then
            ' Count is at least 1 here. A unit with no parent loses its own name, so its path is
            ' just the tree name.
            units.RemoveAt(units.Count - 1)
        End If

        ' add treename name into units
        units.Add(mstrTreeName)

        units.Reverse()
        path = String.Join(">", units.ToArray())

        If Not String.IsNullOrEmpty(path) Then
            path = path.ToUpper()
        End If
        Return path
    End Function

    Private Sub BuildNodes(ByVal parentNode As MetroStyleTreeNode, ByVal treeUnits As TreeEntityCollection)
        If treeUnits IsNot Nothing Then
            For Each treeUnit As ReportTreeEntity In treeUnits
                Dim newNode As New MetroStyleTreeNode()

                newNode.NodeText = treeUnit.Name
                newNode.DragData = GetPath(treeUnit)

                If parentNode Is Nothing Then
                    ' We are adding a root (tree). Ignore the 'Root' level;
                    mettvwReportingTree.Nodes.Add(newNode)
                Else
                    parentNode.Nodes.Add(newNode)
                End If
                If treeUnit.Children IsNot Nothing Then
                    BuildNodes(newNode, treeUnit.Children)
                End If
            Next
        End If
    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        ' Set the visibility of the control to false
        Visible = False

        ' Lets the pane repaint without this view before the handler runs. Any queued messages,
        ' including further clicks, are also processed at this point.
        Call Application.DoEvents()

        ' Send a message to the main task pane control to display the main view of the reporting
        ' trees
        RaiseEvent NavigateAwayFromReportingTreeView()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mettvwReportingTree.BorderStyle = BorderStyle.None
        ' Stops an '&' in a tree name from becoming an access-key underline.
        lblTreeName.UseMnemonic = False
        lblFinancialsHeading.Text = StringResourceTable.GetStringByResourceID("LABEL_REPORT_TREE_VIEW_HEADING")
        ' Hook into treeview event handlers 
        AddHandler mettvwReportingTree.Expanded, AddressOf tvw_Expanded
        AddHandler mettvwReportingTree.Collapsed, AddressOf tvw_Collapsed

    End Sub
    Private Sub tvw_Expanded()
        RaiseEvent TreeViewActivity()
    End Sub

    Private Sub tvw_Collapsed()
        RaiseEvent TreeViewActivity()
    End Sub

    Friend Function GetTotalNodeHeightOutOfView()
        ' get the node height that is not visible in the view port
        Dim iHeightOutOfView As Integer
        iHeightOutOfView = mettvwReportingTree.GetTotalNodesOnTreeViewHeight() - mettvwReportingTree.Height
        If iHeightOutOfView < 0 Then iHeightOutOfView = 0
        Return iHeightOutOfView

    End Function

    Friend Function GetHeightRequiredForFullView()
        Return mettvwReportingTree.GetTotalNodesOnTreeViewHeight() + mettvwReportingTree.Top
    End Function
End Class
