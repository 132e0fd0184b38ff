' Adds a page-field filter to the rendered report by writing the page field's name and values into
' rows inserted at the heading, building a one-field pivot table from them, and moving that
' table's filter row up into the report. Each row insertion also shifts HeadingRow, DataStartRow
' and the row group coordinates, so later rendering writes below the new rows. Excel version 12
' and later take a different pivot and relocation path from earlier versions. The source rows are
' hidden at the end.
Option Explicit On

Imports System.Drawing
Imports System.Math
Imports Evdavia.XLBI.Core
Imports Microsoft.VisualBasic
Imports ALXLBISDK

Partial Public Class RDAExcelReportRenderer

	Private Sub RenderPageFieldRowIfHasPageField()
		If mobjReportDef.PageField Is Nothing Then Exit Sub
		Dim lngCol As Long = mobjRenderCols.FirstVisibleColumn.ColumnNumber
		Dim strMessage As String = ""
		Dim strPivotFieldName = "ptPageField"
		' The pivot table is placed ten rows past the used area so that it does not overlap report
		' content.
		Dim lngPrevPTStartRow As Long = UsedRows + 8 + 2
		Dim lngHeadingRowStart As Long = HeadingRow
		
		'Create page field rows
		Dim intPageFieldRow As Integer = 1 + mlstPageFieldValues.Count + 1
		' With 3 values this inserts 5 rows: the future filter row, the field name row, and one
		' row for each value.
		InsertMultipleRows(mobjSheetTarget.Rows(lngHeadingRowStart), intPageFieldRow)
		mobjRowGroupCoords.ShiftCoords(intPageFieldRow)
		PageFieldRow = lngHeadingRowStart
		HeadingRow += intPageFieldRow

		DataStartRow += intPageFieldRow
		' This is recomputed because UsedRows is read again after the insertion.
		lngPrevPTStartRow = UsedRows + 8 + 2

		mobjSheetTarget.Cells(lngHeadingRowStart + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber + 1).Value = mobjReportDef.PageField.Name
		For intIndex As Integer = 0 To mlstPageFieldValues.Count - 1
			mobjSheetTarget.Cells(lngHeadingRowStart + intIndex + 2, mobjRenderCols.FirstVisibleColumn.ColumnNumber + 1).Value = mlstPageFieldValues.Item(intIndex)
		Next

		' The source range spans the name cell and the value cells, so the name becomes the pivot
		' table's only field.
		Dim objSourceData As Object = mobjSheetTarget.Range(mobjSheetTarget.Cells(lngHeadingRowStart + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber + 1), mobjSheetTarget.Cells(lngHeadingRowStart + mlstPageFieldValues.Count + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber + 1))

		' This is captured before the pivot table exists and is later used to bound the rows
		' deleted.
		Dim lngNewPTStartRow = UsedRows

		If GetExcelVersion() >= 12 Then
			With mobjWB.PivotCaches.Create(SourceType:=xlDatabase, SourceData:=objSourceData, Version:=xlPivotTableVersion12)
				.CreatePivotTable(TableDestination:=mobjSheetTarget.Cells(lngPrevPTStartRow, lngCol), TableName:=strPivotFieldName, DefaultVersion:=xlPivotTableVersion12)
			End With

		Else
			With mobjWB.PivotCaches.Add(SourceType:=xlDatabase, SourceData:=objSourceData)
				.CreatePivotTable(TableDestination:="'" & mobjSheetTarget.Name & "'!R" & lngPrevPTStartRow & "C" & lngCol, TableName:=strPivotFieldName)
			End With
		End If

		' Set pivot table fields
		mobjSheetTarget.Cells(lngPrevPTStartRow, 1).Select()
		' The table's only field becomes a page field, which produces the dropdown filter.
		With mobjSheetTarget.PivotTables(strPivotFieldName).PivotFields(1)
			.Orientation = ALXLBISDK.ALPivotFieldOrientation.ALPivotPageField
			.Position = 1
		End With

		If GetExcelVersion() >= 12 Then
			mobjSheetTarget.PivotTables(strPivotFieldName).PivotFields(1).ClearAllFilters()
		End If

		' Prevent data from being saved. This dramatically speeds up the processing
		mobjSheetTarget.PivotTables(strPivotFieldName).SaveData = False

		' Force the PivotTable cache to refresh
		With mobjSheetTarget
			.PivotTables(strPivotFieldName).PivotCache.RefreshOnFileOpen = True
		End With

		' Move page rows below heading rows.
		If GetExcelVersion() >= 12 Then
			mobjSheetTarget.Rows(mobjSheetTarget.PivotTables(strPivotFieldName).TableRange2.Row).Select()
			mobjSheetTarget.Rows(mobjSheetTarget.PivotTables(strPivotFieldName).TableRange2.Row).Cut()
			mobjSheetTarget.Rows(mlngPageFieldRow).Select()
			mobjSheetTarget.Paste()
			' This removes the pivot table rows left at the bottom of the sheet after its filter
			' row was moved up.
			mobjSheetTarget.Range(CStr(lngNewPTStartRow + 2) & ":" & CStr(UsedRows + 1)).Delete()
		Else
			Dim lngPTRowCount As Long = mobjSheetTarget.PivotTables(strPivotFieldName).TableRange2.Rows.Count

			' In older Excel versions the whole table range is cut and inserted at the filter row,
			' and every row except the first is then hidden.
			mobjSheetTarget.Rows(mobjSheetTarget.PivotTables(strPivotFieldName).TableRange2.Row & ":" & mobjSheetTarget.PivotTables(strPivotFieldName).TableRange2.Row + mobjSheetTarget.PivotTables(strPivotFieldName).TableRange2.Rows.Count - 1).Select()
			mobjSheetTarget.Application.Selection.Cut()
			mobjSheetTarget.Rows(mlngPageFieldRow).Select()
			mobjSheetTarget.Application.Selection.Insert(Shift:=ALXLBISDK.ALInsertShiftDirection.ALShiftDown)
			mobjSheetTarget.Rows(CStr(mlngPageFieldRow + 1) & ":" & CStr(mlngPageFieldRow + lngPTRowCount - 1)).RowHeight = 0

			' Move the row group coords
			mobjRowGroupCoords.ShiftCoords(lngPTRowCount)
			' The rows inserted above push every tracked row down by the table's height.
			HeadingRow += lngPTRowCount
			DataStartRow += lngPTRowCount

			ColumnValuesStartRow += lngPTRowCount

			HorizontalGroupByColumnValuesRow += lngPTRowCount
			' This keeps the final hiding of the source rows aligned with where those rows now
			' are.
			lngHeadingRowStart += lngPTRowCount
		End If

		mobjWB.ShowPivotTableFieldList = False

		' Add comment to page field indicating the only options
		' are to select all or one.
		Dim objPageFieldRange As Object = mobjSheetTarget.Range(mobjSheetTarget.Cells(PageFieldRow, lngCol + 1), mobjSheetTarget.Cells(PageFieldRow, lngCol + 1))

		objPageFieldRange.AddComment()
		strMessage = LangResource.GetResValue("SELECT_MULTIPLE_ITEM_MESSAGE",
			"You are unable to use the ""Select Multiple Items""" & vbLf &
			"option due to Pivot Table limitations." & vbLf & vbLf &
			"Your options are restricted to select either 1 item only" & vbLf &
			"or or all items for your report.")
		' The resource text may hold literal \n sequences, which are turned into real line feeds
		' for the comment.
		If strMessage.Contains("\n") Then
			strMessage = strMessage.Replace("\n", vbLf)
		End If
		objPageFieldRange.Comment.Text(Text:=strMessage)
		' Make it not bold
		objPageFieldRange.Comment.Shape.TextFrame.Characters.Font.Bold = False

		' The page field cell's current value is passed in as the workbook's word for all items.
		modRender.SetPivotTableAllWord(mobjWB, objPageFieldRange.Value.ToString)

		' This hides the field name and value rows that feed the pivot cache.
		mobjSheetTarget.Rows(CStr(lngHeadingRowStart + 1) & ":" & CStr(lngHeadingRowStart + mlstPageFieldValues.Count + 1)).RowHeight = 0

	End Sub

End Class
