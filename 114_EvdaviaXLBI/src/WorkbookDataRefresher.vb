' Walks the workbook's worksheets in order. For each sheet WorkbookInspector reports as generated
' and whose Visible value is -1, it runs a new RefreshDataHandler.
Imports ALXLBISDK.XLBI

Public Class WorkbookDataRefresher
    Private mobjWB As Object
    Public Sub New(workBook As Object)
        mobjWB = workBook
    End Sub

    Public Sub RefreshWorkbookData()
        For Each objSht In mobjWB.Worksheets
            If WorkbookInspector.WasWorksheetGeneratedByGenie(mobjWB, objSht.Name) Then
                If objSht.Visible = -1 Then
                    Dim objRefreshData As New RefreshDataHandler(objSht)
                    Call objRefreshData.RefreshData()
                End If
            End If
        Next
    End Sub

End Class
