''' <summary>
''' A calendar; choosing a day closes it with that day selected.
''' </summary>
Public Class frmPickDate
    Inherits System.Windows.Forms.Form
    Friend WithEvents MonthCalendar1 As MonthCalendar

    Public Sub New()
        MyBase.New()
        MonthCalendar1 = New MonthCalendar
        MonthCalendar1.MaxSelectionCount = 1
        Me.Controls.Add(MonthCalendar1)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = MonthCalendar1.Size
        Me.Text = "Select Date"
    End Sub

    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
