''' <summary>
''' Wraps one list control with a blue palette, a lighter hover shade, a hand cursor and no border.
''' Callers clear the list and add rows, each keyed by a fresh GUID string, then attach drag data by
''' row index. The height needed to show every row is the total row height plus the list's top
''' offset.
''' </summary>
Friend Class IntelligenceFunctions

  Private _defaultcolor As Color = Color.FromArgb(38, 118, 234)
  Public Sub New()
    InitializeComponent()
    metlstFunctions.ScrollBarColor = _defaultcolor
    metlstFunctions.RowBorderColor = _defaultcolor
    metlstFunctions.RowTextColor = _defaultcolor
    metlstFunctions.RowCursor = Cursors.Hand
    metlstFunctions.RowMouseHoverColor = Color.FromArgb(45, 136, 239)

    metlstFunctions.BorderColor = _defaultcolor
    metlstFunctions.NoBorder = True
  End Sub


  Public Sub SetFunctionsRowDragData(rowNumber As Integer, dragData As String)
    metlstFunctions.GetRow(rowNumber).DragData = dragData
  End Sub

  Friend Function GetHeightRequiredForFullView()
    Return metlstFunctions.GetTotalRowsHeight + metlstFunctions.Top

  End Function

  Public Sub AddRow(listItemText As String)
    metlstFunctions.AddRow(listItemText, Guid.NewGuid().ToString(), "", False)
  End Sub


  Friend Sub ClearList()
    metlstFunctions.ClearRows()

  End Sub

End Class
