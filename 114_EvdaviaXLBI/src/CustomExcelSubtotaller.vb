' Builds nested outline groups, with optional SUBTOTAL formulas, over a block of worksheet rows,
' grouping by a list of columns from outermost to innermost. The layout is first planned in memory
' without writing to the sheet: each data row gets a SortItem holding its target row, and each run
' of equal values at each level adds a SortItem for a label or total row, shifting later keys to
' make room. GetCoords splits each range into runs, so a deeper level only groups inside its
' parent's runs. The plan is written to a helper column past the used range, with new rows below
' the data, and a sheet sort on that column moves every row into place. The in-memory list is then
' sorted the same way and walked per level to group rows and write formulas before the helper
' column is deleted.
Option Explicit On

Imports System.Collections.Generic

Public Class CustomExcelSubtotaller

    ''' <summary>
    ''' Top puts each group's label and total row above its rows; Bottom puts it below them.
    ''' </summary>
    Public Enum SubtotalPosition
        Top = 1
        Bottom = 2
    End Enum

    ''' <summary>
    ''' Runs are found by comparing adjacent cells as strings, so rows sharing a value must already
    ''' be adjacent to form one group.
    ''' </summary>
    Public Sub Subtotal(ByVal workSheet As Object, ByVal startRow As Long, ByVal endRow As Long, ByVal groupByCols() As Long, ByVal subtotalPos As SubtotalPosition, Optional ByVal subtotalCols() As Long = Nothing)
        Dim subtotBeforeEnd As Boolean
        subtotBeforeEnd = (subtotalPos = SubtotalPosition.Bottom)
        Dim groupByColsC As Object
        Dim groupColField As Long
        Dim Coordutilstack() As Coord
        Dim endrowUtil As Long
        Dim startrowUtil As Long
        'Initialize
        Dim beginRow = startRow
        Dim lastRow = endRow
        'Outlining settings
        With workSheet.Outline
            .AutomaticStyles = False
            ' The summary-row side follows the chosen position, and automatic styles are off so
            ' grouping leaves formatting alone.
            If subtotBeforeEnd Then
                .SummaryRow = 1
            Else
                .SummaryRow = 0
            End If
            .SummaryColumn = -4152
        End With
        '--------------------------------------------------------------------------------

        groupByColsC = groupByCols
        ' The helper column is placed right after the used range's last column and is deleted at
        ' the end.
        groupColField = workSheet.UsedRange.Column + workSheet.UsedRange.Columns.Count


        '--- Outermost nesting is the whole range

        ReDim Coordutilstack(0)
        ' The root range covers the whole block; each group-by level replaces the list with the
        ' runs found inside the previous level's ranges.
        Coordutilstack(0) = New Coord
        Coordutilstack(0).Desc = "ROOT"
        Coordutilstack(0).StartRow = beginRow
        Coordutilstack(0).EndRow = lastRow

        'prepare Sort Keys
        Dim sortitem() As SortItem ' Record to sort
        Dim row As Long
        Dim col As Long
        Dim firstItem As Long
        firstItem = Coordutilstack(0).StartRow
        'create Sort Key array
        ReDim sortitem(Coordutilstack(0).EndRow)
        ' Data rows start with their own row as target; slots below startRow stay Nothing and are
        ' skipped by every later loop, which begin at firstItem.
        For row = Coordutilstack(0).StartRow To Coordutilstack(0).EndRow
            sortitem(row) = New SortItem
            sortitem(row).SortKey = row
        Next
        Dim sortitemCnt As Long ' Number of relevant records to sort
        ' Next free index: inserted rows are appended after EndRow, and those indexes become the
        ' sheet rows where they are first written, below the data.
        sortitemCnt = (Coordutilstack(0).EndRow + 1)
        '--------------------------------------------------------------------------------


        '--- GroupBy - this method is necessary that output is contained in one Col and array holds all the rows that need to be merged
        Dim desc As String
        Dim stackCnt As Long
        Dim groupbyLevel As Long
        Dim arrStackCnt As Long
        Dim stackPos As Long
        Dim prevRow As String
        ' Top mode only has to shift entries that existed before this level, since this level's
        ' new rows in earlier ranges already sit above the current row.
        stackPos = sortitemCnt - 1
        For groupbyLevel = LBound(groupByColsC) To UBound(groupByColsC)
            col = groupByColsC(groupbyLevel)
            For arrStackCnt = LBound(Coordutilstack) To UBound(Coordutilstack)
                With Coordutilstack(arrStackCnt)
                    ' The sentinel resets per range, so a range's first row always opens a group
                    ' even if it matches the last value of the neighbouring range.
                    prevRow = "<SOMEJUNK>"
                    startrowUtil = .StartRow
                    endrowUtil = .EndRow
                    If subtotBeforeEnd Then
                        ' Bottom mode scans upward, so each value change is met at the last row of
                        ' a run. Example: rows 2..4 holding A, A, B: row 4 adds a total at key 5;
                        ' row 3 adds one at key 4, pushing row 4 to 5 and the B total to 6.
                        For row = endrowUtil To startrowUtil Step -1
                            desc = workSheet.Cells(row, col).Value
                            If desc <> prevRow Then
                                ReDim Preserve sortitem(sortitemCnt)
                                sortitem(sortitemCnt) = New SortItem
                                sortitem(sortitemCnt).SortKey = sortitem(row).SortKey + 1
                                sortitem(sortitemCnt).Desc = desc
                                sortitem(sortitemCnt).ColNr = col
                                sortitem(sortitemCnt).Level = groupbyLevel + 1
                                ' This loop includes totals added earlier in this pass, because
                                ' those lie below the current row and must move down too.
                                For stackCnt = row + 1 To sortitemCnt - 1
                                    If sortitem(stackCnt).SortKey >= sortitem(sortitemCnt).SortKey Then
                                        sortitem(stackCnt).SortKey = sortitem(stackCnt).SortKey + 1
                                    End If
                                Next
                                sortitemCnt = sortitemCnt + 1
                            End If
                            prevRow = desc
                        Next
                    Else
                        ' Example: rows 2..4 holding A, A, B: row 2 inserts A at key 2 and rows
                        ' move to 3, 4, 5; row 4 (key 5) inserts B at 5 and moves to 6.
                        For row = startrowUtil To endrowUtil
                            desc = workSheet.Cells(row, col).Value
                            If desc <> prevRow Then
                                ReDim Preserve sortitem(sortitemCnt)
                                sortitem(sortitemCnt) = New SortItem
                                ' The label row takes the current row's key and the row itself
                                ' moves down by one.
                                sortitem(sortitemCnt).SortKey = sortitem(row).SortKey
                                sortitem(sortitemCnt).Desc = desc
                                sortitem(sortitemCnt).ColNr = col
                                sortitem(sortitemCnt).Level = groupbyLevel + 1
                                sortitem(row).SortKey = sortitem(row).SortKey + 1
                                For stackCnt = row + 1 To stackPos
                                    If sortitem(stackCnt).SortKey >= sortitem(sortitemCnt).SortKey Then
                                        sortitem(stackCnt).SortKey = sortitem(stackCnt).SortKey + 1
                                    End If
                                Next
                                sortitemCnt = sortitemCnt + 1
                            End If
                            prevRow = desc
                        Next
                    End If
                End With
            Next
            ' The next level scans each run of equal values in this column within each range of this level.
            Dim nextCoords As New List(Of Coord)
            For arrStackCnt = LBound(Coordutilstack) To UBound(Coordutilstack)
                ' Deeper levels split only within the current ranges, so identical values under
                ' different parents stay separate groups.
                nextCoords.AddRange(CType(GetCoords(workSheet, col, Coordutilstack(arrStackCnt).StartRow, Coordutilstack(arrStackCnt).EndRow), Coord()))
            Next
            Coordutilstack = nextCoords.ToArray()
            stackPos = sortitemCnt - 1
        Next
        '--------------------------------------------------------------------------------

        '--- Create groupby helper column
        For row = firstItem To UBound(sortitem)
            ' Row indexes in the plan are original sheet rows, since nothing was written during
            ' planning; inserted rows land below the data here.
            workSheet.Cells(row, groupColField).Value = sortitem(row).SortKey
            If sortitem(row).Desc <> "" Then
                ' The leading apostrophe stores the label as text. Data rows have no Desc, which
                ' compares equal to "" and skips them.
                workSheet.Cells(row, sortitem(row).ColNr).Value = "'" & sortitem(row).Desc
            End If
        Next
        '--------------------------------------------------------------------------------

        '--- sort by helper column - and relevant range (only required rows and cols) ---
        workSheet.Sort.SortFields.Clear()
        ' Sorting the block by the helper column moves each row, including the new ones, to the
        ' row named by its key.
        workSheet.Sort.SortFields.Add(Key:=workSheet.Range(GetXLCol(groupColField) & beginRow & ":" & GetXLCol(groupColField) & GetUsedRowsIncludingUnusedFirstRows(workSheet)), SortOn:=0, Order:=1, DataOption:=0)
        With workSheet.Sort
            .SetRange(workSheet.Range("A" & beginRow & ":" & GetXLCol(groupColField) & GetUsedRowsIncludingUnusedFirstRows(workSheet)))
            .Header = 2
            .MatchCase = False
            .Orientation = 1  'RowSorts
            .SortMethod = 1    '1 = xlPinYin  '2 = xlStroke
            .Apply()
        End With
        '--------------------------------------------------------------------------------

        ' Bubble sort by SortKey - note that for the last level last split is lost since it is at the end and therefore the entire list of sort keys sortitem() needs to be traversed
        Dim sorted As Boolean
        Dim bTemp As Object
        Dim compPos As Long
        compPos = UBound(sortitem)
        ' Each pass moves the largest remaining key to the end, so compPos shrinks by one;
        ' afterwards the list walks in the sheet's new row order.
        Do While Not sorted
            sorted = True
            For row = firstItem To compPos
                If row < compPos Then
                    If sortitem(row).SortKey > sortitem(row + 1).SortKey Then
                        ' Fields are swapped one by one because the objects themselves stay in
                        ' their slots.
                        bTemp = sortitem(row).SortKey
                        sortitem(row).SortKey = sortitem(row + 1).SortKey
                        sortitem(row + 1).SortKey = bTemp

                        bTemp = sortitem(row).ColNr
                        sortitem(row).ColNr = sortitem(row + 1).ColNr
                        sortitem(row + 1).ColNr = bTemp

                        bTemp = sortitem(row).Desc
                        sortitem(row).Desc = sortitem(row + 1).Desc
                        sortitem(row + 1).Desc = bTemp

                        bTemp = sortitem(row).Level
                        sortitem(row).Level = sortitem(row + 1).Level
                        sortitem(row + 1).Level = bTemp
                        sorted = False

                    End If
                End If
            Next
            compPos = compPos - 1
        Loop

        Dim SG_Start, SG_End As Long
        For groupbyLevel = LBound(groupByColsC) To UBound(groupByColsC)
            SG_Start = -1
            SG_End = -1
            If subtotBeforeEnd Then
                ' Walking upward, a total at this level closes the group found below it; data rows
                ' and deeper totals pull SG_Start up, while shallower totals change nothing.
                For row = UBound(sortitem) To firstItem Step -1
                    If sortitem(row).Level = groupbyLevel + 1 Then
                        If SG_Start <> -1 Then
                            ' Arithmetic binds before &, so with SG_Start 5 and SG_End 9 this
                            ' groups rows "5:8" and the total sits on row 9.
                            workSheet.Range(SG_Start & ":" & SG_End - 1).Group()
                            If Not subtotalCols Is Nothing Then
                                For Each subtotalCol As Long In subtotalCols
                                    ' SUBTOTAL skips cells that themselves hold SUBTOTAL, so inner
                                    ' totals inside the range are not counted twice.
                                    workSheet.Range(GetXLCol(subtotalCol) & SG_End).Formula = "=SUBTOTAL(9," & GetXLCol(subtotalCol) & SG_Start & ":" & GetXLCol(subtotalCol) & (SG_End - 1) & ")"
                                Next
                            End If
                        End If
                        SG_Start = sortitem(row).SortKey
                        SG_End = sortitem(row).SortKey
                    ElseIf sortitem(row).Level = 0 Or sortitem(row).Level > groupbyLevel + 1 Then
                        SG_Start = sortitem(row).SortKey
                    End If
                Next
                ' The last group found still needs grouping after the loop ends.
                If SG_Start <> -1 Then
                    workSheet.Range(SG_Start & ":" & SG_End - 1).Group()
                    If Not subtotalCols Is Nothing Then
                        For Each subtotalCol As Long In subtotalCols
                            workSheet.Range(GetXLCol(subtotalCol) & SG_End).Formula = "=SUBTOTAL(9," & GetXLCol(subtotalCol) & SG_Start & ":" & GetXLCol(subtotalCol) & (SG_End - 1) & ")"
                        Next
                    End If
                End If
            Else
                ' Walking downward, a label row at this level closes the previous group, and data
                ' rows and deeper labels push SG_End down.
                For row = firstItem To UBound(sortitem)
                    If sortitem(row).Level = groupbyLevel + 1 Then
                        If SG_Start <> -1 Then
                            ' With SG_Start 5 and SG_End 9, rows 6:9 are grouped under the label
                            ' on row 5, which also holds the formulas.
                            workSheet.Range(SG_Start + 1 & ":" & SG_End).Group()
                            If Not subtotalCols Is Nothing Then
                                For Each subtotalCol As Long In subtotalCols
                                    workSheet.Range(GetXLCol(subtotalCol) & SG_Start).Formula = "=SUBTOTAL(9," & GetXLCol(subtotalCol) & SG_Start + 1 & ":" & GetXLCol(subtotalCol) & SG_End & ")"
                                Next
                            End If
                        End If
                        SG_Start = sortitem(row).SortKey
                        SG_End = sortitem(row).SortKey
                    ElseIf sortitem(row).Level = 0 Or sortitem(row).Level > groupbyLevel + 1 Then
                        ' Shallower-level rows are ignored, so a group never reaches past the next
                        ' outer label.
                        SG_End = sortitem(row).SortKey
                    End If
                Next
                If SG_Start <> -1 Then
                    workSheet.Range(SG_Start + 1 & ":" & SG_End).Group()
                    If Not subtotalCols Is Nothing Then
                        For Each subtotalCol As Long In subtotalCols
                            workSheet.Range(GetXLCol(subtotalCol) & SG_Start).Formula = "=SUBTOTAL(9," & GetXLCol(subtotalCol) & SG_Start + 1 & ":" & GetXLCol(subtotalCol) & SG_End & ")"
                        Next
                    End If
                End If
            End If
        Next
        '--- delete helper column
        workSheet.Columns(groupColField).Delete()
        '--------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' A run of consecutive rows, in original row numbers, that share Desc in one column.
    ''' </summary>
    Private Class Coord
        Public Desc As String
        Public StartRow As Long
        Public EndRow As Long
    End Class

    ''' <summary>
    ''' Planning record for one target row: data rows keep Level 0 and no Desc; inserted rows carry
    ''' the label, its column and a 1-based level.
    ''' </summary>
    Private Class SortItem
        Public SortKey As Long
        Public Desc As String
        Public ColNr As Long
        Public Level As Long
    End Class

    ''' <summary>
    ''' Splits StartRow..EndRow into runs of consecutive equal string values in ColumnNr and returns
    ''' them in row order.
    ''' </summary>
    Private Function GetCoords(ByVal workSheet As Object, ByVal ColumnNr As Long, ByVal StartRow As Long, ByVal EndRow As Long)
        Dim Coordutil() As Coord
        Dim ExcludeVal, keyval As String
        Dim row As Long

        ' The sentinel makes the first row always open a new run.
        ExcludeVal = "<SOMEJUNK>"
        For row = StartRow To EndRow
            keyval = workSheet.Cells(row, ColumnNr).Value
            If keyval <> ExcludeVal Then
                If Coordutil Is Nothing Then
                    ReDim Coordutil(0)
                Else
                    ReDim Preserve Coordutil(UBound(Coordutil) + 1)
                End If
                Coordutil(UBound(Coordutil)) = New Coord
                Coordutil(UBound(Coordutil)).Desc = keyval
                Coordutil(UBound(Coordutil)).StartRow = row
                Coordutil(UBound(Coordutil)).EndRow = row
            Else
                ' Same value as the previous row: the current run grows to include this row.
                Coordutil(UBound(Coordutil)).EndRow = row
            End If
            ExcludeVal = keyval
        Next
        GetCoords = Coordutil
    End Function

End Class
