''' <summary>
''' Forwards the settings control's MoveToBudgetCodes and MoveToBudgetingSecurity navigation events
''' to ThisAddIn, which switches to the matching budgeting screen.
''' </summary>
Public Class BudgetingSettingUC
   
    Public Event errorHasOccured As Action(Of ErrorOccured)

    Public Sub ShowBudgetCodes() Handles settings.MoveToBudgetCodes
        ThisAddIn.ShowBudgetCodesScreen()

    End Sub
    Public Sub ShowBudgetingSecurity() Handles settings.MoveToBudgetingSecurity
        ThisAddIn.ShowBudgetingSecurityScreen()
    End Sub
End Class
