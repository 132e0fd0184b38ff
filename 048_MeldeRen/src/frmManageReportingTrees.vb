' Lists the reporting trees stored as .tre files in the reporting-trees folder, using a WPF
' control hosted in the PublishingDirectives1 element, and carries out Add, Edit, Delete, Rename
' and Duplicate on those files. Load prepares the element's buttons and builds the list through
' SetUpucManageTrees. It then closes the form at once if Excel is editing a cell. Rename and
' Duplicate copy a tree file and rewrite it through ReportTreeEntity, and Delete also removes the
' tree from the layouts that use it; all three rebuild the list afterwards. Name checks go through
' AssertNoInvalidFileNameChars, whose UserError is caught by each handler and shown through
' AppErrorHandler.
Imports System.IO
Imports System.Collections.ObjectModel
Imports Evdavia.NET.ReportTreeInterfaces

Public Class frmManageReportingTrees

    ''' <summary>
    ''' Replaced by a new instance on every SetUpucManageTrees call; the handlers read
    ''' SelectedReportingTree from whichever instance is current.
    ''' </summary>
    Dim ucManageTrees As Global.Evdavia.NET.WpfUi.Publishing.ucManageTrees

    Public Sub New()
        InitializeComponent()
        Width = 560
        Height = 380
        MaximizeBox = False
        MinimizeBox = False
        ' A fixed border with both boxes turned off keeps the dialog at 560 by 380, so unlike the
        ' distribution form it needs no minimum size.
        FormBorderStyle = FormBorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Forces a WPF layout pass on the hosted element and refreshes its host whenever the form is
    ''' activated.
    ''' </summary>
    Private Sub frmManageReportingTrees_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        PublishingDirectives1.UpdateLayout()
        ElementHost2.Refresh()
    End Sub

    Private Sub frmManageReportingTrees_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

        ' Opens the help file with no specific topic.
        ShowHelpFile()

    End Sub

    Private Sub frmManageReportingTrees_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim objBitmap As Bitmap

        ' Any exception reports through AppErrorHandler and skips the rest of Load, including the
        ' edit-mode check.
        Try
            PublishingDirectives1.btnCancel.Content = GetResValue("CLOSE_FRMMANAGEREPORTINGTREES_LOAD", "Close")
            PublishingDirectives1.btnCancel.Margin = New System.Windows.Thickness(0, 0, 18, 10)

            PublishingDirectives1.btnOK.Visibility = System.Windows.Visibility.Collapsed
            PublishingDirectives1.btnTest.Visibility = System.Windows.Visibility.Collapsed
            AddHandler PublishingDirectives1.btnCancel.Click, AddressOf btnClose_Click

            MyBase.Text = GetResValue("MANAGE_REPORTING_TREES_FRMMANAGEREPORTINGTREES", "Manage Reporting Trees")

            SetUpucManageTrees()

            objBitmap = My.Resources.repTreeFull

            AssignBitmapToFormIcon(objBitmap, Me)

            ' Runs after the list and icon are set up; when Excel is editing a cell the user is
            ' told to finish first and the form closes from within its own Load.
            If IsExcelInEditMode(Globals.ThisAddIn.Application) Then
                AppInfoMessage(GetResValue("CELL_EDITED_EXCEL_FRMMANAGEREPORTINGTREES_LOAD", _
                                           "A cell is currently being edited in Excel, please finish editing this cell before trying again."), _
                               GetResValue("REPORTING_TREES_FRMMANAGEREPORTINGTREES_LOAD", _
                                           "Reporting Trees"))
                Me.Close()
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks Excel to go to the reference "###", which is not a valid target, so the call is
    ''' expected to throw. Only an exception whose message begins with "Goto method" counts as edit
    ''' mode. Any other exception, or none, returns False.
    ''' </summary>
    Private Function IsExcelInEditMode(ByVal oExcel As Microsoft.Office.Interop.Excel.Application) As Boolean
        ' Determines if Excel is in cell edit move so the calling code can determine whether to execute

        Dim rtn As Boolean = False
        Try
            ' Try to return to a bogus cell address
            oExcel.Goto("###")
        Catch exp As Exception
            ' Check for error message
            If exp.Message.StartsWith("Goto method") Then
                rtn = True
            End If
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Clears the grid, builds a new tree list for the active workbook from the reporting-trees
    ''' folder, and copies the hidden OK button's template and foreground to it. Called from Load
    ''' and after Delete, Rename and Duplicate.
    ''' </summary>
    Private Sub SetUpucManageTrees()

        PublishingDirectives1.gridMain.Children.Clear()

        ucManageTrees = New Global.Evdavia.NET.WpfUi.Publishing.ucManageTrees(Globals.ThisAddIn.Application.ActiveWorkbook, _
                                                                        GetReportingTreesPath)

        ucManageTrees.SetButtonTemplates(PublishingDirectives1.btnOK.Template, _
                                             PublishingDirectives1.btnOK.Foreground)

        PublishingDirectives1.gridMain.Children.Add(ucManageTrees)
        ucManageTrees.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        ucManageTrees.VerticalAlignment = Windows.VerticalAlignment.Stretch


        ' Each rebuild wires the new instance afresh, including DuplicateClick, which this list
        ' has in addition to the four actions shared with the distribution form.
        AddHandler ucManageTrees.AddClick, AddressOf ucAdd_Click
        AddHandler ucManageTrees.EditClick, AddressOf ucEdit_Click
        AddHandler ucManageTrees.DeleteClick, AddressOf ucDelete_Click
        AddHandler ucManageTrees.RenameClick, AddressOf ucRename_Click
        AddHandler ucManageTrees.DuplicateClick, AddressOf ucDuplicate_Click
    End Sub


    ''' <summary>
    ''' Prompts for a name, and a cancelled prompt ends the handler. When the name's .tre file
    ''' already exists, a message is shown and the handler calls itself to prompt again, nesting one
    ''' call per retry until the user cancels or gives a free name. A free name is checked, the form
    ''' closes, and the configuration routine opens with True for a new tree.
    ''' </summary>
    Private Sub ucAdd_Click(sender As Object, e As EventArgs)
        Try

            Dim FileName As String
            Dim frmInputString As frmInputString

            frmInputString = New frmInputString(GetResValue("REPORTING_TREE_NAME_FRMMANAGEREPORTINGTREES_UCADD_CLICK", "Enter Reporting Tree Name"), "")
            frmInputString.ShowDialog()
            If frmInputString.DialogResult = System.Windows.Forms.DialogResult.OK Then

                FileName = frmInputString.InputValue

                If File.Exists(GetReportingTreesPath() & "\\" & FileName & ".tre") Then
                    AppInfoMessage(GetResValue("REPORTING_TREE_FRMMANAGEREPORTINGTREES_UCADD_CLICK", "The Reporting Tree """) & FileName & GetResValue("ALREADY_EXISTS_FRMMANAGEREPORTINGTREES_UCADD_CLICK", """ already exists. Please use a different name."), GetResValue("REP_TREE_EXISTS_FRMMANAGEREPORTINGTREES_UCADD_CLICK", "Reporting Tree already exists"))
                    ucAdd_Click(sender, e)
                Else

                    ' A name with illegal characters or @ throws UserError here, which the catch
                    ' below shows, leaving the form open.
                    AssertNoInvalidFileNameChars(FileName)

                    Me.Close()
                    UserConfigureReportingTrees(FileName, True)

                End If

            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the selected tree's file path with False for an existing tree and closes the form
    ''' after that call returns; with no selection nothing happens.
    ''' </summary>
    Private Sub ucEdit_Click(sender As Object, e As EventArgs)
        Try
            Dim namedDir As Global.Evdavia.NET.WpfUi.Publishing.TreeMeta

            namedDir = ucManageTrees.SelectedReportingTree

            If namedDir IsNot Nothing Then

                UserConfigureReportingTrees(namedDir.TreePath, False)

                Me.Close()

            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub ucDelete_Click(sender As Object, e As EventArgs)

        Try
            Dim selectedTree As Global.Evdavia.NET.WpfUi.Publishing.TreeMeta
            selectedTree = ucManageTrees.SelectedReportingTree

            ' AndAlso means the confirmation appears only when a tree is selected.
            If selectedTree IsNot Nothing AndAlso MsgBox(GetResValue("SURE_DEL_REP_TREE_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "Are you sure you want to delete this Reporting Tree?"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, GetResValue("DEL_REP_TREE1_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "Delete Reporting Tree")) = MsgBoxResult.Yes Then
                Dim layoutString As String

                Dim layouts As ObservableCollection(Of String) = GetLayoutsWithReportingTree(selectedTree.Name)
                Dim deleteResult As Boolean = False
                ' Layouts that use the tree need a second confirmation listing them; for layouts A
                ' and B the list is a line break followed by " > A" and " > B", each ending in a
                ' line break. Answering No leaves deleteResult False, so neither the layouts nor
                ' the file are touched.
                If layouts.Count > 0 Then
                    layoutString = vbCrLf
                    For Each layout As String In layouts
                        layoutString = layoutString & " > " & layout & vbCrLf
                    Next

                    If MsgBox(GetResValue("REP_TREE_USED_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "This Reporting Tree is used in the following layouts:") & vbCrLf & _
                           layoutString & vbCrLf & _
                           GetResValue("SR_DEL_REP_TREE_WTH_LYT_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "Are you sure you want to delete it (this will remove the Reporting Tree from the above layouts)?"), _
                           MsgBoxStyle.YesNo Or MsgBoxStyle.Information, GetResValue("DEL_REP_TREE2_FRMMANAGEREPORTINGTREES_UCDELETE_CLICK", "Delete Reporting Tree")) = MsgBoxResult.Yes Then
                        RemoveReportingTreeFromLayouts(selectedTree.Name)
                        deleteResult = True
                    End If
                Else
                    deleteResult = True
                End If
                ' Layout references are removed before the file is deleted, and the list is
                ' rebuilt only when a delete happened.
                If deleteResult Then
                    File.Delete(selectedTree.TreePath)
                    SetUpucManageTrees()
                End If
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prompts with the selected tree's name prefilled. On OK, a valid and non-empty name is turned
    ''' into a new file path, and an existing file at that path blocks the rename with an
    ''' information message.
    ''' </summary>
    Private Sub ucRename_Click(sender As Object, e As EventArgs)

        Try
            If ucManageTrees.SelectedReportingTree IsNot Nothing Then
                Dim InputValue As New frmInputString(GetResValue("NEW_TREE_NAME_FRMMANAGEREPORTINGTREES_UCRENAME_CLICK", "Enter New Reporting Tree Name"), Me.ucManageTrees.SelectedReportingTree.Name)
                Dim origTree As Global.Evdavia.NET.WpfUi.Publishing.TreeMeta

                InputValue.ShowDialog()

                If InputValue.DialogResult = System.Windows.Forms.DialogResult.OK Then

                    Dim newName As String = InputValue.InputValue

                    AssertNoInvalidFileNameChars(newName)

                    If Not String.IsNullOrEmpty(newName) Then
                        origTree = Me.ucManageTrees.SelectedReportingTree

                        Dim newFilePath As String = GetReportingTreesPath() & newName & ".tre"

                        If Not File.Exists(newFilePath) Then
                            Dim td As ReportTreeEntity
                            ' The file is copied to the new path and the original deleted before
                            ' the copy is loaded, so on disk the rename acts as a move; then the
                            ' root's Name and ID take the new name and the result is saved.
                            File.Copy(origTree.TreePath, newFilePath)
                            File.Delete(origTree.TreePath)
                            td = New ReportTreeEntity(newFilePath)
                            td.Name = newName
                            ' Children are repointed before td.ID is reassigned because the
                            ' comparison needs the old ID; for example, renaming a root with ID
                            ' Sales to Regions changes each direct child whose ParentID is Sales
                            ' to Regions. Only entries in td.Children are visited.
                            If td.Children IsNot Nothing Then
                                For Each child As ReportTreeEntity In td.Children
                                    If child.ParentID = td.ID Then
                                        child.ParentID = newName
                                    End If
                                Next
                            End If
                            td.ID = newName
                            td.Save(newFilePath)
                            SetUpucManageTrees()
                        Else
                            MessageBox.Show(GetResValue("REP_TREE_ALREADY_EXISTS_FRMMANAGEREPORTINGTREES_UCRENAME_CLICK", "A Reporting tree with that name already exists."), GetResValue("REP_TREE_EXISTS_FRMMANAGEREPORTINGTREES_UCRENAME_CLICK", "Report Tree Exists"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                        End If

                        origTree = Nothing
                    End If
                End If
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Proposes "Copy of " plus the selected name. On OK with a valid, unused name, the file is
    ''' copied, loaded, given the new Name, saved, and the list is rebuilt. The original file stays,
    ''' and the copy keeps the original ID and its children's ParentID values.
    ''' </summary>
    Private Sub ucDuplicate_Click(sender As Object, e As EventArgs)
        Try
            If ucManageTrees.SelectedReportingTree IsNot Nothing Then
                Dim InputValue As New frmInputString(GetResValue("NEW_TREE_NAME_FRMMANAGEREPORTINGTREES_UCDUPLICATE_CLICK", "Enter New Reporting Tree Name"), GetResValue("COPY_OF_FRMMANAGEREPORTINGTREES_UCDUPLICATE_CLICK", "Copy of ") & ucManageTrees.SelectedReportingTree.Name)
                Dim origTree As Global.Evdavia.NET.WpfUi.Publishing.TreeMeta

                InputValue.ShowDialog()

                If InputValue.DialogResult = System.Windows.Forms.DialogResult.OK Then

                    Dim newName As String = InputValue.InputValue

                    AssertNoInvalidFileNameChars(newName)

                    origTree = Me.ucManageTrees.SelectedReportingTree

                    Dim newFilePath As String = GetReportingTreesPath() & newName & ".tre"

                    If Not File.Exists(newFilePath) Then
                        Dim td As ReportTreeEntity
                        File.Copy(origTree.TreePath, newFilePath)
                        td = New ReportTreeEntity(newFilePath)
                        td.Name = newName
                        td.Save(newFilePath)
                        SetUpucManageTrees()
                    Else
                        MessageBox.Show(GetResValue("REP_TREE_ALREADY_EXISTS_FRMMANAGEREPORTINGTREES_UCDUPLICATE_CLICK", "A Reporting tree with that name already exists."), GetResValue("REP_TREE_EXISTS_FRMMANAGEREPORTINGTREES_UCDUPLICATE_CLICK", "Report Tree Exists"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    End If

                    origTree = Nothing

                End If
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Rejects names that ContainsIllegalFileNameChars flags or that contain @. The thrown
    ''' UserError is caught by the calling handler, which shows the message, so the code after the
    ''' call in that handler does not run.
    ''' </summary>
    Private Sub AssertNoInvalidFileNameChars(ByVal FileName As String)
        If ContainsIllegalFileNameChars(FileName) Or FileName.Contains("@") Then

            Throw New UserError(String.Format(GetResValue("FILE_ILLGL_CHR_FRMMANAGEREPORTINGTREES_ASSERTNOINVALIDFILENAMECHARS", "The filename specified {0} contains illegal characters."), _
                                           FileName))
        End If

    End Sub

End Class
