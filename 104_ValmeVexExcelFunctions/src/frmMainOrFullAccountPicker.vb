''' <summary>
''' Dialog for picking a main account or a full account. The two radio buttons switch the grid
''' between the two lists, and OK stores the second column of the current row. The caller reads
''' SelectedMainAccountOrFullAccountNumber after an OK result; it stays empty on Cancel. The result
''' does not record which list the value came from.
''' </summary>
Friend Class frmMainOrFullAccountPicker
    Private mlstMainAccounts As List(Of MainAccount)
    Private mlstFullAccounts As List(Of Account)
    Private mstrSelectedMainAccountOrFullAccountNumber As String

    Public Sub New(mainAccounts As List(Of MainAccount), fullAccounts As List(Of Account))
        InitializeComponent()
        mlstMainAccounts = mainAccounts
        mlstFullAccounts = fullAccounts
        mstrSelectedMainAccountOrFullAccountNumber = ""
        ' When this changes the value, CheckedChanged fires and loads the main-account list.
        ' Without that, the grid would start empty.
        radMainAccount.Checked = True
    End Sub

    Private Sub ListMainAccounts()

        Dim bndSource As New BindingSource

        ' Both projections put the code in column 1 (MainAccountCode or AccountNumber), and
        ' cmdOK_Click reads that column.
        bndSource.DataSource = mlstMainAccounts.Select(Function(m) New With {m.Company, m.MainAccountCode, m.Description}).ToList

        dgvwRows.DataSource = bndSource

    End Sub

    Private Sub ListFullAccounts()

        Dim bndSource As New BindingSource

        bndSource.DataSource = mlstFullAccounts.Select(Function(m) New With {m.Company, m.AccountNumber, m.AccountDescription}).ToList

        dgvwRows.DataSource = bndSource

    End Sub

    Private Sub radMainAccount_CheckedChanged(sender As Object, e As EventArgs) Handles radMainAccount.CheckedChanged
        If radMainAccount.Checked Then ListMainAccounts()
    End Sub

    ''' <summary>
    ''' Each handler acts only for the button that became checked, so the event from the button
    ''' being unchecked does not reload the grid a second time.
    ''' </summary>
    Private Sub radFullAccount_CheckedChanged(sender As Object, e As EventArgs) Handles radFullAccount.CheckedChanged
        If radFullAccount.Checked Then ListFullAccounts()
    End Sub

    Friend ReadOnly Property SelectedMainAccountOrFullAccountNumber As String
        Get
            Return mstrSelectedMainAccountOrFullAccountNumber
        End Get
    End Property

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If dgvwRows.CurrentCell Is Nothing Then
            MsgBox("Please make a selection", MsgBoxStyle.Information)
        Else
            ' The current cell can be in any column; the value is always taken from column 1 of
            ' its row.
            mstrSelectedMainAccountOrFullAccountNumber = CStr(dgvwRows.Rows(dgvwRows.CurrentCell.RowIndex).Cells(1).Value)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
