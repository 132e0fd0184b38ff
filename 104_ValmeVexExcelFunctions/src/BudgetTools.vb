''' <summary>
''' A budget panel's save and refresh buttons each run one GeneralFunctions operation while both
''' buttons are disabled. When the operation returns True, a notification is raised; on an
''' exception, an error is raised instead. On load, the panel routes its own events to ThisAddIn's
''' display handlers.
''' </summary>
Public Class BudgetTools

    Public Event ErrorOccured As Action(Of ErrorOccured)
    Public Event NotificationPush As Action(Of NotificationPush)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub loaded() Handles Me.Load
        ' The handlers are attached only on Load, so events raised before then reach no one.
        AddHandler Me.ErrorOccured, AddressOf ThisAddIn.ShowError
        AddHandler Me.NotificationPush, AddressOf ThisAddIn.ShowNotification

    End Sub

    Private Sub save_Click(sender As Object, e As EventArgs) Handles save.Clicked
        Try
            Dim gf As New GeneralFunctions
            EnableButtons(False)
            ' A False result shows nothing and just re-enables the buttons.
            If gf.Save Then
                RaiseEvent NotificationPush(New NotificationPush("{BUDGETING_TOOLS_BUDGET_SAVE_COMPLETE_HEADING}", "{BUDGETING_TOOLS_BUDGET_SAVE_COMPLETE_TEXT}", 3))
            End If
            EnableButtons(True)
        Catch ex As Exception
            ' Re-enabling first keeps a failure from leaving both buttons locked.
            EnableButtons(True)
            RaiseEvent ErrorOccured(New ErrorOccured("Error With save", ex.Message))

        End Try
    End Sub

    Private Sub refreshItem_Click(sender As Object, e As EventArgs) Handles refreshItem.Clicked
        Try
            Dim gf As New GeneralFunctions
            EnableButtons(False)
            If gf.Refresh Then
                RaiseEvent NotificationPush(New NotificationPush("{BUDGETING_TOOLS_BUDGET_REFRESH_COMPLETE_HEADING}", "{BUDGETING_TOOLS_BUDGET_REFRESH_COMPLETE_TEXT}", 3))
            End If
            EnableButtons(True)
        Catch ex As Exception
            EnableButtons(True)
            ' The heading is resolved from StringResourceTable before the event is raised.
            Dim errorObject As New ErrorOccured(StringResourceTable.GetStringByResourceID("BUDGETING_TOOLS_REFRESH_ERROR_HEADING"), ex.Message)
            RaiseEvent ErrorOccured(errorObject)
        End Try
    End Sub

    Private Sub EnableButtons(ShouldEnable As Boolean)
        refreshItem.ButtonEnabled = ShouldEnable
        save.ButtonEnabled = ShouldEnable
    End Sub
End Class
