#Region "Imports"
Imports System.IO
Imports Microsoft.Office.Interop
Imports Evdavia.NET
Imports Evdavia.NET.ReportTreeInterfaces
#End Region

Friend Class IntelligenceReportingTrees
    Inherits System.Windows.Forms.UserControl

    Friend Event ReportTreeSelected(ByVal treeName As String)
    Private mstrReportingTreeFilesPath As String
    Private mobjReportingTreeConfigInstance As IReportingTreeConfiguration

    Friend Sub LoadTrees(ByVal treesPath As String, ByVal workbook As Excel.Workbook)

        ' set the 'No Trees found' label
        lblNoTrees.Text = StringResourceTable.GetStringByResourceID("LABEL_TASKPANE_REPORTTREES_NOREPORTTREESCREATED")

        ' Clear metroliststyle 
        metlstReportingTrees.ClearRows()
        Dim treeList As New List(Of String)

        ' Store the report trees path in case user wants to save/reload reports
        mstrReportingTreeFilesPath = treesPath
        Dim objReportTreeManager As ReportTreeManager
        ' An empty path reads trees from the workbook. A path that does not exist returns here
        ' with the list already cleared and the no-trees label shown.
        If Not String.IsNullOrEmpty(treesPath) Then
            If Directory.Exists(treesPath) Then
                objReportTreeManager = New ReportTreeManager(treesPath)
            Else
                ' path does not exist
                lblNoTrees.Visible = True
                Return
            End If
        Else
            'This is here in case the caller to LoadTrees doesn't set a treePath
            'In that scenario we pick up the Tree from within the excel file itself via workbook.
            objReportTreeManager = New ReportTreeManager(workbook)
        End If

        treeList = objReportTreeManager.GetTreeList().ToList()

        ' List.Sort uses the default culture-aware string comparer, so trees appear in
        ' alphabetical order whichever source supplied them.
        treeList.Sort()
        For Each treeName As String In treeList
            ' Each row gets a fresh GUID string, so no two rows share that value even when tree
            ' names repeat.
            metlstReportingTrees.AddRow(treeName, System.Guid.NewGuid.ToString(), "", True)
        Next

        lblNoTrees.Visible = (treeList.Count = 0)
    End Sub

    Friend Sub SetReportingTreeConfigInstance(ByVal reportingTreeConfigInstance As IReportingTreeConfiguration)
        mobjReportingTreeConfigInstance = reportingTreeConfigInstance
    End Sub


    Friend Function GetTotalItemHeightOutOfView()
        ' Calculate total height of all the items offscreen and pass the value back to the task pane
        ' for scrolling purposes
        Dim iHeightOutOfView As Integer
        ' For example, 20 rows of 30 in a 455-high list give 600 - 455 = 145. A list with spare
        ' room gives a negative result, which the next line clamps to 0.
        iHeightOutOfView = metlstReportingTrees.GetTotalRowsHeight() - metlstReportingTrees.Height
        If iHeightOutOfView < 0 Then iHeightOutOfView = 0
        Return iHeightOutOfView
    End Function

    Friend Function GetHeightRequiredForFullView()
        ' calculate the height required to view all the items
        Return metlstReportingTrees.GetTotalRowsHeight() + metlstReportingTrees.Top
    End Function

#Region "Styling"
    Dim _defaultcolor As Color = Color.Black
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        metlstReportingTrees.ScrollBarColor = _defaultcolor
        metlstReportingTrees.RowBorderColor = _defaultcolor
        metlstReportingTrees.RowTextColor = _defaultcolor
        metlstReportingTrees.RowMouseHoverColor = Color.Black
        metlstReportingTrees.BorderColor = _defaultcolor
        metlstReportingTrees.RowCursor = Cursors.Hand
        metlstReportingTrees.NoBorder = True
    End Sub
#End Region

    Private Sub metlstReportingTrees_ItemSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles metlstReportingTrees.ItemSelected
        ' The sender is the clicked item, not the list. CType throws if ItemSelected is raised
        ' with any other sender.
        Dim selectedTreeName As String = CType(sender, MetroStyleListItem).Text
        ' Raise event
        RaiseEvent ReportTreeSelected(selectedTreeName)
    End Sub
End Class
