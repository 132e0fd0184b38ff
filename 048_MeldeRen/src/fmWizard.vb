Public Class fmWizard
    Private gSaveLayout As Boolean
    Private gHeaderText As String

    Public Sub New()
        InitializeComponent()
        ' These defaults hold only until Load, which overwrites WorkbookName from the active
        ' workbook.
        Me.EditMode = False
        Me.EditFilename = ""
        Me.WorkbookName = ""

        'this is the first time we are interacting with a child WPF form
        'I need to register WPFChild_BringFormToFront to its event
        AddHandler DirectCast(Me.ElementHost1.Child, WizardHome).BringFormToFront, AddressOf Me.WPFChild_BringFormToFront
        ' Each cast assumes ElementHost1.Child is still the designer's WizardHome1, and it throws
        ' if the child is anything else.
        AddHandler DirectCast(Me.ElementHost1.Child, WizardHome).CloseForm, AddressOf Me.WPFChild_CloseForm
        AddHandler DirectCast(Me.ElementHost1.Child, WizardHome).AppendTitle, AddressOf Me.WPFChild_AppendTitle

        Me.MinimumSize = New Size(Me.Size.Width + 16, Me.Size.Height + 36) 'accounts for scroll bar width and window header height
    End Sub


    Private Sub WPFChild_BringFormToFront()
        ' Each request starts its own one-shot timer, and the earliest pending tick clears TopMost
        ' about 1000 ms after its request.
        Me.TopMost = True 'brings form to front == visible

        'now let's schedule a TopMost = False item in 1 sec so that it only shows on top for 1 sec but stays in front
        Dim tTopMost As New Timer
        tTopMost.Interval = 1000
        AddHandler tTopMost.Tick, AddressOf tTopMost_Tick
        tTopMost.Enabled = True

    End Sub
    Private Sub WPFChild_CloseForm()
        Me.Close()
    End Sub
    Private Sub WPFChild_AppendTitle(ByVal TextToAppend As String)
        ' The title is rebuilt from the base text every time, so repeated calls never stack
        ' suffixes, and an empty argument restores the plain title, e.g. "Contoso Excel Genie -
        ' Report1".
        Me.Text = gHeaderText
        If TextToAppend <> "" Then
            Me.Text = Me.Text & " - " & TextToAppend
        End If
    End Sub
    Private Sub tTopMost_Tick(ByVal sender As Object, ByVal e As EventArgs)
        'timer tick event
        DirectCast(sender, Timer).Enabled = False
        DirectCast(sender, Timer).Dispose()
        ' The timer is disabled first so that it fires only once.
        Me.TopMost = False
        sender = Nothing
    End Sub

#Region "Properties"
    Private gEditMode As Boolean
    Public Property EditMode() As Boolean
        Get
            Return gEditMode
        End Get
        Set(value As Boolean)
            gEditMode = value
        End Set
    End Property
    Private gEditFilename As String
    Public Property EditFilename() As String
        Get
            Return gEditFilename
        End Get
        Set(value As String)
            gEditFilename = value
        End Set
    End Property
    Private gWorkbookName As String
    Public Property WorkbookName() As String
        Get
            Return gWorkbookName
        End Get
        Set(value As String)
            gWorkbookName = value
        End Set
    End Property

    Private gBlnMustClose As Boolean
    Public Property MustClose() As Boolean
        Get
            Return gBlnMustClose
        End Get
        Set(value As Boolean)
            gBlnMustClose = value
        End Set
    End Property
#End Region

    Private Sub fmWizard_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Me.WizardHome1.UpdateLayout()
    End Sub

    Private Sub fmWizard_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing goes ahead unless a layout is active and the user neither answers Yes with a
        ' successful save nor answers No.
        Dim blnOK As Boolean = True

        If Globals.ThisAddIn.ReportLayoutActive Then
            Dim lintResponse As MsgBoxResult
            If MustClose Then
                lintResponse = MsgBox(GetResValue("SAVE_LAYOUT_FMWIZARD_FROMCLOSING_1", "Would you like to save your layout changes?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetResValue("SAVE_CHANGES_FMWIZARD_FORMCLOSING_1_TITLE", "Save Changes"))
            Else
                lintResponse = MsgBox(GetResValue("SAVE_CHANGES_FMWIZARD_FORMCLOSING_2", "Would you like to save your layout changes?"), MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, GetResValue("SAVE_CHANGES_FMWIZARD_FORMCLOSING_2_TITLE", "Save Changes"))
            End If

            If lintResponse = MsgBoxResult.Yes Then
                blnOK = SaveReportLayout()
            ElseIf lintResponse = MsgBoxResult.No Then

            Else
                ' Any answer other than Yes or No keeps the form open.
                blnOK = False
            End If
        End If

        If blnOK Then
            ' After this point ElementHost1 is Nothing, so later handlers must not touch it.
            Me.ElementHost1.Child = Nothing
            Me.ElementHost1 = Nothing

            Me.Dispose()

            Exit Sub
        Else
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    Private Function SaveReportLayout() As Boolean
        Dim blnOK As Boolean = False

        Dim wizardHomeControl As WizardHome = Nothing
        Try
            ' A child of another type throws here and is swallowed, and the method then returns
            ' False.
            wizardHomeControl = DirectCast(Me.ElementHost1.Child, WizardHome)
        Catch ex As Exception

        End Try

        If Not (wizardHomeControl Is Nothing) Then
            blnOK = wizardHomeControl.SaveReportLayout()
        End If

        SaveReportLayout = blnOK
    End Function

    Private Sub fmWizard_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Dim wizardHomeControl As WizardHome = Nothing

        Try
            wizardHomeControl = DirectCast(Me.ElementHost1.Child, WizardHome)
        Catch ex As Exception
            'Some people appear to have Blacklight installed along with ALXLBI
            'and DynamicSI. If Blacklight is installed, it will be the parent
            'to FormS.CadForm.  When this code attempts to cast the ElementHost1.Child
            'into WizardHome, it fails, and c'est un ex.Exception occurs. Although this
            'does not appear to be harmful to the usage of DynamicSI, a try/catch 
            'block is now used to gracefully catch this innocuous exception.
        End Try

        If Not wizardHomeControl Is Nothing Then
            wizardHomeControl.ShowHelpFile()
        End If
    End Sub

    Private Sub fmWizard_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This needs an open workbook, because ActiveWorkbook is Nothing when none is open and
        ' this line would then throw.
        Me.WorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        Globals.ThisAddIn.WorkbookName = Me.WorkbookName

        If Globals.ThisAddIn.ThemeLoaded Then Me.Text = GetThemedHeadingText()
        ' The base title is captured after theming, so AppendTitle builds on the themed text.
        Me.gHeaderText = Me.Text
    End Sub

End Class
