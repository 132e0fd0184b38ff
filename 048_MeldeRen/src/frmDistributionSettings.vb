' Windows Forms dialog that edits e-mail distribution settings through a WPF settings control. The
' settings control is placed inside the shared publishing-directives control, and the dialog
' reuses that control's OK and Cancel buttons. On load it creates the e-mail settings and hands
' them to the settings control; OK saves whatever settings the control exposes, then closes.
' Closing clears the add-in's open flag and stored window handle so the dialog can be opened
' again.
Imports System.ComponentModel
Imports System.Windows.Forms.Integration
Imports MeldeRen.modHelpTopics

Public Class frmDistributionSettings

    Private _ucDistributionSettings As Global.Evdavia.NET.WpfUi.Publishing.ucDistributionSettings
    Private _mailSettings As Global.Evdavia.NET.Publishing.EmailSettings

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        StartPosition = FormStartPosition.CenterScreen
        ' Resizing floor; the hosted settings control stretches to fill whatever size remains.
        Me.MinimumSize = New Size(436, 440)
    End Sub

    Private Sub frmDistributionSettings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close path, whether OK, Cancel or the window frame, so the add-in's record
        ' of this window is always reset.
        Globals.ThisAddIn.DistSettingsOpen = False
        Globals.ThisAddIn.DistSettingsHwnd = Nothing
    End Sub

    Private Sub frmDistributionSettings_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ShowHelpFileAtTopic(Me, MeldeRen.modHelpTopics.GetHelpTopicValue("DISTRIBUTION_SETTINGS"))
    End Sub

    Private Sub frmDistributionSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With Me.PublishingDirectives1
            ' The Test button is not used in this dialog; Hidden keeps its layout space rather
            ' than collapsing it.
            .btnTest.Visibility = Windows.Visibility.Hidden
            AddHandler .btnOK.Click, AddressOf Me.OK_Click
            AddHandler .btnCancel.Click, AddressOf Me.Cancel_Click
        End With

        _mailSettings = New Global.Evdavia.NET.Publishing.EmailSettings("")
        _ucDistributionSettings = New Global.Evdavia.NET.WpfUi.Publishing.ucDistributionSettings(_mailSettings)
        Me.PublishingDirectives1.gridMain.Children.Add(_ucDistributionSettings)

        _ucDistributionSettings.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        _ucDistributionSettings.VerticalAlignment = Windows.VerticalAlignment.Stretch
        AssignBitmapToFormIcon(My.Resources._32_settingsArrow, Me)

        Me.Text = GetResValue("DISTRIBUTION_SETTINGS", "Distribution Settings")
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub OK_Click(sender As Object, e As EventArgs)
        Try
            Dim mailSettings = _ucDistributionSettings.MailSetting
            ' When the control exposes no settings, the dialog stays open without saving or
            ' reporting anything.
            If mailSettings Is Nothing Then
                Return
            End If
            mailSettings.Save()
            Me.Close()
            Return
        Catch ex As Exception
            ' A failure in Save is reported, and the form stays open because Close was never
            ' reached.
            AppErrorHandler(ex.Message)
        End Try
    End Sub
End Class
