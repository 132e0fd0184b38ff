' Hosts a reporting-tree editor and a filtered-data preview for the first worksheet of Excel's
' active workbook. The constructor stores the tree file name and whether a new tree is wanted, and
' the Load handler reads those fields to build the tree control under the reporting-trees folder.
' The preview control is given the tree control, so the two are linked. Cancel hides the form
' instead of closing it, so the instance and its controls stay alive.
Imports System.Windows.Forms
Public Class frmTreeViewConfig
    ''' <summary>
    ''' Created in the Load handler, not in the designer, because it needs the tree folder and the
    ''' workbook that exist only at run time.
    ''' </summary>
    Dim mucReportingTree As Global.Evdavia.NET.WinUI.ReportingTrees.ucReportingTree
    Dim mblnCreateNewTree As Boolean
    Dim mstrTreeFileName As String

    Private Sub frmTreeViewConfig_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        Call ShowHelpFile()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        btnSave.Text = GetResValue("EVDAVIAWIZARD_FRMTREECONFIG_SAVE", "Save")
        btnCancel.Text = GetResValue("EVDAVIAWIZARD_FRMTREECONFIG_CANCEL", "Close")
        Text = GetResValue("EVDAVIAWIZARD_FRMTREECONFIG_TITLE", "Edit Reporting Tree")

        ' This can throw when the add-in's workbook is found but lacks the ENG_BI_REPOS_PATH named
        ' range, because GetMetaDataPath is called with its default of throwing.
        Dim strTreePath As String = GetReportingTreesPath()

        ' Creates the folder up front so that a tree can be written there even on first use.
        If System.IO.Directory.Exists(strTreePath) = False Then
            System.IO.Directory.CreateDirectory(strTreePath)
        End If

        Dim xlApp = GetExcelApplication("")

        ' A new tree is seeded with an entity that uses the file name for both constructor
        ' arguments; an existing tree is opened by file name.
        If mblnCreateNewTree = True Then
            mucReportingTree = New Global.Evdavia.NET.WinUI.ReportingTrees.ucReportingTree(strTreePath, _
                                                                                      (New Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity(mstrTreeFileName, mstrTreeFileName)), _
                                                                                      True, False)

        Else
            mucReportingTree = New Global.Evdavia.NET.WinUI.ReportingTrees.ucReportingTree(strTreePath, mstrTreeFileName, _
                                                                                      True, False)
        End If

        ' This needs an open active workbook; Worksheets(1) is its first sheet, and the same sheet
        ' feeds the preview below.
        mucReportingTree.SetWorkbookAndInfo(xlApp.ActiveWorkbook.Worksheets(1), _
                    Globals.ThisAddIn.ColumnToSimpleFilterForValue)

        Me.pnlRepTree.Controls.Add(mucReportingTree)
        mucReportingTree.Visible = True
        mucReportingTree.AllowReArrange = True
        mucReportingTree.Dock = DockStyle.Fill
        Dim cuePreview = New Global.Evdavia.NET.WinUI.ReportingTrees.ucPreviewFilteredData(mucReportingTree, _
                        xlApp.ActiveWorkbook.Worksheets(1), Nothing)

        Me.pnlPreview.Controls.Add(cuePreview)
        cuePreview.Dock = DockStyle.Fill
        cuePreview.Visible = True
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Load reads these fields, so they must be set here before the form is shown.
    ''' </summary>
    Public Sub New(TreeFileName As String, CreateNewTree As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        mblnCreateNewTree = CreateNewTree
        mstrTreeFileName = TreeFileName
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

    End Sub
End Class
