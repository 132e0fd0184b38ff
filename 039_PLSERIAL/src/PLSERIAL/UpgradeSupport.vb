' Keeps one shared PLLIB.ICast instance that any code in this assembly can use.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Namespace PLSERIAL
Module UpgradeSupport

    Friend PLLIBICast_definst As New PLLIB.ICast

End Module
End Namespace
