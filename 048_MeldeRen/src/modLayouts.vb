Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' The add-in's layout work that the ribbon, the bridges, the task pane and the pipe server share:
''' opening the layout wizard (classic, or Metro in RDA mode), generating and listing the layouts
''' saved in the active workbook, the ribbon's layout and tool menus, refreshing data, the month
''' change and the what-if pane.
''' </summary>
Public Module modLayouts

    ''' <summary>
    ''' Set by the ribbon before the wizard opens; the designer skins itself for these modes.
    ''' </summary>
    Public IsEvoMode As Boolean
    Public IsPartnerMode As Boolean

    ''' <summary>
    ''' Opens the wizard on a new layout: the Metro wizard in RDA mode, the classic one otherwise.
    ''' A wizard that is already open is brought to the front instead.
    ''' </summary>
    Public Sub LaunchWizard()
        If IsRDAMode() Then
            ShowWizardMetro(False, "")
        Else
            ShowWizard(False, "")
        End If
    End Sub

    ''' <summary>
    ''' Opens the Metro wizard on the list of saved layouts.
    ''' </summary>
    Public Sub LaunchWizardForLoad()
        ShowWizardMetro(True, "")
    End Sub

    ''' <summary>
    ''' Opens the wizard on the named layout.
    ''' </summary>
    Public Sub LaunchWizardForEdit(ByVal LayoutName As String)
        If IsRDAMode() Then
            ShowWizardMetro(False, LayoutName)
        Else
            ShowWizard(False, LayoutName)
        End If
    End Sub

    Public Sub EditLayout(ByVal LayoutName As String)
        LaunchWizardForEdit(LayoutName)
    End Sub

    Private Sub ShowWizard(ByVal LoadMode As Boolean, ByVal EditFilename As String)
        If Globals.ThisAddIn.mainWizard IsNot Nothing AndAlso Not Globals.ThisAddIn.mainWizard.IsDisposed Then
            Globals.ThisAddIn.mainWizard.Activate()
            Exit Sub
        End If
        Globals.ThisAddIn.mainWizard = New fmWizard
        Globals.ThisAddIn.mainWizard.EditMode = Not String.IsNullOrEmpty(EditFilename)
        Globals.ThisAddIn.mainWizard.EditFilename = EditFilename
        Globals.ThisAddIn.mainWizard.Show()
    End Sub

    Private Sub ShowWizardMetro(ByVal LoadMode As Boolean, ByVal EditFilename As String)
        If Globals.ThisAddIn.mainWizardMetro IsNot Nothing AndAlso Not Globals.ThisAddIn.mainWizardMetro.IsDisposed Then
            Globals.ThisAddIn.mainWizardMetro.Activate()
            Exit Sub
        End If
        Globals.ThisAddIn.mainWizardMetro = New fmWizardMetro
        Globals.ThisAddIn.mainWizardMetro.LoadMode = LoadMode
        Globals.ThisAddIn.mainWizardMetro.EditMode = Not String.IsNullOrEmpty(EditFilename)
        Globals.ThisAddIn.mainWizardMetro.EditFilename = EditFilename
        Globals.ThisAddIn.mainWizardMetro.Show()
    End Sub

    ''' <summary>
    ''' Renders the named layout into the active workbook. The renderer checks the workbook's
    ''' licence first.
    ''' </summary>
    Public Sub GenerateLayout(ByVal LayoutName As String)
        Try
            Dim objRenderer As New Global.Evdavia.XLBI.RDAExcelReportRenderer
            objRenderer.RenderReport(Globals.ThisAddIn.Application.ActiveWorkbook, LayoutName, False)
        Catch ex As Exception
            AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_GENERATELAYOUT_ERROR", "Generate Layout"))
        End Try
    End Sub

    ''' <summary>
    ''' The names of the layouts saved in the active workbook, sorted; an empty list without one.
    ''' </summary>
    Public Function GetLayoutList() As List(Of String)
        Dim lstLayouts As New List(Of String)
        If Globals.ThisAddIn.Application.ActiveWorkbook IsNot Nothing Then
            lstLayouts = New Global.Evdavia.XLBI.ReportManager(Globals.ThisAddIn.Application.ActiveWorkbook).GetReportNameList()
            lstLayouts.Sort()
        End If
        Return lstLayouts
    End Function

    ''' <summary>
    ''' The list the pipe server hands to the other add-in; an error becomes an empty list there.
    ''' </summary>
    Public Function GetLayoutList2() As List(Of String)
        Try
            Return GetLayoutList()
        Catch ex As Exception
            Return New List(Of String)
        End Try
    End Function

    ''' <summary>
    ''' Fills Quick Generate with one button per saved layout; False when there is none.
    ''' </summary>
    Public Function LoadGenerateMenu(ByVal Menu As RibbonMenu) As Boolean
        Return LoadLayoutMenu(Menu, AddressOf GenerateMenuItem_Click)
    End Function

    ''' <summary>
    ''' Fills Quick Edit with one button per saved layout; False when there is none.
    ''' </summary>
    Public Function LoadEditMenu(ByVal Menu As RibbonMenu) As Boolean
        Return LoadLayoutMenu(Menu, AddressOf EditMenuItem_Click)
    End Function

    Private Function LoadLayoutMenu(ByVal Menu As RibbonMenu, ByVal ClickHandler As RibbonControlEventHandler) As Boolean
        Menu.Items.Clear()
        For Each strLayout As String In GetLayoutList()
            Dim btnLayout As RibbonButton = Globals.Factory.GetRibbonFactory().CreateRibbonButton()
            btnLayout.Label = strLayout
            btnLayout.Tag = strLayout
            AddHandler btnLayout.Click, ClickHandler
            Menu.Items.Add(btnLayout)
        Next
        Return Menu.Items.Count > 0
    End Function

    Private Sub GenerateMenuItem_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs)
        GenerateLayout(CStr(DirectCast(sender, RibbonButton).Tag))
    End Sub

    Private Sub EditMenuItem_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs)
        EditLayout(CStr(DirectCast(sender, RibbonButton).Tag))
    End Sub

    ''' <summary>
    ''' Refills Quick Generate and Quick Edit and tells the bridges, after a layout was saved,
    ''' copied or deleted.
    ''' </summary>
    Public Sub UpdateRibbonMenus()
        Globals.Ribbons.SIRibbon.menuGenerate.Enabled = LoadGenerateMenu(Globals.Ribbons.SIRibbon.menuGenerate)
        Globals.Ribbons.SIRibbon.menuEdit.Enabled = LoadEditMenu(Globals.Ribbons.SIRibbon.menuEdit)
        Globals.ThisAddIn.UpdateIntegrationLayouts()
    End Sub

    ''' <summary>
    ''' The report tools under More: each runs the drill-down library's tool on the active
    ''' workbook, in Excel's language.
    ''' </summary>
    Public Function LoadReportToolsMenu(ByVal Menu As RibbonMenu) As Boolean
        Menu.Items.Clear()
        AddReportTool(Menu, GetResValueLocal("RIBBONDESIGNER_HIDE_ZERO_ROWS", "Hide Zero Rows"), Sub(t) t.ReportTools_HideZeroRows(Globals.ThisAddIn.Application))
        AddReportTool(Menu, GetResValueLocal("RIBBONDESIGNER_QUICK_PIVOT", "Quick Pivot"), Sub(t) t.ReportTools_QuickPivot(Globals.ThisAddIn.Application.ActiveWorkbook))
        AddReportTool(Menu, GetResValueLocal("RIBBONDESIGNER_FORMAT_PIVOT", "Format Pivot"), Sub(t) t.ReportTools_FormatPivot(Globals.ThisAddIn.Application.ActiveWorkbook))
        AddReportTool(Menu, GetResValueLocal("RIBBONDESIGNER_ADD_ACCOUNTS", "Add Accounts"), Sub(t) t.ReportTools_AddAccounts(Globals.ThisAddIn.Application.ActiveWorkbook))
        AddReportTool(Menu, GetResValueLocal("RIBBONDESIGNER_ABOUT_REPORT_TOOLS", "About"), Sub(t) t.ReportTools_About(Globals.ThisAddIn.Application.ActiveWorkbook))
        Return Menu.Items.Count > 0
    End Function

    Private Sub AddReportTool(ByVal Menu As RibbonMenu, ByVal Label As String, ByVal Tool As Action(Of PLDRILL.CEvents))
        Dim btnTool As RibbonButton = Globals.Factory.GetRibbonFactory().CreateRibbonButton()
        btnTool.Label = Label
        AddHandler btnTool.Click, Sub(sender As Object, e As RibbonControlEventArgs)
                                      Try
                                          Dim objTools As New PLDRILL.CEvents
                                          objTools.Init_Class_Lang(GetLanguageCodeFromExcel())
                                          Tool(objTools)
                                      Catch ex As Exception
                                          AppErrorHandler2(ex, Label)
                                      End Try
                                  End Sub
        Menu.Items.Add(btnTool)
    End Sub

    ''' <summary>
    ''' The Financial Report menu holds the new and existing report buttons.
    ''' </summary>
    Public Sub LoadFinancialReportMenu(ByVal Menu As RibbonMenu, ByVal Buttons As RibbonButton())
        For Each btnReport As RibbonButton In Buttons
            If Not Menu.Items.Contains(btnReport) Then Menu.Items.Add(btnReport)
        Next
    End Sub

    ''' <summary>
    ''' The choices in the order of Request.OnTableGrow (1-based there, so the first item is a
    ''' blank); the drop-down's item index is sent as the enum value.
    ''' </summary>
    Public Sub LoadOnTableGrowMenu(ByVal DropDown As RibbonDropDown)
        LoadDropDown(DropDown, "",
                     GetResValue("RIBBONDESIGNER_ONTABLEGROW_SHIFTCELLSDOWN", "Shift cells down"),
                     GetResValue("RIBBONDESIGNER_ONTABLEGROW_INSERTROWS", "Insert rows"),
                     GetResValue("RIBBONDESIGNER_ONTABLEGROW_DONOTHING", "Do nothing"))
    End Sub

    Public Sub LoadOnTableShrinkMenu(ByVal DropDown As RibbonDropDown)
        LoadDropDown(DropDown, "",
                     GetResValue("RIBBONDESIGNER_ONTABLESHRINK_DELETECELLS", "Delete cells"),
                     GetResValue("RIBBONDESIGNER_ONTABLESHRINK_DELETEROWS", "Delete rows"),
                     GetResValue("RIBBONDESIGNER_ONTABLESHRINK_DONOTHING", "Do nothing"))
    End Sub

    Private Sub LoadDropDown(ByVal DropDown As RibbonDropDown, ByVal ParamArray Labels As String())
        DropDown.Items.Clear()
        For Each strLabel As String In Labels
            Dim ddItem As RibbonDropDownItem = Globals.Factory.GetRibbonFactory().CreateRibbonDropDownItem()
            ddItem.Label = strLabel
            DropDown.Items.Add(ddItem)
        Next
    End Sub

    ''' <summary>
    ''' Refreshes the data of the layouts generated in the active workbook.
    ''' </summary>
    Public Sub RefreshData()
        Dim objRefresher As New Global.Evdavia.XLBI.WorkbookDataRefresher(Globals.ThisAddIn.Application.ActiveWorkbook)
        objRefresher.RefreshWorkbookData()
    End Sub

    Public Sub ShowChangeMonth()
        Using frmChangeMonth As New fmChangeMonth
            frmChangeMonth.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Shows the what-if analyser in a task pane of the given size; Floating undocks it.
    ''' </summary>
    Public Sub ShowTaskPaneWhatIf(ByVal Width As Integer, ByVal Height As Integer, ByVal Floating As Boolean)
        Dim ucPane As New UserControl
        ucPane.Controls.Add(New Integration.ElementHost With {.Dock = DockStyle.Fill, .Child = New WhatIf})
        Dim tpWhatIf As Microsoft.Office.Tools.CustomTaskPane = Globals.ThisAddIn.CustomTaskPanes.Add(ucPane, GetResValue("RIBBONDESIGNER_WHAT_IF_ANALYZER", "What If Analyzer"))
        tpWhatIf.Width = Width
        tpWhatIf.Height = Height
        If Floating Then tpWhatIf.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionFloating
        tpWhatIf.Visible = True
    End Sub

End Module
