' Hosts a WPF tree-management control inside a Windows Forms dialog. The dialog reuses the
' PublishingDirectives1 host's grid, and turns the host's Cancel button into a Close button while
' hiding OK and Test. The control's Add, Edit, Delete, Rename and Duplicate events go to handlers
' that prompt through frmInputString and check names with the controller's ReportTreeManager.
' Delete, Rename and Duplicate change the stored trees, then rebuild the control and call
' OnTreesChanged. Add and Edit instead close this form and hand off to
' UserConfigureReportingTrees. The constructor's controller supplies the Excel application,
' workbook and trees folder.
Imports Evdavia.NET.WpfUi.Publishing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ValmeVex.ExcelFunctions

Class frmManageReportingTrees
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the constructor and read by Load and by every tree handler for ExcelApplication,
    ''' ReportingTreesPath and ReportTreeManager, so it must be non-null before the form loads.
    ''' </summary>
    Private mobjController As ReportingTreeUIController
    ''' <summary>
    ''' Replaced on each SetUpucManageTrees call; handlers read SelectedReportingTree from whichever
    ''' instance is current.
    ''' </summary>
    Private ucManageTrees As Evdavia.NET.WpfUi.Publishing.ucManageTrees


    Public Sub New(ByVal controller As ReportingTreeUIController)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Applied after InitializeComponent so these size and border settings override whatever
        ' the designer set.
        Me.Width = 560
        Me.Height = 380
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        mobjController = controller
    End Sub

    ''' <summary>
    ''' Re-runs WPF layout and repaints the element host each time the form is activated, including
    ''' when focus returns after the child dialogs opened by the handlers close.
    ''' </summary>
    Private Sub frmManageReportingTrees_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.PublishingDirectives1.UpdateLayout()
        Me.ElementHost2.Refresh()
    End Sub


    Private Sub frmManageReportingTrees_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested

        Call ShowHelpByTopicID(Me, "803")

    End Sub

    Private Sub frmManageReportingTrees_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' The relabelled Cancel button is wired to btnClose_Click and becomes the dialog's
            ' only close button once OK and Test are collapsed.
            PublishingDirectives1.btnCancel.Content = GetResValue("CLOSE_FRMMANAGEREPORTINGTREES_LOAD", "Close")

            PublishingDirectives1.btnCancel.Margin = New System.Windows.Thickness(0, 0, 18, 10)
            PublishingDirectives1.btnOK.Visibility = System.Windows.Visibility.Collapsed
            PublishingDirectives1.btnTest.Visibility = System.Windows.Visibility.Collapsed
            AddHandler PublishingDirectives1.btnCancel.Click, AddressOf btnClose_Click

            Text = GetResValue("MANAGE_REPORTING_TREES_FRMMANAGEREPORTINGTREES", "Manage Reporting Trees")
            ' The control is built before the edit-mode check, so it exists even when the form
            ' closes straight away below.
            SetUpucManageTrees()

            AssignBitmapToFormIcon(My.Resources.reporttreeicon, Me)

            ' While a cell is being edited, the user is told to finish it and the form closes from
            ' within Load, so no tree action can start.
            If IsExcelInEditMode(mobjController.ExcelApplication) Then
                AppInfoMessage(GetResValue("CELL_EDITED_EXCEL_FRMMANAGEREPORTINGTREES_LOAD", "A cell is currently being edited in Excel, please finish editing this cell before trying again."), GetResValue("REPORTING_TREES_FRMMANAGEREPORTINGTREES_LOAD", "Reporting Trees"))
                Close()
            End If

        Catch ex As Exception

            ' Any exception during setup is reported by message only; the form itself is still
            ' shown.
            AppErrorHandler(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Detects cell-edit mode indirectly by calling Goto with a reference meant not to resolve and
    ''' inspecting the exception that results. Only a message starting with "Goto method" yields
    ''' True. Any other message, or no exception at all, yields False, so the result depends on the
    ''' leading text of Excel's error message.
    ''' </summary>
    Private Function IsExcelInEditMode(ByVal oExcel As Microsoft.Office.Interop.Excel.Application) As Boolean

        'Returns True if cell in Excel is in edit mode

        Dim bEdit As Boolean = False

        Try

            'Try literally going to a null reference in Excel.
            'The error returned will be different if a cell is currently being edited by Excel.

            oExcel.Goto("###")

        Catch ex As Exception

            If ex.Message.StartsWith("Goto method") Then

                bEdit = True

            End If

        End Try

        IsExcelInEditMode = bEdit

    End Function

    ''' <summary>
    ''' Clears the host grid and builds a fresh control from the active workbook and the trees
    ''' folder, so after a delete, rename or copy the list matches the stored trees. The old control
    ''' is discarded, so event handlers are attached only to the new instance and the previous
    ''' selection is lost on each rebuild.
    ''' </summary>
    Private Sub SetUpucManageTrees()
        PublishingDirectives1.gridMain.Children.Clear()
        ucManageTrees = New Evdavia.NET.WpfUi.Publishing.ucManageTrees(mobjController.ExcelApplication.ActiveWorkbook, mobjController.ReportingTreesPath)
        ' Copies the collapsed OK button's template and foreground so the control's own buttons
        ' match the host's styling.
        ucManageTrees.SetButtonTemplates(PublishingDirectives1.btnOK.Template, PublishingDirectives1.btnOK.Foreground)
        PublishingDirectives1.gridMain.Children.Add(ucManageTrees)
        ucManageTrees.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch
        ucManageTrees.VerticalAlignment = System.Windows.VerticalAlignment.Stretch

        AddHandler ucManageTrees.AddClick, AddressOf ucAdd_Click
        AddHandler ucManageTrees.EditClick, AddressOf ucEdit_Click
        AddHandler ucManageTrees.DeleteClick, AddressOf ucDelete_Click
        AddHandler ucManageTrees.RenameClick, AddressOf ucRename_Click
        AddHandler ucManageTrees.DuplicateClick, AddressOf ucDuplicate_Click

    End Sub

    ''' <summary>
    ''' Opens an empty name prompt. On OK, a name that already exists shows a message and the method
    ''' calls itself to prompt again, until a new name is entered or the prompt is cancelled. A new
    ''' name is checked for illegal file-name characters. The form then hides, lets pending messages
    ''' run, closes, and passes the name to UserConfigureReportingTrees with True.
    ''' </summary>
    Private Sub ucAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim frmInputString As New frmInputString(mobjController, GetResValue("REPORTING_TREE_NAME_FRMMANAGEREPORTINGTREES_UCADD_CLICK", "Enter Reporting Tree Name"), "")

            frmInputString.ShowDialog()

            If frmInputString.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim strTreeName As String = frmInputString.InputValue

                If mobjController.ReportTreeManager.DoesTreeExist(strTreeName) Then
                    AppInfoMessage(GetResValue("REPORTING_TREE_FRMMANAGEREPORTINGTREES_UCADD_CLICK", "The Reporting Tree """) & strTreeName & GetResValue("ALREADY_EXISTS_FRMMANAGEREPORTINGTREES_UCADD_CLICK", """ already exists. Please use a different name."), GetResValue("REP_TREE_EXISTS_FRMMANAGEREPORTINGTREES_UCADD_CLICK", "Reporting Tree already exists"))
                    ' Each repeated duplicate name adds one level of recursion.
                    ucAdd_Click(sender, e)
                Else
                    ' The character check runs after the existence check; a failing name throws
                    ' UserError, which the Catch below reports, and the form stays open.
                    AssertNoInvalidFileNameChars(strTreeName)
                    Me.Hide()
                    Application.DoEvents()
                    Me.Close()
                    UserConfigureReportingTrees(mobjController, strTreeName, True)
                End If

            End If

        Catch ex As Exception

            AppErrorHandler(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when no tree is selected. It hides the form and makes Excel visible before
    ''' configuring the selected tree with False. Unlike Add, the form is closed only after
    ''' UserConfigureReportingTrees returns.
    ''' </summary>
    Private Sub ucEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim selectedRT As TreeMeta = ucManageTrees.SelectedReportingTree
            If selectedRT Is Nothing = False Then
                Me.Hide()
                mobjController.ExcelApplication.Visible = True
                Application.DoEvents()
                UserConfigureReportingTrees(mobjController, selectedRT.Name, False)
                Me.Close()
            End If
        Catch ex As Exception

            AppErrorHandler(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected tree after up to two confirmations, each defaulting to No. If any
    ''' layouts use the tree, they are listed and a second Yes is needed. That Yes removes the tree
    ''' from those layouts before deleting it. A No at either prompt leaves trees and layouts
    ''' unchanged.
    ''' </summary>
    Private Sub ucDelete_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim selectedRT As TreeMeta = ucManageTrees.SelectedReportingTree
            If selectedRT Is Nothing = False Then

                If MsgBox(GetResValue("SURE_DEL_REP_TREE_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "Are you sure you want to delete this Reporting Tree?"), MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation _
           + MsgBoxStyle.DefaultButton2, GetResValue("DEL_REP_TREE1_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "Delete Reporting Tree")) = MsgBoxResult.Yes Then

                    Dim treeInUseBy = GetLayoutsWithReportingTree(mobjController, selectedRT.Name)
                    Dim deleteTree As Boolean = False
                    If treeInUseBy.Count > 0 Then
                        Dim msg As String = vbCrLf
                        ' Builds one indented line per layout: for layouts "A" and "B", msg
                        ' becomes CRLF, " > A", CRLF, " > B", CRLF.
                        For Each layout As String In treeInUseBy
                            msg &= " > " & layout & vbCrLf
                        Next
                        If MsgBox(GetResValue("REP_TREE_USED_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "This Reporting Tree is used in the following layouts:") & vbCrLf & msg & vbCrLf & GetResValue("SR_DEL_REP_TREE_WTH_LYT_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "Are you sure you want to delete it (this will remove the Reporting Tree from the above layouts)?"), MsgBoxStyle.YesNo + MsgBoxStyle.Information _
                            + MsgBoxStyle.DefaultButton2, GetResValue("DEL_REP_TREE2_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "Delete Reporting Tree")) = MsgBoxResult.Yes Then
                            ' Layout references are removed before the tree is deleted; if this
                            ' throws, the Catch skips the delete and the tree remains.
                            RemoveReportingTreeFromLayouts(mobjController, selectedRT.Name)
                            deleteTree = True
                        Else
                            deleteTree = False
                        End If
                    Else
                        deleteTree = True
                    End If

                    ' A successful delete rebuilds the list and notifies the controller, in that
                    ' order, as Rename and Duplicate also do.
                    If deleteTree Then
                        mobjController.ReportTreeManager.DeleteTree(selectedRT.Name)
                        SetUpucManageTrees()
                        mobjController.OnTreesChanged()
                    End If

                End If

            End If
        Catch ex As Exception

            AppErrorHandler(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Prompts with the selected tree's current name. An illegal character throws before the empty
    ''' check, and an empty name does nothing. A name that already exists shows a message and leaves
    ''' the tree as it is; otherwise the tree is renamed, the list rebuilt and the controller
    ''' notified.
    ''' </summary>
    Private Sub ucRename_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim selectedRT As TreeMeta = ucManageTrees.SelectedReportingTree
            If selectedRT Is Nothing = False Then
                Dim frmInputString As New frmInputString(mobjController, GetResValue("NEW_TREE_NAME_FRMMANAGEREPORTINGTREES_UCRENAME_CLICK", "Enter New Reporting Tree Name"), selectedRT.Name)

                frmInputString.ShowDialog()

                If frmInputString.DialogResult = Windows.Forms.DialogResult.OK Then

                    Dim treeName As String = frmInputString.InputValue

                    AssertNoInvalidFileNameChars(treeName)

                    If Not String.IsNullOrEmpty(treeName) Then

                        ' The control has not been rebuilt since the prompt opened, so this reads
                        ' the same selection as selectedRT.
                        Dim selTree As TreeMeta = ucManageTrees.SelectedReportingTree
                        Dim newtreePathFile As String = modCommon.WrapPath(mobjController.ReportingTreesPath) & treeName & ".tre"

                        If Not mobjController.ReportTreeManager.DoesTreeExist(treeName) Then
                            mobjController.ReportTreeManager.RenameTree(selTree.Name, treeName)
                            SetUpucManageTrees()
                            mobjController.OnTreesChanged()
                        Else

                            MessageBox.Show(GetResValue("REP_TREE_ALREADY_EXISTS_FRMMANAGEREPORTINGTREES_UCRENAME_CLICK", "A Reporting tree with that name already exists."), GetResValue("REP_TREE_EXISTS_FRMMANAGEREPORTINGTREES_UCRENAME_CLICK", "Report Tree Exists"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        selTree = Nothing

                    End If

                End If
            End If
        Catch ex As Exception

            AppErrorHandler(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as rename, but the prompt is prefilled with the "Copy of " text plus
    ''' the selected name. For example, selecting "Sales" offers "Copy of Sales". CopyReportTree
    ''' keeps the source tree, so a successful copy leaves both trees listed.
    ''' </summary>
    Private Sub ucDuplicate_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim selectedRT As TreeMeta = ucManageTrees.SelectedReportingTree
            If selectedRT Is Nothing = False Then
                Dim frmInputString As New frmInputString(mobjController, GetResValue("NEW_TREE_NAME_FRMMANAGEREPORTINGTREES_UCDUPLICATE_CLICK", "Enter New Reporting Tree Name"), GetResValue("COPY_OF_FRMMANAGEREPORTINGTREES_UCDUPLICATE_CLICK", "Copy of ") & ucManageTrees.SelectedReportingTree.Name)

                frmInputString.ShowDialog()

                If frmInputString.DialogResult = Windows.Forms.DialogResult.OK Then

                    Dim treeName As String = frmInputString.InputValue

                    AssertNoInvalidFileNameChars(treeName)

                    If Not String.IsNullOrEmpty(treeName) Then
                    Dim selTree As TreeMeta = ucManageTrees.SelectedReportingTree
                    Dim newtreePathFile As String = modCommon.WrapPath(mobjController.ReportingTreesPath) & treeName & ".tre"

                    If Not mobjController.ReportTreeManager.DoesTreeExist(treeName) Then
                        mobjController.ReportTreeManager.CopyReportTree(selTree.Name, treeName)
                        SetUpucManageTrees()
                        mobjController.OnTreesChanged()
                    Else
                        MessageBox.Show(GetResValue("REP_TREE_ALREADY_EXISTS_FRMMANAGEREPORTINGTREES_UCDUPLICATE_CLICK", "A Reporting tree with that name already exists."), GetResValue("REP_TREE_EXISTS_FRMMANAGEREPORTINGTREES_UCDUPLICATE_CLICK", "Report Tree Exists"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    selTree = Nothing
                    End If

                End If
            End If
        Catch ex As Exception

            AppErrorHandler(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Attached in Load to the host's Cancel button, which is relabelled Close.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Throws UserError naming the rejected text instead of returning a flag, so callers stop at
    ''' the first bad name and their Catch shows the message. Tree names are joined to the trees
    ''' folder with a ".tre" extension, which is why file-name rules apply.
    ''' </summary>
    Private Sub AssertNoInvalidFileNameChars(ByVal FileName As String)
        If ContainsIllegalFileNameChars(FileName) Then
            Throw New UserError(String.Format(GetResValue("FILE_ILLGL_CHR_FRMMANAGEREPORTINGTREES_ASSERTNOINVALIDFILENAMECHARS", "The filename specified {0} contains illegal characters."), FileName))
        End If
    End Sub

End Class
