' Holds one shared PLLIB.ICast instance visible throughout this assembly.
Option Strict Off
Option Explicit On

Module UpgradeSupport
	
	Friend PLLIBICast_definst As New PLLIB.ICast
	
End Module
