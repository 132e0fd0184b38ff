Module modCallBack
	''' <summary>
	''' Schedules the specified callback.
	''' </summary>
	''' <param name="CallerObject">The caller object.</param>
	''' <param name="ProcName">Name of the proc.</param>
	''' <param name="Inputs">The inputs passed to the proc.</param>
	Public Sub ScheduleCallBack(ByRef CallerObject As Object, ByVal ProcName As String, ParamArray Inputs As Object())
		
		' Each call creates its own frmTimer to run the scheduled callback.
		Dim oRunnerObject As New frmTimer
		
		'Shedule the callback
		oRunnerObject.ScheduleCallBack(CallerObject, ProcName, Inputs)

		'Kill the runner object object
        oRunnerObject = Nothing
		
	End Sub
End Module
