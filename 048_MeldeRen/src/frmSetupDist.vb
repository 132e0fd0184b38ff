' Windows Forms dialog for choosing which distribution instructions apply to the active workbook,
' using a WPF setup control hosted in the shared publishing-directives control. Load wires the
' shared OK and Cancel buttons and reads the workbook's auto-distribute flag into the checkbox. It
' then makes sure the directive folder exists, builds the setup control for the workbook and
' folder, and scales the fixed form size by the display factor. Saving persists the setup control
' first, then writes the checkbox back to the workbook's publishing info. Each activation briefly
' forces the form topmost so it surfaces above the host application.
Imports System.IO
Imports Evdavia.NET.Publishing
Imports System.Windows.Forms.Integration
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Interop
Imports System.Windows.Automation.Peers
Imports System.Windows.Automation.Provider
Imports System.ComponentModel

Public Class frmSetupDist

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Base size at the 96 DPI scale; Load multiplies it by the device factor.
        Me.Width = 690
        Me.Height = 450
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
    End Sub

    Private Sub frmPublishDirective_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        ' Re-lays out the hosted WPF content and repaints its host each time the form regains
        ' focus.
        Me.PublishingDirectives1.UpdateLayout()
        Me.ElementHost2.Refresh()

        BringFormToFront()
    End Sub

    Private ucSetupDist As Global.Evdavia.NET.WpfUi.Publishing.ucSetupDistribution

    ''' <summary>
    ''' Makes the form TopMost, then starts a one-second timer whose tick clears it. The form jumps
    ''' in front without staying above other windows. Each activation creates a new timer.
    ''' </summary>
    Private Sub BringFormToFront()
        Me.TopMost = True
        Dim tTopMost As New Timer()
        tTopMost.Interval = 1000

        AddHandler tTopMost.Tick, AddressOf tTopMost_Tick

        tTopMost.Enabled = True
    End Sub

    Private Sub tTopMost_Tick(sender As Object, e As EventArgs)
        ' Disabling before disposing ensures the tick fires only once; each timer disposes of
        ' itself.
        DirectCast(sender, Timer).Enabled = False
        DirectCast(sender, Timer).Dispose()
        Me.TopMost = False
        sender = Nothing
    End Sub

    Private Sub frmSetupDist_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ShowHelpFileAtTopic(Me, MeldeRen.modHelpTopics.GetHelpTopicValue("DISTRIBUTION_SELECT"))
    End Sub

    Private Sub frmPublishDirective_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            With Me.PublishingDirectives1
                AddHandler .btnOK.Click, AddressOf Me.btnSave_Click
                AddHandler .btnCancel.Click, AddressOf Me.btnClose_Click

                .btnTest.Visibility = Windows.Visibility.Hidden
                Me.PublishingDirectives1.chkAutoDistributeFromScheduler.Visibility = Windows.Visibility.Visible
                Dim wbPublishInfo As New WorkbookPublishingInfo(Globals.ThisAddIn.Application.ActiveWorkbook)
                ' The flag is read from a fresh info object here, and Save builds another one to
                ' write it back.
                .chkAutoDistributeFromScheduler.IsChecked = wbPublishInfo.AutoDistributeFromScheduledReport
            End With

            MyBase.Text = GetResValue("SELECT_DISTRIBUTION_INSTRUCTIONS_FRMSETUPDIST_LOAD", "Select Distribution Instructions")

            ' The folder that holds directive files is created before the setup control receives
            ' the path.
            Dim strPath As String = GetPublishingDirectivePath()
            'Create directory if it doesn't exist
            If Not Directory.Exists(strPath) Then Directory.CreateDirectory(strPath)
            ucSetupDist = New Global.Evdavia.NET.WpfUi.Publishing.ucSetupDistribution(
                DirectCast(Globals.ThisAddIn.Application.ActiveWorkbook, Microsoft.Office.Interop.Excel.Workbook),
                strPath
            )
            ' Makes the setup control's own buttons match the template and foreground of the
            ' host's OK button.
            ucSetupDist.SetButtonTemplates(
                Me.PublishingDirectives1.btnOK.Template,
                Me.PublishingDirectives1.btnOK.Foreground
            )
            Me.PublishingDirectives1.gridMain.Children.Add(ucSetupDist)

            ucSetupDist.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            ucSetupDist.VerticalAlignment = VerticalAlignment.Stretch

            Dim scaleX As Double
            Dim scaleY As Double
            ' At 144 DPI the factor is 1.5, so 690×450 becomes 1035×675.
            Me.PublishingDirectives1.GetTrueScaleFactor(scaleX, scaleY)
            Me.Width = CInt(Me.Width * scaleX)
            Me.Height = CInt(Me.Height * scaleY)

            ' Centering happens after scaling, so it uses the final size.
            Me.CenterToScreen()

            AssignBitmapToFormIcon(My.Resources.linkSheet, Me)
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs)
        Try
            ' The setup control saves first; if it throws, the flag is not written and the form
            ' stays open.
            ucSetupDist.Save()
            Dim wbPublishInfo As New WorkbookPublishingInfo(Globals.ThisAddIn.Application.ActiveWorkbook)
            wbPublishInfo.AutoDistributeFromScheduledReport = CBool(Me.PublishingDirectives1.chkAutoDistributeFromScheduler.IsChecked)
            wbPublishInfo.Save()
            Me.Close()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs)
        'close dialog
        Me.Close()
    End Sub

End Class
