' A user control that shows a hierarchy of reporting-tree units as a TreeView beside an editable
' DataGridView. The grid lists each unit's key, company code, code, name, account filter rule and
' distribution directive. The root entity is either passed in or loaded from a file in a store
' folder. On Load, LoadTree walks it recursively and tags every tree node and grid row with its
' entity, so edits in either view reach the same object. Row validation copies grid values into
' entities, creating new ones as needed, and raises RuleChange and GlobalRuleChange. Dragging
' nodes reparents entities and rebuilds the grid, and SaveTree flushes pending grid edits, checks
' that every unit has a name, then writes the root to the folder plus file name.
Imports Evdavia.XLBI
Imports Evdavia.NET.ReportTreeInterfaces

Public Class ucReportingTree

    ''' <summary>
    ''' Raised from CellContentClick for column 6 with an eight-slot array: slots 0 to 4 hold the
    ''' values of cells 0 to 4, slot 5 holds cell 5 or "", and slot 6 holds the row index as text.
    ''' Slot 7 is left Nothing.
    ''' </summary>
    Public Delegate Sub ButtonCellClickedEventHandler(ByVal e As String())
    Public Event ButtonCellClicked As ButtonCellClickedEventHandler
    ''' <summary>
    ''' Form1_Load binds the copy, cut, paste and delete events to the control's private handlers.
    ''' The right-click menu items call those same handlers directly through their Click events.
    ''' </summary>
    Public Delegate Sub OnGridViewCellCopyEventHandler(sender As Object, e As EventArgs)
    Public Event OnGridViewCellCopy As OnGridViewCellCopyEventHandler
    Public Delegate Sub OnGridViewCellPasteEventHandler(sender As Object, e As EventArgs)
    Public Event OnGridViewCellPaste As OnGridViewCellPasteEventHandler
    Public Delegate Sub OnGridViewCellCutEventHandler(sender As Object, e As EventArgs)
    Public Event OnGridViewCellCut As OnGridViewCellCutEventHandler
    Public Delegate Sub OnGridViewCellDeleteUnitEventHandler(sender As Object, e As EventArgs)
    Public Event OnGridViewCellDeleteUnit As OnGridViewCellDeleteUnitEventHandler
    Public Delegate Sub OnGridViewCellInsertUnitEventHandler(sender As Object, e As EventArgs)
    Public Event OnGridViewCellInsertUnit As OnGridViewCellInsertUnitEventHandler
    ''' <summary>
    ''' Holds the item collection built for the most recently right-clicked grid cell in
    ''' dgdEntities_CellMouseDown.
    ''' </summary>
    Public _ContextMenuItems As System.Windows.Forms.ToolStripItemCollection

    ''' <summary>
    ''' These delegates pass the entity ByRef. RuleChange follows row validation, live text edits
    ''' and the initial load. GlobalRuleChange always carries the root entity. TreeEntitySelected
    ''' follows tree selection, row entry and the start of a row deletion.
    ''' </summary>
    Public Delegate Sub RuleChangeEventHandler(ByRef Entity As ReportTreeEntity)
    Public Delegate Sub GlobalRuleChangeEventHandler(ByRef Entity As ReportTreeEntity)
    Public Delegate Sub TreeEntitySelectedEventHandler(ByRef Entity As ReportTreeEntity)
    Public Event RuleChange As RuleChangeEventHandler
    Public Event GlobalRuleChange As GlobalRuleChangeEventHandler
    Public Event TreeEntitySelected As TreeEntitySelectedEventHandler

    ''' <summary>
    ''' Declared WithEvents so that each assignment of the grid's current editing TextBox in
    ''' EditingControlShowing moves txtCell_TextChanged onto that editor.
    ''' </summary>
    Private WithEvents txtCell As TextBox

    ''' <summary>
    ''' The constructors write these fields directly rather than through the property setters, so
    ''' LabelEdit, AllowDrop and the splitter are not touched there. The checkbox flag reaches the
    ''' tree later through LoadTree.
    ''' </summary>
    Private mblnCheckBoxes As Boolean
    Private mblnAllowReArrange As Boolean
    Private mblnAllowEdits As Boolean
    ''' <summary>
    ''' True only after the view-only constructor. LoadTree then adds no node for the root, and the
    ''' root's children become the top-level nodes of tvReportingTree.
    ''' </summary>
    Private mblnDontShowRoot As Boolean = False

    Private _rootEntity As ReportTreeEntity
    ''' <summary>
    ''' _treePath and _treeFile are joined with no separator when a tree is loaded or saved, so the
    ''' folder string must already end with its own separator.
    ''' </summary>
    Private _treeFile As String = ""
    Private _treePath As String = ""
    ''' <summary>
    ''' When True, node text is built as "ID : Name" instead of the name alone, in every place that
    ''' creates nodes.
    ''' </summary>
    Private _showKeyAndName As Boolean = False
    ''' <summary>
    ''' Set by GridViewRowInsert. RowValidating clears it once the inserted row has become an entity
    ''' placed before the unit below it.
    ''' </summary>
    Private _insertingUnit As Boolean = False
    ''' <summary>
    ''' Both values are supplied through SetWorkbookAndInfo. Form1_Load uses them only when both are
    ''' non-null, to list extra company codes.
    ''' </summary>
    Private _workbook As Object
    Private _ColumnToSimpleFilterForValue As String

    ''' <summary>
    ''' The setter pushes the value straight to the TreeView. Reading the property returns only the
    ''' stored flag, not the control's current state.
    ''' </summary>
    Public Property CheckBoxes As Boolean
        Get
            Return mblnCheckBoxes
        End Get
        Set(value As Boolean)
            mblnCheckBoxes = value
            tvReportingTree.CheckBoxes = mblnCheckBoxes
        End Set
    End Property

    ''' <summary>
    ''' AllowDrop on the tree governs whether the DragEnter, DragOver and DragDrop handlers below
    ''' ever run.
    ''' </summary>
    Public Property AllowReArrange As Boolean
        Get
            Return mblnAllowReArrange
        End Get
        Set(value As Boolean)
            mblnAllowReArrange = value
            tvReportingTree.AllowDrop = mblnAllowReArrange
        End Set
    End Property

    ''' <summary>
    ''' Turning edits off disables label editing and collapses the grid panel, after pushing the
    ''' splitter to the full width. Turning them on only re-shows the panel and leaves the splitter
    ''' distance where it was.
    ''' </summary>
    Public Property AllowEdits As Boolean
        Get
            Return mblnAllowEdits
        End Get
        Set(value As Boolean)
            mblnAllowEdits = value
            tvReportingTree.LabelEdit = mblnAllowEdits
            If Not mblnAllowEdits Then
                SplitContainer1.SplitterDistance = SplitContainer1.Width
                SplitContainer1.Panel2Collapsed = True
            Else
                SplitContainer1.Panel2Collapsed = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the file name only. SaveTree prepends _treePath when writing.
    ''' </summary>
    Public Property TreeFile As String
        Get
            Return _treeFile
        End Get
        Set(value As String)
            _treeFile = value
        End Set
    End Property

    ''' <summary>
    ''' Must be called before the control loads, because Form1_Load reads both fields to fill the
    ''' company combo column. Info is taken ByRef but only read.
    ''' </summary>
    Public Sub SetWorkbookAndInfo(ByVal workbook As Object, ByRef Info As String)
        _workbook = workbook
        _ColumnToSimpleFilterForValue = Info
    End Sub

    ''' <summary>
    ''' Builds a depth-first, pre-order list: startingFrom first, then each child's whole subtree in
    ''' turn. For example, a root with children A (holding A1) and B yields [root, A, A1, B]. A null
    ''' Children collection ends the descent at that entity.
    ''' </summary>
    Private Function GetAllReportingTreeEntities(ByVal startingFrom As ReportTreeEntity, Optional ByVal level As Integer = 0) As List(Of ReportTreeEntity)
        GetAllReportingTreeEntities = New List(Of ReportTreeEntity)
        GetAllReportingTreeEntities.Add(startingFrom)
        If Not startingFrom.Children Is Nothing Then
            For Each ent As IEntityObject In startingFrom.Children
                GetAllReportingTreeEntities.AddRange(GetAllReportingTreeEntities(ent, level + 2))
            Next
        End If
    End Function

    ''' <summary>
    ''' Checks every entity, the root included, and throws a localized message on the first name
    ''' that is null, empty or only whitespace. For example, a name of "  " trims to length 0 and
    ''' throws. SaveTree calls this before writing, so nothing is saved when any name is blank.
    ''' </summary>
    Private Sub AssertAllEnititiesHaveNames()
        Dim TreeEntities = GetAllReportingTreeEntities(_rootEntity)
        For Each ent In TreeEntities
            If (String.IsNullOrEmpty(ent.Name) = True) Or (Not ent.Name Is Nothing AndAlso ent.Name.Trim.Length = 0) Then
                Throw New Exception(GetResValue("WINUIREPTREE_ERRMSG_ONEORMORENAMES_BLANK", "One or more Reporting Tree Units need to have a name filled in before saving."))
            End If
        Next

    End Sub

    Public Sub SaveTree()
        ' An open editor or an unvalidated row would leave the latest typed values out of the
        ' entities. EndEdit commits the cell, and the validation handler is called directly to
        ' copy every row into its entity before saving, as Mono's grid validates no row it leaves;
        ' the current row goes last, so RuleChange ends on its unit.
        If dgdEntities.CurrentRow IsNot Nothing Then
            If dgdEntities.EditingControl IsNot Nothing Then
                dgdEntities.EndEdit()
            End If
            ' Every row is passed, including the grid's new-row placeholder. RowValidating returns
            ' early for that row while its name is blank.
            For Each row As DataGridViewRow In dgdEntities.Rows
                ' Column index 0 is enough because RowValidating reads cells by column name and
                ' never uses e.ColumnIndex.
                dgdEntities_RowValidating(dgdEntities, New DataGridViewCellCancelEventArgs(0, row.Index))
            Next
            dgdEntities_RowValidating(dgdEntities, New DataGridViewCellCancelEventArgs(dgdEntities.CurrentCell.ColumnIndex, dgdEntities.CurrentRow.Index))
        End If
        ' The name check runs only after the grid has been flushed, so names that were just typed
        ' are counted.
        AssertAllEnititiesHaveNames()
        ' An empty file name throws only after the validation above has already run. A path with
        ' no folder is simply the file name.
        If _treeFile.Length > 0 Then
            _rootEntity.Save(_treePath & _treeFile)
        Else
            Throw New Exception(GetResValue("EVDAVIAWINUIREPORTINGTREE_NOFILESPECIFIED", "No File specified to save to"))
        End If

    End Sub

    ''' <summary>
    ''' Replaces _treeFile for good, so any later parameterless SaveTree call writes to this same
    ''' file.
    ''' </summary>
    Public Sub SaveTree(ByVal FileName As String)
        _treeFile = FileName
        Call SaveTree()
    End Sub

    ''' <summary>
    ''' Finds the grid row whose colKey equals the selected node's entity ID, clears the existing
    ''' row and cell selection, and selects that row. Every matching row is selected, so duplicate
    ''' keys would select several. The event is raised even when no row matches, for example for the
    ''' root, which has no grid row. A Tag that is not a ReportTreeEntity throws, and the handler
    ''' below reports it.
    ''' </summary>
    Private Sub tvReportingTree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvReportingTree.AfterSelect
        Try
            Dim ent As ReportTreeEntity = e.Node.Tag
            Dim entityID As String = ent.ID
            Dim grdRow As DataGridViewRow
            For Each grdRow In dgdEntities.Rows
                If grdRow.Cells("colKey").Value = entityID Then
                    ' Both the selected row and any loose selected cells are cleared so that only
                    ' the matched row appears selected.
                    If dgdEntities.SelectedRows.Count > 0 Then
                        dgdEntities.SelectedRows(0).Selected = False
                    End If

                    For Each sc As DataGridViewCell In dgdEntities.SelectedCells
                        sc.Selected = False
                    Next
                    grdRow.Selected = True
                End If
            Next
            RaiseEvent TreeEntitySelected(ent)
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the TreeNode itself to DoDragDrop as the drag data. DragEnter, DragOver and DragDrop
    ''' all look for it under the "System.Windows.Forms.TreeNode" format.
    ''' </summary>
    Public Sub tvReportingTree_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles tvReportingTree.ItemDrag
        Try
            ' Set the drag node and initiate the DragDrop
            DoDragDrop(e.Item, DragDropEffects.Move)
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    Public Sub tvReportingTree_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvReportingTree.DragEnter
        Try
            ' Check for the custom TreeNode format. If present allow the move effect
            If (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True)) Then
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' tvReportingTree.DragOver has a second handler, DragScroll, and both run on every DragOver
    ''' event. This handler selects the node under the cursor, and DragDrop later uses that
    ''' selection as the destination.
    ''' </summary>
    Public Sub tvReportingTree_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvReportingTree.DragOver
        Try
            ' Check that the dragged data is the TreeNOde
            If Not (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True)) Then Exit Sub

            ' Cast the sender to a TreeView
            Dim tree As TreeView = CType(sender, TreeView)

            ' Select the node on the mouse location, preventing recursion
            Dim pos As Point = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
            ' GetNodeAt returns Nothing over empty space. The tree's selection is then cleared,
            ' the ancestor loop does nothing, and a Move is still allowed, but DragDrop finds no
            ' destination and moves nothing.
            Dim node As TreeNode = tree.GetNodeAt(pos)
            If Not (tree Is node) Then
                tree.SelectedNode = node

                ' Check that the nodes are different and the destination node is not a child
                ' of the source node. If it is a child, don't allow the drop.
                Dim dragNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

                ' Walks up from the hovered node through its ancestors. Meeting the dragged node
                ' means the drop would land inside its own subtree. For example, dragging A over
                ' its child A1 goes A1 to A, finds a match, and refuses the drop.
                Do While (Not node Is Nothing)
                    ' Is this a child of the dragged node?
                    If (node Is dragNode) Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If

                    ' Move up one level in the parent heirarchy
                    node = node.Parent
                Loop
            End If
            ' Still here then allow a move
            e.Effect = DragDropEffects.Move
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The destination is tree.SelectedNode, as left by the last DragOver, and is not recomputed
    ''' from the drop point.
    ''' </summary>
    Public Sub tvReportingTree_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvReportingTree.DragDrop
        Try
            ' Check for the custom TreeNode format. Exit if not present
            If (Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True)) Then Exit Sub

            ' Cast the sender to a TreeView
            Dim tree As TreeView = CType(sender, TreeView)

            ' Get the node being dragged and add it to the sender
            Dim dragNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            ' Unhook the drag node from its existing location

            Dim destinationNode As TreeNode = tree.SelectedNode
            If Not destinationNode Is Nothing Then
                ' TreeNode.Level counts from 0, so only a destination at Level 11 is refused.
                ' Dropping onto a Level 10 node places the dragged node at Level 11. Only the
                ' dragged node's own new level is checked, not the depth of the subtree it
                ' carries.
                If destinationNode.Level = 11 Then
                    ucAppInfo(GetResValue("EVDAVIAWINUIREPORTINGTREE_MAXDEPTHREACHED_TITLE", "Maximum Tree depth reached"), GetResValue("EVDAVIAWINUIREPORTINGTREE_MAXDEPTHREACHED_MESSAGE", "Your Reporting Tree has a maximum depth = 11. You cannot add anymore Reporting Tree nodes."))
                Else
                    ' The node is removed from its old collection first, because WinForms refuses
                    ' to add a node that still belongs to a tree.
                    dragNode.Remove()
                    destinationNode.Nodes.Add(dragNode)
                    ' The entity model is updated to match the node move. The grid alone is then
                    ' rebuilt (LoadGridOnly) so its rows follow the new pre-order, while the tree
                    ' nodes are kept as they are.
                    AssignEntityToParent(destinationNode, dragNode)
                    ' Passing Nothing for the TreeView is allowed here because LoadGridOnly=True
                    ' skips every use of the tr parameter.
                    LoadTree(Nothing, _rootEntity, False, True, True)
                End If
            End If

            ' Ensure the node is visible and select it
            dragNode.EnsureVisible()
            tree.SelectedNode = dragNode
            ' Runs whether or not the move happened, including after a refused depth-limit drop.
            ValidatePlacementOfNodeWithBusinessRule()

        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the tree, the grid, or both from RootNode. The root gets a tree node (unless
    ''' hidden) but never a grid row, since rows come only from LoadChildren. With LoadGrid the grid
    ''' is cleared first. Callers that rebuild the tree clear tvReportingTree.Nodes themselves
    ''' beforehand.
    ''' </summary>
    Private Sub LoadTree(ByRef tr As TreeView, ByVal RootNode As ITreeEntity, Optional ByVal CheckBoxes As Boolean = False, Optional ByVal LoadGrid As Boolean = True, Optional ByVal LoadGridOnly As Boolean = False)
        Dim Node As TreeNode = Nothing

        If LoadGrid = True Then
            dgdEntities.Rows.Clear()
        End If

        ' When the root is hidden, Node stays Nothing, and LoadChildren then adds the first level
        ' straight to tvReportingTree.Nodes.
        If LoadGridOnly = False And mblnDontShowRoot = False Then
            If _showKeyAndName = True Then
                Node = tr.Nodes.Add(RootNode.ID, RootNode.ID & " : " & RootNode.Name)
            Else
                Node = tr.Nodes.Add(RootNode.ID, RootNode.Name)
            End If
            Node.Tag = RootNode

        End If
        LoadChildren(Node, RootNode, LoadGrid, LoadGridOnly)

        ' ExpandAll, the checkbox setting and the placement walk apply only when the tree itself
        ' was rebuilt.
        If LoadGridOnly = False Then
            tr.ExpandAll()
            tr.CheckBoxes = CheckBoxes
            ValidatePlacementOfNodeWithBusinessRule()
        End If

    End Sub

    ''' <summary>
    ''' Runs in this order: shrink the font and row headers, rebuild the company combo items, load
    ''' tree and grid, select the first row and raise RuleChange, wire the menu handlers, set the
    ''' root icon, size columns, then localize headers. Column sizing matches on header text, so
    ''' this first pass sees the designer headers. The SizeChanged handler later resizes against the
    ''' localized ones.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            dgdEntities.Font = GetSmallerGridFont(dgdEntities.Font)
            ' Reduces the row header width to two thirds. For example, 41 / 1.5 = 27.33, which is
            ' stored as 27.
            dgdEntities.RowHeadersWidth = dgdEntities.RowHeadersWidth / 1.5

            Dim cbCol As DataGridViewComboBoxColumn = CType(dgdEntities.Columns("colCompanyCode"), DataGridViewComboBoxColumn)

            ' The company cell that became current when the grid was created is already being
            ' edited; Mono's combo column hands its items to that editor, which has no selection.
            dgdEntities.EndEdit()
            ' The items are reset to "" and "@ANY", then any workbook values are appended.
            ' LoadChildren later adds every company code found on an entity that is not yet
            ' listed. A combo cell whose value is missing from Items raises the grid's DataError.
            cbCol.Items.Clear()
            cbCol.Items.Add("")
            cbCol.Items.Add("@ANY")

            If Not _workbook Is Nothing AndAlso Not _ColumnToSimpleFilterForValue Is Nothing Then
                ' Values are read from the first worksheet of the workbook for the column named by
                ' Info. They are appended in the order returned, with no check against the two
                ' fixed items.
                Dim lstDistinctValuesFromGLfile As List(Of String) = GetDistinctRangeColumn1Values(_workbook, _workbook.Sheets(1).Name, _ColumnToSimpleFilterForValue, 1)
                For Each distinctVal In lstDistinctValuesFromGLfile
                    cbCol.Items.Add(distinctVal)
                Next
            End If

            LoadTree(tvReportingTree, _rootEntity, mblnCheckBoxes)

            ' Gives the host the first unit's entity as soon as the control appears. With no
            ' children the grid is empty and no event is raised.
            If dgdEntities.Rows.Count > 0 Then
                dgdEntities.Rows(0).Selected = True
                'Need to load the selected entity when winui instantiates winui as proxy does this itself. 
                RaiseEvent RuleChange(dgdEntities.Rows(0).Tag)
            End If

            ' Each handler is removed before it is added, so reloading the control leaves exactly
            ' one subscription per pair. Repeating the paste pair still leaves only one.
            RemoveHandler OnGridViewCellCopy, AddressOf GridViewCellCopy
            AddHandler OnGridViewCellCopy, AddressOf GridViewCellCopy
            RemoveHandler OnGridViewCellCut, AddressOf GridViewCellCut
            AddHandler OnGridViewCellCut, AddressOf GridViewCellCut
            RemoveHandler OnGridViewCellPaste, AddressOf GridViewCellPaste
            AddHandler OnGridViewCellPaste, AddressOf GridViewCellPaste
            RemoveHandler OnGridViewCellDeleteUnit, AddressOf GridViewRowDelete
            AddHandler OnGridViewCellDeleteUnit, AddressOf GridViewRowDelete
            RemoveHandler OnGridViewCellPaste, AddressOf GridViewCellPaste
            AddHandler OnGridViewCellPaste, AddressOf GridViewCellPaste

            ' Nodes(0) is the root only when the root is shown. Otherwise it would be the first
            ' child, so the icon change is skipped.
            If mblnDontShowRoot = False Then
                tvReportingTree.Nodes(0).ImageIndex = 1
                tvReportingTree.Nodes(0).SelectedImageIndex = 1
            End If

            UpdateColumnWidths()
            SetColumnHeaders()


        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Recurses depth-first, so the grid rows come out in the same pre-order as
    ''' GetAllReportingTreeEntities, minus the root. For example, a root holding A (with A1) and B
    ''' gives rows A, A1, B. Node keys are entity IDs, which later lets Nodes.Find locate a unit's
    ''' node by ID.
    ''' </summary>
    Private Sub LoadChildren(ByRef Node As TreeNode, ByRef Entity As ITreeEntity, ByVal LoadGrid As Boolean, ByVal LoadGridOnly As Boolean)
        If Not (Entity.Children Is Nothing) Then
            Dim ColorOfGridRow = Color.Beige
            Dim childNode As TreeNode = Nothing
            For Each e As ITreeEntity In Entity.Children

                ' Only pauses an attached debugger when a child has an empty ID. Without a
                ' debugger the loop carries on unchanged.
                If e.ID = "" AndAlso System.Diagnostics.Debugger.IsAttached Then
                    System.Diagnostics.Debugger.Break()
                End If

                ' In grid-only mode childNode stays Nothing, and the recursion below passes
                ' Nothing on down, so no tree node is touched at any depth.
                If Not LoadGridOnly Then
                    If _showKeyAndName = True Then
                        If Not Node Is Nothing Then
                            childNode = Node.Nodes.Add(e.ID, e.ID & " : " & Trim(e.Name))
                        Else
                            childNode = tvReportingTree.Nodes.Add(e.ID, e.ID & " : " & Trim(e.Name))
                        End If
                    Else
                        If Not Node Is Nothing Then
                            childNode = Node.Nodes.Add(e.ID, Trim(e.Name))
                        Else
                            childNode = tvReportingTree.Nodes.Add(e.ID, Trim(e.Name))
                        End If
                    End If
                    childNode.Tag = e
                End If
                If LoadGrid = True Then
                    ' Every child must really be a ReportTreeEntity. The implicit conversion fails
                    ' at run time otherwise, and the exception leaves LoadChildren.
                    Dim reportEntity As ReportTreeEntity = e
                    Dim companyCode As String = reportEntity.CompanyCode
                    EnsureCompanyCodeInComboColumn(companyCode)

                    'Should only be used by v9 style where company is linked to entity and branches off from there.
                    Dim rowIndex As Long = dgdEntities.Rows.Add(e.ID, companyCode, reportEntity.Code, e.Name, CType(e, ReportTreeEntity).BusinessRule, reportEntity.DistributionDirective)
                    dgdEntities.Rows(rowIndex).Tag = e
                    dgdEntities.Rows(rowIndex).Cells("colKey").Tag = e.ID

                End If
                LoadChildren(childNode, e, LoadGrid, LoadGridOnly)
            Next
        End If
    End Sub

    ''' <summary>
    ''' companyCode is taken ByRef, so a Nothing code becomes "" for the caller as well. The grid
    ''' row then receives "", which is already the combo's first item.
    ''' </summary>
    Private Sub EnsureCompanyCodeInComboColumn(ByRef companyCode As String)
        If companyCode Is Nothing Then
            companyCode = ""
        End If
        ' Add company code if it is missing. (No matter if its an empty string.)
        Dim cbCol As DataGridViewComboBoxColumn = CType(dgdEntities.Columns("colCompanyCode"), DataGridViewComboBoxColumn)
        If Not (cbCol Is Nothing) Then
            If cbCol.Items.IndexOf(companyCode) < 0 Then
                cbCol.Items.Add(companyCode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no target the entity is only detached. Otherwise it is detached from any current parent
    ''' and added to the target's entity, matching the node that DragDrop appended under the target.
    ''' </summary>
    Private Sub AssignEntityToParent(ByVal Target As TreeNode, ByVal Source As TreeNode)
        If Target Is Nothing Then
            Dim e As ReportTreeEntity = Source.Tag
            Dim parent = e.Parent
            e.ClearParent()
        Else
            Dim e As ReportTreeEntity = Source.Tag
            If Not e.Parent Is Nothing Then
                e.ClearParent()
            End If
            CType(Target.Tag, ReportTreeEntity).AddChild(e)
        End If

    End Sub

    ''' <summary>
    ''' Visits nodes depth-first, starting from the given node or, by default, from the first
    ''' top-level node, and only while edits are allowed. Each node's Tag must be a
    ''' ReportTreeEntity, because BusinessRule is read through CType.
    ''' </summary>
    Private Sub ValidatePlacementOfNodeWithBusinessRule(Optional ByRef nodValidate As TreeNode = Nothing)
        If mblnAllowEdits = True Then
            Dim childNode As TreeNode
            Dim parentNode As TreeNode
            If nodValidate Is Nothing Then
                If tvReportingTree.Nodes.Count > 0 Then
                    parentNode = tvReportingTree.Nodes(0)
                Else
                    parentNode = Nothing
                End If
            Else
                parentNode = nodValidate
            End If
            If Not parentNode Is Nothing Then
                If parentNode.Nodes.Count > 0 Then
                    If CType(parentNode.Tag, ReportTreeEntity).BusinessRule > "" Then
                    End If
                Else
                    If CType(parentNode.Tag, ReportTreeEntity).BusinessRule > "" Then
                    End If
                End If
                For Each childNode In parentNode.Nodes
                    ValidatePlacementOfNodeWithBusinessRule(childNode)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a view-only control: root hidden, edits and checkboxes off. No file or folder is set,
    ''' so SaveTree would throw its "No File specified" message.
    ''' </summary>
    Public Sub New(ByVal RootNodeOfViewOnlyTree As ITreeEntity)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _rootEntity = RootNodeOfViewOnlyTree
        mblnDontShowRoot = True
        mblnAllowEdits = False
        mblnCheckBoxes = False
    End Sub

    ''' <summary>
    ''' The default file name is the root's name plus ".tre", saved under ReportTreeStoreFolder.
    ''' RootNode is taken ByRef but only read.
    ''' </summary>
    Public Sub New(ByVal ReportTreeStoreFolder As String, ByRef RootNode As ITreeEntity, Optional ByVal AllowEdits As Boolean = False, Optional ByVal CheckBoxes As Boolean = True)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _rootEntity = RootNode

        _treeFile = _rootEntity.Name & ".tre"
        _treePath = ReportTreeStoreFolder
        mblnAllowEdits = AllowEdits
        mblnCheckBoxes = CheckBoxes
    End Sub

    ''' <summary>
    ''' Loads the root by passing the joined folder and file name to the ReportTreeEntity
    ''' constructor. Any failure there propagates out of New.
    ''' </summary>
    Public Sub New(ByVal ReportTreeStoreFolder As String, ByVal TreeFile As String, Optional ByVal AllowEdits As Boolean = False, Optional ByVal CheckBoxes As Boolean = True)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _treeFile = TreeFile
        _treePath = ReportTreeStoreFolder
        mblnAllowEdits = AllowEdits
        mblnCheckBoxes = CheckBoxes
        Dim retVal As New ReportTreeEntity(_treePath & _treeFile)
        _rootEntity = retVal
    End Sub
    ''' <summary>
    ''' Gives each grid column its localized header. UpdateColumnWidths looks up columns by these
    ''' same resource texts.
    ''' </summary>
    Private Sub SetColumnHeaders()
        colCompanyCode.HeaderText = GetResValue("WINUIREPTREE_GRIDCOLHEADER_COMPANYFILTER", "Company Filter")
        colCode.HeaderText = GetResValue("WINUIREPTREE_GRIDCOLHEADER_CODE", "Code")
        colName.HeaderText = GetResValue("WINUIREPTREE_GRIDCOLHEADER_NAME", "Name")
        colRule.HeaderText = GetResValue("WINUIREPTREE_GRIDCOLHEADER_ACCOUNTFILTER", "Account Filter Rule")
        colDistributionDirective.HeaderText = GetResValue("WINUIREPTREE_GRIDCOLHEADER_DISTRIBUTION", "Distribution")
    End Sub
    ''' <summary>
    ''' Returns the entities of all checked nodes in pre-order, the root included when it is shown
    ''' and checked. An unchecked parent does not hide its checked descendants.
    ''' </summary>
    Public ReadOnly Property UserSelections As ArrayList
        Get

            Dim results As New ArrayList
            For Each node In GetCheck(tvReportingTree.Nodes)
                Dim ent As ReportTreeEntity = node.Tag
                results.Add(ent)
            Next

            Return results

        End Get
    End Property

    ''' <summary>
    ''' Collects checked nodes from this level and then recurses into every node's children, checked
    ''' or not.
    ''' </summary>
    Private Function GetCheck(node As TreeNodeCollection) As List(Of TreeNode)

        Dim results As New List(Of TreeNode)

        For Each elmn As TreeNode In node

            If elmn.Checked Then results.Add(elmn)
            results.AddRange(GetCheck(elmn.Nodes))

        Next

        Return results

    End Function

    ''' <summary>
    ''' Any exception from SaveTree, such as a blank name or a missing file name, leaves this
    ''' handler uncaught.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveTree()
    End Sub

    Private Sub SplitContainer1_Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Panel2.Paint

    End Sub

    Private Sub dgdEntities_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgdEntities.CellEndEdit


    End Sub

    ''' <summary>
    ''' Appends the new node under Nodes(0), so a tree with no nodes makes this throw. The node key
    ''' is the entity ID, for later Nodes.Find lookups.
    ''' </summary>
    Private Sub AddEntityToTree(ByRef treeEntity As ReportTreeEntity)
        Dim rootNode = tvReportingTree.Nodes(0)
        Dim thisNode As TreeNode
        If _showKeyAndName = True Then
            thisNode = rootNode.Nodes.Add(treeEntity.ID, treeEntity.ID & " : " & treeEntity.Name)
        Else
            thisNode = rootNode.Nodes.Add(treeEntity.ID, treeEntity.Name)
        End If
        thisNode.ExpandAll()
        thisNode.Tag = treeEntity
    End Sub

    ''' <summary>
    ''' Looks up both nodes by ID key across all levels and takes the first match. An unmatched ID
    ''' gives an empty array, and indexing it throws. The new node is inserted at the index of the
    ''' unit below, so it lands just above it. For example, a parent with [X, Y] and Y below gives
    ''' index 1 and [X, new, Y].
    ''' </summary>
    Private Sub AddEntityToTree(ByRef treeEntity As ReportTreeEntity, ByRef ParentTreeEntity As ReportTreeEntity, ByRef TreeEntityBelow As ReportTreeEntity)
        Dim BelowIndex As Integer = tvReportingTree.Nodes.Find(TreeEntityBelow.ID, True)(0).Index
        Dim parentNode = tvReportingTree.Nodes.Find(ParentTreeEntity.ID, True)(0)
        Dim thisNode As TreeNode
        If _showKeyAndName = True Then
            thisNode = parentNode.Nodes.Insert(BelowIndex, treeEntity.ID, treeEntity.ID & " : " & treeEntity.Name)
        Else
            thisNode = parentNode.Nodes.Insert(BelowIndex, treeEntity.ID, treeEntity.Name)
        End If
        thisNode.ExpandAll()
        thisNode.Tag = treeEntity
    End Sub

    Private Sub dgdEntities_CellErrorTextNeeded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellErrorTextNeededEventArgs) Handles dgdEntities.CellErrorTextNeeded

    End Sub

    Private Sub dgdEntities_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgdEntities.RowsAdded


    End Sub

    ''' <summary>
    ''' Column 6 is the only one that raises ButtonCellClicked, and the new-row placeholder is
    ''' ignored. A Nothing in cell 5 is sent as "", and in VB a "" value also compares equal to
    ''' Nothing here, giving the same result.
    ''' </summary>
    Private Sub dgdEntities_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgdEntities.CellContentClick
        Try
            Dim arrArgs(7) As String
            If e.ColumnIndex = 6 Then
                If Not dgdEntities.Rows(e.RowIndex).IsNewRow Then
                    arrArgs(0) = dgdEntities.Rows(e.RowIndex).Cells(0).Value
                    arrArgs(1) = dgdEntities.Rows(e.RowIndex).Cells(1).Value
                    arrArgs(2) = dgdEntities.Rows(e.RowIndex).Cells(2).Value
                    arrArgs(3) = dgdEntities.Rows(e.RowIndex).Cells(3).Value
                    arrArgs(4) = dgdEntities.Rows(e.RowIndex).Cells(4).Value
                    arrArgs(6) = e.RowIndex.ToString
                    If dgdEntities.Rows(e.RowIndex).Cells(5).Value <> Nothing Then
                        arrArgs(5) = dgdEntities.Rows(e.RowIndex).Cells(5).Value
                    Else
                        arrArgs(5) = ""
                    End If
                    RaiseEvent ButtonCellClicked(arrArgs)
                End If
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the directive to both the cell and the row's entity, so the change does not wait for
    ''' row validation. A row with no entity yet gets only the cell.
    ''' </summary>
    Public Sub UpdateDistributionListCell(row As Integer, val As String)
        dgdEntities.Rows(row).Cells(5).Value = val
        dgdEntities.UpdateCellValue(5, row)
        If Not IsNothing(dgdEntities.Rows(row).Tag) Then
            CType(dgdEntities.Rows(row).Tag, ReportTreeEntity).DistributionDirective = val
        End If
    End Sub

    Private Sub dgdEntities_RowValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgdEntities.RowValidated
    End Sub

    ''' <summary>
    ''' Copies one grid row into its entity. It creates the entity when the row has none, either
    ''' before the row below during an Insert Unit or as the root's last child otherwise. An
    ''' existing entity has all six fields overwritten and its tree node refreshed. SaveTree,
    ''' ComboBox_SelectedIndexChanged and txtCell_TextChanged all call it directly, besides the
    ''' grid's own event. Any exception goes to ucErrorHandler, and the rest of the steps are
    ''' skipped.
    ''' </summary>
    Private Sub dgdEntities_RowValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgdEntities.RowValidating
        Try
            Dim objID = dgdEntities.Rows(e.RowIndex).Cells("colKey").Value
            Dim objName = dgdEntities.Rows(e.RowIndex).Cells("colName").Value
            Dim nameHasValueForValidation As Boolean
            If objName Is Nothing Then
                nameHasValueForValidation = False
            Else

                If objName.ToString.Trim.ToString.Length <= 0 Then
                    nameHasValueForValidation = False
                Else
                    nameHasValueForValidation = True
                End If
            End If
            ' A blank placeholder row is skipped so that merely passing through the grid's new row
            ' never creates an entity.
            If Not nameHasValueForValidation And dgdEntities.Rows(e.RowIndex).IsNewRow Then
                Exit Sub
            End If
            ' A missing or whitespace-only key is replaced with a new GUID string. The node key
            ' then stays unique, which the Nodes.Find lookups below rely on.
            If (objID Is Nothing) Then
                dgdEntities.Rows(e.RowIndex).Cells("colKey").Value = Guid.NewGuid.ToString
            Else
                If objID.ToString.Trim.ToString.Length <= 0 Then
                    dgdEntities.Rows(e.RowIndex).Cells("colKey").Value = Guid.NewGuid.ToString
                End If
            End If

            Dim newVal As String = ""
            Dim thisEntity As ReportTreeEntity = dgdEntities.Rows(e.RowIndex).Tag
            ' The flag stays 0 for a row that already has an entity and becomes -1 when the Tag is
            ' empty, choosing between the create branch and the update branch.
            Dim newEntityFlag As Long
            If thisEntity Is Nothing Then
                newEntityFlag = -1
            End If
            newVal = dgdEntities.Rows(e.RowIndex).Cells("colKey").Value

            Dim newName As String = dgdEntities.Rows(e.RowIndex).Cells("colName").Value
            Dim newAcctRule As String = dgdEntities.Rows(e.RowIndex).Cells("colRule").Value
            Dim newCode As String = dgdEntities.Rows(e.RowIndex).Cells("colCode").Value
            Dim newCompanyCode As String = dgdEntities.Rows(e.RowIndex).Cells("colCompanyCode").Value
            Dim newDistDirective As String = dgdEntities.Rows(e.RowIndex).Cells("colDistributionDirective").Value
            If newEntityFlag <> 0 Then
                If newVal > "" Then
                    ' The row below supplies the successor entity. After Insert Unit, the blank
                    ' row sits directly above the unit it should precede.
                    Dim nextEntity As ReportTreeEntity = dgdEntities.Rows(e.RowIndex + 1).Tag
                    ' The new entity goes into the successor's parent's Children just before the
                    ' successor, with its Parent set by hand. Its node is inserted above the
                    ' successor's node. For example, children [A, B] with the insert at B's row
                    ' become [A, new, B]. Clearing the flag limits this path to one row per
                    ' insert.
                    If _insertingUnit = True And Not nextEntity Is Nothing Then
                        thisEntity = New ReportTreeEntity(newVal, newName)
                        thisEntity.BusinessRule = newAcctRule
                        thisEntity.Code = newCode
                        thisEntity.CompanyCode = newCompanyCode
                        thisEntity.DistributionDirective = newDistDirective

                        'add thisEntity to the parent of the nextEntity, before the nextEntity
                        Dim thisEntityParent As ReportTreeEntity = nextEntity.Parent
                        thisEntityParent.Children.Insert(thisEntityParent.Children.IndexOf(nextEntity), thisEntity)
                        thisEntity.Parent = thisEntityParent
                        AddEntityToTree(thisEntity, thisEntityParent, nextEntity)
                        dgdEntities.Rows(e.RowIndex).Tag = thisEntity
                        _insertingUnit = False
                    Else
                        ' With no insert pending, new units always join the root as its last
                        ' child, in both the model and the tree.
                        thisEntity = New ReportTreeEntity(newVal, newName)
                        thisEntity.BusinessRule = newAcctRule
                        thisEntity.Code = newCode
                        thisEntity.CompanyCode = newCompanyCode
                        thisEntity.DistributionDirective = newDistDirective
                        _rootEntity.AddChild(thisEntity)
                        AddEntityToTree(thisEntity)
                        dgdEntities.Rows(e.RowIndex).Tag = thisEntity
                    End If
                End If
            Else
                ' All six fields are overwritten, including the ID, so editing the key cell
                ' changes the entity's ID.
                With thisEntity
                    .ID = newVal
                    .Name = newName
                    .BusinessRule = newAcctRule
                    .Code = newCode
                    .CompanyCode = newCompanyCode
                    .DistributionDirective = newDistDirective
                End With
                ' Node keys were set from IDs when the nodes were created. When the current key
                ' still finds a node, only its text is refreshed, to the trimmed name. When it
                ' does not, for example after the key was edited, the whole tree is rebuilt so
                ' keys match IDs again.
                Dim nods() As TreeNode = tvReportingTree.Nodes.Find(newVal, True)
                If nods.GetUpperBound(0) <> -1 Then
                    With nods(nods.GetLowerBound(0))
                        .Text = Trim(.Tag.Name)
                    End With
                Else
                    tvReportingTree.Nodes.Clear()
                    ' LoadGrid is False so the grid rows, including the one being validated,
                    ' survive the rebuild.
                    LoadTree(tvReportingTree, _rootEntity, CheckBoxes, False, False)
                End If
            End If
            ValidatePlacementOfNodeWithBusinessRule()
            tvReportingTree.ExpandAll()
            ' Raised for every validated row, so a SaveTree flush raises both events once per grid
            ' row plus once more for the current row.
            RaiseEvent RuleChange(thisEntity)
            RaiseEvent GlobalRuleChange(_rootEntity)
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub dgdEntities_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgdEntities.CellValidating
    End Sub

    ''' <summary>
    ''' The Tag is Nothing for rows not yet validated, such as a freshly typed new row, and
    ''' subscribers then receive Nothing.
    ''' </summary>
    Private Sub dgdEntities_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgdEntities.RowEnter
        Try
            Dim thisEntity As ReportTreeEntity = dgdEntities.Rows(e.RowIndex).Tag
            RaiseEvent TreeEntitySelected(thisEntity)
            thisEntity = Nothing
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Promotes the deleted unit's children to its parent in both the entity model and the tree,
    ''' then detaches the unit. e.Cancel is never set, so the grid still removes the row itself. The
    ''' promoted children keep their own grid rows. A unit with no parent keeps its children
    ''' attached.
    ''' </summary>
    Private Sub dgdEntities_UserDeletingRow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles dgdEntities.UserDeletingRow
        Try
            Dim thisEntity As ReportTreeEntity = e.Row.Tag
            If thisEntity Is Nothing Then
                Exit Sub
            End If

            RaiseEvent TreeEntitySelected(thisEntity)

            Dim thisID = thisEntity.ID
            Dim oldParent As ReportTreeEntity = thisEntity.Parent
            If Not oldParent Is Nothing AndAlso Not thisEntity.Children Is Nothing Then
                ' The children are copied into a list first, because ClearParent and AddChild are
                ' called while moving them and the loop must not enumerate a collection those
                ' calls may change.
                Dim kids As New List(Of ReportTreeEntity)
                For Each kid As ReportTreeEntity In thisEntity.Children
                    kids.Add(kid)
                Next
                For Each kid In kids
                    kid.ClearParent()
                    oldParent.AddChild(kid)
                Next
            End If
            thisEntity.ClearParent()
            thisEntity = Nothing
            Dim nods() As TreeNode = tvReportingTree.Nodes.Find(thisID, True)
            If nods.GetUpperBound(0) <> -1 Then
                Dim child = nods(nods.GetLowerBound(0))
                If child.Nodes.Count > 0 Then
                    Dim parent = child.Parent
                    If Not parent Is Nothing Then
                        ' The nodes are copied to an array because removing them while enumerating
                        ' the live collection would break the loop. Nodes.Add appends, so P with
                        ' [A(A1, A2), B] becomes [B, A1, A2] once A is removed.
                        Dim itemsToMove(child.Nodes.Count - 1) As TreeNode
                        child.Nodes.CopyTo(itemsToMove, 0)
                        For Each node In itemsToMove
                            If Not node Is Nothing Then
                                child.Nodes.Remove(node)
                                parent.Nodes.Add(node)
                            End If
                        Next
                    End If
                End If
                child.Remove()
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub dgdEntities_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgdEntities.CellValueChanged

    End Sub

    Private Sub dgdEntities_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgdEntities.KeyPress
    End Sub

    Private Sub dgdEntities_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdEntities.CurrentCellDirtyStateChanged



    End Sub

    ''' <summary>
    ''' Updates the entity on every keystroke in the rule or company column and raises RuleChange,
    ''' so the host sees edits before the row is left. A row with no entity yet is validated
    ''' instead, which creates one from the current cell values.
    ''' </summary>
    Private Sub txtCell_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCell.TextChanged
        Try
            Dim isCompanyColumn As Boolean = False
            Dim isAcctRuleColumn As Boolean = False
            If dgdEntities.Columns(dgdEntities.CurrentCell.ColumnIndex).Name <> "colRule" And dgdEntities.Columns(dgdEntities.CurrentCell.ColumnIndex).Name <> "colCompanyCode" Then
                Exit Sub
            End If
            isCompanyColumn = dgdEntities.Columns(dgdEntities.CurrentCell.ColumnIndex).Name = "colCompanyCode"
            isAcctRuleColumn = dgdEntities.Columns(dgdEntities.CurrentCell.ColumnIndex).Name = "colRule"
            If dgdEntities.CurrentRow.Index >= 0 Then
                Dim thisEntity As ReportTreeEntity = dgdEntities.Rows(dgdEntities.CurrentRow.Index).Tag
                If Not thisEntity Is Nothing Then
                    If isCompanyColumn Then
                        thisEntity.CompanyCode = txtCell.Text
                    End If

                    If isAcctRuleColumn Then
                        thisEntity.BusinessRule = txtCell.Text
                    End If

                    If Not thisEntity Is Nothing Then
                        RaiseEvent RuleChange(thisEntity)
                    End If
                Else
                    ' The entity is created once. Later keystrokes find the Tag and take the
                    ' direct-update path above. A blank-named placeholder row is skipped inside
                    ' RowValidating.
                    dgdEntities_RowValidating(sender, New DataGridViewCellCancelEventArgs(dgdEntities.CurrentCell.ColumnIndex, dgdEntities.CurrentRow.Index))
                End If
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The grid reuses editing controls, so txtCell is re-pointed each time one is shown, and the
    ''' context menu is rebuilt with the TextBox stored in its Tag for the click handler. The combo
    ''' handler is removed before it is added so a reused ComboBox keeps one subscription.
    ''' </summary>
    Private Sub dgdEntities_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgdEntities.EditingControlShowing
        Try
            If TypeOf e.Control Is TextBox Then
                txtCell = CType(e.Control, TextBox)
                e.Control.ContextMenu = New ContextMenu(GetTreeEditTextboxContextMenuItems())
                e.Control.ContextMenu.Tag = e.Control
            ElseIf TypeOf e.Control Is ComboBox Then
                Dim cb As ComboBox = CType(e.Control, ComboBox)
                If Not cb Is Nothing Then
                    RemoveHandler cb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                    AddHandler cb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                End If
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds eight menu entries, two of them separators. The click handler tells them apart only
    ''' by text, so the captions must come from the same resource keys used there.
    ''' </summary>
    Private Function GetTreeEditTextboxContextMenuItems() As MenuItem()
        Dim miArr(7) As MenuItem
        Dim mi As MenuItem

        mi = New MenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_UNDO", "Undo"))
        AddHandler mi.Click, AddressOf treeEditTextbox_ContextMenu_Click
        miArr(0) = mi

        mi = New MenuItem("-")
        miArr(1) = mi

        mi = New MenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_CUT", "Cut"))
        AddHandler mi.Click, AddressOf treeEditTextbox_ContextMenu_Click
        miArr(2) = mi

        mi = New MenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_COPY", "Copy"))
        AddHandler mi.Click, AddressOf treeEditTextbox_ContextMenu_Click
        miArr(3) = mi

        mi = New MenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_PASTE", "Paste"))
        AddHandler mi.Click, AddressOf treeEditTextbox_ContextMenu_Click
        miArr(4) = mi

        mi = New MenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_DELETE", "Delete"))
        AddHandler mi.Click, AddressOf treeEditTextbox_ContextMenu_Click
        miArr(5) = mi

        mi = New MenuItem("-")
        miArr(6) = mi

        mi = New MenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_SELECTALL", "Select All"))
        AddHandler mi.Click, AddressOf treeEditTextbox_ContextMenu_Click
        miArr(7) = mi

        Return miArr
    End Function

    ''' <summary>
    ''' The menu's Tag holds the editing TextBox set in EditingControlShowing. Delete removes just
    ''' the selection when there is one and clears the whole box otherwise. Focus returns to the box
    ''' afterwards so editing can continue.
    ''' </summary>
    Private Sub treeEditTextbox_ContextMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim mi As MenuItem = sender
            Dim tb As TextBox = CType(CType(mi.Parent, ContextMenu).Tag, TextBox)

            Select Case mi.Text
                Case GetResValue("WINUIREPTREE_CONTEXTMENU_UNDO", "Undo")
                    tb.Undo()
                Case GetResValue("WINUIREPTREE_CONTEXTMENU_CUT", "Cut")
                    tb.Cut()
                Case GetResValue("WINUIREPTREE_CONTEXTMENU_COPY", "Copy")
                    tb.Copy()
                Case GetResValue("WINUIREPTREE_CONTEXTMENU_PASTE", "Paste")
                    tb.Paste()
                Case GetResValue("WINUIREPTREE_CONTEXTMENU_DELETE", "Delete")
                    If tb.SelectionLength > 0 Then
                        tb.SelectedText = ""
                    Else
                        tb.Clear()
                    End If
                Case GetResValue("WINUIREPTREE_CONTEXTMENU_SELECTALL", "Select All")
                    tb.SelectAll()
            End Select
            tb.Focus()
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the picked company straight into the cell and validates the row, so the entity
    ''' changes without leaving the row. The comparison skips validation when the pick equals the
    ''' value already in the cell.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim selectedValue As String = CType(sender, ComboBox).SelectedItem
            If dgdEntities.CurrentCell.Value <> selectedValue Then
                dgdEntities.CurrentCell.Value = selectedValue
                dgdEntities_RowValidating(sender, New DataGridViewCellCancelEventArgs(dgdEntities.CurrentCell.ColumnIndex, dgdEntities.CurrentRow.Index))
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Entering a company-column cell starts editing at once, so its editing control is shown
    ''' without a further click. The nested lookup resolves to the current cell's own column.
    ''' </summary>
    Private Sub dgdEntities_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdEntities.CurrentCellChanged
        Try
            If dgdEntities.CurrentCell IsNot Nothing And dgdEntities.CurrentRow IsNot Nothing Then
                If dgdEntities.CurrentCell.ColumnIndex >= 0 And dgdEntities.CurrentRow.Index >= 0 Then
                    If dgdEntities.Columns(dgdEntities.Rows(dgdEntities.CurrentRow.Index).Cells(dgdEntities.CurrentCell.ColumnIndex).ColumnIndex).Name = "colCompanyCode" Then
                        dgdEntities.BeginEdit(False)
                    End If
                End If

            End If

        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub dgdEntities_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdEntities.SizeChanged
        Call UpdateColumnWidths()
    End Sub

    ''' <summary>
    ''' Sizes columns by header text. Company Filter is 110 and Code is 70. Name and Account Filter
    ''' Rule each take 26% of the width minus 14, and Distribution takes 21%, while unmatched
    ''' columns get 30. For example, a grid 514 wide gives 500, so Name 130, Rule 130 and
    ''' Distribution 105.
    ''' </summary>
    Public Sub UpdateColumnWidths()
        Dim gridWidth As Double
        Try
            gridWidth = dgdEntities.Width - 14
            For Each col As DataGridViewColumn In dgdEntities.Columns
                Select Case col.HeaderText
                    Case GetResValue("WINUIREPTREE_GRIDCOLHEADER_COMPANY", "Company")
                        col.Width = 70
                    Case GetResValue("WINUIREPTREE_GRIDCOLHEADER_COMPANYFILTER", "Company Filter")
                        col.Width = 110
                    Case GetResValue("WINUIREPTREE_GRIDCOLHEADER_CODE", "Code")
                        col.Width = 70
                    Case GetResValue("WINUIREPTREE_GRIDCOLHEADER_NAME", "Name")
                        col.Width = gridWidth * 0.26
                    Case GetResValue("WINUIREPTREE_GRIDCOLHEADER_ACCOUNTFILTER", "Account Filter Rule")
                        col.Width = gridWidth * 0.26
                    Case GetResValue("WINUIREPTREE_GRIDCOLHEADER_DISTRIBUTION", "Distribution")
                        col.Width = gridWidth * 0.21
                    Case Else
                        col.Width = 30
                End Select
            Next
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only a check change on a top-level node cascades to its descendants. Those child changes
    ''' raise AfterCheck again, but a child has a parent and so stops there.
    ''' </summary>
    Private Sub tvReportingTree_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvReportingTree.AfterCheck
        Try
            Dim pDockNode As TreeNode = e.Node
            If pDockNode.Parent Is Nothing Then
                Call CheckUncheckAllNodes(pDockNode, pDockNode.Checked)
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every descendant, at every depth, to the parent's new state through recursion.
    ''' </summary>
    Private Sub CheckUncheckAllNodes(ByVal ParentNode As TreeNode, ByVal checked As Boolean)
        Dim ChildNode As TreeNode
        For Each ChildNode In ParentNode.Nodes
            ChildNode.Checked = checked
            If ChildNode.Nodes.Count > 0 Then
                CheckUncheckAllNodes(ChildNode, checked)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Win32 SendMessage from user32, used by DragScroll to send a message to the tree's window
    ''' handle.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Runs on every DragOver alongside tvReportingTree_DragOver. The cursor is converted to tree
    ''' coordinates, and within 20 pixels of the bottom the message is sent with wParam 1; near the
    ''' top it is sent with wParam 0. For example, a height of 300 and Y = 285 gives 305 &gt; 300,
    ''' the bottom branch.
    ''' </summary>
    Private Sub DragScroll(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvReportingTree.DragOver
        Dim pointToClient As Point
        pointToClient = tvReportingTree.PointToClient(Cursor.Position)
        If CSng((pointToClient.Y) + CSng(20)) > CSng(tvReportingTree.Height) Then
            SendMessage(tvReportingTree.Handle, &H115, 1, 1)
        ElseIf pointToClient.Y < (CSng(tvReportingTree.Top + 20)) Then
            SendMessage(tvReportingTree.Handle, &H115, 0, 1)
        End If
    End Sub

    Private Sub tvReportingTree_Enter(sender As Object, e As EventArgs) Handles tvReportingTree.Enter

    End Sub

    ''' <summary>
    ''' The Paste item's Tag is "row,col", for example "3,2", and the clipboard text goes into that
    ''' cell. The entity is updated only when the row is next validated.
    ''' </summary>
    Private Sub GridViewCellPaste(sender As Object, e As EventArgs)
        Try
            Dim data As String = Clipboard.GetText()
            Dim newTextArr(2) As String
            Dim parsedText(1) As Char
            Dim row As Int16
            Dim col As Int16
            parsedText(0) = CChar(",")
            newTextArr = CType(sender, ToolStripMenuItem).Tag.ToString().Split(parsedText(0))
            row = CInt(newTextArr(0))
            col = CInt(newTextArr(1))
            dgdEntities.Rows(row).Cells(col).Value = data
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Cut item's Tag is "text,row,col", and the text may itself contain commas. Row and column
    ''' come from the last two parts, and the text is everything before the second-to-last comma.
    ''' For example, "a,b,4,1" gives row 4, column 1 and text "a,b". Empty text leaves both the
    ''' clipboard and the cell untouched.
    ''' </summary>
    Private Sub GridViewCellCut(sender As Object, e As EventArgs)
        Try
            Dim newTextArr(3) As String
            Dim parsedText(1) As Char
            Dim row As Int16
            Dim col As Int16
            Dim data As String
            Dim tagText As String = CType(sender, ToolStripMenuItem).Tag.ToString()
            parsedText(0) = CChar(",")
            newTextArr = tagText.Split(parsedText(0))
            row = CInt(newTextArr(newTextArr.Length - 2))
            col = CInt(newTextArr(newTextArr.Length - 1))
            data = tagText.Substring(0, tagText.LastIndexOf(",", tagText.LastIndexOf(",") - 1))
            If Not String.IsNullOrEmpty(data) Then
                Clipboard.SetText(data)
                dgdEntities.Rows(row).Cells(col).Value = ""
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Copy item's Tag is the raw cell text as it was when the menu was built. Text that is
    ''' only whitespace is not copied.
    ''' </summary>
    Private Sub GridViewCellCopy(sender As Object, e As EventArgs)
        Try
            If CType(sender, ToolStripMenuItem).Tag.ToString().Trim() <> "" Then
                Clipboard.SetText(CType(sender, ToolStripMenuItem).Tag.ToString())
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The row is removed from the grid first, and the deleting logic then runs on the removed row
    ''' to update entities and nodes. A programmatic Rows.Remove does not raise UserDeletingRow, so
    ''' that call is needed here.
    ''' </summary>
    Private Sub GridViewRowDelete(sender As Object, e As EventArgs)
        Try
            Dim rowIndex As Int16 = CType(CType(sender, ToolStripMenuItem).Tag.ToString(), Int16)
            Dim row As DataGridViewRow = dgdEntities.Rows(rowIndex)
            row.Selected = False
            dgdEntities.Rows.Remove(dgdEntities.Rows(rowIndex))
            dgdEntities_UserDeletingRow(sender, New DataGridViewRowCancelEventArgs(row))
            dgdEntities.Refresh()
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A blank row is inserted at the clicked index, which pushes the clicked unit down one row.
    ''' The flag makes RowValidating place the new entity just before the unit now below it. Editing
    ''' starts at once so a name can be typed.
    ''' </summary>
    Private Sub GridViewRowInsert(sender As Object, e As EventArgs)
        Try
            _insertingUnit = True
            Dim rowIndex As Int16 = CType(CType(sender, ToolStripMenuItem).Tag.ToString(), Int16)
            dgdEntities.Rows(rowIndex).Selected = False
            dgdEntities.Rows.Insert(rowIndex, 1)
            dgdEntities.Rows(rowIndex).Selected = True
            dgdEntities.Rows(rowIndex).Cells("colName").Selected = True
            dgdEntities.BeginEdit(False)
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds six items (Cut, Copy, Paste, separator, Delete Unit, Insert Unit), each with its row,
    ''' column or text packed into its Tag for the handlers above. The shortcut keys only label the
    ''' items, and dgdEntities_KeyDown handles the keys themselves. If construction throws, the
    ''' function returns Nothing.
    ''' </summary>
    Private Function getToolStripItemCollection(owner As ContextMenuStrip, tag As String, rowindex As Integer, columnindex As Integer) As ToolStripItemCollection
        Try
            Dim array(5) As ToolStripItem
            array(0) = New ToolStripMenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_CUT", "Cut"))
            array(0).Tag = tag.ToString() & "," & rowindex.ToString() & "," & columnindex.ToString()
            CType(array(0), ToolStripMenuItem).ShortcutKeys = (CType((Keys.Control Or Keys.X), Keys))
            AddHandler array(0).Click, AddressOf GridViewCellCut
            array(1) = New ToolStripMenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_COPY", "Copy"))
            array(1).Tag = tag
            CType(array(1), ToolStripMenuItem).ShortcutKeys = (CType((Keys.Control Or Keys.C), Keys))
            AddHandler array(1).Click, AddressOf GridViewCellCopy
            array(2) = New ToolStripMenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_PASTE", "Paste"))
            CType(array(2), ToolStripMenuItem).ShortcutKeys = (CType((Keys.Control Or Keys.V), Keys))
            array(2).Tag = rowindex.ToString() & "," & columnindex.ToString()
            AddHandler array(2).Click, AddressOf GridViewCellPaste
            array(3) = New ToolStripSeparator()
            array(4) = New ToolStripMenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_DELETEUNIT", "Delete Unit"))
            array(4).Tag = rowindex.ToString()
            AddHandler array(4).Click, AddressOf GridViewRowDelete
            array(5) = New ToolStripMenuItem(GetResValue("WINUIREPTREE_CONTEXTMENU_INSERTUNIT", "Insert Unit"))
            array(5).Tag = rowindex.ToString()
            AddHandler array(5).Click, AddressOf GridViewRowInsert
            getToolStripItemCollection = New ToolStripItemCollection(owner, array)
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' A right-click on a text cell outside the distribution column selects only that cell. It then
    ''' disposes the previous strip and builds a new one with the cell's text, row and column
    ''' captured at that moment. Copy and Cut therefore use the text as it was when right-clicked.
    ''' </summary>
    Private Sub dgdEntities_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgdEntities.CellMouseDown
        Try
            If e.Button = MouseButtons.Right Then
                If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then

                    If dgdEntities.Columns(e.ColumnIndex).Name <> "colDistributionDirective" Then
                        Dim currentCell As DataGridViewCell = dgdEntities.Rows(e.RowIndex).Cells(e.ColumnIndex)
                        If TypeOf currentCell Is DataGridViewTextBoxCell Then
                            For Each sc As DataGridViewCell In dgdEntities.SelectedCells
                                sc.Selected = False
                            Next
                            currentCell.Selected = True

                            Dim textData As String = ""
                            If currentCell.Value IsNot Nothing Then
                                textData = currentCell.Value.ToString()
                            End If

                            If currentCell.ContextMenuStrip IsNot Nothing Then
                                currentCell.ContextMenuStrip.Dispose()
                            End If
                            currentCell.ContextMenuStrip = New ContextMenuStrip()
                            _ContextMenuItems = getToolStripItemCollection(currentCell.ContextMenuStrip, textData, currentCell.RowIndex, currentCell.ColumnIndex)
                            currentCell.ContextMenuStrip.Items.AddRange(_ContextMenuItems)

                        End If

                    End If

                End If
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keyboard cut, copy, paste and delete act on the first selected cell, except in the
    ''' distribution column. A Nothing value compares equal to "" here, so copy and cut skip empty
    ''' cells. The values set here reach the entity only when the row is validated.
    ''' </summary>
    Private Sub dgdEntities_KeyDown(sender As Object, e As KeyEventArgs) Handles dgdEntities.KeyDown
        Try
            If CType(sender, DataGridView).SelectedCells.Count > 0 Then
                Dim currentCell As DataGridViewCell = CType(sender, DataGridView).SelectedCells(0)
                If currentCell.RowIndex >= 0 And currentCell.ColumnIndex >= 0 And dgdEntities.Columns(currentCell.ColumnIndex).Name <> "colDistributionDirective" Then
                    If currentCell IsNot Nothing And TypeOf currentCell Is DataGridViewTextBoxCell Then
                        If e.KeyCode = Keys.V And e.Modifiers = Keys.Control And Clipboard.GetText() <> "" Then
                            currentCell.Value = Clipboard.GetText()
                        ElseIf e.KeyCode = Keys.C And e.Modifiers = Keys.Control And Not currentCell.Value = "" Then
                            Clipboard.SetText(currentCell.Value.ToString())
                        ElseIf e.KeyCode = Keys.X And e.Modifiers = Keys.Control And Not currentCell.Value = "" Then
                            Clipboard.SetText(currentCell.Value.ToString())
                            currentCell.Value = ""
                        ElseIf e.KeyCode = Keys.Delete Then
                            currentCell.Value = ""
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ucErrorHandler(ex.Message)
        End Try
    End Sub
End Class
