''' <summary>
''' Asks for the name of a new report folder.
''' </summary>
Friend Class frmAddGroup
    Inherits System.Windows.Forms.Form

    Public Cancelled As Boolean = True
    Public GroupName As String = ""
    Friend WithEvents lblName As New Label
    Friend WithEvents txtName As New TextBox
    Friend WithEvents cmdOk As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Text = "Report Manager - " & GRES.LAB_ADD_FOLDER
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(300, 90)
        lblName.SetBounds(10, 12, 280, 16)
        lblName.Text = GRES.LAB_ENTER_FOLDER_NAME
        txtName.SetBounds(10, 30, 280, 21)
        cmdOk.SetBounds(130, 60, 75, 25)
        cmdOk.Text = "OK"
        cmdCancel.SetBounds(215, 60, 75, 25)
        cmdCancel.Text = "Cancel"
        Controls.AddRange(New Control() {lblName, txtName, cmdOk, cmdCancel})
        AcceptButton = cmdOk
        CancelButton = cmdCancel
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If Trim(txtName.Text) = "" Then
            MsgBox(GRES.MSG_WARNING_ENTERGROUPNAME, MsgBoxStyle.Exclamation, GRES.MSG_WARNING_TITLE_ENTERGROUPNAME)
            Exit Sub
        End If
        GroupName = Trim(txtName.Text)
        Cancelled = False
        Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Cancelled = True
        Hide()
    End Sub
End Class
