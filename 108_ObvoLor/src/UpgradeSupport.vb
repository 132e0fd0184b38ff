' Creates one shared default instance each of PLLIB's ICast and Excel's interop Global object, for
' use across the program.
Option Strict Off
Option Explicit On
Module UpgradeSupport
    Friend PLLIBICast_definst As New PLLIB.ICast

    Friend ExcelGlobal_definst As Microsoft.Office.Interop.Excel.Global = New Microsoft.Office.Interop.Excel.GlobalClass
End Module
