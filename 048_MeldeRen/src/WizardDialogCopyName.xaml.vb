' Shows a one-field step where the user names a copy of an existing report layout, then copies it
' into the active Excel workbook. The constructor keeps the source report identifier from Args.
' Next or Enter runs CopyLayout, which checks the name, acquires Excel, rejects names already in
' use, copies and saves the report and refreshes the ribbon. Results go to the host through
' ButtonClicked: "LoadReport" for Back, "ReportLayout" with the new name after the copy step.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls

Partial Public Class WizardDialogCopyName
    Inherits UserControl
    Implements iMenuChild

    ''' <summary>
    ''' Source report identifier from the constructor, passed to CopyReport as the report to copy.
    ''' </summary>
    Dim gStrReportFilename As String

    Public Event ButtonClicked(Operation As String, Args As String) Implements iMenuChild.ButtonClicked


    Public Sub New(Args As String)

        ' This call is required by the designer.
        InitializeComponent()
        gStrReportFilename = Args
        Try
            ' The default theme is removed from this control's resources only when the add-in
            ' reports a loaded theme, and any error is logged instead of stopping construction.
            If Globals.ThisAddIn.ThemeLoaded = True Then
                RemoveDefaultThemeFromDictionary(Me.Resources)
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message, "CopyNew")
        End Try
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
        Return ""
    End Function

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        RaiseEvent ButtonClicked("LoadReport", "")
    End Sub

    Private Sub btnNext_Click(sender As Object, e As RoutedEventArgs) Handles btnNext.Click
        CopyLayout()
    End Sub

    ''' <summary>
    ''' Called by the host through iMenuChild so the name box has focus when the step appears.
    ''' </summary>
    Private Sub InitMenuChild() Implements iMenuChild.InitMenuChild
        txtSheetName.Focus()
    End Sub

    Private Sub txtSheetName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSheetName.KeyDown
        ' Enter submits the name the same way as the Next button.
        If e.Key = Key.Enter Then
            CopyLayout()
        End If
    End Sub

#Region "Button Press"


    Private Sub CopyLayout()
        Try

            Dim strReportName As String = txtSheetName.Text
            ' Checks run in order (empty, illegal characters, then an existing report of that
            ' name), and the first failure shows its message and leaves the step open.
            If String.IsNullOrEmpty(strReportName) = True Then
                ShowValidationError(GetResValue("NO_NAME_SPECIFIED_WIZARDDIALOGNEWNAME_CHECKLAYOUTNAME", "No Name Specified"))
                Exit Sub
            Else
                If ContainsIllegalChars(strReportName, True) = True Then
                    ShowValidationError(GetResValue("NAME_CONTAINS_ILLEGAL_CHAR_WIZARDDIALOGNEWNAME_CHECKLOAYOUTNAME", "Name Contains Illegal Characters"))
                    Exit Sub
                End If

            End If

            ' App is late-bound, so ActiveWorkbook and the report calls below resolve at run time.
            Dim App As Object = Nothing

            Try
                '' try to get a handle to Excel.Application (by name)
                App = GetExcelApplication(Globals.ThisAddIn.WorkbookName)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("ERROR_ACQUIRING_EXCEL_WIZARDDIALOGNEWNAME_LOADIDSELECTOR", "Error Acquiring Excel"))
            End Try
            If App IsNot Nothing Then
                Dim mgr As New Global.Evdavia.XLBI.ReportManager(App.ActiveWorkbook)

                If (mgr.DoesReportExist(strReportName) = True) Then
                    ShowValidationError(GetResValue("NAME_ALREADY_EXISTS_WIZARDDIALOGNEWNAME_CHECKLAYOUTNAME", "Name Already Exists"))
                    Exit Sub
                End If
                ' The copy made from the stored source is written into the same active workbook,
                ' then the ribbon menus are refreshed.
                Dim tmp = mgr.CopyReport(gStrReportFilename, strReportName)
                tmp.SaveToWorkbook(App.ActiveWorkbook)


                Call UpdateRibbonMenus()

            End If

            ' Dropping the reference and forcing collection and finalization encourages prompt
            ' release of the COM handle to Excel.
            App = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.WaitForFullGCComplete()

            RaiseEvent ButtonClicked("ReportLayout", strReportName)
        Catch ex As Exception
            AppErrorHandler(ex.Message, "CopyLayout")

        End Try
    End Sub

    Private Sub ShowValidationError(Message As String)
        ' Plays the "NameInvalid" storyboard if the resources hold one, then shows the message.
        RunAnimation("NameInvalid")
        textBlockError.Text = Message
        ' Selecting the text lets the user type a new name over the rejected one at once.
        txtSheetName.SelectAll()
        txtSheetName.Focus()
    End Sub

    Private Sub RunAnimation(Name As String)
        ' A missing storyboard just skips the animation.
        If Resources(Name) IsNot Nothing Then
            Dim StoryB As System.Windows.Media.Animation.Storyboard
            StoryB = CType(Resources.Item(Name), System.Windows.Media.Animation.Storyboard)
            ' run the animation...
            StoryB.Begin(Me)
        End If
    End Sub
#End Region

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Captions are set at load time from GetResValue key and English text pairs.
        tbEnterNewLayoutName.Text = GetResValue("ENTER_NEW_LAYOUT_NAME_WIZARDDIALOGCOPYNAME", "Enter New Layout Name")
        btnClose.Content = GetResValue("BACK_WIZARDDIALOGCOPYNAME", "Back")
        btnNext.Content = GetResValue("NEXT_WIZARDDIALOGCOPYNAME", "Next")
    End Sub

End Class
