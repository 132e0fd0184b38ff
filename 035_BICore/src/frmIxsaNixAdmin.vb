' Defines the fields, construction and disposal for an MDI child administration form. The
' constructor builds the designer controls, attaches resize handlers to the frames, then makes the
' form a child of the main MDI window and shows that window. Dispose runs Form_Terminate once,
' guarded by the dr flag, before releasing designer components and the base form. The WithEvents
' menu fields let handlers declared with Handles clauses bind to each menu item.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.ComTypes
Imports BICore.OLEDragAndDropHelper

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as Nothing, so code using it must allow for no cover panel having been created yet.
    ''' </summary>
    Dim gCoverPanel As picCoverPanel = Nothing
    Dim mblnFormLoadHit As Boolean = False
    ''' <summary>
    ''' Public and starts empty; each ListViewItem key maps to one Boolean, so adding the same item
    ''' twice with Add throws while assigning through the indexer overwrites.
    ''' </summary>
    Public itemExpandedState As Dictionary(Of ListViewItem, Boolean) = New Dictionary(Of ListViewItem, Boolean)
    Private _mouseDownLeftClick As Boolean = False
    Private mblnHandledtxtEditBigLeave As Boolean = False
    ''' <summary>
    ''' Unlike the other flags this one starts True, so the initial state counts as tab-enabled
    ''' before any edit event changes it.
    ''' </summary>
    Private mblnEditBigTab As Boolean = True

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The frames lay out their contents when resized, once all the controls exist.
        AddHandler fraEdit.Resize, AddressOf fraEdit_Resize
        ' The lambda converts the sender into its index within the fraDisplay array, so
        ' fraDisplay_Resize receives a position rather than the control itself.
        AddHandler fraDisplay.Resize, Sub(sender, e) fraDisplay_Resize(fraDisplay.GetIndex(sender))
        ' MdiParent must be set before this form is shown; the parent form must be an MDI
        ' container or WinForms throws ArgumentException.
        Me.MdiParent = My.Forms.mdiMain
        ' Showing the parent here ensures the MDI container is visible before the child appears.
        My.Forms.mdiMain.Show()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            ' The dr flag keeps Form_Terminate from running on repeated Dispose(True) calls; it is
            ' set only after the call returns, so an exception in Form_Terminate leaves it False.
            If Not dr Then
                Form_Terminate()
                dr = True
            End If
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs on both paths, whether disposing managed resources or not.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these items, and reassigning a field moves the
    ''' handlers to the new item.
    ''' </summary>
    Public WithEvents mnuBackup As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSwitchMetaData As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuCompact As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuCentraliseUpdates As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuProxy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileDiv1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOpenExplore As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAddChildren As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuRun As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSQL As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSample As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuDesign As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuMakeTemplate As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuUnAssignTemplate As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuLock As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuUnLock As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuInfo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuCreatePipFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuParse As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuProperties As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHistory As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuMoveNext As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuMovePrevious As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuMove As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAggregate As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Declared as a ToolStripSeparator rather than a menu item, so it has no click behaviour or
    ''' drop-down items of its own.
    ''' </summary>
    Public WithEvents mnuTools As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuToolsX_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuLibInfo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAboutSolution As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpDiv1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuHelpWebSite As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpDiv2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuAcademyWebSite As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpDiv4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuHelpInfoBase As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpDiv3 As System.Windows.Forms.ToolStripSeparator
End Class
