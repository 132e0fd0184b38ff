' Lets the user tick reporting tree units in a checkbox tree and returns them through
' UserSelections. The constructor only stores the tree file name and sizes the form. Load builds
' the ucReportingTree from the reporting trees path and that file, places it in the grid of the
' WPF PublishingDirectives1 control through a WindowsFormsHost, and hooks the OK and Cancel
' buttons. OK closes the dialog only when at least one node under the first root is checked.
Imports System.Windows.Forms
Imports Evdavia.NET.WinUI.ReportingTrees
Imports System.Windows.Controls
Imports Evdavia.Core.RelationalDatabase
Imports Evdavia.Core.WinUI
Public Class frmSelectReportingTrees
	Public ReadOnly Property UserSelections() As ArrayList
		Get
			' Forwards to the tree control, which exists only after Load has run; reading this
			' earlier throws.
			Return mucReportingTree.UserSelections
		End Get
	End Property
	Private mstrTreeFileName As String = ""
	Private mucReportingTree As Global.Evdavia.NET.WinUI.ReportingTrees.ucReportingTree
	Public Sub New(TreeFileName As String)
		' This call is required by the Windows Form Designer. 
		Me.InitializeComponent()

		'set default form widths and height
		Me.Width = 440
		Me.Height = 420
		' The minimum size works out to 240 by 200 pixels.
		Me.MinimumSize = New System.Drawing.Size(10 * 24, 10 * 20)
		mstrTreeFileName = TreeFileName
	End Sub

	Private Sub frmManageReportingTrees_Activated(sender As Object, e As EventArgs) Handles Me.Activated
		PublishingDirectives1.UpdateLayout()
		ElementHost2.Refresh()
	End Sub
	Private Sub frmSelectReportingTrees_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles MyBase.HelpRequested
		Call ShowHelpFile()
	End Sub

	Private Sub frmManageReportingTrees_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		Try
			PublishingDirectives1.btnTest.Visibility = System.Windows.Visibility.Hidden
			AddHandler PublishingDirectives1.btnOK.Click, AddressOf btnOK_Click
			AddHandler PublishingDirectives1.btnCancel.Click, AddressOf btnClose_Click

			Me.Text = GetResValue("SELECT_REP_TREE_FRMSELECTREPORTINGTREES_LOAD", "Select Reporting Tree Units")
			mucReportingTree = New ucReportingTree(GetReportingTreesPath, mstrTreeFileName, False, True)

			mucReportingTree.AutoScroll = True
			' The Windows Forms tree cannot sit in a WPF grid directly, so it is wrapped in a
			' WindowsFormsHost that is stretched to fill the grid.
			Dim wfh As New System.Windows.Forms.Integration.WindowsFormsHost()
			wfh.Child = mucReportingTree
			wfh.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
			wfh.VerticalAlignment = Windows.VerticalAlignment.Stretch
			PublishingDirectives1.gridMain.Children.Add(wfh)


			mucReportingTree.Visible = True
			' The tree is shown with checkboxes but cannot be rearranged or edited, so the only
			' thing the user can do is tick units.
			mucReportingTree.AllowReArrange = False
			mucReportingTree.CheckBoxes = True
			mucReportingTree.AllowEdits = False

			AssignBitmapToFormIcon(My.Resources.reportTree, Me)

		Catch ex As Exception
			AppErrorHandler(ex.Message)
		End Try
	End Sub
	Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Finds the inner TreeView by name, searching child controls recursively; First throws if
		' no control has that name, and Nodes(0) needs at least one root node.
		Dim tvReportingTree As System.Windows.Forms.TreeView = CType(mucReportingTree.Controls.Find("tvReportingTree", True).First(), System.Windows.Forms.TreeView)
		If (CountCheckedNodes(tvReportingTree.Nodes(0)) = 0) Then
			AppInfoMessage(GetResValue("REP_TREE_GENERATE_FRMSELECTREPORTINGTREES_BTNOK_CLICK", "Please select Reporting Tree Units to generate."), GetResValue("SELECT_REP_TREE_FRMSELECTREPORTINGTREES_BTNOK_CLICK", "Select Reporting Tree Units"))
		Else
			DialogResult = DialogResult.OK
			Me.Close()
		End If
	End Sub
	''' <summary>
	''' Counts the node itself when checked, then adds the counts of its whole subtree. For an
	''' unchecked root with one checked child that itself has a checked child, the result is 0 + 1 +
	''' 1 = 2.
	''' </summary>
	Public Function CountCheckedNodes(rootNode As TreeNode) As Integer
		Dim countChecked As Integer = 0
		If rootNode.Checked Then countChecked = 1
		For Each node As TreeNode In rootNode.Nodes
			countChecked += CountCheckedNodes(node)
		Next
		Return countChecked
	End Function
	Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Unlike the other dialogs, Cancel here sets its result explicitly before closing.
		DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub
End Class
