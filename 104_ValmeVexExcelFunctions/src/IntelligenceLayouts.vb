Imports ValmeVex.ExcelFunctions.RDAtoRDBridge

Partial Friend Class IntelligenceLayouts
    Inherits System.Windows.Forms.UserControl

    Public Enum LayoutRows
        AccountCategories
        AccountGroups
        AccountTypes
        BudgetCodes
        MainAccounts
        Accounts
    End Enum

    Private _defaultcolor As Color = Color.FromArgb(0, 157, 24)
    ''' <summary>
    ''' This starts at construction time, so a selection made within 3 seconds of creating the
    ''' control is ignored.
    ''' </summary>
    Private _lastLayoutGenerateInvokeTime As DateTime = DateTime.Now

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set default colors etc
        metlstLayouts.ScrollBarColor = _defaultcolor
        metlstLayouts.RowBorderColor = _defaultcolor
        metlstLayouts.RowTextColor = _defaultcolor
        metlstLayouts.RowMouseHoverColor = Color.FromArgb(0, 190, 27)
        metlstLayouts.BorderColor = _defaultcolor


        metlstLayouts.RowCursor = System.Windows.Forms.Cursors.Hand
        metlstLayouts.NoBorder = True
        metlstLayouts.ArrowImage = Arrow.Black
        metlstLayouts.ArrowInvertedImage = Arrow.GreenInverted

    End Sub


    Public Sub ClearList()
        metlstLayouts.ClearRows()
        lblNoLayouts.Visible = True
    End Sub


    Public Sub AddRow(listItemText As String)
        lblNoLayouts.Visible = False
        ' Each row is given a new GUID string, so two layouts with the same name still become
        ' separate rows.
        metlstLayouts.AddRow(listItemText, Guid.NewGuid.ToString, Arrow.Black)
    End Sub

    Public Sub SetLayoutsRowDragData(rowNumber As Integer, dragData As String)
        metlstLayouts.GetRow(rowNumber).DragData = dragData
    End Sub

    Public Sub SetMissingAccountsRowDragData(rowNumber As Integer, dragData As String)
        Me.metlstLayouts.GetRow(rowNumber).DragData = dragData
    End Sub

    Private Sub metlstLayouts_Click(sender As Object, e As EventArgs) Handles metlstLayouts.Click
        OnClick(e)
    End Sub

    ''' <summary>
    ''' Generate the layout selected, sending update back to RDA
    ''' </summary>
    Private Sub metlstLayouts_ItemSelected(sender As Object, e As EventArgs) Handles metlstLayouts.ItemSelected

        ' Ignore any subsequent clicks of the item after our initial click kicks off RDA generate.  This may take a few seconds.  We shouldn't allow layout/generate to be double clicked quite simply because RDA isn't thread safe
        If (DateTime.Now - _lastLayoutGenerateInvokeTime).TotalSeconds > 3 Then
            ' The time is stamped before the generate call, so a call that fails or throws still
            ' blocks further selections for 3 seconds.
            _lastLayoutGenerateInvokeTime = DateTime.Now

            ' Here sender is the chosen item, not the list. The layout is identified only by its
            ' text.
            Dim selectedRowObject = DirectCast(sender, MetroStyleListItem)

            Dim RDBridge As New RDIPCClient()
            RDBridge.GenerateThisLayout(selectedRowObject.Text)
            If RDBridge.Error IsNot Nothing Then
                ' There may have been an error anaylsing the workbook on the other side, we want a nice error to appear so what we throw has to be transferred over.
                If TypeOf RDBridge.Error Is TimeoutException Then
                    ' A timeout is replaced by the add-in's own timeout error, and any other error
                    ' is rethrown unchanged. In both cases OnClick is not raised.
                    Throw ThisAddIn.GetRDBridgeTimeOutError()
                Else
                    Throw RDBridge.Error
                End If
            End If

            OnClick(e)
        End If

    End Sub

    ''' <summary>
    ''' Example: rows totalling 300 pixels with the list's Top at 3 give 303.
    ''' </summary>
    Friend Function GetHeightRequiredForFullView() As Object
        Return metlstLayouts.GetTotalRowsHeight + metlstLayouts.Top
    End Function


End Class
