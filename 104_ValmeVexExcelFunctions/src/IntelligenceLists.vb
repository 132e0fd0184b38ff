''' <summary>
''' Wraps one list control with a green palette, a brighter hover shade, a hand cursor and no
''' border. Callers clear the list, add rows keyed by fresh GUID strings, then attach drag data by
''' row index; the ListsRows enum names row indices 0 to 5. The list's Click and ItemSelected events
''' are both raised again as this control's own Click, so a host that handles Click sees either one.
''' The full-view height is the total row height plus the list's top offset.
''' </summary>
Friend Class IntelligenceLists
  Private _defaultcolor As Color = Color.FromArgb(0, 157, 24)

  Public Sub New()
    ' This call is required by the designer.
    InitializeComponent()
    metlstLists.ScrollBarColor = _defaultcolor
    metlstLists.RowBorderColor = _defaultcolor
    metlstLists.RowTextColor = _defaultcolor
    metlstLists.RowMouseHoverColor = Color.FromArgb(0, 190, 27)
    metlstLists.BorderColor = _defaultcolor
    metlstLists.RowCursor = Cursors.Hand
    metlstLists.NoBorder = True
  End Sub

  Public Enum ListsRows
    AccountCategories = 0
    AccountGroups = 1
    AccountTypes = 2
    BudgetCodes = 3
    MainAccounts = 4
    Accounts = 5
  End Enum


  Public Sub ClearList()
    metlstLists.ClearRows()
  End Sub

  Public Sub AddRow(listItemText As String)
    metlstLists.AddRow(listItemText, Guid.NewGuid().ToString, "", False)

  End Sub


  Public Sub SetListsRowDragData(rowNumber As Integer, dragData As String)
    metlstLists.GetRow(rowNumber).DragData = dragData
  End Sub

  Public Sub SetMissingAccountsRowDragData(rowNumber As Integer, dragData As String)
    metlstLists.GetRow(rowNumber).DragData = dragData
  End Sub


  Private Sub metlstLists_Click(sender As Object, e As EventArgs) Handles metlstLists.Click
    OnClick(e)
  End Sub

  Private Sub metlstLists_ItemSelected(sender As Object, e As EventArgs) Handles metlstLists.ItemSelected
    OnClick(e)

  End Sub

  Friend Function GetHeightRequiredForFullView()
    Return metlstLists.GetTotalRowsHeight + metlstLists.Top
  End Function
End Class
