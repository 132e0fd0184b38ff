' Lets the user pick one unit from a reporting tree. A WinForms ucReportingTree, wrapped in a
' WindowsFormsHost, is placed inside the grid of the WPF PublishingDirectives1 control, whose OK
' and Cancel buttons end the dialog. The caller passes the root unit to the constructor, shows the
' form and, on DialogResult.OK, reads SelectedReportTreeUnit, which holds the Tag of the chosen
' node.
Option Explicit On
Option Strict On

Imports MeldeRen.Syracuse.WPFUI.DialogPublisher
Imports System.Windows.Forms.Integration
Imports System.Windows.Controls
Imports System.Windows.Forms

Imports Evdavia.NET.ReportTreeInterfaces
Imports Evdavia.NET.WinUI.ReportingTrees

Public Class frmSelectReportingTreeUnit

    Private mucReportingTree As ucReportingTree

    Private mobjRootUnit As Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity = Nothing
    Private mobjSelectedUnit As Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity = Nothing

    Public ReadOnly Property SelectedReportTreeUnit As Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity
        Get
            Return mobjSelectedUnit
        End Get
    End Property

    ''' <summary>
    ''' Sets a 440 by 420 starting size with a 240 by 200 minimum; the tree itself is built later,
    ''' in Load, from the stored root.
    ''' </summary>
    Public Sub New(ByVal RootUnit As Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity)


        ' This call is required by the designer.
        InitializeComponent()

        Me.Width = 440
        Me.Height = 420

        Me.MinimumSize = New System.Drawing.Size(240, 200)

        'Pass in default (Root) Tree Unit.  If user cancels out, this object will also be Nothing
        mobjRootUnit = RootUnit

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Re-runs the WPF layout and repaints the host each time the form is activated.
    ''' </summary>
    Private Sub frmManageReportingTrees_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        PublishingDirectives1.UpdateLayout()
        ElementHost2.Refresh()
    End Sub

    Private Sub frmSelectReportingTrees_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelpFile()
    End Sub

    Private Sub frmManageReportingTrees_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            PublishingDirectives1.btnTest.Visibility = System.Windows.Visibility.Collapsed

            ' The WPF button clicks are routed to the WinForms-style handlers below; only OK and
            ' Cancel stay visible.
            AddHandler PublishingDirectives1.btnOK.Click, AddressOf btnOK_Click
            AddHandler PublishingDirectives1.btnCancel.Click, AddressOf btnClose_Click

            Me.Text = GetResValue("SELECT_REP_TREE_FRMSELECTREPORTINGTREEUNIT_LOAD", "Select Reporting Tree Unit")

            mucReportingTree = New ucReportingTree(mobjRootUnit)
            mucReportingTree.AutoScroll = True
            Dim frmHost As New System.Windows.Forms.Integration.WindowsFormsHost()
            frmHost.Child = mucReportingTree
            frmHost.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            frmHost.VerticalAlignment = Windows.VerticalAlignment.Stretch

            PublishingDirectives1.gridMain.Children.Add(frmHost)

            mucReportingTree.Visible = True
            ' The tree is shown read-only: no rearranging, no check boxes and no edits. Any
            ' failure in this method goes to AppErrorHandler, and the form still opens.
            mucReportingTree.AllowReArrange = False
            mucReportingTree.CheckBoxes = False
            mucReportingTree.AllowEdits = False

            AssignBitmapToFormIcon(My.Resources.reportTree, Me)

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Searches the user control's children recursively for the control named tvReportingTree;
    ''' First throws if none is found, and DirectCast throws if it isn't a TreeView.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        Dim tvTree As System.Windows.Forms.TreeView

        'Find the correct treeview
        tvTree = DirectCast((From c As System.Windows.Forms.Control In mucReportingTree.Controls.Find("tvReportingTree", True)).First(), System.Windows.Forms.TreeView)

        'Get selected Unit in treeview
        If tvTree.SelectedNode Is Nothing Then
            ' With no node selected, the dialog stays open and SelectedReportTreeUnit keeps its
            ' value.
            AppInfoMessage(GetResValue("SELECT_REP_TREE_FRMSELECTREPORTINGTREEUNIT_TITLE", "Please select Reporting Tree Unit"), GetResValue("SELECT_REP_TREE_FRMSELECTREPORTINGTREEUNIT_BTNOK_CLICK", "Select Reporting Tree Unit"))
            Exit Sub
        End If

        ' The node's Tag must hold a ReportTreeEntity; any other type throws here.
        mobjSelectedUnit = DirectCast((tvTree.SelectedNode.Tag), Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs)
        'The Default Root Tree Unit is passed in, hence a value for mobjSelectedUnit is not returned
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
