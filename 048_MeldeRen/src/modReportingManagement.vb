Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports Evdavia.NET.ReportTreeInterfaces

''' <summary>
''' Reporting trees and distribution instructions as the layouts of the active workbook use them:
''' which layouts name a tree, which trees name an instruction, and the single-window rule for
''' the tree and instruction editors.
''' </summary>
Public Module modReportingManagement

    ''' <summary>
    ''' Layouts whose tree is the named one; the match ignores case and the ".tre" extension.
    ''' </summary>
    Public Function GetLayoutsWithReportingTree(ByVal ReportingTreeName As String) As ObservableCollection(Of String)
        Dim layoutList As New ObservableCollection(Of String)
        Dim reportManager = New Global.Evdavia.XLBI.ReportManager(Globals.ThisAddIn.Application.ActiveWorkbook)
        For Each layout As String In reportManager.GetReportNameList()
            If IsTreeOfLayout(reportManager.GetExistingReport(layout), ReportingTreeName) Then layoutList.Add(layout)
        Next
        Return layoutList
    End Function

    ''' <summary>
    ''' Clears the tree name of every layout that uses the named tree and saves each one.
    ''' </summary>
    Public Sub RemoveReportingTreeFromLayouts(ByVal ReportingTreeName As String)
        Dim workbook As Object = Globals.ThisAddIn.Application.ActiveWorkbook
        Dim reportManager = New Global.Evdavia.XLBI.ReportManager(workbook)
        For Each layout As String In reportManager.GetReportNameList()
            Dim rptDef As Global.Evdavia.XLBI.ReportDefinition = reportManager.GetExistingReport(layout)
            If IsTreeOfLayout(rptDef, ReportingTreeName) Then
                rptDef.ReportingTreeName = ""
                rptDef.SaveToWorkbook(workbook)
            End If
        Next
    End Sub

    Private Function IsTreeOfLayout(ByVal rptDef As Global.Evdavia.XLBI.ReportDefinition, ByVal ReportingTreeName As String) As Boolean
        Return rptDef.ReportingTreeName IsNot Nothing AndAlso rptDef.ReportingTreeName.ToLower = ReportingTreeName.ToLower.Replace(".tre", "") + ".tre"
    End Function

    ''' <summary>
    ''' True when the reporting trees folder holds the named tree (with or without ".tre").
    ''' </summary>
    Public Function DoesReportingTreeExist(ByVal TreeName As String) As Boolean
        Dim strTree As String = TreeName.ToLower.Replace(".tre", "")
        Return GetTreeNamesList().Any(Function(t) t.ToLower.Replace(".tre", "") = strTree)
    End Function

    ''' <summary>
    ''' True only when the instructions folder holds at least one .rul file at its top level.
    ''' </summary>
    Public Function HasDistributionInstructions() As Boolean
        Dim tDirtvePath As String = GetPublishingDirectivePath()
        If Directory.Exists(tDirtvePath) = False Then Return False
        Return New DirectoryInfo(tDirtvePath).GetFiles("*.rul", SearchOption.TopDirectoryOnly).Length > 0
    End Function

    Public Function DoesDirectiveExist(ByVal DirName As String) As Boolean
        Return File.Exists(WrapPath(GetPublishingDirectivePath()) + DirName.Replace(".rul", "") + ".rul")
    End Function

    ''' <summary>
    ''' Takes the instruction out of every unit of every tree and saves each tree back.
    ''' </summary>
    Public Sub DeleteDirectiveFromAllFoundReportingTrees(ByVal DirName As String)
        Dim strTreesPath As String = GetReportingTreesPath()
        For Each treename As String In New ReportTreeManager(strTreesPath).TreeList() ' full file paths
            Dim treeEnt As New ReportTreeEntity(treename)
            RemoveDirectiveFromReportTreeEntityRecursive(treeEnt, DirName)
            treeEnt.Save(WrapPath(strTreesPath) + treeEnt.Name + ".tre")
        Next
    End Sub

    Public Sub RemoveDirectiveFromReportTreeEntityRecursive(ByVal rptTreeEnt As ReportTreeEntity, ByVal dirtveName As String)
        dirtveName = dirtveName.Replace(".rul", "")
        RemoveDistFromTreeEntity(rptTreeEnt, dirtveName)
        If rptTreeEnt.Children Is Nothing Then Exit Sub
        For Each subEnt As ReportTreeEntity In rptTreeEnt.Children
            RemoveDirectiveFromReportTreeEntityRecursive(subEnt, dirtveName)
        Next
    End Sub

    ''' <summary>
    ''' Removes the name from the unit's "A; B; C" list, ignoring case.
    ''' </summary>
    Public Sub RemoveDistFromTreeEntity(ByVal rptTreeEnt As ReportTreeEntity, ByVal dirtveName As String)
        If rptTreeEnt.DistributionDirective Is Nothing Then Exit Sub
        If rptTreeEnt.DistributionDirective.ToLower.Contains(dirtveName.ToLower) Then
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

    ''' <summary>
    ''' Drops the active workbook's worksheet links to the named instruction.
    ''' </summary>
    Public Sub RemoveLinksFromWorkbook(ByVal DirName As String)
        Dim objInfo As New Global.Evdavia.NET.Publishing.WorkbookPublishingInfo(Globals.ThisAddIn.Application.ActiveWorkbook)
        objInfo.PublishingDirectiveLinks.RemoveAll(Function(l) String.Equals(l.PublishingDirectiveName, DirName, StringComparison.OrdinalIgnoreCase))
        objInfo.Save()
    End Sub

End Module

''' <summary>
''' The state of the reporting tree buttons: a tree has been chosen for the workbook.
''' </summary>
Public Module ButtonStatus
    Public TreeSelected As Boolean
End Module
