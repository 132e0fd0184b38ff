#Region "Imports and Namespace"

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Threading

''' <summary>
''' Interaction logic for WizardDialogNewNameMetro.xaml
''' </summary>
Partial Public Class WizardDialogNewNameMetro
    Inherits System.Windows.Controls.UserControl
    Implements iMenuChild

#End Region

#Region "Private variables"
    Private gObjXLApp As Object
    Private gObjWB As Object
    Private gObjCS As Global.Evdavia.XLBI.ColumnSet
    Private gObjCSManager As Global.Evdavia.XLBI.ColumnSetManager
    Private gBlnIDColumnNeeded As Boolean
#End Region

#Region "Events"
    Public Event ButtonClicked As iMenuChild.ButtonClickedEventHandler Implements iMenuChild.ButtonClicked

    Public Delegate Sub TheDelegate()

#End Region

#Region "Code"


#Region "INIT"
    Public Sub New()
        ' This sets the culture on the calling thread before the controls are built. The setting
        ' stays on that thread after this control is gone.
        Thread.CurrentThread.CurrentCulture = Helper.GetEnglishCultureInfo()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            'set flag in Excel if theme was succesfully loaded
            If Globals.ThisAddIn.ThemeLoaded Then
                RemoveDefaultThemeFromDictionary(Me.Resources)
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message, "NewNameNew")
        End Try

    End Sub

    Private Sub WizardDialogNewName_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        tbEnterLayoutName.Text = GetResValue("ENTER_LAYOUT_NAME_WIZARDDIALOGNEWNAME", "Enter Layout Name")
        btnNext.Content = GetResValue("EVDAVIAWIZARD_WIZARDDIALOGNEWNAME_OK", "Ok")
        btnCancel.Content = GetResValue("EVDAVIAWIZARD_WIZARDDIALOGNEWNAME_CANCEL", "Cancel")
    End Sub

    ''' <summary>
    ''' Clearing the Excel references and forcing a collection here releases their COM wrappers when
    ''' the panel is unloaded.
    ''' </summary>
    Private Sub WizardDialogNewName_Unloaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Unloaded
        gObjCSManager = Nothing
        gObjCS = Nothing
        gObjWB = Nothing
        gObjXLApp = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.WaitForFullGCComplete()
    End Sub

    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
        Return GetHelpTopicValue("LAYOUT_GENERATOR_NEW_LAYOUT")
    End Function


#End Region

#Region "NEXT stuff - load layout"

    ''' <summary>
    ''' Clicking Ok and pressing Return in the name box both go through LoadNewLayout, so they apply
    ''' the same validation.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnNext.Click
        Try
            LoadNewLayout()
        Catch ex As Exception
            AppErrorHandler(ex.Message, "NewNameNext")
        End Try
    End Sub

    ''' <summary>
    ''' ButtonClicked is raised only when every check passes. A failed check leaves the dialog open
    ''' with the error shown.
    ''' </summary>
    Private Sub LoadNewLayout()
        If CheckLayoutName() Then
            ''Create New Layout from Sheet
            RaiseEvent ButtonClicked("ReportLayout", GetName)
        End If
    End Sub


    ''' <summary>
    ''' The checks run in order: empty, then illegal characters, then a clash with an existing
    ''' report. Each check runs only if the previous ones passed, so at most one error message
    ''' shows. The result is True only when Excel was acquired and no report has the name. Any
    ''' exception gives False.
    ''' </summary>
    Private Function CheckLayoutName() As Boolean
        Dim blnValid As Boolean = False
        Dim blnStepOK As Boolean = True

        Try
            Dim strReportName As String = txtSheetName.Text.Trim

            ''Check if name is specified
            If String.IsNullOrEmpty(strReportName) Then
                ShowValidationError(GetResValue("NO_NAME_SPECIFIED_WIZARDDIALOGNEWNAME_CHECKLAYOUTNAME", "No Name Specified"))
                blnStepOK = False
            End If

            If blnStepOK Then
                ''Check for illegal chars
                If ContainsIllegalChars(strReportName, True) Then
                    ShowValidationError(GetResValue("NAME_CONTAINS_ILLEGAL_CHAR_WIZARDDIALOGNEWNAME_CHECKLOAYOUTNAME", "Name Contains Illegal Characters"))
                    blnStepOK = False
                End If

                If blnStepOK Then
                    ''check if the name already exist
                    Dim objXLApp As Object = Nothing
                    ' If Excel cannot be acquired, a message box is shown instead of the inline
                    ' error, and the function returns False.
                    Try
                        objXLApp = GetExcelApplication(Globals.ThisAddIn.WorkbookName)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("ERROR_ACQUIRING_EXCEL_WIZARDIDALOGNEWNAME_CHECKLAYOUTNAME", "Error Acquiring Excel"))
                    End Try
                    If objXLApp IsNot Nothing Then
                        ' The clash check looks at the ActiveWorkbook of the acquired application.
                        Dim reportManager As New Global.Evdavia.XLBI.ReportManager(objXLApp.ActiveWorkbook)
                        If reportManager.DoesReportExist(strReportName) Then
                            ShowValidationError(GetResValue("NAME_ALREADY_EXISTS_WIZARDDIALOGNEWNAME_CHECKLAYOUTNAME", "Name Already Exists"))
                        Else
                            blnValid = True
                        End If
                    End If

                    ' Clearing the reference and waiting for finalizers lets the COM wrapper for
                    ' Excel be released before returning.
                    objXLApp = Nothing
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    GC.WaitForFullGCComplete()
                End If
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message, "CheckLayoutName")
        End Try

        Return blnValid
    End Function

    Private Sub ShowValidationError(ByVal Message As String)
        ' The orange border (RGB 234, 112, 13) marks the box as invalid. Selecting the text means
        ' the next keystroke replaces it.
        borderTB.BorderBrush = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(234, 112, 13))
        textBlockError.Text = Message
        txtSheetName.SelectAll()
        txtSheetName.Focus()
    End Sub

#End Region

#Region "Animations"

    Private Sub iMenuChild_InitMenuChild() Implements iMenuChild.InitMenuChild
        Me.txtSheetName.Focus()
    End Sub

    Private Sub RunAnimation(ByVal Name As String)
        If Me.Resources(Name) IsNot Nothing Then
            DirectCast(Me.Resources(Name), Storyboard).Begin(Me)
        End If
    End Sub

    Private Function CheckName() As Boolean
        Dim blnValid As Boolean = True

        If String.IsNullOrEmpty(Me.txtSheetName.Text) Then
            RunAnimation("NameInvalid")
            blnValid = False
        End If

        Return blnValid
    End Function

    ''' <summary>
    ''' The box text goes out trimmed behind a fixed prefix, matching the trimmed text that
    ''' validation checked.
    ''' </summary>
    Private Function GetName() As String
        Return "╚╚╚" & Me.txtSheetName.Text.Trim
    End Function

    Private Sub txtSheetName_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles txtSheetName.KeyDown
        If e.Key = System.Windows.Input.Key.Return Then
            Try
                LoadNewLayout()
            Catch ex As Exception
                AppErrorHandler(ex.Message, "NewNameNext")
            End Try
        End If
    End Sub

#End Region

#Region "Cancel"

    ''' <summary>
    ''' Cancel also sends the name, with the "EXIT" action.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnCancel.Click
        RaiseEvent ButtonClicked("EXIT", GetName)
    End Sub

#End Region

#Region "Handlers"

    Private Sub txtSheetName_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtSheetName.TextChanged
        ' A default SolidColorBrush is transparent, so the border is hidden rather than restored
        ' to a theme colour.
        borderTB.BorderBrush = New System.Windows.Media.SolidColorBrush()
        textBlockError.Text = String.Empty
    End Sub

#End Region

#End Region

End Class
