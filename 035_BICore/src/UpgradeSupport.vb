Friend Module UpgradeSupport
	'===================================================================
	' Module UpgradeSupport
	'
	' This module contains declarations that provide commonly used 
	' VB6 elements (functions, etc.) needed by upgraded code that can
	' be used when an exact conversion to a .NET equivalent is not
	' possible.
	'
	' These declarations may also contain replacements for deprecated
	' functions and other elements that behave differently in .NET.
	'===================================================================

	' Made on each use, as the type library's global object was made when first used: a workstation
	' without the dongle fails here, not when the module is first touched.
	Friend ReadOnly Property PLDONGLECDongle_definst As PLDONGLE.CDongle
		Get
			Return New PLDONGLE.CDongleClass()
		End Get
	End Property
	' Create a runtime wrapper object for class:
	' PLDONGLE.CDongle --> PLDONGLECDongle_Template

	Friend PLLIBICast_definst As PLLIB.ICast = New PLLIB.ICast()
	' Create a runtime wrapper object for class:
	' PLLIB.ICast --> PLLIBICast_Template

	Friend XtremeCommandBarsCommandBarsGlobalSettings_definst As XtremeCommandBars.CommandBarsGlobalSettings = New XtremeCommandBars.CommandBarsGlobalSettingsClass()
	' Create a runtime wrapper object for class:
	' XtremeCommandBars.CommandBarsGlobalSettings --> XtremeCommandBarsCommandBarsGlobalSettings_Template

End Module
