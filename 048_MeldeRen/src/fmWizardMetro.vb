' Hosts a WPF wizard control in a Windows Forms window for an Excel add-in and relays the
' control's requests to the form. The constructor hooks the child's events for bringing the window
' forward, closing, extending the title and showing help. On load the window records the active
' workbook's full name on the add-in and fixes the base title. On closing, when a report layout is
' active, the user is asked whether to save, and saving is delegated back to the child.
Imports System.Windows.Forms
Imports Microsoft.Office.Tools

Public Class fmWizardMetro
    Dim gSaveLayout As Boolean
    ''' <summary>
    ''' Title captured at load, used as the base whenever the child appends text, so appended parts
    ''' never pile up.
    ''' </summary>
    Dim gHeaderText As String

    Public Property EditMode As Boolean
        Get
            Return gEditMode
        End Get
        Set(ByVal value As Boolean)
            gEditMode = value
        End Set
    End Property
    Dim gEditMode As Boolean

    Public Property LoadMode As Boolean
        Get
            Return gLoadMode
        End Get
        Set(ByVal value As Boolean)
            gLoadMode = value
        End Set
    End Property
    Dim gLoadMode As Boolean

    Public Property EditFilename As String
        Get
            Return gEditFilename
        End Get
        Set(ByVal value As String)
            gEditFilename = value
        End Set
    End Property
    Dim gEditFilename As String

    Public Property WorkbookName As String
        Get
            Return gWorkbookName
        End Get
        Set(ByVal value As String)
            gWorkbookName = value
        End Set
    End Property
    Dim gWorkbookName As String

    ''' <summary>
    ''' Chooses which save prompt FormClosing shows.
    ''' </summary>
    Public Property MustClose As Boolean
        Get
            Return gBlnMustClose
        End Get
        Set(ByVal value As Boolean)
            gBlnMustClose = value
        End Set
    End Property
    Dim gBlnMustClose As Boolean

    Private Sub fmWizard_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'force rendering bug on aero theme
        WizardHome1.UpdateLayout()
    End Sub

    Private Sub fmWizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim blnOK As Boolean = True

        If Globals.ThisAddIn.ReportLayoutActive Then
            Dim result As MsgBoxResult
            If MustClose Then
                result = MsgBox(modResource.GetResValue("SAVE_LAYOUT_FMWIZARD_FROMCLOSING_1", "Would you like to save your layout changes?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, modResource.GetResValue("SAVE_CHANGES_FMWIZARD_FORMCLOSING_1", "Save Changes"))
            Else
                result = MsgBox(modResource.GetResValue("SAVE_CHANGES_FMWIZARD_FORMCLOSING_2", "Would you like to save your layout changes?"), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.Question, modResource.GetResValue("SAVE_CHANGES_FMWIZARD_FORMCLOSING_2", "Save Changes"))
            End If

            ' Only Yes saves, and a failed save keeps the form open; No lets it close; any other
            ' answer, such as Cancel, also keeps it open.
            If result = MsgBoxResult.Yes Then
                blnOK = SaveReportLayout()
            Else
                If result <> MsgBoxResult.No Then
                    blnOK = False
                Else
                End If
            End If
        End If

        If (blnOK) Then
            ' The WPF child is detached from its host before the form disposes itself.
            ElementHost1.Child = Nothing
            ElementHost1 = Nothing
            Me.Dispose()
        Else
            ' Cancelling here leaves the form and its hosted child intact for another try.
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Returns False when the host holds no WizardHomeMetro, because a failed cast is swallowed and
    ''' leaves wzh as Nothing; otherwise it returns the child's own save result.
    ''' </summary>
    Private Function SaveReportLayout() As Boolean
        Dim blnReportSaved As Boolean
        blnReportSaved = False

        Dim wzh As WizardHomeMetro = Nothing
        Try
            wzh = CType(Me.ElementHost1.Child, WizardHomeMetro)
        Catch ex As Exception

        End Try

        If wzh IsNot Nothing Then
            blnReportSaved = wzh.SaveReportLayout()
        End If

        Return blnReportSaved
    End Function

    Private Sub fmWizard_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelpTopic()
    End Sub

    ''' <summary>
    ''' An empty topic is passed when the child is unavailable. Any error while opening help is
    ''' shown in a message box rather than thrown.
    ''' </summary>
    Private Sub ShowHelpTopic()
        Try
            Dim ctl As WizardHomeMetro = Nothing
            Try
                ctl = CType(Me.ElementHost1.Child, WizardHomeMetro)
            Catch ex As Exception

            End Try

            Dim HelpTopic As String = ""
            If ctl IsNot Nothing Then
                HelpTopic = ctl.ChildHelpTopic
                ctl = Nothing
            End If

            modHelpTopics.ShowHelpFileAtTopic(Me, HelpTopic)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, modResource.GetResValue("HELP_CLICK_ERROR_WIZARDHOME_BTNHELP_CLICK", "Help Click Error"))
        End Try
    End Sub

    Private Sub fmWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Assumes Excel has an active workbook when the form loads.
        WorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        Globals.ThisAddIn.WorkbookName = WorkbookName
        If Globals.ThisAddIn.ThemeLoaded Then Me.Text = GetThemedHeadingText()
        ' Captured after theming, so AppendTitle restores the themed title.
        gHeaderText = Me.Text
        Me.Icon = My.Resources.new_layout_ico
    End Sub

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' initialize public properties
        EditMode = False
        LoadMode = False
        EditFilename = ""
        WorkbookName = ""

        ' DirectCast expects the designer to have placed a WizardHomeMetro in ElementHost1. The
        ' four handlers are attached once, here, for the form's lifetime.
        Dim wizChild As WizardHomeMetro = DirectCast(ElementHost1.Child, WizardHomeMetro)
        AddHandler wizChild.BringFormToFront, AddressOf WPFChild_BringFormToFront
        AddHandler wizChild.CloseForm, AddressOf WPFChild_CloseForm
        AddHandler wizChild.AppendTitle, AddressOf WPFChild_AppendTitle
        AddHandler wizChild.ShowHelp, AddressOf WPFChild_ShowHelp
        ' Minimum size is the designer size plus 16 by 36 pixels, so an 800 by 600 form cannot
        ' shrink below 816 by 636.
        Me.MinimumSize = New Size(Me.Size.Width + 16, Me.Size.Height + 36)
    End Sub

    ''' <summary>
    ''' Raises the window above others for about one second. Each call starts its own timer, and
    ''' that timer's first tick turns TopMost off again.
    ''' </summary>
    Private Sub WPFChild_BringFormToFront()
        Me.TopMost = True

        Dim tTopMost As Timer = New Timer
        tTopMost.Interval = 1000
        AddHandler tTopMost.Tick, AddressOf tTopMost_Tick
        tTopMost.Enabled = True
    End Sub

    Private Sub WPFChild_CloseForm()
        Me.Close()
    End Sub

    Private Sub WPFChild_AppendTitle(TextToAppend As String)
        ' Resets to the base title first, so a base of "Wizard" with "Step 2" gives "Wizard - Step
        ' 2", and an empty string restores "Wizard".
        Me.Text = gHeaderText
        If TextToAppend <> "" Then
            Me.Text = Me.Text + " - " + TextToAppend
        End If
    End Sub

    Private Sub WPFChild_ShowHelp()
        ShowHelpTopic()
    End Sub

    ''' <summary>
    ''' Runs once per timer: it stops, unhooks and disposes the timer that fired before clearing
    ''' TopMost.
    ''' </summary>
    Private Sub tTopMost_Tick(sender As Object, e As System.EventArgs)
        Dim tFired As Timer = CType(sender, Timer)
        tFired.Enabled = False
        RemoveHandler tFired.Tick, AddressOf tTopMost_Tick
        tFired.Dispose()
        Me.TopMost = False
        sender = Nothing
    End Sub

End Class
