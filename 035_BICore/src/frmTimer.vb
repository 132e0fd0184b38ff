Option Strict Off
Option Explicit On

''' <summary>
''' A hidden helper form that runs one delayed callback. ScheduleCallBack stores a target object, a
''' method name and a parameter array. The timer then polls the target every second until its
''' ReadyForCallBack is true, calls the method once and closes itself.
''' </summary>
Friend Class frmTimer
	
	''' <summary>
	''' Target of the callback. It is used late bound, so it must expose ReadyForCallBack and the
	''' named method, plus RaiseRequestError for report requests.
	''' </summary>
	Private mobjCallbackObj As Object
	''' <summary>
	''' Method name to call. RunReport and RunReportRequest get direct calls, and any other name
	''' goes through CallByName.
	''' </summary>
	Private mstrCallBackProc As String
	''' <summary>
	''' Parameter array handed to the callback in index order. Its length must be between 0 and 10.
	''' </summary>
	Private arrParameters As Object
	''' <summary>
	''' Set once the dispatch has started, and never cleared, so one form instance makes at most one
	''' callback.
	''' </summary>
	Private df As Boolean
	
	''' <summary>
	''' Polls the target each tick. Nothing happens until ReadyForCallBack returns true. The flag is
	''' read late bound, so the target must expose a public member of that name, or the tick goes to
	''' ErrHandler.
	''' </summary>
	Private Sub tmrX_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrX.Tick
		
		On Error GoTo ErrHandler
		
		Dim lngParamStart, lngParamEnd As Integer
		Dim lngParamCount As Integer
		Dim lngIdx As Integer
		
		'UPGRADE_WARNING: Couldn't resolve default property of object mobjCallbackObj.ReadyForCallBack. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If mobjCallbackObj.ReadyForCallBack Then
			' The timer is switched off before the callback runs, so no further ticks are queued
			' while a long report is running.
			tmrX.Enabled = False
			' The callback must run at most once per form. df is set before dispatch so a Tick
			' that still gets through during the call (for example while the callback pumps
			' messages) skips the whole block.
			If df = False Then
				df = True
				'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lngParamStart = LBound(arrParameters)
				'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lngParamEnd = UBound(arrParameters)
				' The bounds are read rather than assumed, so arrays with any lower bound work.
				' For example, LBound 1 and UBound 3 give 3 parameters, taken from indices 1, 2
				' and 3. An empty array has UBound one below LBound, so the count is 0 and the
				' method is called with no arguments.
				lngParamCount = lngParamEnd - lngParamStart + 1
				' Index of the first parameter. ErrHandler also uses it to choose the value passed
				' to RaiseRequestError.
				lngIdx = lngParamStart
				
				' Each count has its own call because a late-bound call needs a fixed argument
				' list. Supporting more parameters means adding another Case here.
				Select Case lngParamCount
					Case 0
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport()
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest()
						Else
							' Any other name is resolved at run time by CallByName. The target
							' needs a public method with that exact name that accepts this many
							' arguments, or the call fails and goes to ErrHandler.
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method)
						End If
					Case 1
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx))
						End If
					Case 2
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx), arrParameters(lngIdx + 1))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx), arrParameters(lngIdx + 1))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx), arrParameters(lngIdx + 1))
						End If
					Case 3
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2))
						End If
					Case 4
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3))
						End If
					Case 5
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4))
						End If
					Case 6
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5))
						End If
					Case 7
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6))
						End If
					Case 8
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6), arrParameters(lngIdx + 7))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6), arrParameters(lngIdx + 7))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6), arrParameters(lngIdx + 7))
						End If
					Case 9
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6), arrParameters(lngIdx + 7), arrParameters(lngIdx + 8))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6), arrParameters(lngIdx + 7), arrParameters(lngIdx + 8))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6), arrParameters(lngIdx + 7), arrParameters(lngIdx + 8))
						End If
					Case 10
						If mstrCallBackProc = "RunReport" Then
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReport(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6), arrParameters(lngIdx + 7), arrParameters(lngIdx + 8), arrParameters(lngIdx + 9))
						ElseIf mstrCallBackProc = "RunReportRequest" Then 
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							mobjCallbackObj.RunReportRequest(arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6), arrParameters(lngIdx + 7), arrParameters(lngIdx + 8), arrParameters(lngIdx + 9))
						Else
							'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							CallByName(mobjCallbackObj, mstrCallBackProc, CallType.Method, arrParameters(lngIdx), arrParameters(lngIdx + 1), arrParameters(lngIdx + 2), arrParameters(lngIdx + 3), arrParameters(lngIdx + 4), arrParameters(lngIdx + 5), arrParameters(lngIdx + 6), arrParameters(lngIdx + 7), arrParameters(lngIdx + 8), arrParameters(lngIdx + 9))
						End If
					' More than ten parameters are refused. The raised error goes to ErrHandler
					' like any failure from the callback itself.
					Case Else
						Err.Raise(vbObjectError, , "Too many arguments for CallBack Timer. Maximum of 10 arguments supported.")
				End Select
				
				' The form is single use and closes after a successful dispatch. If the callback
				' raises an error, this line is skipped and ErrHandler decides whether the form
				' closes.
				Me.Close()
				
			End If
			
		End If
		
		' Skips the handler on the normal path, including ticks where the target is not yet ready.
		Exit Sub
		
' Entered for any error in the tick, whether from the ready check, the bounds, the callback itself
' or the argument-count limit.
ErrHandler: 
		' Errors from a report request go back to the caller through its RaiseRequestError method,
		' with the first parameter, the error number and the description. The central handler is
		' not called on this path.
		If mstrCallBackProc = "RunReportRequest" Then
			'UPGRADE_ISSUE: Late bound object could not be resolved to a member. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object arrParameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			mobjCallbackObj.RaiseRequestError(arrParameters(lngIdx), Err.Number, Err.Description)
			Me.Close()
		Else
			' A return value of 4 makes Resume re-run the statement that raised the error, which
			' may repeat the callback. Any other value falls through and closes the form.
			If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
				Resume
			End If
			
			' After the central handler has dealt with the error, the form closes so it does not
			' stay hidden and idle.
			Me.Close()
		End If
		
	End Sub
	
	''' <summary>
	''' Arms the form for one callback. Inputs must be an array, even an empty one when there are no
	''' parameters. Nothing or a non-array fails at LBound on the first ready tick and is routed to
	''' ErrHandler.
	''' </summary>
	Public Sub ScheduleCallBack(ByRef CallerObject As Object, ByVal ProcName As String, ByVal Inputs As Object)
		
		' Only the reference is kept. Calling ScheduleCallBack again before dispatch replaces the
		' earlier target, method name and parameters.
		mobjCallbackObj = CallerObject
		'UPGRADE_WARNING: Couldn't resolve default property of object Inputs. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		arrParameters = Inputs
		' Compared case-sensitively against the two report method names in Tick. Any other
		' spelling goes through CallByName.
		mstrCallBackProc = ProcName
		' The timer is enabled only after all three fields are set, so the first Tick, at least
		' one Interval (1000 ms) later, always sees a complete request.
		tmrX.Enabled = True
		
	End Sub
End Class
