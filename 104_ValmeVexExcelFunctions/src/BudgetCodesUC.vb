''' <summary>
''' Hosts two views, a budget-code menu and a single code's data screen, and shows only one of them
''' at a time. Both views fill the control, and each swap raises BudgetViewChanged so the host can
''' read GoodViewHeight again. The menu's back click is passed outward as BackClicked. Size changes
''' from the code list are passed outward as BudgetSizeChanged.
''' </summary>
Public Class BudgetCodesUC
    Public Event BudgetViewChanged As Action
    Public Event BudgetSizeChanged As Action
    Public Event BackClicked As Action
    Private Event ShowError As Action(Of ErrorOccured)
    Private _memStore As MemStore
    Private _helpers As GeneralHelperFunctions
    Friend ReadOnly Property GoodViewHeight As Integer

        Get
            Return CalculateGoodviewHeight()
        End Get
    End Property

    ''' <summary>
    ''' Returns a fixed 380 for the data screen. For the menu it adds the list's total row height,
    ''' the dropdown height and a 260 margin, so 120 plus 30 gives 410. If neither view is visible
    ''' it returns 0.
    ''' </summary>
    Private Function CalculateGoodviewHeight() As Integer
        Dim result As Integer = 0

        If BudgetsData.Visible Then
            result = 380
        ElseIf budgetsMenu.Visible Then
            result = budgetsMenu.CodesExsist.CodesList.GetTotalRowsHeight + budgetsMenu.CodesExsist.DDBudgetCodes.Height + 260
        End If

        Return result
    End Function
    Private Sub loaded() Handles MyBase.Load
        BudgetsData.Dock = DockStyle.Fill

        budgetsMenu.Dock = DockStyle.Fill
        ' Hiding the data screen here makes the menu the first view shown.
        BudgetsData.Hide()

        _helpers = New GeneralHelperFunctions

        ' The store lookup and the event wiring run only at runtime, because the designer has no
        ' add-in instance.
        If Not _helpers.isInDesignMode Then
            _memStore = ThisAddIn.CurrentWBMemStore
            AddHandler ShowError, AddressOf ThisAddIn.ShowError
            AddHandler budgetsMenu.CodesExsist.BudgetCodeSizeChanged, AddressOf UpdateSize
        End If


    End Sub
    Private Sub UpdateSize()
        RaiseEvent BudgetSizeChanged()
    End Sub
    Private Sub BackToSettings() Handles budgetsMenu.BackClicked
        RaiseEvent BackClicked()
    End Sub
    Private Sub ShowMenu() Handles BudgetsData.backClicked
        budgetsMenu.Show()
        BudgetsData.Hide()
        RaiseEvent BudgetViewChanged()

    End Sub
    Private Sub ShowBudgetData()
        budgetsMenu.Hide()
        BudgetsData.Show()
        RaiseEvent BudgetViewChanged()
    End Sub

    Private Sub ShowBudgetData(code As String, description As String)
        budgetsMenu.Hide()
        BudgetsData.Show(code, description)
        RaiseEvent BudgetViewChanged()
    End Sub

    Private Sub SavedItem(dataScreen As BudgetCodeData, e As EventArgs) Handles BudgetsData.SaveCode
    End Sub

    Private Sub EditBudgetCode(Item As Data.MemoryDB.IResultSetRow, e As EventArgs) Handles budgetsMenu.EditBudgetCode
        ' The row is read by position, with the first value as the code and the second as the
        ' description.
        ShowBudgetData(Item.Values(0), Item.Values(1))
    End Sub

    Private Sub DeleteBUdgetCode(dataScreen As BudgetCodeData, e As EventArgs) Handles BudgetsData.DeleteCode
    End Sub
    Private Sub AddBudgetCode() Handles budgetsMenu.AddBudgetCode
        ShowBudgetData()
    End Sub

End Class
