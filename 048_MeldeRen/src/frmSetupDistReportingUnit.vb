' Hosts the ucSetupDistRptUnit control, in which distributions are allocated to a reporting unit
' of the active Excel workbook. Load sizes the form and wires the OK and Cancel buttons of the WPF
' PublishingDirectives1 control to btnSave_Click and btnClose_Click. It then makes sure the
' publishing directives folder exists, creates the setup control for the active workbook and that
' folder, and adds it to the grid. OK closes with DialogResult OK, and Cancel closes without
' setting a result. ReportingUnitGuid and treeFile are only stored here.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Evdavia.Core.WinUI
Imports Evdavia.Core.RelationalDatabase
Imports Evdavia.Core.WinUI.Wpf
Imports Evdavia.Core
Imports Evdavia.NET.Publishing

Public Class frmSetupDistReportingUnit
	Public Property ReportingUnitGuid() As Guid
		Get
			Return _ReportingUnitGuid
		End Get
		Set(ByVal value As Guid)
			_ReportingUnitGuid = value
		End Set
	End Property
	Private _ReportingUnitGuid As Guid
	Public Property treeFile() As String
		Get
			Return _treeFile
		End Get
		Set(ByVal value As String)
			_treeFile = value
		End Set
	End Property
	Private _treeFile As String
	Public Property DistributionDirectives() As String
		Get
			Return _DistributionDirectives
		End Get
		Set(ByVal value As String)
			_DistributionDirectives = value
		End Set
	End Property
	Private _DistributionDirectives As String
	''' <summary>
	''' A new instance is created on each Load and added to the grid of PublishingDirectives1.
	''' </summary>
	Friend WithEvents ucSetupDistribution As Global.Evdavia.NET.WpfUi.Publishing.ucSetupDistRptUnit
	Private Sub frmSetupDistReportingUnit_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
		Call ShowHelpFile()
	End Sub
	Private Sub frmSetupDistReportingUnit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.Width = 480
		Me.Height = 460
		Me.MinimumSize = New System.Drawing.Size(480, 340)
		AddHandler PublishingDirectives1.btnOK.Click, AddressOf btnSave_Click
		AddHandler PublishingDirectives1.btnCancel.Click, AddressOf btnClose_Click
		PublishingDirectives1.btnTest.Visibility = Windows.Visibility.Hidden
		Me.Text = GetResValue("ALLOCATE_DIST_REP_FRMSETUPDISTREPORTINGUNIT_LOAD", "Allocate Distributions for Reporting Unit")
		Dim publishDirectivesPath = modReportingTrees.GetPublishingDirectivePath()
		' The folder is created before the control is built, so the path it receives names an
		' existing directory.
		If Not System.IO.Directory.Exists(publishDirectivesPath) Then
			System.IO.Directory.CreateDirectory(publishDirectivesPath)
		End If
		' Globals.ThisAddIn.Application is the Excel application of the add-in; ActiveWorkbook is
		' Nothing when no workbook is open.
		ucSetupDistribution = New Global.Evdavia.NET.WpfUi.Publishing.ucSetupDistRptUnit(Globals.ThisAddIn.Application.ActiveWorkbook, publishDirectivesPath)
		PublishingDirectives1.gridMain.Children.Add(ucSetupDistribution)
	End Sub
	Private Sub frmSetupDistReportingUnit_Activated(sender As Object, e As EventArgs) Handles Me.Activated
		' The layout of the hosted WPF content is refreshed each time the form is activated.
		PublishingDirectives1.UpdateLayout()
	End Sub
	Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs)
		_DistributionDirectives = "test;test;test"
		' DialogResult is set before Close, so the caller's ShowDialog returns OK.
		DialogResult = DialogResult.OK
		Me.Close()
	End Sub
	Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs)
		Me.Close()
	End Sub
End Class
