' Hosts a Windows Forms reporting tree editor and a filtered-data preview inside the WPF grids of
' reportingTreeBase, wires its Save, Close and Apply buttons, and handles each unit's
' distribution-instruction button. The constructor only stores the file name and mode. Build or
' Build_UPDATED must then create the tree control from the active Excel workbook, since every
' handler uses mucReportingTree. Save and Close set mblnAlreadyClosing so FormClosing skips its
' save prompt, and a completed close clears the add-in's edit-tree state.
Imports Evdavia.NET.ReportTreeInterfaces
Imports Evdavia.NET.WinUI.ReportingTrees
Imports Evdavia.XLBI
Imports System.IO
Imports System.Windows
Imports System.Windows.Forms.Integration

Public Class frmTreeConfigWPF

    Private mucReportingTree As ucReportingTree
    Private mblnCreateNewTree As Boolean
    Private mstrTreeFileName As String

    ''' <summary>
    ''' Set True by the Save and Close buttons so FormClosing closes without asking to save;
    ''' FormClosing resets it to False on every run.
    ''' </summary>
    Private mblnAlreadyClosing As Boolean
    Private treeHost As New WindowsFormsHost

    Public Sub New(TreeFileName As String, CreateNewTree As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        mblnCreateNewTree = CreateNewTree
        ' Used only for the caption: ".tre" is removed wherever it appears, so "Sales.tre" shows
        ' as "Sales". Load later replaces the whole caption with the resource text.
        Dim sTreeName As String = GetFileNameFromPath(TreeFileName).Replace(".tre", "")
        Me.Text = Me.Text & " - " & sTreeName

        mstrTreeFileName = TreeFileName

        mblnAlreadyClosing = False
        Me.MinimumSize = New Drawing.Size(478, 404)

    End Sub

    Private Sub frmTreeConfigWPF_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        'workaround for a bug in integration of winforms in wpf...view real estate loss if 'docked control is not the same size
        reportingTreeBase.UpdateLayout()
        If Me.eleHostRepTreeBase IsNot Nothing Then eleHostRepTreeBase.Refresh()
    End Sub

    Private Sub frmTreeConfigWPF_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Update UI text
        Me.Text = GetResValue("EDIT_REPORTING_TREE_FRMTREECONFIGWPF_LOAD", "Edit Reporting Tree")

        'present the window to the user because new forms will not show on top
        BringFormToFront()
    End Sub

    Private Sub BringFormToFront()
        Me.TopMost = True
        ' Keeps the form on top for about one second, then lets tTopMost_Tick turn TopMost off, so
        ' it appears in front without staying above other windows.
        Dim frmTopMostTimer As New Timer With {.Interval = 1000}
        AddHandler frmTopMostTimer.Tick, AddressOf tTopMost_Tick
        frmTopMostTimer.Enabled = True
    End Sub

    Private Sub tTopMost_Tick(sender As Object, e As EventArgs)
        ' The timer is stopped and disposed on its first tick, so it fires only once.
        CType(sender, Timer).Enabled = False
        CType(sender, Timer).Dispose()
        Me.TopMost = False
        sender = Nothing
    End Sub

    Sub Build()
        AddHandler reportingTreeBase.btnSave.Click, AddressOf btnSave_Click
        AddHandler reportingTreeBase.btnClose.Click, AddressOf btnClose_Click
        AddHandler reportingTreeBase.btnApply.Click, AddressOf btnApply_Click

        Dim strTreePath As String = GetReportingTreesPath()

        If Not Directory.Exists(strTreePath) Then
            Directory.CreateDirectory(strTreePath)
        End If

        Dim xlApp = GetExcelApplication("")
        Dim treeInfo As ReportTreeInfo
        treeInfo = GetReportTreeInfo(xlApp)

        ' Makes the name relative to strTreePath before it reaches the control:
        ' "<folder>\Sales.tre" becomes "Sales.tre", and a name outside that folder is left
        ' unchanged.
        mstrTreeFileName = mstrTreeFileName.Replace(strTreePath, "")


        ' In create mode a new ReportTreeEntity is built with the file name as both of its
        ' arguments; otherwise the control is handed the file name to open.
        If mblnCreateNewTree Then mucReportingTree = New ucReportingTree(strTreePath, New ReportTreeEntity(mstrTreeFileName, mstrTreeFileName), True, False) Else mucReportingTree = New ucReportingTree(strTreePath, mstrTreeFileName, True, False)
        mucReportingTree.SetWorkbookAndInfo(xlApp.ActiveWorkbook, treeInfo.ColumnToSimpleFilterForValue)

        mucReportingTree.Font = GetSegoeFont

        AddHandler mucReportingTree.ButtonCellClicked, AddressOf btnCell_Click
        Dim treeHostWPF = New WindowsFormsHost With {.Child = mucReportingTree, .HorizontalAlignment = HorizontalAlignment.Stretch, .VerticalAlignment = VerticalAlignment.Stretch}

        reportingTreeBase.gridTree.Children.Add(treeHostWPF)

        'Create the preview report here
        Dim ucPreviewFilteredData As New ucPreviewFilteredData(mucReportingTree, xlApp.ActiveWorkbook.Worksheets(1), treeInfo)
        ucPreviewFilteredData.Font = GetSegoeFont

        Dim TreeHostWPF2 As New WindowsFormsHost With {.Child = ucPreviewFilteredData, .HorizontalAlignment = HorizontalAlignment.Stretch, .VerticalAlignment = VerticalAlignment.Stretch}
        reportingTreeBase.gridPreview.Children.Add(TreeHostWPF2)
        ucPreviewFilteredData.Visible = True

        AssignBitmapToFormIcon(My.Resources.repTreeFull, Me)
    End Sub

    Sub Build_UPDATED()
        'Set the buttons to their code counterparts
        AddHandler reportingTreeBase.btnSave.Click, AddressOf btnSave_Click
        AddHandler reportingTreeBase.btnClose.Click, AddressOf btnClose_Click
        AddHandler reportingTreeBase.btnApply.Click, AddressOf btnApply_Click

        Dim strTreePath As String = GetReportingTreesPath()

        If Not Directory.Exists(strTreePath) Then
            Directory.CreateDirectory(strTreePath)
        End If

        Dim xlApp = GetExcelApplication("")
        Dim treeInfo As ReportTreeInfo
        treeInfo = GetReportTreeInfo(xlApp)

        mstrTreeFileName = mstrTreeFileName.Replace(strTreePath, "")
        If mblnCreateNewTree Then mucReportingTree = New ucReportingTree(strTreePath, New ReportTreeEntity(mstrTreeFileName, mstrTreeFileName), True, False) Else mucReportingTree = New ucReportingTree(strTreePath, mstrTreeFileName, True, False)

        mucReportingTree.SetWorkbookAndInfo(xlApp.ActiveWorkbook, treeInfo.ColumnToSimpleFilterForValue)

        mucReportingTree.Font = GetSegoeFont

        AddHandler mucReportingTree.ButtonCellClicked, AddressOf btnCell_Click
        treeHost.Child = mucReportingTree
        reportingTreeBase.gridTree.Children.Add(treeHost)

        'Create the preview report here
        Dim ucPreviewFilteredData As New ucPreviewFilteredData(mucReportingTree, xlApp.ActiveWorkbook.Worksheets(1), treeInfo)
        ucPreviewFilteredData.Font = GetSegoeFont

        Dim TreeHostWPF2 As New WindowsFormsHost With {.Child = ucPreviewFilteredData, .HorizontalAlignment = HorizontalAlignment.Stretch, .VerticalAlignment = VerticalAlignment.Stretch}
        reportingTreeBase.gridPreview.Children.Add(TreeHostWPF2)
        ucPreviewFilteredData.Visible = True
        AssignBitmapToFormIcon(My.Resources.reportTree, Me)
        AssignBitmapToFormIcon(My.Resources.repTreeFull, Me)
    End Sub

    ''' <summary>
    ''' Swaps everything after the last period for ".INF": "Budget.tre" gives "Budget.INF",
    ''' "a.b.tre" gives "a.b.INF", and a name with no period gives an empty string.
    ''' </summary>
    Private Function GetInfoNamefromTreeName(TreeName As String) As String
        Dim sInfoFileName As String = ""

        Dim iLastPeriod As Integer = TreeName.LastIndexOf(".")
        If iLastPeriod > -1 Then sInfoFileName = TreeName.Substring(0, iLastPeriod) & ".INF"

        Return sInfoFileName
    End Function


    Private Sub btnSave_Click(sender As Object, e As EventArgs)
        Try
            ' The form closes only if SaveTree returns normally; on an exception the error is
            ' reported and the form stays open.
            mucReportingTree.SaveTree()
            mblnAlreadyClosing = True
            Me.Close()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs)
        Try
            ' Set before Close so FormClosing closes without the save prompt and without saving.
            mblnAlreadyClosing = True
            Me.Hide()
            Me.Close()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs)
        Try
            mucReportingTree.SaveTree()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' e is the row data from the tree control's button cell. e(5) holds the unit's directives as a
    ''' semicolon-separated list, and e(6) is converted with CInt and passed to
    ''' UpdateDistributionListCell to choose the cell to rewrite.
    ''' </summary>
    Private Sub btnCell_Click(e As String())
        Dim frmDist = New frmSetupDistReportingUnit()

        Dim arrDefaults() As String
        ' A blank value or a lone ";" means no preselected directives, so arrDefaults stays
        ' Nothing. Otherwise "A; B" splits into "A" and " B", and the loop trims each entry in
        ' place.
        If e(5).Trim = "" Or e(5).Trim = ";" Then
            arrDefaults = Nothing
        Else
            arrDefaults = e(5).Split(";"c)
            Dim ix = 0
            For Each str As String In arrDefaults
                arrDefaults(ix) = str.Trim
                ix += 1
            Next
        End If

        If HasDistributionInstructions() Then
            If arrDefaults IsNot Nothing Then
                Dim removedList As String = ""
                Dim newTreeUnit As String = ""
                newTreeUnit = e(5)
                For Each directive In arrDefaults
                    If DoesDirectiveExist(directive) = False Then
                        DeleteDirectiveFromAllFoundReportingTrees(directive)
                        If removedList = "" Then removedList = "- " & directive Else removedList = removedList & vbNewLine & "- " & directive
                        ' Removes the stale directive from the stored text in the form it was
                        ' written: with e(5) = "A; B; C" and B gone, the first Replace gives "A;
                        ' C". When the unit held only that directive, e.g. "B", neither Replace
                        ' matches, but the trimmed lengths are equal, so the last step leaves an
                        ' empty string.
                        newTreeUnit = newTreeUnit.Replace(directive & "; ", "")
                        newTreeUnit = newTreeUnit.Replace("; " & directive, "")
                        If newTreeUnit.Trim.Length = directive.Trim.Length Then newTreeUnit = newTreeUnit.Replace(directive, "")
                    End If
                Next
                If removedList <> "" Then
                    ' The cell is rewritten only when at least one directive was dropped, and the
                    ' user is then told which ones.
                    mucReportingTree.UpdateDistributionListCell(CInt(e(6)), newTreeUnit)
                    AppInfoMessage(GetResValue("DIST_INSTR_REM_TREE_UNIT_FRMTREECONFIGWPF_BTNCELL_CLICK", "The following Distribution Instructions have been removed from this Reporting Tree Unit since they have been removed or renamed. :") & vbNewLine & removedList, GetResValue("DIST_INSTR_REM_FRMTREECONFIGWPF_BTNCELL_CLICK", "Distribution Instructions removed"))
                End If
            End If

            Dim frmInputsNew As New frmInputCheckTest(arrDefaults, GetResValue("DIST_INSTR_FRMTREECONFIGWPF_BTNCELL_CLICK", "Select Distribution Instruction(s):"))

            ' The cell changes only when the picker returns OK; any other result keeps the current
            ' value.
            If frmInputsNew.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                mucReportingTree.UpdateDistributionListCell(CInt(e(6)), frmInputsNew.GetDirectivesToUse)
            End If
        Else
            AppInfoMessage(GetResValue("NO_DIST_INSTR_FRMTREECONFIGWPF_BTNCELL_CLICK", "No Distribution Instructions available."), GetResValue("SEL_DIST_INSTR_FRMTREECONFIGWPF_BTNCELL_CLICK", "Select Distribution Instruction(s)"))
        End If
    End Sub

    Private Sub frmTreeConfigWPF_HelpRequested(sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ShowHelpFile()
    End Sub

    Private Sub frmTreeConfigWPF_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim blnCloseForm = True

        If Not mblnAlreadyClosing Then
            ' The two style flags add up to 3, the value of MsgBoxStyle.YesNoCancel, so the answer
            ' is Yes, No or Cancel. Yes saves and closes, No closes without saving, and anything
            ' else cancels the close. A failed save is reported, but the form still closes.
            Select Case MsgBox(GetResValue("SAVE_LAYOUT_CHANGES_FRMTREECONFIGWPF_FORMCLOSING", "Would you like to save your layout changes?"), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, GetResValue("SAVE_CHANGES_FRMTREECONFIGWPF_FORMCLOSING", "Save Changes"))
                Case vbYes
                    Try
                        mucReportingTree.SaveTree()
                    Catch ex As Exception
                        AppErrorHandler(ex.Message)
                    End Try
                Case vbNo
                Case Else
                    blnCloseForm = False
            End Select
        End If

        mblnAlreadyClosing = False
        If blnCloseForm = True Then
            ' Clears the add-in's record of an open tree editor before releasing the WPF host.
            Globals.ThisAddIn.EditTreeOpen = False
            Globals.ThisAddIn.EditTreeHwnd = Nothing
            eleHostRepTreeBase.Child = Nothing
            eleHostRepTreeBase = Nothing
            MyBase.Dispose()
        Else
            e.Cancel = True
        End If
    End Sub

End Class
