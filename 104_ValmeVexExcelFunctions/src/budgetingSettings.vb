' Settings panel whose two buttons raise navigation events, each only after
' GeneralFunctions.isOnline(True) succeeds; a host subscribes to MoveToBudgetCodes and
' MoveToBudgetingSecurity to change screens.
Imports System.Windows.Forms
Public Class budgetingSettings
    Public Event MoveToBudgetCodes As Action
    Public Event MoveToBudgetingSecurity As Action
    Public Event ReshowSettigns As Action
    Private functions As New GeneralFunctions()
    Private Sub Loaded() Handles MyBase.Load
    End Sub

    Private Sub BudgetCodesClicked() Handles BudgetCodes.Clicked
        ' If isOnline returns False, no event fires, so the host keeps showing this panel.
        If functions.isOnline(True) Then
            RaiseEvent MoveToBudgetCodes()
        End If

    End Sub

   
    Private Sub BudgetingSecurity_Clicked(sender As Object, e As EventArgs) Handles BudgetingSecurity.Clicked
        If functions.isOnline(True) Then
            RaiseEvent MoveToBudgetingSecurity()
        End If
    End Sub
    Private Sub BudgetCodesClicked(sender As Object, e As EventArgs) Handles BudgetCodes.Clicked
      

    End Sub
End Class
