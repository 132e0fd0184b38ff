Imports ValmeVex.ExcelFunctions.RDAtoRDBridge
Imports Evdavia.NET.ReportingTrees
Imports Evdavia.NET.ReportingTrees.XLTree
Imports Evdavia.Core.Parse
Imports Evdavia.Core
Imports ValmeVex.Data

Partial Public Class RDAExcelReportRenderer

    '************************************************************************************************
    'Fancy but Efficient Column Heading Rendering
    '************************************************************************************************

    Private Sub FancifyHeadings()

        Dim colVars As New List(Of Variable)
        Dim colGrV As New List(Of Variable)
        Dim HeadingArea As StyleInfo
        Dim FoundOne As Boolean
        Dim blnOldDisplayAlerts As Boolean
        Dim blnOldScreenUpdating As Boolean
        Dim objXLRangeBatcher As New ExcelSafeRangeBatcher
        Dim objThisXLRangeBatch As Object
        Dim strThisRangeBatchAddress As String

        ' Both Excel settings are saved before they change and are put back at the end, so the
        ' caller's Application state comes back unchanged.
        blnOldScreenUpdating = mobjWB.Application.ScreenUpdating
        mobjWB.Application.ScreenUpdating = False
        blnOldDisplayAlerts = mobjWB.Application.DisplayAlerts
        ' Alerts stay off so that merging cells that hold values does not stop for an Excel
        ' prompt.
        mobjWB.Application.DisplayAlerts = False

        HeadingArea = New StyleInfo
        HeadingArea.Color = "#4D4F53"
        HeadingArea.Font = "name:Segoe UI;size:10"

        Dim lngFinalDistinctColHeadingRow As Long

        Dim objGVVariable As Variable
        ' Global and common variables go into both lists as the same objects, globals first, so a
        ' later match in the loop wins the value cell.
        For Each objgvThis In mobjCS.GlobalReportVariables
            objGVVariable = New Variable
            objGVVariable.Name = objgvThis.Name
            objGVVariable.Calc = objgvThis.Calculation
            colVars.Add(objGVVariable)
            colGrV.Add(objGVVariable)
        Next

        Dim objUVVariable As Variable
        For Each objuvThis In mobjCS.CommonReportVariables
            objUVVariable = New Variable
            objUVVariable.Name = objuvThis.Name
            objUVVariable.Calc = objuvThis.Calculation
            colVars.Add(objUVVariable)
            colGrV.Add(objUVVariable)
        Next

        'Insert a new row at the heading row for the variable values.
        lngFinalDistinctColHeadingRow = HeadingRow

        ' Inserting here pushes the existing headings down one row and leaves a blank row at the
        ' old heading row for the variable values.
        InsertMultipleRows(mobjSheetTarget.Rows(HeadingRow & ":" & HeadingRow), 1)
        mobjRowGroupCoords.ShiftCoords(1)

        ' The new row starts without formatting.
        mobjSheetTarget.Rows(lngFinalDistinctColHeadingRow).ClearFormats()

        'loop through each measure to find any variables 
        'that should be manipulated to get a sensible output 

        Dim objCol As ColumnBase
        Dim strFancyHeading As String
        Dim objVarx As Variable
        Dim lngDestColx As Long
        Dim lngDestRowx As Long

        For lngHeadingCol = mobjRenderCols.FirstMeasureColumn.ColumnNumber To mobjRenderCols.LastMeasureColumn.ColumnNumber
            objCol = mobjRenderCols.GetRenderColumnFromColumnNumber(lngHeadingCol).NativeColumnSetColumn

            If TypeOf objCol Is StaticColumn Or TypeOf objCol Is CalcColumn Then
                strFancyHeading = objCol.DesignDisplayNameCalc
                For Each objVarx In colVars
                    ' The match is tested against the raw design name, not the partly stripped
                    ' text, so every variable in the name is found.
                    If InStr(objCol.DesignDisplayNameCalc, "{" & objVarx.Name & "}") > 0 Then
                        'begin hack
                        lngDestColx = lngHeadingCol
                        ' The original heading now sits one row lower after the insert.
                        lngDestRowx = HeadingRow + 1
                        'improved conversion script against constant variables with invalid names (eg starting with a number)
                        If Not objVarx.Name Like "@@CONST_*" Then
                            mobjSheetTarget.Cells(mlngColHeadingRow, lngDestColx).Formula = "=" & VariableEvaluator.GetVariableExcelFormula("NOSOURCESHEET", objVarx, colGrV)
                        Else
                            mobjSheetTarget.Cells(mlngColHeadingRow, lngDestColx).Value = objVarx.Calc
                        End If

                        ' For example, "Sales ({Year})" becomes "Sales " once the marker and
                        ' brackets are removed. All hyphens are dropped too, so "Year-to-date"
                        ' becomes "Yeartodate".
                        strFancyHeading = Replace(strFancyHeading, "{" & objVarx.Name & "}", "")
                        strFancyHeading = Replace(strFancyHeading, "(", "")
                        strFancyHeading = Replace(strFancyHeading, ")", "")
                        strFancyHeading = Replace(strFancyHeading, "-", "")

                        mobjSheetTarget.Cells(lngDestRowx, lngDestColx).Value = strFancyHeading

                        FoundOne = True
                    End If
                Next

            End If
        Next

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'merge cells together for where the measure heading extends across more than one cell
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim strPrevMeasureHeading As String = ""
        Dim lngFirstMeasureHeadingStartCol As Long = 0
        Dim lngFirstMeasureHeadingEndCol As Long = 0

        ' Runs of equal, non-blank values in the value row are queued for merging. For values A,
        ' A, B, blank in columns 5 to 8, this queues 5:6 and 7:7, and the blank run is skipped.
        For lngHeadingCol = mobjRenderCols.FirstMeasureColumn.ColumnNumber To mobjRenderCols.LastMeasureColumn.ColumnNumber
            If Not (Convert.ToString(mobjSheetTarget.Cells(mlngColHeadingRow, lngHeadingCol).Value) = strPrevMeasureHeading) Then


                'if the previous comparator (the last iteration's text string) was not empty and not equal to this one
                'and a start has already been found, then and only then fire
                If lngFirstMeasureHeadingStartCol > 0 AndAlso lngFirstMeasureHeadingStartCol <= lngFirstMeasureHeadingEndCol AndAlso Not String.IsNullOrEmpty(strPrevMeasureHeading) Then
                    objXLRangeBatcher.AddRange(GetXLCol(CInt(lngFirstMeasureHeadingStartCol)) & mlngColHeadingRow & ":" & GetXLCol(CInt(lngFirstMeasureHeadingEndCol)) & mlngColHeadingRow)
                End If

                'reset for a new cycle 
                strPrevMeasureHeading = CStr(mobjSheetTarget.Cells(mlngColHeadingRow, lngHeadingCol).Value)
                lngFirstMeasureHeadingStartCol = lngHeadingCol
                lngFirstMeasureHeadingEndCol = lngHeadingCol
            Else
                'if the current measure heading is the same as the previous one (aka in a repeating run sequence) and
                'the first measureheadingstartcol is greater than 0 (a.k.a  a start has already been found), then
                'extend lngFirstMeasureHeadingEndCol to this column
                If lngFirstMeasureHeadingStartCol > 0 Then
                    lngFirstMeasureHeadingEndCol = lngHeadingCol
                End If
            End If
        Next

        'flush last comparator
        If lngFirstMeasureHeadingStartCol > 0 AndAlso lngFirstMeasureHeadingStartCol <= lngFirstMeasureHeadingEndCol Then
            ' The last run is queued only if its text is not blank.
            If Not String.IsNullOrEmpty(CStr(mobjSheetTarget.Cells(mlngColHeadingRow, lngFirstMeasureHeadingStartCol).Value)) Then
                objXLRangeBatcher.AddRange(GetXLCol(CInt(lngFirstMeasureHeadingStartCol)) & mlngColHeadingRow & ":" & GetXLCol(CInt(lngFirstMeasureHeadingEndCol)) & mlngColHeadingRow)
            End If
        End If

        ' All row markers below the inserted row move down by one only when a variable was used.
        ' Otherwise the row is removed again.
        If FoundOne Then

            HeadingRow = HeadingRow + 1 'this is needed so 
            'that the original content in the HeadingRow of the grid now represents the Filter Variables 
            'on top of the now nicely displayed fancy col headings.
            DataStartRow = DataStartRow + 1
            HorizontalGroupByColumnValuesRow = HorizontalGroupByColumnValuesRow + 1
        Else


            mobjSheetTarget.Rows(lngFinalDistinctColHeadingRow).Delete()
            mobjRowGroupCoords.ShiftCoords(-1)

        End If

        For Each strThisRangeBatchAddress In objXLRangeBatcher.RangeBatchesList
            ' Blank batch addresses are skipped.
            If strThisRangeBatchAddress <> "" Then
                objThisXLRangeBatch = mobjSheetTarget.Range(strThisRangeBatchAddress)
                With objThisXLRangeBatch
                    .HorizontalAlignment = xlCenter
                    .MergeCells = True
                    RenderDisplayStyle(mobjWB, objThisXLRangeBatch, HeadingArea)
                End With
            End If
        Next

        mobjWB.Application.DisplayAlerts = blnOldDisplayAlerts
        mobjWB.Application.ScreenUpdating = blnOldScreenUpdating

    End Sub

End Class
