' Reads the render options once, at construction, from GAPP entries under "RenderConfig" and
' exposes them as read-only flags. Most flags come from GetSettingBoolean, so they default to True
' and only an explicit "NO" turns them off. MaintainCubeConnections and DoPostHook instead need an
' explicit "YES". The Options arrays list 22 options in the same index order across descriptions,
' codes, IDs and current values, so callers can pair them element by element.
' DoLockWokbookStructure is fixed at True and does not appear in those arrays.
Option Strict Off
Option Explicit On
Friend Class CXLentRenderConfig
	
	''' <summary>
	''' Each flag below mirrors the GAPP setting of the same name, read once in Class_Initialize;
	''' changes made later to the settings do not affect an existing instance.
	''' </summary>
	Private mblnDoAddInRefresh As Boolean
	Private mblnDoWriteBookSummary As Boolean
	Private mblnDoRefreshPivots As Boolean
	Private mblnDoNameRangeAndFormulae As Boolean
	Private mblnDoCalculte As Boolean
	Private mblnDoPostAddins As Boolean
	Private mblnDoPostMacros As Boolean
	Private mblnDoFormatting As Boolean
	Private mblnDoRetainRunInstances As Boolean
	Private mblnDoAuditRunInstances As Boolean
	Private mblnDoGenOutputFile As Boolean
	Private mblnDoTightXLControl As Boolean
	Private mblnDoTightWorkBookControl As Boolean
	Private mblnDoCloseBook As Boolean
	Private mblnDoActivateReport As Boolean
	Private mblnDoLockWokbookStructure As Boolean
	Private mblnDoLockWokbookWindows As Boolean
	Private mblnAbortReportIfNoData As Boolean
	Private mblnDelayForUserCancel As Boolean
	Private mblnDoFormulaeRefresh As Boolean
	Private mblnMaintainCubeConnections As Boolean
	Private mblnResetChartColorsForExcel12 As Boolean
	Private mblnRepairChartColorsForExcel12 As Boolean
	
	''' <summary>
	''' The post-hook trio is read directly with GAPP rather than through GetSettingBoolean.
	''' </summary>
	Private mblnDoPostHook As Boolean
	Private mstrPostHook_CLSID As String
	Private mstrPostHook_CallMethod As String
	
	
	
	Private Sub Class_Initialize()
		' With the default arguments, a missing or blank setting leaves the option on.
		mblnDoAddInRefresh = GetSettingBoolean("DoAddInRefresh")
		mblnDoWriteBookSummary = GetSettingBoolean("DoWriteBookSummary")
		mblnDoRefreshPivots = GetSettingBoolean("DoRefreshPivots")
		mblnDoNameRangeAndFormulae = GetSettingBoolean("DoNameRangeAndFormulae")
		mblnDoCalculte = GetSettingBoolean("DoCalculte")
		mblnDoPostAddins = GetSettingBoolean("DoPostAddins")
		mblnDoPostMacros = GetSettingBoolean("DoPostMacros")
		mblnDoFormatting = GetSettingBoolean("DoFormatting")
		mblnDoRetainRunInstances = GetSettingBoolean("DoRetainRunInstances")
		mblnDoAuditRunInstances = GetSettingBoolean("DoAuditRunInstances")
		mblnDoGenOutputFile = GetSettingBoolean("DoGenOutputFile")
		mblnDoTightXLControl = GetSettingBoolean("DoTightXLControl")
		mblnDoTightWorkBookControl = GetSettingBoolean("DoTightWorkBookControl")
		mblnDoCloseBook = GetSettingBoolean("DoCloseBook")
		mblnDoActivateReport = GetSettingBoolean("DoActivateReport")
		' Not read from settings: structure locking is always on for every instance.
		mblnDoLockWokbookStructure = True
		mblnDoLockWokbookWindows = GetSettingBoolean("DoLockWokbookWindows")
		mblnAbortReportIfNoData = GetSettingBoolean("AbortReportIfNoData")
		mblnDelayForUserCancel = GetSettingBoolean("DelayForUserCancel")
		mblnDoFormulaeRefresh = GetSettingBoolean("DoFormulaeRefresh")
		' Overrides both defaults, so the flag is True only for "YES" (after trimming and
		' upper-casing) and is False otherwise, including when the setting is blank.
		mblnMaintainCubeConnections = GetSettingBoolean("MaintainCubeConnections", "YES", False)
		mblnRepairChartColorsForExcel12 = GetSettingBoolean("RepairChartColorsForExcel12")
		
		' The opposite of the GetSettingBoolean default: only a value of "YES" (trimmed, any case)
		' enables the hook, so a missing setting disables it.
		mblnDoPostHook = Trim(UCase(GAPP("DoPostHook", "RenderConfig"))) = "YES"
		' The CLSID and method are trimmed but not otherwise checked here; they are stored even
		' when DoPostHook is False.
		mstrPostHook_CLSID = Trim(GAPP("PostHookCLSID", "RenderConfig"))
		mstrPostHook_CallMethod = Trim(GAPP("PostHookCallMethod", "RenderConfig"))
		
	End Sub
	Public Sub New()
		MyBase.New()
		' Calling Class_Initialize from the constructor ensures that every instance has loaded its
		' settings before any property is read.
		Class_Initialize()
	End Sub
	
	
	Public ReadOnly Property DoAddInRefresh() As Boolean
		Get
			DoAddInRefresh = mblnDoAddInRefresh
		End Get
	End Property
	
	Public ReadOnly Property DoWriteBookSummary() As Boolean
		Get
			DoWriteBookSummary = mblnDoWriteBookSummary
		End Get
	End Property
	
	Public ReadOnly Property DoRefreshPivots() As Boolean
		Get
			DoRefreshPivots = mblnDoRefreshPivots
		End Get
	End Property
	
	Public ReadOnly Property DoNameRangeAndFormulae() As Boolean
		Get
			DoNameRangeAndFormulae = mblnDoNameRangeAndFormulae
		End Get
	End Property
	
	Public ReadOnly Property DoCalculte() As Boolean
		Get
			DoCalculte = mblnDoCalculte
		End Get
	End Property
	
	Public ReadOnly Property DoPostAddins() As Boolean
		Get
			DoPostAddins = mblnDoPostAddins
		End Get
	End Property
	
	Public ReadOnly Property DoPostMacros() As Boolean
		Get
			DoPostMacros = mblnDoPostMacros
		End Get
	End Property
	
	Public ReadOnly Property DoFormatting() As Boolean
		Get
			DoFormatting = mblnDoFormatting
		End Get
	End Property
	
	Public ReadOnly Property DoRetainRunInstances() As Boolean
		Get
			DoRetainRunInstances = mblnDoRetainRunInstances
		End Get
	End Property
	
	Public ReadOnly Property DoAuditRunInstances() As Boolean
		Get
			DoAuditRunInstances = mblnDoAuditRunInstances
		End Get
	End Property
	
	Public ReadOnly Property DoGenOutputFile() As Boolean
		Get
			DoGenOutputFile = mblnDoGenOutputFile
		End Get
	End Property
	
	Public ReadOnly Property DoTightXLControl() As Boolean
		Get
			DoTightXLControl = mblnDoTightXLControl
		End Get
	End Property
	
	Public ReadOnly Property DoTightWorkbookControl() As Boolean
		Get
			DoTightWorkbookControl = mblnDoTightWorkBookControl
		End Get
	End Property
	
	Public ReadOnly Property DoCloseBook() As Boolean
		Get
			DoCloseBook = mblnDoCloseBook
		End Get
	End Property
	
	Public ReadOnly Property DoActivateReport() As Boolean
		Get
			DoActivateReport = mblnDoActivateReport
		End Get
	End Property
	
	Public ReadOnly Property DoLockWokbookStructure() As Boolean
		Get
			DoLockWokbookStructure = mblnDoLockWokbookStructure
		End Get
	End Property
	
	Public ReadOnly Property DoLockWokbookWindows() As Boolean
		Get
			DoLockWokbookWindows = mblnDoLockWokbookWindows
		End Get
	End Property
	
	Public ReadOnly Property AbortReportIfNoData() As Boolean
		Get
			AbortReportIfNoData = mblnAbortReportIfNoData
		End Get
	End Property
	
	Public ReadOnly Property DelayForUserCancel() As Boolean
		Get
			DelayForUserCancel = mblnDelayForUserCancel
		End Get
	End Property
	
	Public ReadOnly Property DoFormulaeRefresh() As Boolean
		Get
			DoFormulaeRefresh = mblnDoFormulaeRefresh
		End Get
	End Property
	
	Public ReadOnly Property MaintainCubeConnections() As Boolean
		Get
			MaintainCubeConnections = mblnMaintainCubeConnections
		End Get
	End Property
	
	Public ReadOnly Property RepairChartColorsForExcel12() As Boolean
		Get
			RepairChartColorsForExcel12 = mblnRepairChartColorsForExcel12
		End Get
	End Property
	
	Public ReadOnly Property DoPostHook() As Boolean
		Get
			DoPostHook = mblnDoPostHook
		End Get
	End Property
	
	Public ReadOnly Property PostHookCLSID() As String
		Get
			PostHookCLSID = mstrPostHook_CLSID
		End Get
	End Property
	
	Public ReadOnly Property PostHookCallMethod() As String
		Get
			PostHookCallMethod = mstrPostHook_CallMethod
		End Get
	End Property
	
	Public ReadOnly Property OptionsArrayDescs() As Object()
		Get
			Dim GLOB As CModule
			' The local GLOB shadows the module-level GLOB and holds its AXLentAdmin; it is
			' released after the labels are built.
			GLOB = modIxsaNixAdmin.GLOB.AXLentAdmin
			
			' Holds 22 labels aligned by index with OptionsArrayCodes. The last label takes an
			' argument made of the CLSID plus the method, with a dot only when the method is
			' non-empty: CLSID "X" with method "Run" gives "X.Run", and with a blank method gives
			' "X". The string test > "" is true for any non-empty method.
			OptionsArrayDescs = New Object() {GLOB.GetLabel("ACT_REFRESH_ADDINS", Nothing), GLOB.GetLabel("ACT_WRITE_BOOK_SUMMARY", Nothing), GLOB.GetLabel("ACT_REFRESH_PIVOT_DATA", Nothing), GLOB.GetLabel("ACT_NAME_RANGES_AND_FORMULAE", Nothing), GLOB.GetLabel("ACT_FORCE_BOOK_RECALC", Nothing), GLOB.GetLabel("ACT_ALLOW_RUN_ADDINS", Nothing), GLOB.GetLabel("ACT_ALLOW_RUN_MACROS", Nothing), GLOB.GetLabel("ACT_ALLOW_AUTO_FORMAT", Nothing), GLOB.GetLabel("ACT_ALLOW_RETAIN_INSTANCE", Nothing), GLOB.GetLabel("ACT_ALLOW_RETAIN_INSTANCE_AUDIT", Nothing), GLOB.GetLabel("ACT_ALLOW_OUTPUT_FILE_GEN", Nothing), GLOB.GetLabel("ACT_TAKE_TIGHT_CONTROL_XL", Nothing), GLOB.GetLabel("ACT_TAKE_TIGHT_CONTROL_BOOK", Nothing), GLOB.GetLabel("ACT_ALLOW_BOOK_CLOSE_COMPLETE", Nothing), GLOB.GetLabel("ACT_AUTOMATIC_ACTIVATE_REPORTS", Nothing), GLOB.GetLabel("ACT_LOCK_WINDOWS_ON_BOOK_LOCK", Nothing), GLOB.GetLabel("ACT_FORCE_ABORT_ON_NO_DATA", Nothing), GLOB.GetLabel("ACT_ALLOW_RENDER_DELAYS_FOR_CANCEL", Nothing), GLOB.GetLabel("ACT_REFRESH_XL_FORMULAE_IN_RAW_DATA", Nothing), GLOB.GetLabel("ACT_MAINTAIN_PIVOT_CACHE_CONN", Nothing), GLOB.GetLabel("ACT_ATTEMPT_REPAIR_XL12_CHARTS", Nothing), GLOB.GetLabel("ACT_ALLOW_POST_HOOK", New Object() {mstrPostHook_CLSID & IIf(mstrPostHook_CallMethod > "", ".", "") & mstrPostHook_CallMethod})}
			
			GLOB = Nothing
		End Get
	End Property
	
	Public ReadOnly Property OptionsArrayCodes() As Object()
		Get
			' Each code is the setting name that the constructor reads, so a code can be used to
			' look up or write the matching GAPP entry under "RenderConfig".
			OptionsArrayCodes = New Object() {"DoAddInRefresh", "DoWriteBookSummary", "DoRefreshPivots", "DoNameRangeAndFormulae", "DoCalculte", "DoPostAddins", "DoPostMacros", "DoFormatting", "DoRetainRunInstances", "DoAuditRunInstances", "DoGenOutputFile", "DoTightXLControl", "DoTightWorkBookControl", "DoCloseBook", "DoActivateReport", "DoLockWokbookWindows", "AbortReportIfNoData", "DelayForUserCancel", "DoFormulaeRefresh", "MaintainCubeConnections", "RepairChartColorsForExcel12", "DoPostHook"}
		End Get
	End Property
	
	Public ReadOnly Property OptionsArrayIDs() As Object()
		Get
			' The content and order are identical to OptionsArrayCodes; keep the two lists in step
			' when adding an option.
			OptionsArrayIDs = New Object() {"DoAddInRefresh", "DoWriteBookSummary", "DoRefreshPivots", "DoNameRangeAndFormulae", "DoCalculte", "DoPostAddins", "DoPostMacros", "DoFormatting", "DoRetainRunInstances", "DoAuditRunInstances", "DoGenOutputFile", "DoTightXLControl", "DoTightWorkBookControl", "DoCloseBook", "DoActivateReport", "DoLockWokbookWindows", "AbortReportIfNoData", "DelayForUserCancel", "DoFormulaeRefresh", "MaintainCubeConnections", "RepairChartColorsForExcel12", "DoPostHook"}
			
		End Get
	End Property
	
	Public ReadOnly Property OptionsArrayCurrSettings() As Boolean()
		Get
			' The order must match the Descs, Codes and IDs arrays; for example, index 15 is
			' DoLockWokbookWindows in all four arrays.
			OptionsArrayCurrSettings = New Boolean() {DoAddInRefresh, DoWriteBookSummary, DoRefreshPivots, DoNameRangeAndFormulae, DoCalculte, DoPostAddins, DoPostMacros, DoFormatting, DoRetainRunInstances, DoAuditRunInstances, DoGenOutputFile, DoTightXLControl, DoTightWorkbookControl, DoCloseBook, DoActivateReport, DoLockWokbookWindows, AbortReportIfNoData, DelayForUserCancel, DoFormulaeRefresh, MaintainCubeConnections, RepairChartColorsForExcel12, DoPostHook}
		End Get
	End Property
	
	''' <summary>
	''' The value is trimmed and upper-cased, and only ExpectedOverideValue ("NO" unless given) yields
	''' the opposite of DefaultToIfNotValue. Anything else, including a
	''' blank or missing setting, yields DefaultToIfNotValue, which is True unless given. For
	''' example " no " gives False, while "yes", "0" or "" give True.
	''' </summary>
	Private Function GetSettingBoolean(ByVal SettingName As String, Optional ByRef ExpectedOverideValue As String = "NO", Optional ByRef DefaultToIfNotValue As Boolean = True) As Object
		Dim r As Object
		' The value is normalised before the comparison, so ExpectedOverideValue must itself be
		' upper-case and have no surrounding spaces to ever match.
		r = Trim(UCase(GAPP(SettingName, "RenderConfig")))
		
		' The result is typed Object but always holds a Boolean, which callers assign to Boolean
		' fields; with ExpectedOverideValue "YES" and DefaultToIfNotValue False, "yes" gives True
		' and anything else gives False.
		GetSettingBoolean = IIf(r = ExpectedOverideValue, Not DefaultToIfNotValue, DefaultToIfNotValue)
		
		
	End Function
End Class
