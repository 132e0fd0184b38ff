' Holds one shared Excel interop Global object, created once with the module.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Module UpgradeSupport
    Friend ExcelGlobal_definst As [Global] = New [Global]()
End Module
