' WinForms dialog that lets the user choose the current month, or period, for the active Excel
' workbook through a ChangeMonth object. Two Load handlers both run: one sets localized captions
' and the other fills the combo box from ChangeMonth.Months and preselects CurrentMonth. Both
' handlers call SkinFormForPeriods when period mode is on, so the period wording shows whichever
' handler runs last. Apply writes the chosen text back to CurrentMonth, and closing the form drops
' the ChangeMonth reference and forces a garbage collection.
Imports Evdavia.XLBI

Public Class fmChangeMonth

    Private mobjChangeMonth As ChangeMonth

    Private Sub fmChangeMonth_FormClosing(sender As Object, _
      e As FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' Clears the only reference to ChangeMonth, then forces a collection and waits for
            ' finalizers so the objects it held are released when the dialog closes.
            mobjChangeMonth = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.WaitForFullGCComplete()

        Catch ex As Exception
            AppErrorHandler(ex.Message, GetResValue("CHNG_MNTH_CLS", "Change Month Close"))
        End Try

    End Sub


    Private Sub frmChangeMonth_Load(sender As System.Object, e As System.EventArgs) _
      Handles Me.Load

        Try

            ' GetWB has no declared return type, so the workbook arrives late-bound as Object.
            Dim objWB = GetWB()
            mobjChangeMonth = New ChangeMonth(objWB)

            For Each lsMonth As String In mobjChangeMonth.Months
                cbMonths.Items.Add(lsMonth)
            Next
            cbMonths.Text = mobjChangeMonth.CurrentMonth

            If Globals.ThisAddIn.UsePeriodInsteadOfMonth Then SkinFormForPeriods()

            objWB = Nothing

        Catch ex As Exception
            AppErrorHandler(ex.Message, GetResValue("CHNG_MNTH_FRMCHANGEMONTH_LOAD", "Change Month"))
        End Try

    End Sub

    Private Sub SkinFormForPeriods()

        Text = GetResValue("CHNG_PRD_SKINFORMFORPERIODS", "Change Period")
        ' Only the exact localized word "month" is replaced, so other capitalizations stay
        ' unchanged.
        Label2.Text = Label2.Text.Replace(GetResValue("TXTREPLACE_MONTH", "month"), GetResValue("TXTREPLACE_PERIOD", "period"))
        Label1.Text = GetResValue("CURRENT_PERIOD", "Current Period")

    End Sub

    Private Function GetWB()

        Return GetExcelApplication("").ActiveWorkbook

    End Function

#Region "Event handlers"

    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) _
      Handles btnApply.Click

        Try

            ' If the CurrentMonth setter throws, Close is skipped and the dialog stays open after
            ' the error is reported.
            mobjChangeMonth.CurrentMonth = cbMonths.Text
            Me.Close()

        Catch ex As Exception
            AppErrorHandler(ex.Message, GetResValue("CHNG_MNTH_BTNAPPLY_CLICK", "Change Month"))
        End Try

    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) _
      Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub fmChangeMonth_Load(sender As System.Object, e As System.EventArgs) _
      Handles MyBase.Load

        btnCancel.Text = GetResValue("EVDAVIAWIZARD_FMCHANGEMONTH_CANCEL", "Cancel")
        btnApply.Text = GetResValue("EVDAVIAWIZARD_FMCHANGEMONTH_APPLY", "Apply")
        Label1.Text = GetResValue("EVDAVIAWIZARD_FMCHANGEMONTH_CURRENT_MONTH", "Current Month")
        Label2.Text = GetResValue("EVDAVIAWIZARD_FMCHANGEMONTH_CUMULATIVE_SNAPSHOT", "Select a month to get a cumulative snapshot up to that month:")
        Text = GetResValue("EVDAVIAWIZARD_FMCHANGEMONTH_CHANGE_MONTH_HEADER", "Change Month")

        If Globals.ThisAddIn.UsePeriodInsteadOfMonth Then SkinFormForPeriods()

    End Sub

#End Region

End Class
