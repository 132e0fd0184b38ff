' Shows a reporting tree file with check boxes, with rearranging and editing turned off, so the
' user can tick units, and hands the ticked units back through UserSelections. The tree control is
' built only in Load, from the file name the constructor stored, so the form must be loaded before
' UserSelections is read.
Imports Evdavia.NET.WinUI.ReportingTrees

Public Class frmSelectReportTreeItems
    Private mstrTreeFileName As String = ""
    Private mucReportingTree As ucReportingTree

    Public Sub New(TreeFileName As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        mstrTreeFileName = TreeFileName

    End Sub
    Private Sub frmSelectReportTreeItems_HelpRequested(sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ShowHelpFile()
    End Sub

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = GetResValue("EVDAVIAWIZARD_FRMSELECTTREEUNITS_TITLE", "Select Reporting Tree Units")
        btnOK.Text = GetResValue("EVDAVIAWIZARD_FRMSELECTTREEUNITS_OK", "OK")
        btnCancel.Text = GetResValue("EVDAVIAWIZARD_FRMSELECTTREEUNITS_CANCEL", "Cancel")

        mucReportingTree = New ucReportingTree(GetReportingTreesPath, mstrTreeFileName, False, True)
        pnlRepTree.Controls.Add(mucReportingTree)
        mucReportingTree.Visible = True

        mucReportingTree.AllowReArrange = False
        mucReportingTree.CheckBoxes = True
        mucReportingTree.AllowEdits = False
    End Sub

    ''' <summary>
    ''' Before Load has run, mucReportingTree is Nothing and this getter throws. Both buttons only
    ''' hide the form, so the ticks are still there when the caller reads this afterwards.
    ''' </summary>
    Public ReadOnly Property UserSelections As ArrayList
        Get
            Return mucReportingTree.UserSelections
        End Get
    End Property

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

End Class
