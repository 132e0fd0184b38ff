' Creates one shared PLLIB.ICast instance that the rest of the project can reach through a Friend
' module field.
Option Strict Off
Option Explicit On

Friend Module UpgradeSupport
	Friend PLLIBICast_definst As New PLLIB.ICast
End Module
