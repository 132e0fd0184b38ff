''' <summary>
''' Edits one drill definition, "Description||Report ID||Parameter Columns||Source Sheet||To Screen",
''' kept in the workbook under the defined name DrillCode.
''' </summary>
Friend Class frmConfigure
    Inherits System.Windows.Forms.Form

    Public Cancelled As Boolean = True
    Public AddMode As Boolean
    Public DrillCode As String
    Public TheWorkBook As Object
    Public DrillDefinition As String

    Friend WithEvents txtDescription As New TextBox
    Friend WithEvents txtReport As New TextBox
    Friend WithEvents cmdReport As New Button
    Friend WithEvents txtParams As New TextBox
    Friend WithEvents cboSheet As New ComboBox
    Friend WithEvents chkToScreen As New CheckBox
    Friend WithEvents cmdOk As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Dim lbl As Label, i As Integer
        Dim aCaptions() As String = {"Description", "Report ID", "Parameter Columns", "Source Sheet"}
        Dim aControls() As Control = {txtDescription, txtReport, txtParams, cboSheet}
        Text = "Configure Drill Down"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(400, 190)
        For i = 0 To 3
            lbl = New Label With {.Text = aCaptions(i), .Location = New Point(10, 13 + i * 30), .AutoSize = True}
            aControls(i).SetBounds(130, 10 + i * 30, 220, 21)
            Controls.Add(lbl)
            Controls.Add(aControls(i))
        Next
        cmdReport.SetBounds(355, 9, 35, 23)
        cmdReport.Text = "..."
        chkToScreen.SetBounds(130, 130, 220, 21)
        chkToScreen.Text = "To Screen"
        cmdOk.SetBounds(230, 158, 75, 25)
        cmdOk.Text = "OK"
        cmdCancel.SetBounds(315, 158, 75, 25)
        cmdCancel.Text = "Cancel"
        Controls.AddRange(New Control() {cmdReport, chkToScreen, cmdOk, cmdCancel})
        AcceptButton = cmdOk
        CancelButton = cmdCancel
    End Sub

    Private Sub frmConfigure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim arrDrillCodes() As String = Split(DrillDefinition & "||||||||", "||")
        txtDescription.Text = arrDrillCodes(0)
        txtReport.Text = arrDrillCodes(1)
        txtParams.Text = arrDrillCodes(2)
        FillComboWithSheets(TheWorkBook, cboSheet, arrDrillCodes(3), Nothing, New Object() {"ActiveSheet"})
        chkToScreen.Checked = DrillDefinitionOutputsToScreen(DrillDefinition)
    End Sub

    Private Sub cmdReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReport.Click
        Dim strName As String = ""
        Dim vReport As Object = UserSelectReport(Me, strName)
        If CStr(vReport) <> "-1" Then
            txtReport.Text = CStr(vReport)
            If txtDescription.Text = "" Then txtDescription.Text = strName
        End If
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        DrillDefinition = txtDescription.Text & "||" & txtReport.Text & "||" & txtParams.Text & "||" & cboSheet.Text & "||" & System.Math.Abs(CInt(chkToScreen.Checked))
        Cancelled = False
        Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Cancelled = True
        Hide()
    End Sub
End Class
