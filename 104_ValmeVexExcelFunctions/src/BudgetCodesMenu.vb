' Menu panel for budget codes that stacks an empty-state label and a codes control over one area,
' shows at most one of them, and passes back, add and edit actions to its host through its own
' events.
Imports ValmeVex.Data.MemoryDB

Public Class BudgetCodesMenu

    Public Event BackClicked As System.Action
	Public Event AddBudgetCode As System.Action
	Public Event EditBudgetCode As EventHandler
	Dim GeneralHelper As New GeneralHelperFunctions
	''' <summary>
	''' Both overlays fill PnlControls at the same point and start hidden until ShowNoCodes or
	''' ShowCodesExist picks one.
	''' </summary>
	Public Sub loaded() Handles Me.Load
		lblNoBudgetCodes.Size = PnlControls.Size
		lblNoBudgetCodes.Location = New Point(-3, 0)
		CodesExsist.Size = PnlControls.Size
		CodesExsist.Location = New Point(-3, 0)
		lblNoBudgetCodes.Hide()
		CodesExsist.Hide()
		GeneralHelper.GetRealtext(Me.lblAddBudget)
		GeneralHelper.GetRealtext(Me.lblNoBudgetCodes)
	End Sub
	Sub Back() Handles cmdBack.Click
		RaiseEvent BackClicked()
	End Sub
	Private Sub VisiblityWasChanged() Handles Me.VisibleChanged
		If Me.Visible Then
			ChooseScreen()
		End If
	End Sub
	Private Sub ChooseScreen()
		Dim IsinDesignmode As Boolean = GeneralHelper.isInDesignMode
	End Sub
	''' <summary>
	''' The child control, the label and the icon all raise one parameterless add event.
	''' </summary>
	Private Sub AddNewCode() Handles CodesExsist.AddBudgetCode, lblAddBudget.Click, ptbAddIcon.Click
		RaiseEvent AddBudgetCode()
	End Sub
	Private Sub ShowNoCodes()
		CodesExsist.Hide()
		lblNoBudgetCodes.Show()
	End Sub
	Private Sub ShowCodesExist()
		CodesExsist.Show()
		lblNoBudgetCodes.Hide()
	End Sub
	''' <summary>
	''' The row that asked for editing is passed on as sender.
	''' </summary>
	Private Sub EditABudgetCode(ByVal sender As IResultSetRow, ByVal e As System.EventArgs) Handles CodesExsist.EditBudgetCode
		RaiseEvent EditBudgetCode(sender, e)
	End Sub

	Private Sub EditABudgetCode(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodesExsist.EditBudgetCode
	End Sub
End Class
