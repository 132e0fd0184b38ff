''' <summary>
''' Dialog that lists account sets in a grid. On OK it stores the name in the current row's first
''' cell, and the caller reads it through SelectedAccountSetName. Cancel leaves it empty.
''' </summary>
Friend Class frmAccountSetPicker
    Private mlstAccountSets As List(Of GLAccountSet)
    Private mstrSelectedAccountSetName As String

    Public Sub New(accountSets As List(Of GLAccountSet))
        InitializeComponent()
        mlstAccountSets = accountSets
        mstrSelectedAccountSetName = ""
        LoadAccountSets()
    End Sub

    Private Sub LoadAccountSets()

        Dim bndSource As New BindingSource

        ' The anonymous type limits the grid to these two columns with the name first, the order
        ' cmdOK_Click relies on.
        bndSource.DataSource = mlstAccountSets.Select(Function(s) New With {s.AccountSetName, s.AccountSetDescription}).ToList

        dgvwRows.DataSource = bndSource

    End Sub

    Friend ReadOnly Property SelectedAccountSetName As String
        Get
            Return mstrSelectedAccountSetName
        End Get
    End Property

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If dgvwRows.CurrentCell Is Nothing Then
            MsgBox("Please make a selection", MsgBoxStyle.Information)
        Else
            ' Column 0 holds AccountSetName; any cell in the row identifies the selection.
            mstrSelectedAccountSetName = CStr(dgvwRows.Rows(dgvwRows.CurrentCell.RowIndex).Cells(0).Value)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
