Option Strict Off
Option Explicit On 
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Collections.ObjectModel
Imports Evdavia.XLBI
Imports Evdavia.NET.ReportTreeInterfaces
Imports ValmeVex.ExcelFunctions
Imports Evdavia.XLBI.XLBIConstants

Friend Module modReportingManagement

    ''' <summary>
    ''' Returns the text after the last backslash. A path with no backslash comes back whole,
    ''' because LastIndexOf gives -1. Null or empty gives "".
    ''' </summary>
    Public Function GetFileNameFromPath(ByVal Path As String) As String
        Dim FileName As String = ""
        If Not String.IsNullOrEmpty(Path) Then
            Try
                FileName = Path.Substring(Path.LastIndexOf("\") + 1)
            Catch ex As Exception
            End Try
        End If
        Return FileName
    End Function

    ''' <summary>
    ''' The help folder comes from the fixed install path. Its last segment is dropped and
    ''' "\BIRES\Help\en" is appended, so "c:\Program Files\Common Files\BIGenerator" gives
    ''' "c:\Program Files\Common Files\BIRES\Help\en". Returns "" when the folder or a matching file
    ''' is missing.
    ''' </summary>
    Friend Function GetHelpFilePath() As String
        Dim strHelpFilePath As String = "" ' Start as empty.
        Dim strAppPath As String = "c:\Program Files\Common Files\BIGenerator"
        If Not String.IsNullOrEmpty(strAppPath) Then
            ' Remove any double quote characters.
            strAppPath = strAppPath.Replace("""", "")
            strAppPath = strAppPath.Replace("=", "")
            ' Step 1: Go Up One Dircetory From the Generator
            strAppPath = strAppPath.Substring(0, strAppPath.LastIndexOf("\"))
            ' Step 2: Append Steps to BIRES\Help\general(en)
            strAppPath += "\BIRES\Help\en"

            ' If directory really exists, then we look for the file.
            If Directory.Exists(strAppPath) Then
                Dim FileList As String()
                FileList = Directory.GetFiles(strAppPath, "*.chm")
                If FileList.Count > 0 Then
                    For Each file As String In FileList
                        ' Takes the first .chm whose name starts with "REPDES", in any case, in
                        ' the order Directory.GetFiles returns.
                        If Left(GetFileNameFromPath(file), 6).ToUpper = "REPDES" Then
                            strHelpFilePath = file
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        Return strHelpFilePath
    End Function

    Friend Sub ShowHelpFile()
        Try
            Dim strFilePath As String = GetHelpFilePath()
            Dim showError As Boolean = False ' Until confirmed good below.

            ' An empty path and a file missing at this point both lead to the same message.
            If String.IsNullOrEmpty(strFilePath) Then
                showError = True
            ElseIf File.Exists(strFilePath) Then
                ' The .chm is opened through its shell file association.
                Process.Start(strFilePath)
            Else
                showError = True
            End If

            If showError Then
                MsgBox(GetResValue("NO_HELP_FILE_FOUND_MODCOMMON_SHOWHELPFILE", "No Help File Found"), MsgBoxStyle.Critical, GetResValue("HELP_FILE_ERROR_MODCOMMON_SHOWHELPFILE", "Help File Error"))
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("HELP_CLICK_ERROR_MODCOMMON_SHOWHELPFILE", "Help Click Error"))
        End Try

    End Sub

    Friend Sub AppInfoMessage(ByVal arg1 As String, ByVal arg2 As String)

        MsgBox(arg1, MsgBoxStyle.OkOnly, arg2)

    End Sub

    Friend Sub AppErrorHandler(ByVal arg1 As String)

    End Sub

    ''' <summary>
    ''' With an empty treeName the user picks or names a tree in a dialog, and AddNew is ignored.
    ''' Otherwise treeName and AddNew are used directly. An empty selected name opens no form.
    ''' </summary>
    Public Sub UserConfigureReportingTrees(ByVal controller As ReportingTreeUIController, Optional ByVal treeName As String = "", Optional ByVal AddNew As Boolean = False)

        Dim selectedTree As String
        Dim createNew As Boolean
        Dim frm As frmTreeConfigWPF = Nothing

        Try
            If treeName = "" Then
                selectedTree = GetSelectFileObjectName(controller, createNew, eDesignerObjectType.eReportTree)
            Else
                selectedTree = treeName
                createNew = AddNew
            End If
            If selectedTree.Length > 0 Then
                ' Did the user want to create a new tree or modify the selected tree?
                If createNew Then
                    ' Create new tree
                    frm = New frmTreeConfigWPF(controller, selectedTree, True)
                    frm.Build()
                Else
                    ' Modify selected tree
                    frm = New frmTreeConfigWPF(controller, selectedTree, False)
                    frm.Build()
                End If
                ' The form is shown modelessly. Clearing the local reference in Finally does not
                ' close it.
                frm.Show()
            End If
        Catch ex As Exception
            Throw ex
        Finally
            frm = Nothing
        End Try

    End Sub

    Public Function GetLayoutsWithReportingTree(ByVal controller As ReportingTreeUIController, ByVal ReportingTreeName As String) As ObservableCollection(Of String)
        Dim layoutList As New ObservableCollection(Of String)
        Dim reportManager = New ReportManager(controller.ExcelApplication.ActiveWorkbook)

        Dim layouts As List(Of String) = reportManager.GetReportNameList()
        For Each layout As String In layouts
            Dim rptDef As ReportDefinition = reportManager.GetExistingReport(layout)
            ' The match ignores case and accepts the name with or without ".tre". For example,
            ' "Sales" and "SALES.TRE" both match a stored "sales.tre".
            If rptDef.ReportingTreeName IsNot Nothing AndAlso rptDef.ReportingTreeName.ToLower = ReportingTreeName.ToLower.Replace(".tre", "") + ".tre" Then
                ' this item is associated with the treeEntityName, store in the local list.
                layoutList.Add(layout)
            End If
        Next
        Return layoutList
    End Function


    'Verify Form pre-save if File has illegal characters
    Public Function ContainsIllegalFileNameChars(Value As String) As Boolean
        Dim ch As Char
        For Each ch In Path.GetInvalidFileNameChars()
            If Value.Contains(ch) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub RemoveReportingTreeFromLayouts(ByVal controller As ReportingTreeUIController, ByVal ReportingTreeName As String)

        Dim reportManager = New ReportManager(controller.ExcelApplication.ActiveWorkbook)

        ' The following code is a stopgap measure to remove layouts from old reporting trees. 
        ' We're not sure that this method is appropriate to be implemented in business logic.
        Dim layouts As List(Of String) = reportManager.GetReportNameList()
        For Each layout As String In layouts
            Dim rptDef As ReportDefinition = reportManager.GetExistingReport(layout)
            ' Uses the same case-insensitive, extension-tolerant match. Each matching layout has
            ' its tree name cleared and is saved to the workbook one at a time.
            If rptDef.ReportingTreeName IsNot Nothing AndAlso rptDef.ReportingTreeName.ToLower = ReportingTreeName.ToLower.Replace(".tre", "") + ".tre" Then
                ' this item is associated with the treeEntityName, associated the report with the old tree. 
                ' To be safe, we will just delete the treename.
                rptDef.ReportingTreeName = ""
                rptDef.SaveToWorkbook(controller.ExcelApplication.ActiveWorkbook)
            End If
        Next

    End Sub

    ''' <summary>
    ''' ExcelApp is late bound under Option Strict Off, so ActiveWorkbook is resolved at run time.
    ''' </summary>
    Public Function GetReportTreeInfo(ByRef ExcelApp As Object) As ReportTreeInfo

        Dim ReportInfoManager As ReportTreeInfo = Nothing
        Dim must_create_info As Boolean = False

        ' If ReportTreeInfo is missing, Deleted, Renamed, etc, it will resolve by creating a new one
        Dim ExcelWB As Excel.Workbook = ExcelApp.ActiveWorkbook

        Try
            ' Try and create the ReportTreeInfo from existing xml

            ReportInfoManager = New ReportTreeInfo(ExcelWB)

            ' Info is rebuilt when the constructor throws NoXMLReportInfoException or any of the
            ' three column properties is Nothing. Other exceptions propagate to the caller.
            If (ReportInfoManager Is Nothing) Then
                ' If the above call fails wholesale
                must_create_info = True

            ElseIf ReportInfoManager.ColumnToApplyMatchRuleTo Is Nothing Or _
                ReportInfoManager.ColumnToDescribeAccount Is Nothing Or _
                ReportInfoManager.ColumnToSimpleFilterForValue Is Nothing Then
                ' If one or more of the properties is missing
                must_create_info = True

            Else
                must_create_info = False
            End If

        Catch ex As NoXMLReportInfoException
            must_create_info = True
        End Try

        If must_create_info = True Then
            ' Create the ReportTreeInfo manually

            ReportInfoManager = New ReportTreeInfo(ExcelWB)
            ReportInfoManager.Save()
        End If

        Return ReportInfoManager

    End Function

    Public Function GetSegoeFont() As Drawing.Font
        Return New System.Drawing.Font("Segoe UI", CSng(8.5), Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Function

    Public Function HasDistributionInstructions(ByVal controller As ReportingTreeUIController) As Boolean
        ' Returns True only when the directive folder exists and holds at least one .rul file at
        ' its top level. Subfolders are not searched.
        Dim tDirtvePath As String = controller.PublishingDirectivePath
        ' If directory doesn't exist, then no dist folder.
        If Directory.Exists(tDirtvePath) = False Then
            Return False
        End If
        Dim di As DirectoryInfo = New DirectoryInfo(tDirtvePath)

        ' If no fils in dist folder return False.
        If di.GetFiles("*.rul", SearchOption.TopDirectoryOnly).Count <= 0 Then
            Return False
        End If
        ' Else dist folder has dirtives so return True.
        Return True
    End Function

    Public Function DoesDirectiveExist(ByVal publishingDirectivePath As String, ByVal DirName As String) As Boolean

        ' DirName may include ".rul" or not. For example, ("C:\Dist", "Weekly") and ("C:\Dist",
        ' "Weekly.rul") both test "C:\Dist\Weekly.rul".
        If File.Exists(modCommon.WrapPath(publishingDirectivePath) + DirName.Replace(".rul", "") + ".rul") Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Every tree in the list is saved back, including trees that never referenced the directive.
    ''' </summary>
    Public Sub DeleteDirectiveFromAllFoundReportingTrees(ByVal controller As ReportingTreeUIController, ByVal DirName As String)

        ' First get the list of trees in the tree dir.
        Dim treeList() As String = New ReportTreeManager(controller.ExcelApplication).TreeList
        ' Loop through all trees in the treedir 
        For Each treename As String In treeList
            ' Load tree as tree entity type so i can designate the distribution type.
            Dim treeEnt As ReportTreeEntity = New ReportTreeEntity(treename)
            ' Remove dist type
            RemoveDirectiveFromReportTreeEntityRecursive(treeEnt, DirName)
            ' save back to treedir. 
            treeEnt.Save(controller.ReportingTreesPath + "\\" + treeEnt.Name + ".tre")
        Next
    End Sub

    Public Sub RemoveDirectiveFromReportTreeEntityRecursive(ByVal rptTreeEnt As ReportTreeEntity, ByVal dirtveName As String)
        ' Acknowledge the case of not having a Directive (or the directive string)
        dirtveName = dirtveName.Replace(".rul", "")
        ' A node with no children, or an empty child list, is cleaned and the recursion stops
        ' there.
        If rptTreeEnt.Children Is Nothing Then
            ' Make sure Children of rptEntity.Object are valid
            RemoveDistFromTreeEntity(rptTreeEnt, dirtveName)
            Exit Sub
        ElseIf rptTreeEnt.Children.Count = 0 Then
            RemoveDistFromTreeEntity(rptTreeEnt, dirtveName)
            Exit Sub
        End If

        ' loop through each subentity in this entity.
        For Each subEnt As ReportTreeEntity In rptTreeEnt.Children
            ' Check this part for dirtve
            RemoveDistFromTreeEntity(rptTreeEnt, dirtveName)
            ' test and extract children
            RemoveDirectiveFromReportTreeEntityRecursive(subEnt, dirtveName)
        Next
    End Sub

    Private Enum eDesignerObjectType As Integer
        eReportTree = 1
        ePublishingDirect = 2
    End Enum


    ''' <summary>
    ''' Returns the name picked or typed in frmTreeSelectWPF and reports through CreatNew whether it
    ''' is new. For directives, the folder path is stripped from each file name before display.
    ''' </summary>
    Private Function GetSelectFileObjectName(ByVal controller As ReportingTreeUIController, ByRef CreatNew As Boolean, ByVal ObjectType As eDesignerObjectType) As String
        Dim NewTreeName As String = ""
        Dim directivesPath As String = ""
        Dim TempFileList() As String = {}
        ' Get the list of trees or publishing directives from file. 
        If ObjectType = eDesignerObjectType.eReportTree Then
            TempFileList = controller.ReportTreeManager.TreeList()
        ElseIf ObjectType = eDesignerObjectType.ePublishingDirect Then
            directivesPath = controller.PublishingDirectivePath
            TempFileList = (New Evdavia.NET.Publishing.PublishingDirectivesManager(directivesPath)).FileList()
        End If

        ' Remove the directory from file names. 
        Dim i As Long
        For i = 0 To TempFileList.Count - 1
            If directivesPath.Length > 0 Then TempFileList(i) = TempFileList(i).Replace(directivesPath, "")
        Next

        ' Open form to get new name. 
        Dim frmSelect As New frmTreeSelectWPF("", TempFileList)
        frmSelect.ShowDialog()

        ' Get the object
        Dim createNewTree As Boolean = frmSelect.CreateNew
        If createNewTree Then
            NewTreeName = frmSelect.NewTreeName
        Else
            NewTreeName = frmSelect.SelectedTree
        End If
        CreatNew = createNewTree
        frmSelect.Dispose()
        frmSelect = Nothing
        Return NewTreeName
    End Function

    ''' <summary>
    ''' Removal ignores case. It tries "; name" first, then "name;", then the bare name, and Trim
    ''' removes leftover spaces. For example, removing "B" turns "A; B; C" into "A; C" and turns "B;
    ''' C" into "C".
    ''' </summary>
    Public Sub RemoveDistFromTreeEntity(ByVal rptTreeEnt As ReportTreeEntity, ByVal dirtveName As String)

        ' if empty no change
        If rptTreeEnt.DistributionDirective Is Nothing Then Exit Sub

        ' If does contain then remove
        If rptTreeEnt.DistributionDirective.ToLower.Contains(dirtveName.ToLower) Then
            ' Escaping keeps regex metacharacters in the name, such as ".", literal.
            Dim escapedName As String = Regex.Escape(dirtveName)
            If Regex.IsMatch(rptTreeEnt.DistributionDirective, "; " + escapedName + "(?=\s*;|\s*$)", RegexOptions.IgnoreCase) Then
                rptTreeEnt.DistributionDirective = Regex.Replace(rptTreeEnt.DistributionDirective, "; " + escapedName + "(?=\s*;|\s*$)", "", RegexOptions.IgnoreCase).Trim()
            ElseIf Regex.IsMatch(rptTreeEnt.DistributionDirective, "(?<=^|;\s*)" + escapedName + "\s*;", RegexOptions.IgnoreCase) Then
                rptTreeEnt.DistributionDirective = Regex.Replace(rptTreeEnt.DistributionDirective, "(?<=^|;\s*)" + escapedName + "\s*;", "", RegexOptions.IgnoreCase).Trim()
            Else
                rptTreeEnt.DistributionDirective = Regex.Replace(rptTreeEnt.DistributionDirective, "(?<=^|;\s*)" + escapedName + "(?=\s*$)", "", RegexOptions.IgnoreCase).Trim()
            End If

        End If

    End Sub

End Module
