' Drives a task pane with a company drop-down, two fixed lists whose rows carry drag data, a
' sliding progress panel and a sliding error panel. The constructor adds list rows in the same
' order as the ListsRows and FunctionsRows values, so callers can later attach drag data by enum
' through SetListsRowDragData and SetFunctionsRowDragData. Picking a company stores its name and
' raises CompanyChanged. Loading work is reported by LoadingProgressStart, then
' UpdateLoadingProgress, then LoadingProgressComplete or LoadingProgressError, which hands off to
' ShowError. ShowBusy and HideBusy reuse the progress panel for work with no percentage.
Imports System.Runtime.InteropServices

Friend Class IntelligenceTaskPane

    ''' <summary>
    ''' Each value is the zero-based row index used by GetRow, so it must match the order of the
    ''' AddRow calls in the constructor; for example BudgetCodes = 3 is the fourth row, "Budget
    ''' Codes".
    ''' </summary>
    Enum ListsRows
        AccountCategories = 0
        AccountGroups = 1
        AccountTypes = 2
        BudgetCodes = 3
        MainAccounts = 4
        Accounts = 5
    End Enum

    ''' <summary>
    ''' Same index rule as ListsRows: ActualMTD = 1 selects the second row, which is labelled
    ''' "Actual".
    ''' </summary>
    Enum FunctionsRows
        OpeningBalance = 0
        ActualMTD = 1
        ActualYTD = 2
        BudgetMTD = 3
        BudgetYTD = 4
    End Enum

    Private mstrSelectedCompany As String
    Public Event CompanyChanged As EventHandler

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Any failure while styling or filling the lists is shown in a message box instead of
        ' stopping construction, so the pane can still be created with partly filled lists.
        Try
            '' Add any initialization after the InitializeComponent() call.
            metcboCompanies.HoverColor = Color.FromArgb(0, 190, 27)

            metlstLists.ScrollBarColor = lblListsHeading.ForeColor
            metlstLists.RowBorderColor = lblListsHeading.ForeColor
            metlstLists.RowTextColor = lblListsHeading.ForeColor
            metlstLists.RowMouseHoverColor = Color.FromArgb(0, 190, 27)
            metlstLists.BorderColor = lblListsHeading.ForeColor
            metlstLists.RowCursor = Cursors.Hand
            metlstLists.NoBorder = True
            ' Each row gets a fresh GUID string; the rows are later addressed by position, not by
            ' this value.
            metlstLists.AddRow("Account Categories", System.Guid.NewGuid.ToString(), "", False)
            metlstLists.AddRow("Account Groups", System.Guid.NewGuid.ToString(), "", False)
            metlstLists.AddRow("Account Types", System.Guid.NewGuid.ToString(), "", False)
            metlstLists.AddRow("Budget Codes", System.Guid.NewGuid.ToString(), "", False)
            metlstLists.AddRow("Main Accounts", System.Guid.NewGuid.ToString(), "", False)
            metlstLists.AddRow("Accounts", System.Guid.NewGuid.ToString(), "", False)

            metlstFunctions.ScrollBarColor = lblFunctionsHeading.ForeColor
            metlstFunctions.RowBorderColor = lblFunctionsHeading.ForeColor
            metlstFunctions.RowTextColor = lblFunctionsHeading.ForeColor
            metlstFunctions.RowCursor = Cursors.Hand
            metlstFunctions.RowMouseHoverColor = Color.FromArgb(45, 136, 239)
            metlstFunctions.BorderColor = lblFunctionsHeading.ForeColor
            metlstFunctions.NoBorder = True
            metlstFunctions.AddRow("Opening Balance", System.Guid.NewGuid.ToString(), "", False)
            metlstFunctions.AddRow("Actual", System.Guid.NewGuid.ToString(), "", False)
            metlstFunctions.AddRow("Actual YTD", System.Guid.NewGuid.ToString(), "", False)
            metlstFunctions.AddRow("Budget", System.Guid.NewGuid.ToString(), "", False)
            metlstFunctions.AddRow("Budget YTD", System.Guid.NewGuid.ToString(), "", False)


        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' This runs in Finally, so the button's starting colours are captured even if setup
            ' throws; MouseLeave restores them from these fields.
            mclrAccSetButtonBackColor = cmdManageAccountSets.BackColor
            mclrAccSetButtonTextColor = cmdManageAccountSets.ForeColor
        End Try

    End Sub

    Public ReadOnly Property SelectedCompany() As String
        Get
            SelectedCompany = Me.mstrSelectedCompany
        End Get
    End Property

    Public Sub SetCompaniesDropDown(selectedCompany As String, companiesList As List(Of String))

        ' The text and the stored name are set before the item list is rebuilt, and the name is
        ' kept even if it is not among companiesList.
        metcboCompanies.SelectedText = selectedCompany
        mstrSelectedCompany = selectedCompany
        metcboCompanies.Items.Clear()
        For Each companyItem As String In companiesList
            metcboCompanies.Items.Add(companyItem)
        Next companyItem

    End Sub

    Private Sub metcboCompanies_SelectionChanged(sender As Object, e As EventArgs) Handles metcboCompanies.SelectionChanged

        mstrSelectedCompany = metcboCompanies.SelectedText
        ' Handlers receive Nothing as EventArgs and should read SelectedCompany instead.
        RaiseEvent CompanyChanged(Me, Nothing)

    End Sub

    Public Sub SetListsRowDragData(rowNumber As ListsRows, dragData As String)

        metlstLists.GetRow(rowNumber).DragData = dragData

    End Sub

    Public Sub SetFunctionsRowDragData(rowNumber As FunctionsRows, dragData As String)

        metlstFunctions.GetRow(rowNumber).DragData = dragData

    End Sub

#Region " Manage Account Sets Button Styling "

    Private mclrAccSetButtonBackColor As Color
    Private mclrAccSetButtonTextColor As Color

    Private Sub cmdManageAccountSets_MouseEnter(sender As Object, e As EventArgs) Handles cmdManageAccountSets.MouseEnter

        cmdManageAccountSets.BackColor = Color.FromArgb(77, 79, 83)
        cmdManageAccountSets.ForeColor = Color.White

    End Sub

    Private Sub cmdManageAccountSets_MouseLeave(sender As Object, e As EventArgs) Handles cmdManageAccountSets.MouseLeave

        cmdManageAccountSets.BackColor = mclrAccSetButtonBackColor
        cmdManageAccountSets.ForeColor = mclrAccSetButtonTextColor

    End Sub

#End Region

    Friend Sub LoadingProgressStart()

        metpgbProgress.ProgressStyle = ProgressBarStyle.Continuous
        ' Any error panel still shown from an earlier failure is hidden first, so the progress
        ' panel replaces it.
        Me.meterrError.SlideOut(False)
        metpgbProgress.ProgressHeader = "Loading Data..."
        metpgbProgress.ProgressHeaderTextColor = Color.FromArgb(73, 75, 80)
        metpgbProgress.ProgressPercent = 0
        metpgbProgress.ProgressStatus = ""
        metpgbProgress.Visible = True
        metpgbProgress.BringToFront()
        ' Pending messages are processed so the reset header and percentage paint before the
        ' slide-in starts.
        Application.DoEvents()
        metpgbProgress.SlideIn()

    End Sub

    Friend Sub LoadingProgressStart(Heading As String, Optional status As String = "")

        metpgbProgress.ProgressStyle = ProgressBarStyle.Continuous
        Me.meterrError.SlideOut(False)
        metpgbProgress.ProgressHeader = Heading
        metpgbProgress.ProgressHeaderTextColor = Color.FromArgb(73, 75, 80)
        metpgbProgress.ProgressPercent = 0
        metpgbProgress.ProgressStatus = status
        metpgbProgress.Visible = True
        metpgbProgress.BringToFront()
        Application.DoEvents()
        metpgbProgress.SlideIn()

    End Sub

    Friend Sub UpdateLoadingProgress(percentage As Integer, status As String)

        metpgbProgress.ProgressPercent = percentage
        metpgbProgress.ProgressStatus = status
        ' Processing pending messages here lets the new percentage and status paint while the
        ' caller keeps working on the same thread.
        Application.DoEvents()

    End Sub

    Friend Sub LoadingProgressComplete()

        ' The header colour is saved so the green completion colour does not carry over into the
        ' next LoadingProgressStart.
        Dim clrTextRestore As Color = metpgbProgress.ProgressHeaderTextColor
        metpgbProgress.ProgressHeaderTextColor = Color.FromArgb(0, 176, 80)
        metpgbProgress.ProgressHeader = "Loading Data Complete"
        metpgbProgress.ProgressStatus = ""
        Application.DoEvents()
        Dim dt As Date = Date.Now
        ' Spins until DateDiff reports at least one elapsed second, keeping the completion header
        ' on screen before the panel slides out.
        Do
        Loop While DateDiff(DateInterval.Second, dt, Date.Now) < 1
        metpgbProgress.SlideOut(False)
        metpgbProgress.ProgressHeaderTextColor = clrTextRestore

        Application.DoEvents()

    End Sub

    Friend Sub LoadingProgressError(ex As Exception)

        Dim errormessage As String = ""

        metpgbProgress.SlideOut(False)
        Application.DoEvents()

        ' For COM errors the text is built line by line: the message, then the inner exception's
        ' message if there is one, then one "key:value" line for each Data entry, such as
        ' "Code:5".
        If TypeOf (ex) Is COMException Then

            Dim comEx As COMException = ex
            errormessage = comEx.Message

            If comEx.InnerException IsNot Nothing Then
                errormessage = errormessage & vbCrLf & comEx.InnerException.Message
            End If

            If comEx.Data IsNot Nothing Then
                For Each entry As System.Collections.DictionaryEntry In comEx.Data
                    errormessage = errormessage & vbCrLf & entry.Key.ToString & ":" & entry.Value.ToString
                Next
            End If

        Else

            If TypeOf (ex) Is OutOfMemoryException Then
                ' Out-of-memory errors get a message looked up by resource ID, passing a single
                ' empty argument.
                errormessage = StringResourceTable.GetStringByResourceID("ERR_FUNCTIONERROR_EXCEL_OUTOFMEMORY_MESSAGE", New String() {""})
            Else
                errormessage = ex.Message
            End If

        End If

        ShowError("Problem Loading Data", errormessage)

    End Sub

    Friend Sub ShowError(errorHeading As String, errorText As String)

        meterrError.ErrorHeading = errorHeading
        meterrError.ErrorText = errorText
        meterrError.SlideIn()

    End Sub

    Friend Sub ShowBusy(busyHeading As String)

        ' Marquee style shows activity without a percentage. Unlike LoadingProgressStart, this
        ' does not hide the error panel, set Visible or process pending messages before sliding
        ' in.
        metpgbProgress.ProgressStyle = ProgressBarStyle.Marquee
        metpgbProgress.ProgressHeader = busyHeading
        metpgbProgress.ProgressStatus = ""
        metpgbProgress.ProgressPercent = 0
        metpgbProgress.SlideIn()

    End Sub

    Friend Sub HideBusy()
        ' Slides the panel out at once, with none of the completion header or pause used by
        ' LoadingProgressComplete.
        metpgbProgress.SlideOut(False)
    End Sub

    Friend Sub Initialise()

        ' Both panels are slid out, so the pane starts with neither an error nor a progress
        ' display showing.
        meterrError.SlideOut(False)
        metpgbProgress.SlideOut(False)

    End Sub


End Class
