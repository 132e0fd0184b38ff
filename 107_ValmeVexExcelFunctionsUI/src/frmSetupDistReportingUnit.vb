' Hosts a WPF distribution setup control inside the PublishingDirectives1 host, building it in
' Load from the active workbook and the controller's publishing directives folder. That folder is
' created first if it is missing. ReportingUnitGuid and treeFile are plain properties for callers
' to set. The OK handler fills DistributionDirectives and sets DialogResult to OK, while Cancel
' simply closes.
Imports Evdavia.NET.WpfUi.Publishing
Imports System.ComponentModel
Imports System.IO

Friend Class frmSetupDistReportingUnit
    Inherits System.Windows.Forms.Form

    Private _ReportingUnitGuid As Guid
    Private _treeFile As String
    Private _controller As ReportingTreeUIController
    Friend ucSetupDistribution As Evdavia.NET.WpfUi.Publishing.ucSetupDistRptUnit

    Public Sub New(ByVal controller As ReportingTreeUIController)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _controller = controller

    End Sub

    Public Property ReportingUnitGuid() As Guid
        Get
            Return _ReportingUnitGuid
        End Get
        Set(ByVal value As Guid)
            _ReportingUnitGuid = value
        End Set
    End Property

    Public Property treeFile() As String
        Get
            Return _treeFile
        End Get
        Set(ByVal value As String)
            _treeFile = value
        End Set
    End Property

    Private _DistributionDirectives As String
    Public Property DistributionDirectives() As String
        Get
            Return _DistributionDirectives
        End Get
        Set(ByVal value As String)
            _DistributionDirectives = value
        End Set
    End Property

    Private Sub frmSetupDistReportingUnit_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested

        Call ShowHelpByTopicID(Me, "803")

    End Sub

    ''' <summary>
    ''' Size, minimum size and button handlers are set here rather than in the constructor; the
    ''' minimum keeps the dialog from shrinking below 480 by 340.
    ''' </summary>
    Private Sub frmSetupDistReportingUnit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 480
        Me.Height = 460
        Me.MinimumSize = New Point(480, 340)
        AddHandler PublishingDirectives1.btnOK.Click, AddressOf btnSave_Click
        AddHandler PublishingDirectives1.btnCancel.Click, AddressOf btnClose_Click
        PublishingDirectives1.btnTest.Visibility = System.Windows.Visibility.Collapsed
        MyBase.Text = GetResValue("ALLOCATE_DIST_REP_FRMSETUPDISTREPORTINGUNIT_LOAD", "Allocate Distributions for Reporting Unit")
        Dim DistributionDirectivesPath As String = _controller.PublishingDirectivePath
        ' Creating the folder before constructing the control ensures the control receives a path
        ' that exists.
        If Not Directory.Exists(DistributionDirectivesPath) Then
            Directory.CreateDirectory(DistributionDirectivesPath)
        End If

        ucSetupDistribution = New Evdavia.NET.WpfUi.Publishing.ucSetupDistRptUnit(_controller.ExcelApplication.ActiveWorkbook, DistributionDirectivesPath)
        PublishingDirectives1.gridMain.Children.Add(ucSetupDistribution)
    End Sub

    Private Sub frmSetupDistReportingUnit_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.PublishingDirectives1.UpdateLayout()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DistributionDirectives = "test;test;test"
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing a modal form without setting DialogResult reports Cancel to the ShowDialog caller,
    ''' so DistributionDirectives should be read only after OK.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


End Class
