' Reads an Excel report worksheet's defined names to find its data start row, template row, source
' ID column and up to twenty group-by columns. It then collects the first-visible-column labels of
' the top-level row groups that have inner groups. NoDataForReportException only wraps a message.
' ReportSheetInfo does all its work in its constructor and exposes the labels through Groups.
Imports System.Data.Odbc
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge
Imports ValmeVex.Data
Imports ALCBIBUS = EvdaviaBusinessObjects
Imports ALXTree = Evdavia.NET.ReportingTrees
Imports sdk = Evdavia.ExcelAddin.SDK


Public Class NoDataForReportException
    Inherits Exception

    Public Sub New(ByVal message)
        MyBase.New(message)
    End Sub
End Class
Public Class ReportSheetInfo
    Private mlngDataTemplateRow As Long
    Private mobjIDColRng As Object
    Private mlstGroups As New List(Of String)

    Public ReadOnly Property Groups As List(Of String)
        Get
            Return mlstGroups
        End Get
    End Property

    Public Sub New(ByVal reportWorkSheet As Object)

        Dim objDataStartRow = reportWorkSheet.Names("XLGENIE_DATASTART_ROW").RefersToRange
        Dim xlgRowGroups As RowGroupCoordinates
        Dim lngFirstCol As Long = reportWorkSheet.Names("XLGENIE_FIRST_VISIBLE_COL").RefersToRange.Column
        Dim lstGroupByCols As New List(Of Long)
        Dim objLOVNameCell As Object
        Try
            ' The loop stops at the first missing XLGENIE_GROUPBYn name, because that lookup
            ' throws and the empty Catch ends it; names 1 to 3 give three columns.
            For lngIndex As Integer = 1 To 20
                objLOVNameCell = reportWorkSheet.Names(String.Format("XLGENIE_GROUPBY{0}", lngIndex)).RefersToRange
                lstGroupByCols.Add(objLOVNameCell.Column)
            Next
        Catch ex As Exception
        End Try

        xlgRowGroups = New RowGroupCoordinates(reportWorkSheet, objDataStartRow.Row, False, lstGroupByCols.Count)

        mlngDataTemplateRow = reportWorkSheet.Names("XLGENIE_DATAROW_TEMPLATE_ROW").RefersToRange.Row

        mobjIDColRng = reportWorkSheet.Names("XLGENIE_SOURCE_ID_COL").RefersToRange
        xlgRowGroups.RefreshCoordinates()

        For Each rowgroupCoord In xlgRowGroups.LevelCoordinateList(1)
            If xlgRowGroups.CoordInnerCoordinateList(rowgroupCoord).Count Then   'if there is an inner coordinate list we have a value to refresh.
                ' Groups whose label cell is empty are skipped, so Groups can hold fewer entries
                ' than the level-1 list.
                If reportWorkSheet.Cells(rowgroupCoord.StartRow, lngFirstCol).Value IsNot Nothing Then
                    mlstGroups.Add(reportWorkSheet.Cells(rowgroupCoord.StartRow, lngFirstCol).Value)
                End If
            End If
        Next

    End Sub
End Class
