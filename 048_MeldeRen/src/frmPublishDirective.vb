' Hosts a WPF distribution-instruction editor inside a Windows Forms window and ties it to the
' active Excel workbook so the user can pick cell ranges. On load, the editor is built from the
' file in the publishing-directive folder if that file exists, and from the bare name otherwise.
' The host's OK and Cancel buttons set mblnAlreadyClosing before closing, so FormClosing only
' offers to save when that flag is unset. During range picking the form is minimized or hidden.
' The RangeSelector's SelectionMade and UserCancelled events dispose the selector and show the
' form again; a selection also inserts a CELLVALUE reference at the email body's cursor.
Imports Evdavia.NET.ExcelRangeSelector

Public Class frmPublishDirective
    Private mblnCreateNew As Boolean
    Private mstrPublishFileName As String
    ''' <summary>
    ''' WithEvents binds rangeSel_SelectionMade and rangeSel_UserCancelled to whichever selector is
    ''' assigned here, and assigning Nothing detaches them.
    ''' </summary>
    Dim WithEvents rangeSel As RangeSelector
    Dim pd As Global.Evdavia.NET.Publishing.PublishingDirective
    ''' <summary>
    ''' The Save and Cancel buttons set this to True so FormClosing skips its save prompt;
    ''' FormClosing clears it on every pass.
    ''' </summary>
    Private mblnAlreadyClosing As Boolean

    Private ucPublishDirective As Global.Evdavia.NET.WpfUi.Publishing.ucPublishingDirective

    Public Sub New(ByVal PublishFileName As String, ByVal CreateNew As Boolean)
        MyBase.New()
        InitializeComponent()
        mblnCreateNew = CreateNew
        mstrPublishFileName = PublishFileName

        mblnAlreadyClosing = False

        'Evdavia.NET.WPFUI UI is being restricted to work at a minimum of 480 px
        '  this causes elements of the UI to remain visible to the user as the UI
        '  will not shrink smaller than 480
        Me.MinimumSize = New Size(484, 490)
    End Sub

    Private Sub frmPublishDirective_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each activation refreshes the WPF layout and its host. The host is checked for Nothing
        ' because FormClosing clears it.
        Me.publishingDirectivesBase.UpdateLayout()
        If eleHostRepTreeBase IsNot Nothing Then eleHostRepTreeBase.Refresh()
        Me.Focus()
    End Sub

    Private Sub frmPublishDirective_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim blnClose As Boolean = True

        ' Only a close that did not come from btnSave_Click or btnClose_Click, such as the
        ' window's close box, asks about saving.
        If mblnAlreadyClosing = False Then

            Dim msgResult = MsgBox(GetResValue("SAVE_CHANGES_FMWIZARD_FORMCLOSING_1", "Would you like to save your layout changes?"), MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, GetResValue("SAVE_CHANGES_FMWIZARD_FORMCLOSING_2", "Save Changes"))
            ' Yes saves, and keeps the form open if Save returns False or throws. No closes
            ' without saving. Any other answer cancels the close.
            Select Case msgResult
                Case MsgBoxResult.Yes
                    Dim ran As Boolean
                    Try
                        ran = Me.ucPublishDirective.Save
                    Catch ex As Exception
                        Call AppErrorHandler(ex.Message)
                    End Try
                    If Not ran Then blnClose = False
                Case MsgBoxResult.No
                Case Else
                    blnClose = False
            End Select
        End If


        ' The flag is cleared whatever the outcome, so the next close attempt starts from the
        ' prompt again.
        mblnAlreadyClosing = False

        ' A confirmed close clears the add-in's edit-instructions state, detaches the WPF child
        ' from its host and disposes the form. Otherwise e.Cancel keeps the form open.
        If blnClose Then
            Globals.ThisAddIn.EditInstructionsOpen = False
            Globals.ThisAddIn.EditInstructionsHwnd = IntPtr.Zero
            eleHostRepTreeBase.Child = Nothing
            eleHostRepTreeBase = Nothing
            MyBase.Dispose()
        Else
            e.Cancel = True
        End If

    End Sub

    Private Sub frmPublishDirective_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' The help topic follows the editor's selected tab: 0 is email, 1 is file, 2 is FTP, and
        ' any other index falls back to email.
        Select Case Me.ucPublishDirective.SelectedTabIndex
            Case 0
                Call ShowHelpFileAtTopic(Me, GetHelpTopicValue("DISTRIBUTION_INSTRUCTIONS_EDIT_EMAIL"))
            Case 1
                Call ShowHelpFileAtTopic(Me, GetHelpTopicValue("DISTRIBUTION_INSTRUCTIONS_EDIT_FILE"))
            Case 2
                Call ShowHelpFileAtTopic(Me, GetHelpTopicValue("DISTRIBUTION_INSTRUCTIONS_EDIT_FTP"))
            Case Else
                Call ShowHelpFileAtTopic(Me, GetHelpTopicValue("DISTRIBUTION_INSTRUCTIONS_EDIT_EMAIL"))
        End Select
    End Sub

    Private Sub frmPublishDirective_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The Test button is hidden, but its Click handler is still wired below.
            Me.publishingDirectivesBase.btnTest.Visibility = Windows.Visibility.Hidden

            AddHandler Me.publishingDirectivesBase.btnOK.Click, AddressOf Me.btnSave_Click
            AddHandler Me.publishingDirectivesBase.btnCancel.Click, AddressOf Me.btnClose_Click
            AddHandler Me.publishingDirectivesBase.btnTest.Click, AddressOf Me.btnTest_Click

            Dim strPublishingDirectivePath As String
            ' The folder is created if it is missing. The trailing backslash then lets the file
            ' name be appended directly for the existence check and the load.
            strPublishingDirectivePath = GetPublishingDirectivePath()
            If System.IO.Directory.Exists(strPublishingDirectivePath) = False Then
                System.IO.Directory.CreateDirectory(strPublishingDirectivePath)
            End If
            strPublishingDirectivePath &= "\"

            Dim wb As Microsoft.Office.Interop.Excel.Workbook = GetExcelApplication("").ActiveWorkbook

            ' For an existing file the editor gets the full path; for a new one it gets only
            ' mstrPublishFileName. Both branches give the same workbook and form reference to the
            ' email body and the email directive.
            If System.IO.File.Exists(strPublishingDirectivePath & mstrPublishFileName) Then
                'Load the publishing object
                Me.ucPublishDirective = New Global.Evdavia.NET.WpfUi.Publishing.ucPublishingDirective(strPublishingDirectivePath & mstrPublishFileName)

                'Assign the workbook to the publishing object so you can select ranges
                Me.ucPublishDirective.EmailDirective.rtwtBodyPublic.ExcelBook = wb
                Me.ucPublishDirective.EmailDirective.ExcelBook = wb
                Me.ucPublishDirective.EmailDirective.rtwtBodyPublic.setMainForm(Me)
            Else
                'Create the object since it's new
                Me.ucPublishDirective = New Global.Evdavia.NET.WpfUi.Publishing.ucPublishingDirective(mstrPublishFileName)

                'Assign the workbook to the publishing object so you can select ranges
                Me.ucPublishDirective.EmailDirective.rtwtBodyPublic.ExcelBook = wb
                Me.ucPublishDirective.EmailDirective.ExcelBook = wb
                Me.ucPublishDirective.EmailDirective.rtwtBodyPublic.setMainForm(Me)
            End If

            Dim strFormText As String
            strFormText = GetResValue("DISTRIBUTION_INSTRUCTION_FRMPUBLISHINGDIRECTIVE_LOAD", "Distribution Instruction - ")

            Dim strPublishFileName As String
            ' The title drops everything from the first ".rul" onward. For example, "Monthly.rul"
            ' with the default text gives "Distribution Instruction - Monthly".
            strPublishFileName = GetFileNameFromPath(mstrPublishFileName)
            If strPublishFileName.Contains(".rul") Then
                strPublishFileName = strPublishFileName.Substring(0, strPublishFileName.IndexOf(".rul"))
            End If

            Me.Text = strFormText & strPublishFileName


            'Set the ucRichTextWithToolbar Handlers
            AddHandler Me.ucPublishDirective.EmailDirective.rtwtBodyPublic.CellRangeSelectorActivated, AddressOf CellRangeSelectorActivated_Handler
            AddHandler Me.ucPublishDirective.EmailDirective.rtwtBodyPublic.CellRangeSelectorDeActivated, AddressOf CellRangeSelectorDeActivated_Handler
            AddHandler Me.ucPublishDirective.EmailDirective.CellRangeSelectorActivated, AddressOf CellRangeSelectorActivated_Handler
            AddHandler Me.ucPublishDirective.EmailDirective.CellRangeSelectorDeActivated, AddressOf CellRangeSelectorDeActivated_Handler
            Me.publishingDirectivesBase.gridMain.Children.Add(Me.ucPublishDirective)

            'The publishing data is hosted in a elementhost, and since elementhosts dont play nice with dock/anchors..
            'we set the stretch property to fill out what we want
            Me.ucPublishDirective.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            Me.ucPublishDirective.VerticalAlignment = Windows.VerticalAlignment.Stretch

            'When the form is made smaller, the email dir box was being squashed down so
            '   I added the box to a statring grid and we'll breakdown the rows.
            'This requires that the user make ucPublishingDirective set to fill the
            '   row height and width.
            Me.publishingDirectivesBase.LayoutRoot.RowDefinitions(0).Height = New System.Windows.GridLength(0.9, System.Windows.GridUnitType.Star)
            Me.publishingDirectivesBase.LayoutRoot.RowDefinitions(1).Height = New System.Windows.GridLength(0.1, System.Windows.GridUnitType.Star)

            Call AssignBitmapToFormIcon(My.Resources.directives, Me)

            BringFormToFront()
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub BringFormToFront()
        ' TopMost brings the form above other windows. The one-second timer then turns it off so
        ' the form does not stay pinned.
        Me.TopMost = True
        Dim tTopMost As New Timer
        tTopMost.Interval = 1000
        AddHandler tTopMost.Tick, AddressOf tTopMost_Tick
        tTopMost.Enabled = True
    End Sub

    Private Sub tTopMost_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        'This function is called when the time expires
        DirectCast(sender, Timer).Enabled = False
        DirectCast(sender, Timer).Dispose()
        Me.TopMost = False
        sender = Nothing
    End Sub

    Private Sub btnInsertCellRef_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim wb As Microsoft.Office.Interop.Excel.Workbook = GetExcelApplication("").ActiveWorkbook
            ' The form is hidden while the selector runs; the selector's SelectionMade or
            ' UserCancelled handler makes it visible again.
            rangeSel = New RangeSelector()
            rangeSel.UserSelectRange(wb)
            Me.Visible = False
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub


    'save the publishing directive to disk, close this form and return to the main Wizard
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The form closes only when Save returns True. Setting the flag first makes
            ' FormClosing skip its prompt.
            If Me.ucPublishDirective.Save = True Then
                mblnAlreadyClosing = True
                Me.Close()
            End If
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This closes without saving and without the FormClosing prompt.
        mblnAlreadyClosing = True
        Me.Close()
    End Sub

    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim wb As Microsoft.Office.Interop.Excel.Workbook = GetExcelApplication("").ActiveWorkbook
            rangeSel = New RangeSelector()
            rangeSel.UserSelectRange(wb)
            ' Here the form closes right after the range pick starts. Because mblnAlreadyClosing
            ' is not set, FormClosing still asks about saving.
            Me.Close()
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub


    Private Sub CellRangeSelectorActivated_Handler()
        ' These handlers get out of the way of a range pick in the workbook and restore the form
        ' when it ends.
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
    End Sub
    Private Sub CellRangeSelectorDeActivated_Handler()
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
    End Sub

    Private Sub rangeSel_SelectionMade(ByVal SheetName As String, ByVal RangeName As String, ByVal RangeFriendlyName As String) Handles rangeSel.SelectionMade

        Try
            Dim strFormulaToInsert As String

            ' The reference is built from the sheet and friendly range names. For example, sheet
            ' Data and range A1 give "[CELLVALUE(Data!A1)}".
            strFormulaToInsert = "[" & "CELLVALUE(" & SheetName & "!" & RangeFriendlyName & ")}"
            'refere to the article:
            'http://www.devx.com/DevX/Tip/5415
            rangeSel.ReleaseForm()
            ' The selector is released and disposed before the form returns. Clearing the field
            ' also unhooks its WithEvents handlers.
            rangeSel.Dispose()
            rangeSel = Nothing

            Me.Visible = True
            'This call to form.Show appears to close the publishing wizard ?

            Me.Invoke(New ShowFormThreadSafe(AddressOf ShowForm))

            Me.ucPublishDirective.EmailDirective.rtwtBodyPublic.InjectTextAtCursorLocationThreadSafe(strFormulaToInsert)
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try

    End Sub

    Public Delegate Sub ShowFormThreadSafe()
    ''' <summary>
    ''' This is the target of the ShowFormThreadSafe delegate used with Invoke by both selector
    ''' event handlers.
    ''' </summary>
    Private Sub ShowForm()
        Me.Show()
    End Sub

    Private Sub rangeSel_UserCancelled() Handles rangeSel.UserCancelled

        Try
            ' The cancel path does the same cleanup and restore as a selection, but inserts no
            ' text.
            rangeSel.ReleaseForm()
            rangeSel.Dispose()
            rangeSel = Nothing
            Me.Visible = True
            Me.Invoke(New ShowFormThreadSafe(AddressOf ShowForm))

        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try

    End Sub


End Class
