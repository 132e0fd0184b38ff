Imports System.Windows.Threading
Imports Microsoft.Office.Core

Partial Public Class ThisAddIn

    Private _dispatcher As Dispatcher

    ''' <summary>
    ''' The pipe to the ERP (X3) add-in, made anew by each ribbon action that talks to it.
    ''' </summary>
    Friend clientPipe As FenlaVan.X3AddInIPCClient

    ''' <summary>
    ''' The open classic and Metro wizards, closed when their workbook closes.
    ''' </summary>
    Friend mainWizard As fmWizard
    Friend mainWizardMetro As fmWizardMetro

    ''' <summary>
    ''' Drill Down on the cell context menu; shown on report workbooks.
    ''' </summary>
    Friend WithEvents btnContextMenuDrillDown As CommandBarButton

    Private Const CELL_CONTEXT_MENU As String = "Cell"

    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwProcessId As IntPtr) As Integer

    ''' <summary>
    ''' Keeps the UI thread's dispatcher for the bridges and the pipe servers, adds Drill Down to the
    ''' cell context menu and starts the two pipe servers: the one the RDA add-in calls and the one
    ''' the ERP add-in calls.
    ''' </summary>
    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Startup
        _dispatcher = Dispatcher.CurrentDispatcher
        AddDrillDownMenuItemToContextMenu()
        RDACommsIPCServer.EnsureServerStarted()
        IPCServer.EnsureServerStarted(WizardPipeName)
    End Sub

    Private Sub AddDrillDownMenuItemToContextMenu()
        btnContextMenuDrillDown = CType(Application.CommandBars(CELL_CONTEXT_MENU).Controls.Add(MsoControlType.msoControlButton, Temporary:=True), CommandBarButton)
        btnContextMenuDrillDown.Caption = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_ADDDRILLDOWNMENUITEMTOCONTEXTMENU_DRILL_DOWN", "Drill Down")
        btnContextMenuDrillDown.TooltipText = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_ADDDRILLDOWNMENUITEMTOCONTEXTMENU_DRILL_DOWN_SCREENTIP", "Drill Down")
        btnContextMenuDrillDown.BeginGroup = True
        btnContextMenuDrillDown.Visible = False
    End Sub

    Private Sub btnContextMenuDrillDown_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles btnContextMenuDrillDown.Click
        ExecuteDrillDown()
    End Sub

End Class
