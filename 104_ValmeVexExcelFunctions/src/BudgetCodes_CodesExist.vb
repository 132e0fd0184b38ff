''' <summary>
''' Lists the budget codes in the menu and offers a dropdown for the active code. The dropdown's
''' size changes are raised again as BudgetCodeSizeChanged, which the parent control forwards.
''' </summary>
Public Class BudgetCodes_CodesExist
    Public Event AddBudgetCode As Action
    Public Event EditBudgetCode As EventHandler
    Public Event BudgetCodeSizeChanged As Action

    Private _generalHelpers As New GeneralHelperFunctions
    Private _memStore As MemStore = Nothing

    ''' <summary>
    ''' The store is fetched on first read, not in the constructor, and is then kept in the field.
    ''' </summary>
    Private ReadOnly Property memStore As MemStore
        Get
            If _memStore Is Nothing Then _memStore = ThisAddIn.CurrentWBMemStore
            Return _memStore
        End Get
    End Property

    Private _defaultcolor As Color = Color.Black
    ''' <summary>
    ''' The styling is set once, right after the designer builds the controls: list rows have no
    ''' scroll bar or border, use black colours and show a hand cursor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        CodesList.UseScrollBar = False
        CodesList.ScrollBarColor = _defaultcolor
        CodesList.RowBorderColor = _defaultcolor
        CodesList.RowTextColor = _defaultcolor
        CodesList.RowMouseHoverColor = Color.Black
        CodesList.BorderColor = _defaultcolor
        CodesList.RowCursor = Cursors.Hand
        CodesList.NoBorder = True
    End Sub
    Private Sub UpdateSize() Handles DDBudgetCodes.DropDownSizeChanged
        RaiseEvent BudgetCodeSizeChanged()
    End Sub
    Public Sub Loaded() Handles MyBase.Load
        _generalHelpers.GetRealtext(lblHeading)
        _generalHelpers.GetRealtext(lblCurrentBudget)
        Dim isInDesignMode = _generalHelpers.isInDesignMode
    End Sub
    Private Sub RebindList()
    End Sub
    Private Sub BudgetCodeInListClicked(row As MetroStyleListItem, e As EventArgs) Handles CodesList.ItemSelected
    End Sub


    ''' <summary>
    ''' Callers using Show, rather than setting Visible directly, get the list rebound before it
    ''' appears.
    ''' </summary>
    Public Overloads Sub Show()
        RebindList()
        Me.Visible = True
    End Sub

    Private Sub ActiveBudgetCodeChanged(userControl As DropDownListSelection, e As EventArgs) Handles DDBudgetCodes.SelectionTextChanged

    End Sub

    Private Sub BudgetCodeInListClicked(sender As Object, e As EventArgs) Handles CodesList.ItemSelected
    End Sub
    Private Sub ActiveBudgetCodeChanged(sender As Object, e As EventArgs) Handles DDBudgetCodes.SelectionTextChanged
    End Sub
End Class
