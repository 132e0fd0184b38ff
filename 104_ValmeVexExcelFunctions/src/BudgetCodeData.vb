''' <summary>
''' Edits a budget code and its description in one of two modes: the parameterless Show clears the
''' fields for a new code, while Show with arguments fills them and records OldCode for an edit.
''' Both paths run setup, which uses _newCode to pick the heading text, show or hide the delete
''' controls and size the button panel. Saving by click or Enter goes through HandleSave, which
''' rejects a blank code with a notification and otherwise raises SaveCode. Listeners then read
''' Code, Description and OldCode from the sender, because the event carries no data of its own.
''' </summary>
Public Class BudgetCodeData

    Private Event NotificationPush As Action(Of NotificationPush)

    Private _helpers As New GeneralHelperFunctions
    Private _newCode As Boolean
    Private _memStore As MemStore
    ReadOnly newText = StringResourceTable.GetStringByResourceID("BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_NEW")
    ReadOnly editText = StringResourceTable.GetStringByResourceID("BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_EDIT")

    Property Code() As String
        Get
            Return txtCode.Text
        End Get
        Set(ByVal value As String)
            txtCode.Text = value
        End Set
    End Property

    Property Description() As String
        Get
            Return txtDescription.Text
        End Get
        Set(ByVal value As String)
            txtDescription.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the code as it was when editing began, or "" for a new code, so a SaveCode listener
    ''' can tell a rename from an addition.
    ''' </summary>
    Property OldCode As String

    Public Event SaveCode As EventHandler

    Public Event backClicked As Action
    Public Event DeleteCode As EventHandler

    Private Sub setup(Optional BudgetCode As String = "", Optional BudgetDescription As String = "")

        Description = BudgetDescription

        Code = BudgetCode

        lblBudgets.Text = IIf(_newCode, newText, editText)

        lblDelete.Visible = Not _newCode

        ptbDeleteIcon.Visible = Not _newCode

        ' The panel is 70 high when editing to leave room for the delete row, and 35 when adding
        ' because that row is hidden.
        pnlButtons.Height = IIf(_newCode, 35, 70)

        tblBudgetControls.Refresh()

    End Sub

    Private Sub Loaded() Handles Me.Load
        ' The panel starts in new-code mode on load, so its first appearance needs no call to
        ' Show.
        _newCode = True
        setup()
        If Not _helpers.isInDesignMode Then
            _memStore = ThisAddIn.CurrentWBMemStore
            ' Notifications reach ThisAddIn.ShowNotification only outside design mode; in the
            ' designer the event has no handler, so raising it does nothing.
            AddHandler NotificationPush, AddressOf ThisAddIn.ShowNotification
            _helpers.GetRealtext(lblSave)
            _helpers.GetRealtext(lblDelete)
            _helpers.GetRealtext(lblCode)
            _helpers.GetRealtext(lblDescription)
        End If
    End Sub

    Public Sub Show(BudgetCode As String, BudgetDescription As String)
        _newCode = False
        OldCode = BudgetCode
        setup(BudgetCode, BudgetDescription)
        Me.Visible = True
        DisableTextBoxesIfTheBudgetCodeIsTheCurrentBudgetCode(BudgetCode)
    End Sub

    Private Sub DisableTextBoxesIfTheBudgetCodeIsTheCurrentBudgetCode(budgetCode As String)
    End Sub

    Private Sub DisableControl(ShouldDisable As Boolean)
        txtDescription.Enabled = Not ShouldDisable
        txtCode.Enabled = Not ShouldDisable
        pnlButtons.Visible = Not ShouldDisable
        If ShouldDisable Then
            ' Only disabling shows a notice, so the call in Show() that re-enables the controls
            ' stays silent.
            RaiseEvent NotificationPush(New NotificationPush("{CANNOT_EDIT_THIS_BUDGET_CODE_HEADING}", "{CANNOT_EDIT_THIS_BUDGET_CODE_TEXT}", 3))
        End If
    End Sub

    Public Sub Show()
        _newCode = True
        OldCode = ""
        setup()
        Me.Visible = True
        DisableControl(False)
    End Sub

    Private Sub txtCode_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCode.KeyDown, txtDescription.KeyDown
        ' Pressing Enter in either text box saves, but only while the panel is visible.
        If Me.Visible AndAlso e.KeyCode = Keys.Enter Then
            HandleSave()
        End If
    End Sub

    Private Sub BudgetCodeData_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            txtCode.Focus()
        End If
    End Sub

    Private Sub back() Handles cmdBack.Click
        RaiseEvent backClicked()
    End Sub

    Private Sub SaveClicked() Handles lblSave.Click, ptbAddIcon.Click
        HandleSave()
    End Sub

    Private Sub DeleteClicked() Handles lblDelete.Click, ptbDeleteIcon.Click
    End Sub

    Private Sub HandleSave()
        ' Trimming first means a code of only spaces, such as "  ", counts as empty and is
        ' refused.
        If String.IsNullOrEmpty(txtCode.Text.Trim) Then
            RaiseEvent NotificationPush(New NotificationPush(_helpers.GetRealtext("{BUDGETING_TOOLS_SAVE_ERROR_HEADING}"),
                                                             _helpers.GetRealtext("{BUDGETING_SETTINGS_BUDGET_CODES_EMPTY_CODE}"), 3))
            Exit Sub
        End If
        RaiseEvent SaveCode(Me, New EventArgs)
    End Sub

    Private Sub lblBudgets_Click(sender As Object, e As EventArgs) Handles lblBudgets.Click

    End Sub
End Class
