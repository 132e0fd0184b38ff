' Finds the repository folder from the workbook's ENG_BI_REPOS_PATH named range and derives its
' ReportTrees\ and Distribution\ subfolders. Other routines use these paths to list trees or
' directives, to show selection dialogs and to open editor windows, and they record open editors
' on Globals.ThisAddIn. GetReportTreeInfo loads the report-tree metadata held in the active
' workbook, or builds and saves it from the add-in's column settings.
Imports Evdavia.NET
Imports System.Windows.Forms
Module modReportingTrees
    Dim ucReportTreeSelections As Global.Evdavia.NET.WinUI.ReportingTrees.ucReportingTree

    ''' <summary>
    ''' The workbook is the active one when the add-in has no WorkbookName; otherwise it is looked
    ''' up by file name, and a COMException leaves it as Nothing. A missing Excel or workbook gives
    ''' "". A missing name throws only when the flag is set, and otherwise also gives "".
    ''' </summary>
    Public Function GetMetaDataPath(Optional ByVal ThrowErrorIfNotFound As Boolean = True) As String

        Dim strRepositoryPath As String = ""
        Dim xlApp = GetExcelApplication(Globals.ThisAddIn.WorkbookName)

        If Not IsNothing(xlApp) Then
            Dim xlBook As Microsoft.Office.Interop.Excel.Workbook


            If String.IsNullOrEmpty(Globals.ThisAddIn.WorkbookName) Then
                xlBook = xlApp.ActiveWorkbook
            Else
                Try
                    ' Workbooks.Item is keyed by file name without a folder, so
                    ' "C:\Books\Plan.xlsx" is looked up as "Plan.xlsx".
                    xlBook = xlApp.Workbooks.Item(StripPathFromFileName(Globals.ThisAddIn.WorkbookName))
                Catch ex As System.Runtime.InteropServices.COMException
                    xlBook = Nothing
                End Try
            End If


            If Not IsNothing(xlBook) Then
                If Not DoesNameExist("ENG_BI_REPOS_PATH", xlBook, False) = True Then
                    If ThrowErrorIfNotFound Then
                        Throw New Exception("ENG_BI_REPOS_PATH named range does not exist")
                    End If
                Else
                    strRepositoryPath = NamedRangeToString(xlBook.Names("ENG_BI_REPOS_PATH").Value)
                End If
            End If
        End If
        ' An empty result skips WrapPath, so callers can test for "" to detect that no repository
        ' is set.
        If strRepositoryPath.Length > 0 Then
            strRepositoryPath = WrapPath(strRepositoryPath)
        End If
        Return strRepositoryPath

    End Function

    ''' <summary>
    ''' Keeps the text after the last backslash, for example "C:\a\b.xlsx" gives "b.xlsx". Input
    ''' with no backslash, or whose only backslash is at index 0, comes back unchanged.
    ''' </summary>
    Public Function StripPathFromFileName(ByVal FullPath As String) As String
        If FullPath.LastIndexOf("\") > 0 Then
            FullPath = FullPath.Substring(FullPath.LastIndexOf("\") + 1)
        End If
        Return FullPath
    End Function

    ''' <summary>
    ''' Throws when the add-in's workbook is found but lacks the named range. When the repository
    ''' path is empty, the result is the relative "ReportTrees\".
    ''' </summary>
    Public Function GetReportingTreesPath() As String
        Return GetMetaDataPath() & "ReportTrees\"
    End Function

    ''' <summary>
    ''' This is the non-throwing form: when no repository path is found it returns "" rather than a
    ''' relative "ReportTrees\".
    ''' </summary>
    Public Function GetReportingTreesPath2() As String
        Dim strTreesPath As String
        Dim strMDPath As String
        strMDPath = GetMetaDataPath(False)
        If String.IsNullOrEmpty(strMDPath) Then
            strTreesPath = ""
        Else
            strTreesPath = strMDPath & "ReportTrees\"
        End If

        Return strTreesPath
    End Function


    ''' <summary>
    ''' Uses the same throwing lookup as GetReportingTreesPath, with the Distribution subfolder.
    ''' </summary>
    Public Function GetPublishingDirectivePath() As String
        Return GetMetaDataPath() & "Distribution\"
    End Function

    ''' <summary>
    ''' Works in two steps: the user first picks a tree in a select-only dialog, then picks items
    ''' from it. The first dialog is disposed before the second opens. Cancelling either step
    ''' returns Nothing.
    ''' </summary>
    Function GetUserSelectedReportTreeItems() As System.Collections.ArrayList
        Dim frmRepTree = New frmReportTreeCreateOrModify(GetResValue("SELECT_REPORTING_TREE_MODREPORTINGTREES_GETUSERSELECTEDREPORTTREEITEMS", "Select the Reporting Tree to use"))
        frmRepTree.OnlyAllowSelect = True
        Dim result As System.Windows.Forms.DialogResult = frmRepTree.ShowDialog
        Dim selectedTree As String = frmRepTree.SelectedTree
        frmRepTree.Dispose()
        If result = DialogResult.OK Then

            Using dlg = New frmSelectReportTreeItems(selectedTree)
                dlg.ShowDialog()
                If dlg.DialogResult = DialogResult.OK Then

                    Return dlg.UserSelections
                End If
            End Using
            Return Nothing
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike the parameterless overload, the tree is already known, so only the item dialog is
    ''' shown; Nothing on cancel.
    ''' </summary>
    Public Function GetUserSelectedReportTreeItems(ByVal Treename As String) As System.Collections.ArrayList

        Using frmSelRepTree = New frmSelectReportingTrees(Treename)

            Dim result As System.Windows.Forms.DialogResult = frmSelRepTree.ShowDialog()

            If result = Windows.Forms.DialogResult.OK Then

                Return frmSelRepTree.UserSelections
            End If
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' The tree is loaded through GetReportingTreeManager, so it comes from the repository folder
    ''' or, without one, from the active workbook. Nothing on cancel.
    ''' </summary>
    Public Function GetUserSelectedReportTreeUnit(ByVal TreenameOnly As String) As Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity
        Dim reportTree = GetReportingTreeManager.GetExistingReportingTree(TreenameOnly)

        Using dlg = New frmSelectReportingTreeUnit(reportTree)
            dlg.ShowDialog()
            If dlg.DialogResult = DialogResult.OK Then
                Return dlg.SelectedReportTreeUnit
            End If
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' With no tree name, the user picks an existing tree or names a new one; otherwise AddNew
    ''' decides. An empty name opens nothing. frmTreeConfigWPF gets True for an existing tree and
    ''' False for a new one, the opposite of frmPublishDirective's flag.
    ''' </summary>
    Public Sub UserConfigureReportingTrees(Optional ByVal treeName As String = "", Optional ByVal AddNew As Boolean = False)
        Dim strGetFileName As String
        Dim blnCreateNew As Boolean
        Dim frmReportingTreeConfig As frmTreeConfigWPF = Nothing

        Try


            If treeName = "" Then
                strGetFileName = GetSelectFileObjectName(blnCreateNew, eDesignerObjectType.eReportTree)
            Else
                strGetFileName = treeName
                blnCreateNew = AddNew
            End If
            If strGetFileName.Length > 0 Then
                If Not blnCreateNew Then
                    frmReportingTreeConfig = New frmTreeConfigWPF(strGetFileName, True)
                    frmReportingTreeConfig.Build()
                Else
                    frmReportingTreeConfig = New frmTreeConfigWPF(strGetFileName, False)
                    frmReportingTreeConfig.Build()
                End If
                frmReportingTreeConfig.Show()
                ' The add-in keeps the open state and window handle, so it can find this modeless
                ' editor later.
                Globals.ThisAddIn.EditTreeOpen = True
                Globals.ThisAddIn.EditTreeHwnd = frmReportingTreeConfig.Handle


            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' Only the local reference is cleared; the shown form stays open.
            frmReportingTreeConfig = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' The name is picked or supplied as in UserConfigureReportingTrees, but here the flag passed
    ''' to frmPublishDirective is True for a new directive.
    ''' </summary>
    Public Sub UserConfigurePublishingDirective(Optional ByVal directiveName As String = "", Optional ByVal AddNew As Boolean = False)
        Dim strGetFileName As String
        Dim blnCreateNew As Boolean
        If directiveName = "" Then
            strGetFileName = GetSelectFileObjectName(blnCreateNew, eDesignerObjectType.ePublishingDirect)
        Else
            strGetFileName = directiveName
            blnCreateNew = AddNew
        End If

        If strGetFileName.Length > 0 Then
            ' The test looks for ".rul" anywhere, ignoring case, so "Monthly" becomes
            ' "Monthly.rul" while "a.RUL.bak" is left unchanged.
            If Not strGetFileName.ToLower.Contains(".rul") Then
                strGetFileName = strGetFileName & ".rul"
            End If
            Dim frmReportingTreeConfig As frmPublishDirective

            If blnCreateNew Then
                frmReportingTreeConfig = New frmPublishDirective(strGetFileName, True)
            Else
                frmReportingTreeConfig = New frmPublishDirective(strGetFileName, False)
            End If

            frmReportingTreeConfig.Show()
            Globals.ThisAddIn.EditInstructionsOpen = True
            Globals.ThisAddIn.EditInstructionsHwnd = frmReportingTreeConfig.Handle
            frmReportingTreeConfig = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Lists the files under the chosen folder, removes the folder prefix, shows the selection
    ''' dialog, and returns either the new name or the selected entry. CreatNew is set through ByRef
    ''' from the dialog.
    ''' </summary>
    Private Function GetSelectFileObjectName(ByRef CreatNew As Boolean,
                                             ByVal ObjectType As eDesignerObjectType) As String

        Dim listPath As String
        Dim TreeListItem As String()
        Dim GetFilename As String = ""

        If ObjectType = eDesignerObjectType.eReportTree Then
            listPath = GetReportingTreesPath()
            Dim treeManager As New Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeManager(listPath)
            TreeListItem = treeManager.TreeList

        ElseIf ObjectType = eDesignerObjectType.ePublishingDirect Then
            listPath = GetPublishingDirectivePath()
            Dim treeManager As New Global.Evdavia.NET.Publishing.PublishingDirectivesManager(listPath)
            TreeListItem = treeManager.FileList
        End If

        Dim i As Long
        For i = 0 To TreeListItem.Count - 1
            ' Replace removes the folder text wherever it occurs, so listPath & "Sales" shows as
            ' "Sales".
            TreeListItem(i) = TreeListItem(i).Replace(listPath, "")
        Next

        Dim frmGetTreeName As New frmTreeSelectWPF("", TreeListItem)
        frmGetTreeName.ShowDialog()
        CreatNew = frmGetTreeName.CreateNew
        If CreatNew Then
            GetFilename = frmGetTreeName.NewTreeName
        Else
            GetFilename = frmGetTreeName.SelectedTree
        End If
        frmGetTreeName.Dispose()
        frmGetTreeName = Nothing
        Return GetFilename
    End Function
    Private Enum eDesignerObjectType
        eReportTree = 1
        ePublishingDirect = 2
    End Enum

    ''' <summary>
    ''' Loads the metadata stored in the workbook. If it is absent (NoXMLReportInfoException) or
    ''' lacks any of its three key columns, new metadata is built from the add-in's column settings
    ''' and saved, and ButtonStatus.TreeSelected is set. It throws if the add-in has no match-rule
    ''' column either.
    ''' </summary>
    Public Function GetReportTreeInfo(ByRef ExcelApp As Object) As Global.Evdavia.XLBI.ReportTreeInfo
        Dim GotNewReportTreeInfo As Boolean = False
        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook = ExcelApp.ActiveWorkbook
        Dim ri As Global.Evdavia.XLBI.ReportTreeInfo
        Try
            ri = New Global.Evdavia.XLBI.ReportTreeInfo(xlBook)
            If ri Is Nothing Then
                ' The info object is empty so we need to create it
                GotNewReportTreeInfo = True
            ElseIf ri.ColumnToApplyMatchRuleTo Is Nothing Or ri.ColumnToDescribeAccount Is Nothing Or ri.ColumnToSimpleFilterForValue Is Nothing Then
                ' The info object is empty so we need to create it
                GotNewReportTreeInfo = True
            Else
                ' The info object is not empty so no change needs to be made.
                GotNewReportTreeInfo = False
            End If
        Catch ex As Global.Evdavia.XLBI.NoXMLReportInfoException
            GotNewReportTreeInfo = True
        End Try

        ' Create a blank tree if needed.
        If GotNewReportTreeInfo Then
            ri = New Global.Evdavia.XLBI.ReportTreeInfo(xlBook, Globals.ThisAddIn.ColumnToApplyMatchRuleTo, Globals.ThisAddIn.ColumnToSimpleFilterForValue,
                                                  Globals.ThisAddIn.OtherDisplayColumnsInDesignMode, Globals.ThisAddIn.ColumnToDescribeAccount)

            If ri.ColumnToApplyMatchRuleTo Is Nothing Then
                Throw New Exception("No Report Tree metadata is available in this workbook for configuring reporting trees.")
            End If
            ri.Save()
            ButtonStatus.TreeSelected = True

        End If


        Return ri
    End Function

    ''' <summary>
    ''' With a repository folder, trees are managed from files there; otherwise they are managed
    ''' from the active workbook.
    ''' </summary>
    Public Function GetReportingTreeManager() As Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeManager
        Dim ReportTreesPath As String = GetReportingTreesPath2()

        If Not String.IsNullOrEmpty(ReportTreesPath) Then
            Return New Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeManager(ReportTreesPath)
        Else
            Return New Global.Evdavia.NET.ReportTreeInterfaces.ReportTreeManager(Globals.ThisAddIn.Application.ActiveWorkbook)
        End If
    End Function

    Public Function GetTreeNamesList() As String()

        Return GetReportingTreeManager.GetTreeList

    End Function

    ''' <summary>
    ''' Walks from the unit up through its parents to the root, joining names with "&gt;", and
    ''' returns the result in upper case. For example, North under Sales under All gives
    ''' "ALL&gt;SALES&gt;NORTH". A unit with an empty name leaves a trailing "&gt;", as in
    ''' "ALL&gt;SALES&gt;".
    ''' </summary>
    Public Function GetReportingTreeUnitPathText(ByVal unit As ReportTreeInterfaces.ReportTreeEntity) As String
        Dim strPathText As String = ""
        Dim currentUnit As ReportTreeInterfaces.ReportTreeEntity
        currentUnit = unit.Parent
        If Not String.IsNullOrEmpty(unit.Name) Then
            strPathText = unit.Name
        End If
        While currentUnit IsNot Nothing
            strPathText = currentUnit.Name & ">" & strPathText
            currentUnit = currentUnit.Parent
        End While
        strPathText = strPathText.ToUpper
        Return strPathText
    End Function
End Module
