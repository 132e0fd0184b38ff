''' <summary>
''' Edits a general-ledger account set: a name, a description and a link expression built from a
''' fixed grid of 100 rows. Each row is a sign, an account-set Yes/No flag and a From and To value.
''' When an existing set is opened, its expression text is parsed into the grid. Clicks, edits and
''' picker dialogs change the rows, and each change rebuilds the expression text from the grid. OK
''' writes the name, description and rebuilt expression into the held GLAccountSet, and the caller
''' reads it back through AccountSet.
''' </summary>
Friend Class frmAccountSetEditor
    Private mobjAccSet As GLAccountSet
    ' field enumeration for Grid
    Private Const PLUSMINUS_COLUMN As Integer = 0
    Private Const ACCOUNTSET_YN_COLUMN As Integer = 1
    Private Const FROMACC_COLUMN As Integer = 2
    Private Const TOACC_COLUMN As Integer = 3
    ''' <summary>
    ''' The flag and sign columns hold these exact strings. IsGridRowAccountSet and
    ''' GetGLLinkExpressionFromGrid compare the cell values against them, so any other text counts
    ''' as "No" and "+".
    ''' </summary>
    Private Const ACCSET_YES As String = "Yes"
    Private Const ACCSET_NO As String = "No"
    Private Const PLUSMINUS_PLUS As String = "+"
    Private Const PLUSMINUS_MINUS As String = "-"

    Private mblnIsNew As Boolean = False
    Private mlstAccountSets As List(Of GLAccountSet)
    Private mlstMainAccounts As List(Of MainAccount)
    Private mlstAccounts As List(Of Account)

    ''' <summary>
    ''' Releases the unmanaged handle created by Bitmap.GetHicon. Icon.FromHandle does not take
    ''' ownership of that handle, so HandleDetailBrowse frees it itself.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll")> Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' New-set mode: no set is held, so LoadAccountSet only builds the empty grid and the name
    ''' stays editable.
    ''' </summary>
    Friend Sub New(ByVal existingAccountSets As List(Of GLAccountSet), ByVal mainAccounts As List(Of MainAccount), ByVal accounts As List(Of Account))
        InitializeComponent()
        mlstAccountSets = existingAccountSets
        mlstMainAccounts = mainAccounts
        mlstAccounts = accounts
        mobjAccSet = Nothing
        LoadAccountSet()
        mblnIsNew = True
    End Sub

    ''' <summary>
    ''' Edit mode: the given set is held and fills the form. The name is locked, and on OK the
    ''' changes are written into this same object rather than a copy.
    ''' </summary>
    Friend Sub New(ByVal accountSetToEdit As GLAccountSet, ByVal existingAccountSets As List(Of GLAccountSet), ByVal mainAccounts As List(Of MainAccount), ByVal accounts As List(Of Account))
        InitializeComponent()
        If (accountSetToEdit Is Nothing) Then
            Throw New Exception("Editor can't use empty account set")
        End If
        mlstAccountSets = existingAccountSets
        mlstMainAccounts = mainAccounts
        mlstAccounts = accounts
        mobjAccSet = accountSetToEdit
        LoadAccountSet()
        txtName.ReadOnly = True
        txtName.BackColor = Color.LightGray
    End Sub

    Public ReadOnly Property AccountSet() As GLAccountSet
        Get
            If mobjAccSet Is Nothing Then
                ' Reached only while no set is held, which happens in new mode when OK has not
                ' succeeded. The set is then built from the current field and grid contents.
                mobjAccSet = New GLAccountSet(GLAccountSet.GetUsageString(txtName.Text), txtName.Text, txtDescription.Text, GetGLLinkExpressionFromGrid())
            End If
            Return mobjAccSet
        End Get
    End Property
    Private Sub LoadAccountSet()
        SetUpGrid()
        If (Not mobjAccSet Is Nothing) Then
            txtName.Text = mobjAccSet.AccountSetName
            txtDescription.Text = mobjAccSet.AccountSetDescription
            txtAccSetExpression.Text = mobjAccSet.AccountSetExpressionText
            LoadGLLinkExpressionIntoGrid(mobjAccSet.AccountSetExpressionText)
        End If
    End Sub
    ''' <summary>
    ''' Parses the text and copies one tree node into each grid row, in order. SetUpGrid must run
    ''' first so that there are rows to fill.
    ''' </summary>
    Private Sub LoadGLLinkExpressionIntoGrid(ByVal gllinkExpressionText As String)
        Dim objParse As New Parser()
        Dim objExpressionTree As GLLinkExpressionTree = Nothing
        Dim rowIndex As Integer = 0
        objParse.Parse(gllinkExpressionText, objExpressionTree)
        ' The first pass checks the whole tree before any row is written. A nested node therefore
        ' leaves the grid at its defaults and only marks the expression box with an error.
        For Each Node As GLLinkExpressionTreeNode In objExpressionTree.Nodes
            If (Node.IsLeaf = False) Then
                'Complex nested expression
                txtAccSetExpression.Text = "ERROR: Nested GL Link expression not supported in editor=>" + Me.txtAccSetExpression.Text
                Return
            End If
        Next
        For Each Node As GLLinkExpressionTreeNode In objExpressionTree.Nodes
            ' The grid has 100 rows, so an expression with a 101st node throws here, after the
            ' earlier rows have already been filled.
            If rowIndex >= dgvwLinks.Rows.Count Then
                Throw New Exception("Not enough rows in the grid to display gllink items")
            Else
                'First Column
                If (Node.OperatorType = GLLinkExpressionTreeNode.OperatorTypes.PLUS) Then
                    dgvwLinks.Rows(rowIndex).Cells(PLUSMINUS_COLUMN).Value = PLUSMINUS_PLUS
                End If
                If (Node.OperatorType = GLLinkExpressionTreeNode.OperatorTypes.MINUS) Then
                    dgvwLinks.Rows(rowIndex).Cells(PLUSMINUS_COLUMN).Value = PLUSMINUS_MINUS
                End If
                ' 2nd column , 3rd column and column 4, the type of operand deciedes what to show
                If TypeOf Node.LinkOperand Is GLAccountSet Then
                    Dim accset As GLAccountSet = CType(Node.LinkOperand, GLAccountSet)
                    'accoutnset=yes, fill in the data
                    dgvwLinks.Rows(rowIndex).Cells(ACCOUNTSET_YN_COLUMN).Value = ACCSET_YES
                    dgvwLinks.Rows(rowIndex).Cells(FROMACC_COLUMN).Value = accset.AccountSetName
                    dgvwLinks.Rows(rowIndex).Cells(TOACC_COLUMN).Value = ""
                    ' An account-set operand has no upper bound, so the To cell is locked.
                    dgvwLinks.Rows(rowIndex).Cells(TOACC_COLUMN).ReadOnly = True
                ElseIf (TypeOf Node.LinkOperand Is GLAccountRange) Then
                    Dim accrange As GLAccountRange = CType(Node.LinkOperand, GLAccountRange)
                    'accoutnset=no, from-to col filled
                    dgvwLinks.Rows(rowIndex).Cells(ACCOUNTSET_YN_COLUMN).Value = ACCSET_NO
                    dgvwLinks.Rows(rowIndex).Cells(FROMACC_COLUMN).Value = accrange.FromFullOrPartAccountNumber
                    dgvwLinks.Rows(rowIndex).Cells(TOACC_COLUMN).Value = accrange.ToFullOrPartAccountNumber
                    dgvwLinks.Rows(rowIndex).Cells(TOACC_COLUMN).ReadOnly = False
                ElseIf (TypeOf Node.LinkOperand Is GLFullOrPartAccountNumber) Then
                    Dim AcctNumber As GLFullOrPartAccountNumber = CType(Node.LinkOperand, GLFullOrPartAccountNumber)
                    'accoutnset=no, only from col has data
                    dgvwLinks.Rows(rowIndex).Cells(ACCOUNTSET_YN_COLUMN).Value = ACCSET_NO
                    dgvwLinks.Rows(rowIndex).Cells(FROMACC_COLUMN).Value = AcctNumber.FullOrPartAccountNumber
                    dgvwLinks.Rows(rowIndex).Cells(TOACC_COLUMN).Value = ""
                    dgvwLinks.Rows(rowIndex).Cells(TOACC_COLUMN).ReadOnly = False
                End If
                rowIndex += 1
            End If
        Next
    End Sub
    Private Sub SetUpGrid()
        'setup grid 100 rows of gllink items
        Dim intRowIndex As Integer
        ' Clearing first lets the Clear button call this method again for a fresh grid.
        dgvwLinks.Rows.Clear()
        For intRowIndex = 1 To 100
            Dim row As New DataGridViewRow()
            row.Cells.Add(New DataGridViewTextBoxCell())
            row.Cells.Add(New DataGridViewTextBoxCell())
            Dim fromCell As New AccSetDetailCell()
            Dim toCell As New AccSetDetailCell()
            ' Both detail cells raise Browse into the same handler. The handler uses the grid's
            ' current cell rather than the sender to decide which cell receives the value.
            AddHandler fromCell.Browse, AddressOf HandleDetailBrowse
            AddHandler toCell.Browse, AddressOf HandleDetailBrowse
            row.Cells.Add(fromCell)
            row.Cells.Add(toCell)
            row.SetValues(PLUSMINUS_PLUS, ACCSET_NO, "", "")
            dgvwLinks.Rows.Add(row)
        Next intRowIndex
    End Sub
    ''' <summary>
    ''' Opens the account-set picker when the current row's flag is "Yes", and the main or full
    ''' account picker otherwise. The chosen value goes into whichever cell is current, which may be
    ''' From or To.
    ''' </summary>
    Friend Sub HandleDetailBrowse(ByVal sender As Object, ByVal e As EventArgs)
        If (Not dgvwLinks.CurrentCell Is Nothing) Then
            If (IsGridRowAccountSet(dgvwLinks.CurrentCell.RowIndex)) Then
                ' AccountSet Picker
                Dim hIcon As IntPtr = My.Resources.ICON_SELECT_ITEM.GetHicon()
                Try
                    ' The Using block disposes the Icon wrapper and the picker before the Finally
                    ' block destroys the raw handle underneath them.
                    Using objIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon), frmPicker As New frmAccountSetPicker(mlstAccountSets)
                        frmPicker.Icon = objIcon
                        ' Show our dialog
                        frmPicker.ShowDialog()
                        If (frmPicker.DialogResult = DialogResult.OK) Then
                            dgvwLinks.CurrentCell.Value = frmPicker.SelectedAccountSetName
                            RefreshGLLinkExpression()
                        End If
                    End Using
                Finally
                    ' The handle is released only on Windows NT-family platforms, and this runs
                    ' even when the picker throws.
                    If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
                End Try
            Else
                ' Mainaccount or fullaccountnumber picker
                Dim hIcon As IntPtr = My.Resources.ICON_SELECT_ITEM.GetHicon()
                Try
                    Using objIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon), frmPicker As New frmMainOrFullAccountPicker(mlstMainAccounts, mlstAccounts)
                        frmPicker.Icon = objIcon
                        ' Show our dialog
                        frmPicker.ShowDialog()
                        If (frmPicker.DialogResult = DialogResult.OK) Then
                            dgvwLinks.CurrentCell.Value = frmPicker.SelectedMainAccountOrFullAccountNumber
                            RefreshGLLinkExpression()
                        End If
                    End Using
                Finally
                    If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rows with no sign, no flag or an empty From value are skipped, so untouched default rows add
    ''' nothing. A "-" sign marks an item as subtracted. For example, a row "-", "No", "4000",
    ''' "4999" calls AddRange(True, "4000", "4999"), and a row "+", "No", "4000", "" calls
    ''' AddPartOrFullAccount(False, "4000").
    ''' </summary>
    Private Function GetGLLinkExpressionFromGrid() As String
        Dim expressionBuilder As New SimpleNonNestedGLExpressionStringBuilder()
        For Each row As DataGridViewRow In dgvwLinks.Rows
            Dim plusMinus As Object = row.Cells(PLUSMINUS_COLUMN).Value
            Dim acset As Object = row.Cells(ACCOUNTSET_YN_COLUMN).Value
            Dim fromAccount As Object = row.Cells(FROMACC_COLUMN).Value
            Dim toAccount As Object = row.Cells(TOACC_COLUMN).Value
            'if first 3 column not filled in, means not entered
            If Not plusMinus Is Nothing AndAlso Not acset Is Nothing AndAlso Not fromAccount Is Nothing AndAlso Not String.IsNullOrEmpty(fromAccount.ToString()) Then
                If IsGridRowAccountSet(row.Index) Then
                    ' Add acc sets
                    expressionBuilder.AddAccountSet(plusMinus.ToString() = PLUSMINUS_MINUS, (fromAccount.ToString()))
                Else
                    'accset = no, field 3&4 has data
                    ' Add account numbers
                    If String.IsNullOrEmpty(toAccount.ToString()) Then
                        ' Single account
                        expressionBuilder.AddPartOrFullAccount(plusMinus.ToString() = PLUSMINUS_MINUS, (fromAccount.ToString()))
                    Else
                        ' Range
                        expressionBuilder.AddRange(plusMinus.ToString() = PLUSMINUS_MINUS, (fromAccount.ToString()), (toAccount.ToString()))
                    End If
                End If
            End If
        Next
        ' An empty result means that no row qualified, which cmdOK treats as a missing entry.
        Return expressionBuilder.GetUsageExpressionText()
    End Function
    Private Sub RefreshGLLinkExpression()
        txtAccSetExpression.Text = Me.GetGLLinkExpressionFromGrid()
    End Sub

    ' Whether account set or regular
    Private Function IsGridRowAccountSet(ByVal rowIndex As Integer) As Boolean
        ' An index outside the grid, including the -1 of a header cell, counts as a regular
        ' account row.
        If rowIndex < 0 Or rowIndex >= dgvwLinks.Rows.Count() Then
            Return False
        End If
        Return dgvwLinks.Rows(rowIndex).Cells(ACCOUNTSET_YN_COLUMN).Value = ACCSET_YES
    End Function
    ' Toggles PLUSMINUS
    Private Function TogglePLUSMINUS(ByVal plusorminus As String) As String
        ' Any value other than "-", including Nothing, becomes "-". Toggling from an unset cell
        ' therefore produces a minus.
        If plusorminus = PLUSMINUS_MINUS Then
            Return PLUSMINUS_PLUS
        Else
            Return PLUSMINUS_MINUS
        End If
    End Function
    'Toggle accountsetYN
    Private Function ToggleAccSetYN(ByVal accsetYN As String) As String
        ' Any value other than "Yes", including Nothing, becomes "Yes".
        If accsetYN = ACCSET_YES Then
            Return ACCSET_NO
        Else
            Return ACCSET_YES
        End If
    End Function
    Private Sub ClearAccFromAndTo(ByVal rowindex As Integer)
        ' clear the value for the current row
        If rowindex <= dgvwLinks.Rows.Count - 1 Then
            dgvwLinks.Rows(rowindex).Cells(FROMACC_COLUMN).Value = ""
            dgvwLinks.Rows(rowindex).Cells(TOACC_COLUMN).Value = ""
        End If
    End Sub
    Private Sub EnableOrDisableColumnsForAccSetYN(ByVal rowindex As Integer)
        ' Enable/diable from-to column based on account set yes/no
        If rowindex < 0 Or rowindex > dgvwLinks.Rows.Count - 1 Then
            Return
        End If
        ' With "Yes", the From cell's read-only state is left unchanged, and only To is locked.
        If dgvwLinks.Rows(rowindex).Cells(ACCOUNTSET_YN_COLUMN).Value = ACCSET_YES Then
            'Accset=yes, diable column 4,only allow column 3
            dgvwLinks.Rows(rowindex).Cells(TOACC_COLUMN).ReadOnly = True
        Else
            'Accset=no, enable column 3 & 4
            dgvwLinks.Rows(rowindex).Cells(FROMACC_COLUMN).ReadOnly = False
            dgvwLinks.Rows(rowindex).Cells(TOACC_COLUMN).ReadOnly = False
        End If
    End Sub

    ''' <summary>
    ''' A single click on the sign or flag column toggles it without entering edit mode. Clicks on
    ''' the From and To columns are handled by the detail cells instead.
    ''' </summary>
    Private Sub dgvwLinks_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvwLinks.CellClick
        ' validate
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then
            Return
        End If
        If e.RowIndex > dgvwLinks.Rows.Count - 1 Or e.ColumnIndex > dgvwLinks.Columns.Count - 1 Then
            Return
        End If
        ' get the current cell
        Dim cell As DataGridViewCell = dgvwLinks.Rows(e.RowIndex).Cells(e.ColumnIndex)
        If e.ColumnIndex = PLUSMINUS_COLUMN Then
            cell.Value = TogglePLUSMINUS(CStr(cell.Value))
            RefreshGLLinkExpression()
        End If
        If e.ColumnIndex = ACCOUNTSET_YN_COLUMN Then
            cell.Value = ToggleAccSetYN(CStr(cell.Value))
            ' From and To are cleared because an account-set name and an account number are not
            ' interchangeable in the same cells.
            ClearAccFromAndTo(e.RowIndex)
            ' reset enable and disable cells
            EnableOrDisableColumnsForAccSetYN(e.RowIndex)
            RefreshGLLinkExpression()
        End If
    End Sub

    ''' <summary>
    ''' Resets only the grid and the expression box. The name and description stay as typed.
    ''' </summary>
    Public Sub CmdClearClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        SetUpGrid()
        'Clear out the account set expression box
        txtAccSetExpression.Text = ""
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Try
            ' A blank or whitespace-only name stops here before the grid is read.
            If Not txtName.Text Is Nothing AndAlso txtName.Text.Trim() = "" Then
                MsgBox("Please enter a name", MsgBoxStyle.Information)
            Else
                Dim gridText As String = Me.GetGLLinkExpressionFromGrid
                If String.IsNullOrEmpty(gridText) Then
                    MsgBox("Please enter at least one item on the grid", MsgBoxStyle.Information)
                Else
                    ' In new mode the set is created here with the parameterless constructor, so
                    ' the AccountSet property afterwards returns this object instead of building
                    ' one.
                    If mobjAccSet Is Nothing Then mobjAccSet = New GLAccountSet
                    mobjAccSet.AccountSetName = txtName.Text
                    mobjAccSet.AccountSetDescription = Me.txtDescription.Text
                    mobjAccSet.AccountSetExpressionText = gridText
                    ' Closing with OK happens only when both checks pass. Any exception is shown
                    ' in a message box and the dialog stays open.
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        ' No fields are written back to the held set. In new mode, however, AccountSet will still
        ' build one from whatever the form holds.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
