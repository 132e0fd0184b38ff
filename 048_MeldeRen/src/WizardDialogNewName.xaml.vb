' Provides a WPF wizard page that asks for a new layout name and, when the first sheet has no
' column set yet, also asks the user to pick an identifier column. When the page loads, it sets
' the control texts and then queues LoadIDSelector at idle priority. LoadIDSelector gets the Excel
' application, builds the column set objects for the first sheet, and fills cbColumns only if no
' column set exists. The Next button and the Enter key both call LoadNewLayout, which validates
' through CheckLayoutName and CheckID, stores the chosen identifier column if one is needed, and
' raises ButtonClicked. When the page unloads, it drops every Excel reference and forces a garbage
' collection.
Imports Evdavia.XLBI

Public Class WizardDialogNewName

    Implements iMenuChild

    Private gObjXLApp As Object
    Private gObjWB As Object
    Private gObjCS As ColumnSet
    Private gObjCSManager As ColumnSetManager
    ''' <summary>
    ''' Set to True only when LoadIDSelector finds no existing column set; while False, CheckID
    ''' skips all identifier checks.
    ''' </summary>
    Private gBlnIDColumnNeeded As Boolean
    Public Delegate Sub TheDelegate()

    ''' <summary>
    ''' The host receives either "CLOSE" with an empty value or "ReportLayout" with the prefixed
    ''' layout name.
    ''' </summary>
    Public Event ButtonClicked(ButtonName As String, Value As String) Implements iMenuChild.ButtonClicked


    Public Sub New()
        InitializeComponent()
        Try
            If Globals.ThisAddIn.ThemeLoaded Then
                RemoveDefaultThemeFromDictionary(Me.Resources)
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message, "NewNameNew")
        End Try
    End Sub

    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
        Return ""
    End Function


    Private Sub WizardDialogNewName_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Me.tbEnterLayoutName.Text = GetResValue("ENTER_LAYOUT_NAME_WIZARDDIALOGNEWNAME", "Enter Layout Name")
        Me.btnClose.Content = GetResValue("BACK_WIZARDDIALOGNEWNAME", "Back")
        Me.btnNext.Content = GetResValue("NEXT_WIZARDDIALOGNEWNAME", "Next")
        Try
            ' ApplicationIdle priority makes the Excel lookup run after the Loaded handler returns
            ' and higher-priority dispatcher work is done, so the page can appear before Excel is
            ' queried.
            Dim d = New TheDelegate(AddressOf LoadIDSelector)
            Me.Dispatcher.BeginInvoke(d, System.Windows.Threading.DispatcherPriority.ApplicationIdle)
        Catch ex As Exception
            AppErrorHandler(ex.Message, "NewNameLoad")
        End Try

    End Sub

    Private Sub WizardDialogNewName_Unloaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Unloaded
        ' Clearing the fields and then waiting on collection and finalizers lets the runtime
        ' release the Excel COM objects these fields held.
        gObjCSManager = Nothing
        gObjCS = Nothing
        gObjWB = Nothing
        gObjXLApp = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.WaitForFullGCComplete()
    End Sub

    Private Sub LoadIDSelector()
        Try
            ' Resetting both values first means a failed acquisition leaves the page in the "no
            ' Excel, no ID needed" state.
            gObjXLApp = Nothing
            gBlnIDColumnNeeded = False
            Try
                gObjXLApp = GetExcelApplication(Globals.ThisAddIn.WorkbookName)
            Catch ex As Exception
                ' On failure the message is shown and gObjXLApp stays Nothing, so the column set
                ' objects are not created.
                MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("ERROR_ACQUIRING_EXCEL_WIZARDDIALOGNEWNAME_LOADIDSELECTOR", "Error Acquiring Excel"))
            End Try
            If Not gObjXLApp Is Nothing Then
                gObjWB = gObjXLApp.ActiveWorkbook
                gObjCS = New ColumnSet(gObjWB, Globals.ThisAddIn.GetFirstSheetName())
                gObjCSManager = New ColumnSetManager(gObjWB, Globals.ThisAddIn.GetFirstSheetName())
                ' An existing column set already defines an identifier, so the selector stays
                ' hidden and the combo stays empty.
                If gObjCSManager.DoesColumnSetExist = False Then
                    gBlnIDColumnNeeded = True
                    DirectCast(Me.Resources("OpenIDSelector"), System.Windows.Media.Animation.Storyboard).Begin(Me)
                    For Each dc In gObjCS.DataColumns
                        cbColumns.Items.Add(dc.Name)
                    Next
                End If
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message, "LoadIDSelector")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        RaiseEvent ButtonClicked("CLOSE", "")
    End Sub

    Private Sub btnNext_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnNext.Click
        Try
            LoadNewLayout()
        Catch ex As Exception
            AppErrorHandler(ex.Message, "NewNameNext")
        End Try
    End Sub

    Private Sub LoadNewLayout()
        If CheckLayoutName() Then
            Dim dc = gObjCS.GetNewDataColumn
            ' The combo choice becomes an identifier only when the column set has none; CheckID
            ' has already rejected an empty or non-unique choice where one is needed. If Excel was
            ' unavailable at load, gObjCS is Nothing and this throws to the caller's handler.
            If gObjCS.IdentifierColumns.Length = 0 Then
                dc.Name = CStr(cbColumns.SelectedValue)
                gObjCS.AddIdentifierColumn(dc)
                gObjCS.Save()
            End If
            RaiseEvent ButtonClicked("ReportLayout", GetName)
        End If
    End Sub

    ''' <summary>
    ''' The checks run in order: empty name, identifier choice, illegal characters, existing report
    ''' name. The first failure shows its message, and the later checks are skipped. The result is
    ''' True only when Excel is reachable and no report of that name exists.
    ''' </summary>
    Private Function CheckLayoutName() As Boolean
        Dim result As Boolean = False
        Dim valid As Boolean = True

        Try
            Dim user_str As String = txtSheetName.Text
            If String.IsNullOrEmpty(user_str) Then
                ShowValidationError(GetResValue("NO_NAME_SPECIFIED_WIZARDDIALOGNEWNAME_CHECKLAYOUTNAME", "No Name Specified"))
                valid = False
            End If

            If valid Then
                If CheckID() = False Then
                    ShowValidationError(GetResValue("SELECTED_ID_INVALID_WIZARDDIALOGNEWNAME_CHECKLAYOUTNAME", "Selected ID Invalid"))
                    valid = False
                End If
            End If


            If valid Then
                If ContainsIllegalChars(user_str, True) Then
                    ShowValidationError(GetResValue("NAME_CONTAINS_ILLEGAL_CHAR_WIZARDDIALOGNEWNAME_CHECKLOAYOUTNAME", "Name Contains Illegal Characters"))
                    valid = False
                End If
            End If

            If valid Then
                Dim obj_Excel As Object = Nothing
                Try
                    obj_Excel = GetExcelApplication(Globals.ThisAddIn.WorkbookName)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("ERROR_ACQUIRING_EXCEL_WIZARDIDALOGNEWNAME_CHECKLAYOUTNAME", "Error Acquiring Excel"))
                End Try
                ' If Excel could not be acquired here, result stays False with no validation
                ' message, only the earlier message box.
                If Not obj_Excel Is Nothing Then
                    Dim objReportManager As ReportManager = New ReportManager(obj_Excel.ActiveWorkbook)
                    If objReportManager.DoesReportExist(user_str) Then
                        ShowValidationError(GetResValue("NAME_ALREADY_EXISTS_WIZARDDIALOGNEWNAME_CHECKLAYOUTNAME", "Name Already Exists"))
                    Else
                        result = True
                    End If
                End If
                ' This performs the same COM release as the unload handler, for the temporary
                ' Excel reference taken here.
                obj_Excel = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.WaitForFullGCComplete()
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message, "CheckLayoutName")
        End Try

        Return result
    End Function

    ''' <summary>
    ''' The name text is selected and focused, so the user can retype it at once after any failure,
    ''' including an identifier failure.
    ''' </summary>
    Private Sub ShowValidationError(ByVal Message As String)
        RunAnimation("NameInvalid")
        Me.textBlockError.Text = Message
        txtSheetName.SelectAll()
        txtSheetName.Focus()
    End Sub

    Private Sub InitMenuChild() Implements iMenuChild.InitMenuChild
        Me.txtSheetName.Focus()
    End Sub


    ''' <summary>
    ''' For example, if the selector is shown and nothing is picked, SelectedIndex is -1 and
    ''' "IDInvalid" runs. If the picked column fails the uniqueness test, "IDInvalidDuplicates" runs
    ''' instead.
    ''' </summary>
    Private Function CheckID() As Boolean
        Dim result As Boolean = True
        Dim duplicates As Boolean = False
        If gBlnIDColumnNeeded Then
            If cbColumns.SelectedIndex = -1 Then
                result = False
            Else
                If Not gObjCSManager Is Nothing Then
                    If gObjCSManager.IsWannabeIdentifierColumnUnique(CStr(cbColumns.SelectedValue)) = False Then
                        duplicates = True
                        result = False
                    End If
                Else
                    result = False
                End If
            End If
        End If
        If result = False Then
            If duplicates Then
                RunAnimation("IDInvalidDuplicates")
            Else
                RunAnimation("IDInvalid")
            End If
        End If
        Return result
    End Function

    Private Sub RunAnimation(Name As String)
        ' A storyboard key missing from the resources is skipped silently.
        If Not Me.Resources(Name) Is Nothing Then
            DirectCast(Me.Resources(Name), System.Windows.Media.Animation.Storyboard).Begin(Me)
        End If
    End Sub

    Private Function CheckName() As Boolean
        Dim result As Boolean = True
        If String.IsNullOrEmpty(Me.txtSheetName.Text) Then
            RunAnimation("NameInvalid")
            result = False
        End If
        Return result
    End Function

    Private Function GetName() As String
        ' The host receives the typed name behind a fixed three-character prefix.
        Return "╚╚╚" & Me.txtSheetName.Text
    End Function

    Private Sub txtSheetName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtSheetName.KeyDown
        ' Enter takes the same path as the Next button, with the same error handling.
        If e.Key = System.Windows.Input.Key.Return Then
            Try
                LoadNewLayout()
            Catch ex As Exception
                AppErrorHandler(ex.Message, "NewNameNext")
            End Try
        End If
    End Sub

End Class
