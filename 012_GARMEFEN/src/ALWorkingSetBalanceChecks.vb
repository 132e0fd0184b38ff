' Runs balance-check SQL held in the project resources against the database named by the
' connection string, with a value column name put in place of "%1", and compares the absolute
' total with a rounding margin (0.9 by default). The single-field members return either that
' comparison or the raw total. The assert methods loop over the current-year or prior-year column
' list, check each field, build a comma-separated list of the failures and then throw one
' exception naming them. Each query opens its own data object and disconnects it in a Finally
' block, so calls share no connection state.
Option Explicit On


Public Class ALWorkingSetBalanceChecks
	Dim mstrConnectionString As String
	Dim mdblAcceptableRoundingMargin As Double
	''' <summary>
	''' The two arrays line up by position, act_X with prior_X, sixteen names each: opening,
	''' thirteen periods, movement and closing; each name is placed into the SQL as a column.
	''' </summary>
	Dim arrCurrfields() As String = New String() {"act_opening", "act_per1", "act_per2", "act_per3", "act_per4", "act_per5", "act_per6", "act_per7", "act_per8", "act_per9", "act_per10", "act_per11", "act_per12", "act_per13", "act_movement", "act_closing"}
	Dim arrPriorfields() As String = New String() {"prior_opening", "prior_per1", "prior_per2", "prior_per3", "prior_per4", "prior_per5", "prior_per6", "prior_per7", "prior_per8", "prior_per9", "prior_per10", "prior_per11", "prior_per12", "prior_per13", "prior_movement", "prior_closing"}

	Sub New(ConnectionString As String, Optional AcceptableRoundingMargin As Double = 0.9)
		Me.mstrConnectionString = ConnectionString
		Me.mdblAcceptableRoundingMargin = AcceptableRoundingMargin
	End Sub

	Public Function TrialBalanceOkay(ValueField As String) As Boolean
		' Math.Abs lets an imbalance in either direction pass if it is small, e.g. -0.5 gives 0.5
		' <= 0.9 and passes, while 1.2 fails.
		Return Math.Abs(ReturnCheckScalar(My.Resources.BalanceCheckTB_SQL.Replace("%1", ValueField))) <= Me.mdblAcceptableRoundingMargin
	End Function

	Public Function BalanceSheetOkay(ValueField As String) As Boolean
		Return Math.Abs(ReturnCheckScalar(My.Resources.BalanceCheckBS_SQL.Replace("%1", ValueField))) <= Me.mdblAcceptableRoundingMargin
	End Function

	Public Function TotalBalanceTB(ValueField As String) As Double
		Return ReturnCheckScalar(My.Resources.BalanceCheckTB_SQL.Replace("%1", ValueField))
	End Function
	Public Function TotalBalanceBS(ValueField As String) As Double
		Return ReturnCheckScalar(My.Resources.BalanceCheckBS_SQL.Replace("%1", ValueField))
	End Function

	''' <summary>
	''' The result goes through MapNull with a default of 0 before it is returned as Object, and the
	''' Finally block disconnects the data object whether ExecuteScalar succeeds or throws.
	''' </summary>
	Private Function ReturnCheckScalar(CheckSQL As String) As Object
		Dim mData As FENVELIN.CData = New FENVELIN.CData(Me.mstrConnectionString)
		Try
			Return MapNull(mData.ExecuteScalar(CheckSQL), 0)
		Catch exThrown As Exception
			Throw exThrown
		Finally
			mData.DisConnect()
			mData = Nothing
		End Try
	End Function

	Public Sub TrialBalanceAssertAllOkay(Optional PriorYear As Boolean = False)
		Dim CurrFieldName As String
		Dim CurrAggregateString As String = ""
		Dim CurrFieldArray As Object

		If PriorYear Then
			CurrFieldArray = Me.arrPriorfields
		Else
			CurrFieldArray = Me.arrCurrfields
		End If

		For Each CurrFieldName In CurrFieldArray
			If Not Me.TrialBalanceOkay(CurrFieldName) Then
				' Every failing name gets a trailing ", ", so with act_per3 and act_closing
				' failing the message reads "The fields act_per3, act_closing,  failed the Trial
				' Balance Check".
				If CurrFieldName <> "" Then CurrFieldName = CurrFieldName + ", "
				CurrAggregateString += CurrFieldName
			End If
		Next

		If Not String.IsNullOrEmpty(CurrAggregateString) Then
			' The throw comes only after the whole loop, so one exception reports every failing
			' field, not just the first.
			Throw New Exception("The fields " + CurrAggregateString + " failed the Trial Balance Check")
		End If

	End Sub

	Public Sub BalanceSheetAssertAllOkay(Optional PriorYear As Boolean = False)
		Dim CurrFieldName As String
		Dim CurrAggregateString As String = ""

		Dim CurrFieldArray As Object

		If PriorYear Then
			CurrFieldArray = Me.arrPriorfields
		Else
			CurrFieldArray = Me.arrCurrfields
		End If

		For Each CurrFieldName In CurrFieldArray
			' Same pattern as the trial balance assert, but it runs the balance-sheet resource
			' query for each field.
			If Not Me.BalanceSheetOkay(CurrFieldName) Then
				If CurrFieldName <> "" Then CurrFieldName = CurrFieldName + ", "
				CurrAggregateString += CurrFieldName
			End If
		Next

		If Not String.IsNullOrEmpty(CurrAggregateString) Then
			Throw New Exception("The fields " + CurrAggregateString + " failed the Balance Sheet Check")
		End If
	End Sub

	Public ReadOnly Property CurrentYearFields As String()
		Get
			' Returns the same array instance that the assert methods loop over, not a copy.
			Return Me.arrCurrfields
		End Get
	End Property

	Public ReadOnly Property PriorYearFields As String()
		Get
			Return Me.arrPriorfields
		End Get
	End Property

End Class
