Imports Microsoft.Office.Core

''' <summary>
''' Keeps the earlier report add-in (the COM add-in described as "BI Generator") for the
''' workbooks it made: those in the binary Excel formats, which this designer does not open. It
''' is connected while such a workbook is active and disconnected otherwise, and when a workbook
''' closes or Excel shuts down.
''' </summary>
Public Class AddInManager

    Public Enum AddInManagerEvent
        ActivateOrOpen
        BeforeClose
        Shutdown
    End Enum

    Private Const OLD_ADDIN_DESCRIPTION As String = "BI Generator"

    ''' <summary>
    ''' True when the active workbook is in a binary (pre-2007) format, as the earlier add-in
    ''' generated them.
    ''' </summary>
    Public Shared ReadOnly Property IsWorkbookGeneratedByOldVersion As Boolean
        Get
            Dim wb As Microsoft.Office.Interop.Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
            If wb Is Nothing Then Return False
            Return wb.FileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8 OrElse wb.FileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlWorkbookNormal
        End Get
    End Property

    Public Shared Sub ManageAddInsBasedOnVersion(ByVal AddInEvent As AddInManagerEvent)
        Dim blnConnect As Boolean = AddInEvent = AddInManagerEvent.ActivateOrOpen AndAlso IsWorkbookGeneratedByOldVersion
        For Each objAddIn As COMAddIn In Globals.ThisAddIn.Application.COMAddIns
            If objAddIn.Description IsNot Nothing AndAlso objAddIn.Description.Contains(OLD_ADDIN_DESCRIPTION) AndAlso objAddIn.Connect <> blnConnect Then
                objAddIn.Connect = blnConnect
            End If
        Next
    End Sub

End Class
