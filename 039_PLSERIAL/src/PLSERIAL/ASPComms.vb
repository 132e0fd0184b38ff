' Module-level storage for two private strings, each starting as Nothing.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Namespace PLSERIAL
Module ASPComms
	
	Private mstrMailHost As String 'local copy
	Private mstrMailServerName As String 'local copy
	
End Module
End Namespace
