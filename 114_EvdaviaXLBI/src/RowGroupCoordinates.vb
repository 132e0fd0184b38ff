' Splits a sheet's data rows into bands of consecutive rows by outline level and keeps them in one
' list in row order. Every other view is computed from that list: per-level lists, the bands
' nested under a band, a tree of levels, and batches of range addresses. RefreshCoordinates must
' run first, because it fills the list. InsertRowBeforeCoord, AppendRow and the shift methods then
' change the list in place to follow row edits without a rescan. Whether subtotals sit below or
' above their detail rows decides which way nesting is searched.
Imports ALXLBISDK.XLBI
Imports System.Text

Public Class RowGroupCoordinates
    ''' <summary>
    ''' Ordered top to bottom, because RefreshCoordinates appends bands as it walks the rows
    ''' downward.
    ''' </summary>
    Private mlstCoords As New List(Of RowGroupCoordinate)
    Private mobjSheet As Object
    Private mlngDataStartRow As Long
    Private mlngDataEndRow As Long
    Private mblnSubtotalsAtBottom As Boolean
    Private mintMaxGroupingLevels As Short

    Public Sub New(sheet As Object, dataStartRow As Long, subtotalsAtBottom As Boolean, maxGroupingLevels As Integer)
        mlngDataStartRow = dataStartRow
        mobjSheet = sheet
        mblnSubtotalsAtBottom = subtotalsAtBottom
        mintMaxGroupingLevels = maxGroupingLevels
    End Sub

    Public Property DataStartRow As Long
        Get
            Return mlngDataStartRow
        End Get
        Set(value As Long)
            mlngDataStartRow = value
        End Set
    End Property

    ''' <summary>
    ''' The getter rescans the sheet on every read, so a value stored through the setter is
    ''' overwritten the next time the property is read.
    ''' </summary>
    Public Property DataEndRow As Long
        Get
            mlngDataEndRow = GetUsedRowsIncludingUnusedFirstRows(mobjSheet)
            Return mlngDataEndRow
        End Get
        Set(value As Long)
            mlngDataEndRow = value
        End Set
    End Property

    Public Sub RefreshCoordinates()
        Call RefreshCoordinates(GetUsedRowsIncludingUnusedFirstRows(mobjSheet))
    End Sub

    ''' <summary>
    ''' Walks rows from DataStartRow to endRow. A new band starts when the outline level changes, or
    ''' when it repeats at or below the maximum grouping level. Only runs of rows deeper than that
    ''' maximum merge into one band. Example, maximum 2 and levels 1,2,2,3,3,1: the bands are r1 L1,
    ''' r2 L2, r3 L2, r4-r5 L3 and r6 L1.
    ''' </summary>
    Public Sub RefreshCoordinates(endRow As Long)
        Dim lngCurrentRow As Long
        Dim objRow As Object
        Dim objCurrentCoordinate As RowGroupCoordinate = Nothing
        Dim lngCurrentRowLevel As Long
        Dim lngPreviousLevel As Long = -1

        ' Clearing first lets repeated refreshes replace the bands instead of adding duplicates.
        mlstCoords.Clear()

        objRow = mobjSheet.Rows
        For lngCurrentRow = Me.DataStartRow To endRow
            lngCurrentRowLevel = objRow(lngCurrentRow).OutlineLevel
            If lngCurrentRow = Me.DataStartRow Then
                objCurrentCoordinate = New RowGroupCoordinate
                objCurrentCoordinate.StartRow = lngCurrentRow
                objCurrentCoordinate.Level = lngCurrentRowLevel
            Else
                If lngCurrentRowLevel <> lngPreviousLevel Or (lngCurrentRowLevel = lngPreviousLevel And lngCurrentRowLevel <= mintMaxGroupingLevels) Then
                    ' The finished band already has its EndRow set on the previous pass, so it is
                    ' stored before the next band opens.
                    mlstCoords.Add(objCurrentCoordinate)
                    objCurrentCoordinate = New RowGroupCoordinate
                    objCurrentCoordinate.StartRow = lngCurrentRow
                    objCurrentCoordinate.Level = lngCurrentRowLevel
                End If
            End If

            objCurrentCoordinate.EndRow = lngCurrentRow
            lngPreviousLevel = lngCurrentRowLevel
        Next
        ' If endRow is before DataStartRow, the loop never runs, no band exists and the list stays
        ' empty.
        If objCurrentCoordinate IsNot Nothing Then
            mlstCoords.Add(objCurrentCoordinate)
        End If


    End Sub

    ''' <summary>
    ''' Children are only the inner bands exactly one level deeper. Deeper bands attach through the
    ''' recursion. The band itself is excluded because its level does not match, and a band that
    ''' skips a level never enters the tree.
    ''' </summary>
    Private Function BuildNode(coord As RowGroupCoordinate, parent As TreeNode(Of RowGroupCoordinate), tree As Tree(Of RowGroupCoordinate)) As TreeNode(Of RowGroupCoordinate)
        Dim objCurrentNode As New TreeNode(Of RowGroupCoordinate)(coord, parent, tree)
        For Each coordinate As RowGroupCoordinate In Me.CoordInnerCoordinateList(coord)
            If coordinate.Level = coord.Level + 1 Then
                objCurrentNode.Nodes.Add(BuildNode(coordinate, objCurrentNode, tree))
            End If
        Next
        Return objCurrentNode
    End Function

    Public ReadOnly Property DataCoordinateTree As Tree(Of RowGroupCoordinate)
        Get
            Dim objParentOrSiblingCoord As RowGroupCoordinate
            Dim colCurrentCoordinates As List(Of RowGroupCoordinate)
            Dim objDataCoordinateTree As New Tree(Of RowGroupCoordinate)
            ' Uses the default property, so the level-1 bands become the roots of the tree.
            colCurrentCoordinates = Me(1)
            For Each objParentOrSiblingCoord In colCurrentCoordinates
                objDataCoordinateTree.Nodes.Add(BuildNode(objParentOrSiblingCoord, Nothing, objDataCoordinateTree))
            Next
            Return objDataCoordinateTree
        End Get
    End Property

    Public ReadOnly Property CoordinateList As List(Of RowGroupCoordinate)
        Get
            Return mlstCoords
        End Get
    End Property

    Default Public ReadOnly Property LevelCoordinateList(level As Long) As List(Of RowGroupCoordinate)
        Get
            Dim colCoordinates As New List(Of RowGroupCoordinate)
            For Each objCoord As RowGroupCoordinate In CoordinateList
                If objCoord.Level = level Then
                    colCoordinates.Add(objCoord)
                End If
            Next
            Return colCoordinates
        End Get
    End Property

    ''' <summary>
    ''' Returns coord together with the bands nested inside it, in row order; coord must be in the
    ''' list. With subtotals on top, it scans forward until a band at the same or a shallower level.
    ''' With subtotals at the bottom, it scans backward and then reverses. Example, levels 1,2,2,1:
    ''' top mode gives bands 0-2 for band 0, and bottom mode gives bands 1-3 for band 3.
    ''' </summary>
    Public ReadOnly Property CoordInnerCoordinateList(coord As RowGroupCoordinate) As List(Of RowGroupCoordinate)
        Get
            Dim colInnerCoords As New List(Of RowGroupCoordinate)
            Dim objInnerCoord As RowGroupCoordinate = Nothing
            Dim colAllCoordinates As List(Of RowGroupCoordinate)
            Dim numRepetitionIndex As Integer

            colAllCoordinates = CoordinateList
            If Not mblnSubtotalsAtBottom Then
                numRepetitionIndex = colAllCoordinates.IndexOf(coord)
                'For X inner coordinates, loop X times by index and pick up the inner coordinate
                For numIndex As Integer = numRepetitionIndex To colAllCoordinates.Count - 1
                    If numIndex > colAllCoordinates.IndexOf(coord) AndAlso colAllCoordinates(numIndex).Level <= coord.Level Then
                        Exit For
                    End If
                    objInnerCoord = colAllCoordinates(numIndex)
                    colInnerCoords.Add(objInnerCoord)
                Next
            Else
                For numIndex As Integer = colAllCoordinates.IndexOf(coord) To 0 Step -1
                    If numIndex < colAllCoordinates.IndexOf(coord) AndAlso colAllCoordinates(numIndex).Level <= coord.Level Then
                        Exit For
                    End If
                    objInnerCoord = colAllCoordinates(numIndex)
                    colInnerCoords.Add(objInnerCoord)
                Next
                colInnerCoords.Reverse()
            End If

            Return colInnerCoords
        End Get
    End Property

    ''' <summary>
    ''' Builds "&lt;COL&gt;start:&lt;COL&gt;end" for each band at the level, joined by the
    ''' language's range separator and split into batches. colToken returns the placeholder text.
    ''' Example: bands 5-7 and 9-9 give one batch, "&lt;COL&gt;5:&lt;COL&gt;7", separator,
    ''' "&lt;COL&gt;9:&lt;COL&gt;9". If no band has that level, the result is an empty list.
    ''' </summary>
    Public Function GetLevelCoordinateColumnRangeAddressesBatchesWithCOLToken(level As Long, ByRef colToken As String) As List(Of String)
        GetLevelCoordinateColumnRangeAddressesBatchesWithCOLToken = New List(Of String)
        Dim colCoords As List(Of RowGroupCoordinate)
        Dim colCurrentBatch As New StringBuilder
        Dim objCurrentCoord As RowGroupCoordinate

        colCoords = LevelCoordinateList(level)
        For Each objCurrentCoord In colCoords
            ' The length is checked before appending, so a batch can exceed 200 characters by one
            ' address plus one separator.
            If colCurrentBatch.Length > 200 Then
                'Add node
                GetLevelCoordinateColumnRangeAddressesBatchesWithCOLToken.Add(colCurrentBatch.ToString)
                colCurrentBatch.Clear()
            End If
            If colCurrentBatch.ToString <> "" Then
                colCurrentBatch.Append(LanguageSpecifics.GetRangeSeparator)
            End If
            colCurrentBatch.Append("<COL>" & objCurrentCoord.StartRow & ":<COL>" & objCurrentCoord.EndRow)
        Next
        If colCurrentBatch.ToString <> "" Then
            GetLevelCoordinateColumnRangeAddressesBatchesWithCOLToken.Add(colCurrentBatch.ToString)
        End If
        colToken = "<COL>"
    End Function

    ''' <summary>
    ''' Inserts one sheet row at the band's first row and removes grouping from it if it came out
    ''' above level 1. It then records a one-row level-1 band at that row and returns it.
    ''' insertBeforeCoord must be in the list.
    ''' </summary>
    Public Function InsertRowBeforeCoord(insertBeforeCoord As RowGroupCoordinate) As RowGroupCoordinate
        Dim lngBeforeCoordIndex As Long
        Dim objNewCoord As RowGroupCoordinate
        Dim lngCoordIndex As Long

        InsertMultipleRows(mobjSheet.Rows(insertBeforeCoord.StartRow), 1)


        'Ungroup due to issue with first row incorrect group level
        If mobjSheet.Rows(insertBeforeCoord.StartRow).OutlineLevel > 1 Then
            mobjSheet.Rows(insertBeforeCoord.StartRow).Ungroup()
        End If


        objNewCoord = New RowGroupCoordinate
        objNewCoord.Level = 1
        objNewCoord.StartRow = insertBeforeCoord.StartRow
        objNewCoord.EndRow = objNewCoord.StartRow
        lngBeforeCoordIndex = mlstCoords.IndexOf(insertBeforeCoord)
        ' The shift runs before the new band is inserted, so the new band keeps its row while the
        ' target band and every later band move down one row.
        For lngCoordIndex = lngBeforeCoordIndex To mlstCoords.Count - 1
            mlstCoords(lngCoordIndex).StartRow += 1
            mlstCoords(lngCoordIndex).EndRow += 1
        Next
        mlstCoords.Insert(lngBeforeCoordIndex, objNewCoord)
        InsertRowBeforeCoord = objNewCoord

    End Function

    ''' <summary>
    ''' Moves bands only; the sheet and DataStartRow are left unchanged.
    ''' </summary>
    Public Sub ShiftCoords(shiftBy As Long)
        Dim objCoord As RowGroupCoordinate
        For Each objCoord In mlstCoords
            objCoord.StartRow += shiftBy
            objCoord.EndRow += shiftBy
        Next
    End Sub

    Public Sub ShiftCoordsAfterCoord(shiftBy As Long, afterCoord As RowGroupCoordinate)
        Dim numIndex As Long
        ' If afterCoord is not in the list, IndexOf gives -1, the start index becomes 0, and every
        ' band shifts.
        numIndex = mlstCoords.IndexOf(afterCoord) + 1
        For numCoordIndex As Long = numIndex To mlstCoords.Count - 1
            mlstCoords(numCoordIndex).StartRow += shiftBy
            mlstCoords(numCoordIndex).EndRow += shiftBy
        Next
    End Sub

    ''' <summary>
    ''' Changes the list only, not the sheet. The new level-1 band follows the last band, so a last
    ''' EndRow of 12 gives 13-13; with no bands, it starts at DataStartRow.
    ''' </summary>
    Public Function AppendRow() As RowGroupCoordinate
        Dim newCoord As New RowGroupCoordinate
        If CoordinateList.Count > 0 Then
            newCoord.Level = 1
            newCoord.StartRow = CoordinateList(CoordinateList.Count - 1).EndRow + 1
            newCoord.EndRow = newCoord.StartRow
        Else
            newCoord.Level = 1
            newCoord.StartRow = DataStartRow
            newCoord.EndRow = newCoord.StartRow
        End If

        mlstCoords.Add(newCoord)
        AppendRow = newCoord
    End Function

End Class
