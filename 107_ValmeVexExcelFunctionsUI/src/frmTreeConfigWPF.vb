' Hosts the reporting tree editor in a Windows Forms window. Build wraps a ucReportingTree and a
' ucPreviewFilteredData in WindowsFormsHost elements, places them in the grids of the WPF
' reportingTreeBase view, and routes that view's Save, Close and Apply buttons to the tree's
' SaveTree. Clicking a distribution cell first prunes instructions whose directives no longer
' exist, then opens a check list of them. The mblnAlreadyClosing flag, set by Save and Close, lets
' FormClosing skip its save prompt. Build must run after construction, because the tree control is
' created only there.
Imports System.Windows.Forms
Imports System.IO

Friend Class frmTreeConfigWPF
    Inherits Form


#Region "Declarations"

    ''' <summary>
    ''' Created only in Build; the save paths and the preview all use this instance.
    ''' </summary>
    Private mucReportingTree As ucReportingTree
    Private mblnCreateNewTree As Boolean
    Private mstrTreeFileName As String
    Private mstrTreeFileNameTitle As String
    ''' <summary>
    ''' Set by Save and Close so FormClosing closes without prompting; FormClosing clears it again.
    ''' </summary>
    Private mblnAlreadyClosing As Boolean

    Private mobjController As ReportingTreeUIController

#End Region '#Region "Declarations"

#Region "Constructor"
    Public Sub New(ByVal controller As ReportingTreeUIController, ByVal TreeFileName As String, ByVal CreateNewTree As Boolean)
        'This call is required by the Windows Form Designer.
        InitializeComponent()


        mblnCreateNewTree = CreateNewTree

        Dim strTreeName As String

        ' The title is the bare file name without the tree extension, e.g. a path ending in
        ' Sales.tre gives Sales.
        strTreeName = modReportingManagement.GetFileNameFromPath(TreeFileName).Replace(".tre", "")

        ' Provisional caption; Load replaces it with the localized prefix plus the same tree name.
        Me.Text = Me.Text & " - " & strTreeName

        mstrTreeFileName = TreeFileName

        mstrTreeFileNameTitle = strTreeName

        mblnAlreadyClosing = False

        mobjController = controller

        ' The preview is shown only for trees that are not dimensional.
        If Not mobjController.IsDimensionalReportingTree Then
            reportingTreeBase.ShowPreview()
        End If

        Me.MinimumSize = New Drawing.Size(478, 404)
    End Sub
#End Region

#Region "Private Events"
    Private Sub frmTreeConfigWPF_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Refreshes the WPF layout and the host on each activation so the hosted content is
        ' redrawn.
        reportingTreeBase.UpdateLayout()

        If eleHostRepTreeBase IsNot Nothing Then
            eleHostRepTreeBase.Refresh()
        End If
    End Sub

    Private Sub frmTreeConfigWPF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = modLangResource.GetResValue("EDIT_REPORTING_TREE_FRMTREECONFIGWPF_LOAD", "Edit Reporting Tree") & " - " & mstrTreeFileNameTitle

        BringFormToFront()
    End Sub

    Private Sub BringFormToFront()
        Dim tTopMost As System.Windows.Forms.Timer

        ' Keeps the form on top for about one second so it comes to the front; the timer then
        ' resets TopMost.
        TopMost = True
        tTopMost = New System.Windows.Forms.Timer
        tTopMost.Interval = 1000
        AddHandler tTopMost.Tick, AddressOf tTopMost_Tick
        tTopMost.Enabled = True
    End Sub

    ''' <summary>
    ''' One-shot timer: it stops and disposes itself on its first tick, so each call of
    ''' BringFormToFront uses its own timer.
    ''' </summary>
    Private Sub tTopMost_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        CType(sender, System.Windows.Forms.Timer).Enabled = False
        CType(sender, System.Windows.Forms.Timer).Dispose()
        TopMost = False
        sender = Nothing
    End Sub
#End Region

#Region "Tree Building"

    ''' <summary>
    ''' procedure to build yourself the tree. Required as the intialize tree finds itself before the location for
    ''' copying a reporting tree is set
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Build()
        '
        'register button events for the reporting tree configuration window
        '
        AddHandler reportingTreeBase.btnSave.Click, AddressOf btnSave_Click
        AddHandler reportingTreeBase.btnClose.Click, AddressOf btnClose_Click
        AddHandler reportingTreeBase.btnApply.Click, AddressOf btnApply_Click

        Dim hostTree As System.Windows.Forms.Integration.WindowsFormsHost
        Dim hostPreview As System.Windows.Forms.Integration.WindowsFormsHost

        Dim ucPreview As ucPreviewFilteredData

        Dim strReportTreePath As String

        ' An empty trees path skips both the folder creation and the prefix stripping below,
        ' leaving the file name as passed.
        strReportTreePath = mobjController.ReportingTreesPath

        If Not String.IsNullOrEmpty(strReportTreePath) Then
            If Not Directory.Exists(strReportTreePath) Then
                Directory.CreateDirectory(strReportTreePath)
            End If
        End If

        'get the reporting tree information. Reporting Tree entity will be used
        '  and it will be updated
        GetReportTreeInfo(mobjController.ExcelApplication)

        ' Makes the file name relative to the trees folder after GetReportTreeInfo has run, e.g.
        ' with path C:\Trees\ the name C:\Trees\Sales.tre becomes Sales.tre.
        If Not String.IsNullOrEmpty(strReportTreePath) Then
            mstrTreeFileName = mstrTreeFileName.Replace(strReportTreePath, "")
        End If

        ' A new tree starts from a fresh entity that uses the file name for both of its name
        ' arguments; an existing tree is loaded by its file name.
        If mblnCreateNewTree Then
            mucReportingTree = New ucReportingTree(strReportTreePath, New Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity(mstrTreeFileName, mstrTreeFileName), True, False)
        Else
            mucReportingTree = New ucReportingTree(strReportTreePath, mstrTreeFileName, True, False)
        End If

        Me.mucReportingTree.Font = GetSegoeFont()

        'add the click event to the reporting tree user control
        AddHandler mucReportingTree.ButtonCellClicked, AddressOf btnCell_Click

        ' Wrapping the Windows Forms control in a WindowsFormsHost lets it sit in the WPF grid;
        ' Stretch makes it fill the grid cell.
        hostTree = New System.Windows.Forms.Integration.WindowsFormsHost()

        'add to the controls list
        hostTree.Child = mucReportingTree
        hostTree.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        hostTree.VerticalAlignment = Windows.VerticalAlignment.Stretch

        reportingTreeBase.gridTree.Children.Add(hostTree)

        ' The preview receives the tree control itself, so it works from the same tree being
        ' edited.
        ucPreview = New ucPreviewFilteredData(mobjController, mucReportingTree)
        ucPreview.Font = GetSegoeFont()

        hostPreview = New System.Windows.Forms.Integration.WindowsFormsHost()

        'add to the controls list
        hostPreview.Child = ucPreview
        hostPreview.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        hostPreview.VerticalAlignment = Windows.VerticalAlignment.Stretch

        reportingTreeBase.gridPreview.Children.Add(hostPreview)

        ucPreview.Visible = True

        AssignBitmapToFormIcon(My.Resources.reporttreeicon, Me)
    End Sub

    Private Function GetInfoNamefromTreeName(ByVal TreeName As String) As String
        Dim strInfoName As String = ""
        Dim intPos As Integer
        intPos = TreeName.LastIndexOf(".")
        If intPos > -1 Then
            strInfoName = TreeName.Substring(0, intPos) & ".INF"
        End If

        Return strInfoName
    End Function

#Region "Button Events"
    ''' <summary>
    ''' If SaveTree throws, the flag stays unset and the form stays open, with the error reported.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            mucReportingTree.SaveTree()

            mblnAlreadyClosing = True

            Me.Close()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Set first so the close that follows does not ask to save, which discards unsaved
            ' changes.
            mblnAlreadyClosing = True

            ' Hidden before closing so the window disappears at once while FormClosing releases
            ' the hosted controls.
            Me.Hide()

            Me.Close()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves without closing and leaves the flag alone, so a later close still asks to save.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            mucReportingTree.SaveTree()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Element 5 of e carries the cell's semicolon-separated distribution list, and element 6,
    ''' converted with CInt, identifies the cell to update.
    ''' </summary>
    Private Sub btnCell_Click(ByVal e() As String)
        Dim objSetupDistribution As New frmSetupDistReportingUnit(mobjController)
        Dim aValue() As String
        Dim sNewValue() As String
        Dim i As Integer

        ' An empty list or a lone separator yields no current selection.
        If e(5).Trim() = "" Or e(5).Trim() = ";" Then
            aValue = Nothing
        Else
            aValue = e(5).Split(";"c)
            ' sNewValue refers to the same array as aValue, so the loop trims the split items in
            ' place.
            sNewValue = aValue
            i = 0
            For Each strValue As String In aValue
                sNewValue(i) = strValue.Trim()
                i = i + 1
            Next
            aValue = sNewValue
        End If


        ' When the controller has no distribution instructions, no dialog is shown, only an
        ' information message.
        If HasDistributionInstructions(mobjController) Then
            'Check d.i. exists. #5377
            If Not aValue Is Nothing Then
                Dim strLostDist As String = ""
                Dim strNewDist As String = ""

                strNewDist = e(5)

                ' Each current item whose directive is missing is removed from every reporting
                ' tree found, collected for the message, and cut out of this cell's text.
                For Each distItem As String In aValue
                    If Not DoesDirectiveExist(mobjController.PublishingDirectivePath, distItem) Then
                        DeleteDirectiveFromAllFoundReportingTrees(mobjController, distItem)

                        If strLostDist = "" Then
                            strLostDist = "- " & distItem
                        Else
                            strLostDist = strLostDist & vbCrLf & "- " & distItem
                        End If

                        ' Removal tries both separator sides. With B missing, A; B; C becomes A;
                        ' C, and A; B becomes A. When B stands alone, neither pattern matches, the
                        ' lengths then agree, and the last Replace empties the text.
                        strNewDist = strNewDist.Replace(distItem & "; ", "")
                        strNewDist = strNewDist.Replace("; " & distItem, "")

                        If strNewDist.Trim().Length = distItem.Trim().Length Then
                            strNewDist = strNewDist.Replace(distItem, "")
                        End If
                    End If
                Next

                ' The cell is rewritten, and the user told, only when at least one item was
                ' removed.
                If Not (strLostDist = "") Then
                    mucReportingTree.UpdateDistributionListCell(CInt(e(6)), strNewDist)
                    AppInfoMessage(modLangResource.GetResValue("DIST_INSTR_REM_TREE_UNIT_FRMTREECONFIGWPF_BTNCELL_CLICK", "The following Distribution Instructions have been removed from this Reporting Tree Unit since they have been removed or renamed. :") & vbCrLf & strLostDist, modLangResource.GetResValue("DIST_INSTR_REM_FRMTREECONFIGWPF_BTNCELL_CLICK", "Distribution Instructions removed"))
                End If
            End If

            '#5578 Distribution Instructions - please no duplicates!
            Dim newInputCheck As New frmInputCheckTest(aValue, modLangResource.GetResValue("DIST_INSTR_FRMTREECONFIGWPF_BTNCELL_CLICK", "Select Distribution Instruction(s):"))
            ' Only OK writes the dialog's chosen directives back to the cell; any other result
            ' leaves the cell as is.
            If newInputCheck.ShowDialog() = DialogResult.OK Then
                ' e.dist(5) has changed
                mucReportingTree.UpdateDistributionListCell(CInt(e(6)), newInputCheck.GetDirectivesToUse())
            End If
        Else
            AppInfoMessage(modLangResource.GetResValue("NO_DIST_INSTR_FRMTREECONFIGWPF_BTNCELL_CLICK", "No Distribution Instructions available."), modLangResource.GetResValue("SEL_DIST_INSTR_FRMTREECONFIGWPF_BTNCELL_CLICK", "Select Distribution Instruction(s)"))
        End If
    End Sub
#End Region '#Region "Button Events"

    Private Sub frmTreeConfigWPF_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelpByTopicID(Me, "803")
    End Sub

    ''' <summary>
    ''' Runs for every close. Unless Save or Close already set the flag, the user is asked first.
    ''' Yes saves, and a failed save is reported while the close still goes on. No discards the
    ''' changes. Cancel, or dismissing the box, keeps the form open.
    ''' </summary>
    Private Sub frmTreeConfigWPF_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim blnDispose As Boolean = True
        Dim eMsgRes As MsgBoxResult

        If Not mblnAlreadyClosing Then
            eMsgRes = MsgBox(modLangResource.GetResValue("SAVE_LAYOUT_CHANGES_FRMTREECONFIGWPF_FORMCLOSING", "Would you like to save your layout changes?"), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, modLangResource.GetResValue("SAVE_CHANGES_FRMTREECONFIGWPF_FORMCLOSING", "Save Changes"))

            If eMsgRes = MsgBoxResult.Yes Then
                Try
                    mucReportingTree.SaveTree()

                Catch exp As Exception
                    AppErrorHandler(exp.Message)
                End Try
            ElseIf eMsgRes = MsgBoxResult.No Then
                'nothing to do
            Else
                blnDispose = False
            End If
        End If

        ' Cleared in every case, so after a cancelled close the next close attempt prompts again.
        mblnAlreadyClosing = False

        If blnDispose Then
            ' Detaches the WPF content from its element host before the form's controls are
            ' disposed.
            eleHostRepTreeBase.Child = Nothing
            eleHostRepTreeBase = Nothing

            ' finalise the controls
            MyBase.Dispose()
        Else
            e.Cancel = True
        End If
    End Sub

#End Region

End Class
