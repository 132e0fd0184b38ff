' Hosts a WPF list of distribution instructions inside the PublishingDirectives1 element and turns
' the list's Add, Edit, Delete and Rename events into file and workbook operations. Load turns the
' element's Cancel button into Close and hides OK and Test. It then calls
' SetUpucManageDistDirectives, which replaces the element's grid content with a new list control
' bound to the active workbook and the directive folder. Every handler reads the selection from
' the control stored in the shared field. Delete and Rename rebuild the control afterwards so the
' list matches the changed files, while Add and Edit hand off to the configuration routine and
' close this form.
Imports System.IO
Imports Evdavia.NET.ReportingTrees

Public Class frmManageDistributionDirectives

    ''' <summary>
    ''' Replaced by a new instance each time SetUpucManageDistDirectives runs, so the Edit, Delete
    ''' and Rename handlers always read SelectedDirective from the instance currently shown.
    ''' </summary>
    Dim ucManageDistDirectives As Global.Evdavia.NET.WpfUi.Publishing.ucManageDistDirectives

    Public Sub New()
        InitializeComponent()
        Width = 560
        Height = 380
        MaximizeBox = False
        MinimizeBox = False
        FormBorderStyle = FormBorderStyle.Sizable

        ' The client area's top in screen coordinates minus the form's Top gives the title bar and
        ' top border height, which keeps the minimum client height near 218 under any window
        ' style; for example Top 100 and a client top of 131 give 31 and a minimum size of 368 by
        ' 249.
        Dim rect As Rectangle = RectangleToScreen(ClientRectangle)

        Dim TitleHeight As Integer = rect.Top - Top

        MinimumSize = New Size(368, 218 + TitleHeight)
    End Sub

    ''' <summary>
    ''' Forces a WPF layout pass on the hosted element and refreshes its host each time the form is
    ''' activated, so the embedded content is measured and drawn again.
    ''' </summary>
    Private Sub frmManageDistributionDirectives_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        PublishingDirectives1.UpdateLayout()
        ElementHost2.Refresh()
    End Sub

    Private Sub frmManageDistributionDirectives_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

        ' Opens help at the topic looked up for managing distribution instructions rather than at
        ' the start of the help file.
        ShowHelpFileAtTopic(Me, GetHelpTopicValue("DISTRIBUTION_INSTRUCTIONS_MANAGE"))

    End Sub

    Private Sub frmManageDistributionDirectives_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Dim objBitmap As Bitmap

        ' If any step throws, AppErrorHandler reports it and the later steps are skipped, so the
        ' form can open without its list or icon.
        Try
            PublishingDirectives1.btnCancel.Content = GetResValue("EVDAVIAWIZARD_MANAGEDISTRIBUTIONDIRECTIVES_CANCEL", "Close")
            PublishingDirectives1.btnCancel.Margin = New System.Windows.Thickness(0, 0, 18, 10)
            ' With OK and Test collapsed, Close is the only element button shown; OK still
            ' supplies the template and foreground that SetUpucManageDistDirectives copies to the
            ' list control.
            PublishingDirectives1.btnOK.Visibility = System.Windows.Visibility.Collapsed
            PublishingDirectives1.btnTest.Visibility = System.Windows.Visibility.Collapsed
            ' Attached once here rather than in SetUpucManageDistDirectives, because the Cancel
            ' button survives rebuilds of the list and would otherwise collect extra handlers.
            AddHandler PublishingDirectives1.btnCancel.Click, AddressOf btnClose_Click

            Text = GetResValue("MNG_DSTRBTN_INSTRCTNS_FRMMANAGEDISTRIBUTIONDIRECTIVES", "Manage Distribution Instructions")

            SetUpucManageDistDirectives()

            objBitmap = My.Resources.directives
            AssignBitmapToFormIcon(objBitmap, Me)

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the list from disk. Clearing the grid drops the previous control, and the new one
    ''' loads the directives for the active workbook from the directive folder. The four event
    ''' handlers are attached to each new instance. This runs from Load and again after Delete and
    ''' Rename.
    ''' </summary>
    Private Sub SetUpucManageDistDirectives()

        PublishingDirectives1.gridMain.Children.Clear()

        ucManageDistDirectives = New Global.Evdavia.NET.WpfUi.Publishing.ucManageDistDirectives(Globals.ThisAddIn.Application.ActiveWorkbook, GetPublishingDirectivePath)

        ucManageDistDirectives.SetButtonTemplates(PublishingDirectives1.btnOK.Template, _
                                             PublishingDirectives1.btnOK.Foreground)

        PublishingDirectives1.gridMain.Children.Add(ucManageDistDirectives)
        ucManageDistDirectives.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        ucManageDistDirectives.VerticalAlignment = Windows.VerticalAlignment.Stretch

        ' With zero directives the control's buttons are disabled through
        ' SetButtonEnabledDisabled(False); a count of one or more enables them.
        If ucManageDistDirectives.DataSource.DistDirectives.Count = 0 Then
            ucManageDistDirectives.SetButtonEnabledDisabled(False)
        Else
            ucManageDistDirectives.SetButtonEnabledDisabled(True)
        End If

        AddHandler ucManageDistDirectives.AddClick, AddressOf ucAdd_Click
        AddHandler ucManageDistDirectives.EditClick, AddressOf ucEdit_Click
        AddHandler ucManageDistDirectives.DeleteClick, AddressOf ucDelete_Click
        AddHandler ucManageDistDirectives.RenameClick, AddressOf ucRename_Click

    End Sub

    ''' <summary>
    ''' Prompts for a name and does nothing if the prompt is cancelled. It rejects names with
    ''' illegal characters or whose .rul file already exists, each with an error message. It then
    ''' closes this form before calling the configuration routine with True for a new directive.
    ''' </summary>
    Private Sub ucAdd_Click(sender As Object, e As EventArgs)
        Try

            Dim FileName As String
            Dim frmInputString As frmInputString

            frmInputString = New frmInputString(GetResValue("DIST_INTR_NAME_FRMMANAGEDISTRIBUTIONDIRECTIVES_UCADD_CLICK", "Enter Distribution Instruction Name"), "")
            frmInputString.ShowDialog()
            If frmInputString.DialogResult = System.Windows.Forms.DialogResult.OK Then

                FileName = frmInputString.InputValue
                If SupportingFunctions.ContainsIllegalFileNameChars2(FileName) Then
                    AppErrorHandler(String.Format(GetResValue("FILE_ILLGL_CHR_FRMMANAGEDISTRIBUTIONDIRECTIVES_UCADD_CLICK", "The filename {0} contains illegal characters"), FileName))
                    Exit Sub
                End If

                If File.Exists(GetPublishingDirectivePath() & "\\" & FileName & ".rul") Then
                    AppErrorHandler(Chr(34) & FileName & GetResValue("ALREADY_EXISTS_FRMMANAGEREPORTINGTREES_UCADD_CLICK", Chr(34) & " already exists. Please use a different name."))
                    Exit Sub
                End If

                Me.Close()
                UserConfigurePublishingDirective(GetPublishingDirectivePath() & FileName, True)

            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the configuration routine on the selected directive's path with False for an existing
    ''' one, and closes the form only after that call returns; with nothing selected the click is
    ''' ignored.
    ''' </summary>
    Private Sub ucEdit_Click(sender As Object, e As EventArgs)
        Try
            Dim namedDir As Global.Evdavia.NET.WpfUi.Publishing.DistMeta

            namedDir = ucManageDistDirectives.SelectedDirective

            If namedDir IsNot Nothing Then

                UserConfigurePublishingDirective(namedDir.DirPath, False)

                Me.Close()

            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub ucDelete_Click(sender As Object, e As EventArgs)
        Try
            Dim namedDir As Global.Evdavia.NET.WpfUi.Publishing.DistMeta

            namedDir = ucManageDistDirectives.SelectedDirective

            If namedDir IsNot Nothing Then

                ' After a Yes, deletion runs in order: the manager removes the directive by name,
                ' references to it are removed from the found reporting trees and its links from
                ' the workbook, and the list is rebuilt so the entry disappears and the buttons
                ' follow the new count.
                If MsgBox(GetResValue("SURE_DLT_DIST_INSTR_FRMMANAGEDISTRIBUTIONDIRECTIVES_UCDELETE_CLICK", "Are you sure you want to delete this Distribution Instruction?"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, GetResValue("DLT_DIST_INSTR_FRMMANAGEDISTRIBUTIONDIRECTIVES_UCDELETE_CLICK", "Delete Distribution Instruction")) = MsgBoxResult.Yes Then
                    Dim DistMgr = New Global.Evdavia.NET.Publishing.PublishingDirectivesManager(GetPublishingDirectivePath())
                    DistMgr.DeleteDirective(namedDir.Name)
                    DeleteDirectiveFromAllFoundReportingTrees(namedDir.Name)
                    RemoveLinksFromWorkbook(namedDir.Name)
                    SetUpucManageDistDirectives()
                End If
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With nothing selected the click is ignored. Otherwise it prompts with the current name
    ''' prefilled. On OK and a name free of illegal characters, the manager renames the directive,
    ''' links under the old name are removed from the workbook, and the list is rebuilt.
    ''' </summary>
    Private Sub ucRename_Click(sender As Object, e As EventArgs)
        Try

            Dim namedDir As Global.Evdavia.NET.WpfUi.Publishing.DistMeta

            namedDir = ucManageDistDirectives.SelectedDirective

            If namedDir Is Nothing Then Exit Sub

            Dim InputValue As New frmInputString(GetResValue("NEW_INTR_NAME_FRMMANAGEDISTRIBUTIONDIRECTIVES_UCRENAME_CLICK", "Enter new instruction name"), namedDir.Name)
            InputValue.ShowDialog()

            If InputValue.DialogResult = Windows.Forms.DialogResult.OK Then

                If namedDir IsNot Nothing Then

                    Dim dpm = New Global.Evdavia.NET.Publishing.PublishingDirectivesManager(GetPublishingDirectivePath())
                    Dim newName As String = InputValue.InputValue

                    If SupportingFunctions.ContainsIllegalFileNameChars2(newName) Then
                        AppErrorHandler(String.Format(GetResValue("FILE_ILLGL_CHR_FRMMANAGEDISTRIBUTIONDIRECTIVES_UCRENAME_CLICK", "The filename {0} contains illegal characters"), newName))
                        Exit Sub
                    End If

                    dpm.RenameDirective(namedDir.Name, newName)
                    RemoveLinksFromWorkbook(namedDir.Name)
                    SetUpucManageDistDirectives()
                End If
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Wired to the element's Cancel button in Load, which is relabelled Close.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs)
        Me.Close()

    End Sub

End Class
