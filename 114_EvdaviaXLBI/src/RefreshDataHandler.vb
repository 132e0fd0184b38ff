#Region "Imports"

Imports ValmeVex.Data
Imports System.IO
Imports Evdavia.NET.Publishing
Imports Evdavia.NET.ReportingTrees
Imports Evdavia.NET.ReportTreeInterfaces

#End Region

''' <summary>
''' Class that handles when refresh data is clicked.
''' </summary>
''' <remarks></remarks>
Public Class RefreshDataHandler

#Region " Enums "

    Public Enum RefreshResultTypes
        DataUnchanged = 0
        DataChanged
    End Enum

#End Region

#Region " Structures "

    ''' <summary>
    ''' This pairs a staged node with the report node its rows are inserted under.
    ''' </summary>
    Private Structure NewAndExistingNodeMatch
        Public NewNode As TreeNode(Of RowGroupCoordinate)
        Public ReportNode As TreeNode(Of RowGroupCoordinate)
    End Structure

#End Region

#Region " Member Variables "

    Private mobjRepSheet As Object
    Private mlngReportDataStartRow As Long
    Private mlngReportDataEndRow As Long
    Private mlngNewDataStartRow As Long
    Private mlngNewDataEndRow As Long
    Private marrGroupByCols() As Long
    Private mblnSubtotalAtBottom As Boolean
    Private mlngFirstVisibleCol As Long
    Private mlngFirstMeasureCol As Long
    Private mlngLastCol As Long
    Private mlngOrigCalcMethod As Long
    Private mlstGroupByCols As List(Of Long)
    Private mobjRng_SourceID As Object
    Private mobjRng_ReportID As Object
    Private mobjRng_SourceMainGroupBy As Object
    Private mobjRng_DataStartRow As Object
    Private mobjRng_SourceFilterColumn As Object = Nothing
    Private mobjSourceSheet As Object = Nothing
    Private mlstDeletedIDS As New List(Of String)
    Private mobjRepDataCoords As RowGroupCoordinates
    Private mobjNewDataCoords As RowGroupCoordinates
    Private mRefreshResult As RefreshResultTypes

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets whether or not the Refresh Data process resulted in data changes in the report or not.  NOTE: This property is not valid
    ''' until after RefreshData() has been called.
    ''' </summary>
    Public ReadOnly Property RefreshResult() As RefreshResultTypes
        Get
            ' This stays DataUnchanged unless a block is inserted; RemoveDeletedData does not
            ' change it.
            Return mRefreshResult
        End Get
    End Property

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Gets a match in the report worksheet for a main group node that is in the new data, based on the grouping description being the same
    ''' and the row not already being used for a match.
    ''' </summary>
    Private Function GetRepMainGroupMatch(ByVal newDataMainGroupCoord As RowGroupCoordinate) As RowGroupCoordinate
        Dim strRepDesc As String
        Dim coordFound As RowGroupCoordinate = Nothing

        ' Get report name that matches
        With mobjRepSheet.Cells(newDataMainGroupCoord.StartRow, mlngFirstVisibleCol)
            strRepDesc = .Value
        End With

        ' Loop all report main groups
        For Each repCoord As RowGroupCoordinate In mobjRepDataCoords.LevelCoordinateList(1)
            With mobjRepSheet.Cells(repCoord.StartRow, mlngFirstVisibleCol)
                If .Value = strRepDesc Then
                    coordFound = repCoord
                    Exit For
                End If
            End With
        Next

        Return coordFound
    End Function

    ''' <summary>
    ''' Gets a list of all INNER descendant groups of a main group node in the new data.
    ''' </summary>
    Private Function GetNewDataMainGrpInnerGroups(ByVal newDataMainGroupCoord As RowGroupCoordinate) As List(Of RowGroupCoordinate)
        Dim lstNewInnerGroups As New List(Of RowGroupCoordinate)
        Dim lngStartIndex As Long

        ' This relies on CoordinateList being in sheet order, with each main group followed by its
        ' descendants, and the scan stops at the next level-1 entry. A coordinate not in the list
        ' gives IndexOf -1, so the scan starts at 0.
        lngStartIndex = mobjNewDataCoords.CoordinateList.IndexOf(newDataMainGroupCoord) + 1

        For x As Long = lngStartIndex To mobjNewDataCoords.CoordinateList.Count - 1
            With mobjNewDataCoords.CoordinateList(x)
                If .Level = 1 Then
                    ' Found the next node - go no farther
                    Exit For
                Else
                    lstNewInnerGroups.Add(CType(mobjNewDataCoords.CoordinateList(x), RowGroupCoordinate))
                End If
            End With
        Next

        Return lstNewInnerGroups
    End Function

    ''' <summary>
    ''' Gets a list of all INNER descendant groups of a main group node in the report.
    ''' </summary>
    Private Function GetRepDataMainGrpInnerGroups(ByVal repDataMainGroupCoord As RowGroupCoordinate) As List(Of RowGroupCoordinate)
        Dim lstNewInnerGroups As New List(Of RowGroupCoordinate)
        Dim lngStartIndex As Long

        ' This works the same way as the staged-data version, but over the report's coordinates.
        lngStartIndex = mobjRepDataCoords.CoordinateList.IndexOf(repDataMainGroupCoord) + 1

        For x As Long = lngStartIndex To mobjRepDataCoords.CoordinateList.Count - 1
            With mobjRepDataCoords.CoordinateList(x)
                If .Level = 1 Then
                    ' Found the next node - go no farther
                    Exit For
                Else
                    lstNewInnerGroups.Add(CType(mobjRepDataCoords.CoordinateList(x), RowGroupCoordinate))
                End If
            End With
        Next

        Return lstNewInnerGroups
    End Function

    ''' <summary>
    ''' Corrects the subtotal formulas in the new data group row that was just inserted into the report.
    ''' </summary>
    Private Sub FixSubtotals(ByVal coord As RowGroupCoordinate, ByVal extendRowsRefTo As String)
        Dim x As Long
        Dim y As Long
        Dim strFormula As String
        Dim strColLetter As String
        Dim lngColonPos As Long
        Dim strCurSumFormulaBeginning As String
        Dim strCurSumFormulaRefAfterColon As String

        With coord
            For y = mlngFirstMeasureCol To mlngLastCol

                strFormula = ""

                strColLetter = GetXLCol(CInt(y))

                ' Get current formula and parse it
                strFormula = mobjRepSheet.Cells(.StartRow, y).Formula
                ' This matches a SUM subtotal (function 9) over this column. Everything up to and
                ' including the colon is kept, and the row after it is replaced. Example:
                ' =SUBTOTAL(9,D12:D20) with extendRowsRefTo 25 becomes =SUBTOTAL(9,D12:D25).
                If strFormula Like "=*SUBTOTAL(9,*" & strColLetter & "*:" & strColLetter & "*)" Then
                    lngColonPos = InStr(strFormula, ":")
                    strCurSumFormulaBeginning = Mid(strFormula, 1, CInt(lngColonPos))
                    strCurSumFormulaRefAfterColon = Mid(strFormula, lngColonPos + 1)
                    strCurSumFormulaRefAfterColon = Replace(Replace(strCurSumFormulaRefAfterColon, strColLetter, ""), ")", "")

                    ' Replace reference after the colon
                    strFormula = strCurSumFormulaBeginning & strColLetter & extendRowsRefTo & ")"
                    mobjRepSheet.Cells(.StartRow, y).Formula = strFormula

                ElseIf strFormula Like "=*SUBTOTAL(9,*[#]REF[!])" Then
                    ' If there are subgroups, then there are subtotals above this row. We just need to fix the [#]REF error. We can find the range
                    ' above by finding the subtotal formula just above
                    If mobjRepDataCoords.CoordInnerCoordinateList(coord).Count > 0 Then
                        ' SUBTOTAL skips cells that hold SUBTOTAL results, so this range can span
                        ' the nested subgroup rows without double counting. Example: a header at
                        ' row 10 with extendRowsRefTo 25 gives =SUBTOTAL(9, D11:D25). Groups with
                        ' no inner groups keep the #REF! formula.
                        strFormula = "=SUBTOTAL(9, " & strColLetter & CStr(.StartRow + 1) & ":" & strColLetter & extendRowsRefTo & ")"
                        mobjRepSheet.Cells(.StartRow, y).Formula = strFormula
                    End If

                End If
            Next y
        End With
    End Sub

    ''' <summary>
    ''' Corrects borders and sort settings between group header rows inserted (we need different group header border settings in these rows).
    ''' </summary>
    Private Sub FixBordersAndResortData(ByVal coord As RowGroupCoordinate, ByVal extendRowsRefTo As String)
        Dim x As Long
        Dim lngTopParentLevel As Long
        Dim lngCurRow As Long
        Dim lngPrevRow As Long
        Dim strCurFormula As String
        Dim lngSubtotalBottomBorder As Integer
        Dim intDefaultBorder As Integer
        Dim c As Object
        Dim objSortKey As Object

        lngCurRow = CLng(extendRowsRefTo)
        lngPrevRow = extendRowsRefTo - 1

        ' Loop up the worksheet until a row of upper level header group is found
        lngTopParentLevel = mobjRepSheet.Rows(extendRowsRefTo).OutlineLevel

        ' The loop walks up from the last inserted row while the row above shares its outline
        ' level, so lngCurRow ends on the first row of that block. Example: rows 41 to 45 at level
        ' 3 under a level 2 row 40 leave lngCurRow at 41.
        Do While mobjRepSheet.Rows(lngPrevRow).OutlineLevel = lngTopParentLevel
            lngCurRow = lngCurRow - 1
            lngPrevRow = lngPrevRow - 1
        Loop

        ' Get the bottom border setting of the topmost subtotal row, so we can use it, which will match the other group header rows
        For x = mlngFirstMeasureCol To mlngLastCol
            c = mobjRepSheet.Range(mobjRepSheet.Cells(lngCurRow, x), mobjRepSheet.Cells(extendRowsRefTo, x))
            ' A column is styled only when the group header cell in it has a formula. If the block
            ' already has an outer edge, the first style found (top, then bottom, right, left) is
            ' copied to all four edges and inner horizontal lines are removed, so the block is
            ' framed as one box. Otherwise a continuous frame is drawn.
            strCurFormula = mobjRepSheet.Cells(coord.StartRow, x).Formula

            If Not String.IsNullOrEmpty(strCurFormula) AndAlso (c.Borders(xlEdgeTop).LineStyle <> xlLineStyleNone Or
                                                               c.Borders(xlEdgeBottom).LineStyle <> xlLineStyleNone Or
                                                               c.Borders(xlEdgeLeft).LineStyle <> xlLineStyleNone Or
                                                               c.Borders(xlEdgeRight).LineStyle <> xlLineStyleNone) Then
                ' Apply the existing border of the range to all its edges
                If c.Borders(xlEdgeTop).LineStyle <> xlLineStyleNone Then
                    lngSubtotalBottomBorder = c.Borders(xlEdgeTop).LineStyle
                ElseIf c.Borders(xlEdgeBottom).LineStyle <> xlLineStyleNone Then
                    lngSubtotalBottomBorder = c.Borders(xlEdgeBottom).LineStyle
                ElseIf c.Borders(xlEdgeRight).LineStyle <> xlLineStyleNone Then
                    lngSubtotalBottomBorder = c.Borders(xlEdgeRight).LineStyle
                ElseIf c.Borders(xlEdgeLeft).LineStyle <> xlLineStyleNone Then
                    lngSubtotalBottomBorder = c.Borders(xlEdgeLeft).LineStyle
                End If

                With c
                    .Borders(xlInsideHorizontal).LineStyle = xlLineStyleNone
                    .Borders(xlEdgeTop).LineStyle = lngSubtotalBottomBorder
                    .Borders(xlEdgeBottom).LineStyle = lngSubtotalBottomBorder
                    .Borders(xlEdgeLeft).LineStyle = lngSubtotalBottomBorder
                    .Borders(xlEdgeRight).LineStyle = lngSubtotalBottomBorder
                End With
            ElseIf Not String.IsNullOrEmpty(strCurFormula) Then
                'Put the default border (xlContinuous)
                intDefaultBorder = xlContinuous
                With c
                    .Borders(xlEdgeTop).LineStyle = intDefaultBorder
                    .Borders(xlEdgeBottom).LineStyle = intDefaultBorder
                    .Borders(xlEdgeLeft).LineStyle = intDefaultBorder
                    .Borders(xlEdgeRight).LineStyle = intDefaultBorder
                End With
            End If
        Next x

        ' Get the ID column range of the group to sort on
        Dim lngIDCol As Long = mobjRng_ReportID.Column
        ' The key starts one row below the group header, so the header's own ID cell is not part
        ' of it.
        objSortKey = mobjRepSheet.Range(mobjRepSheet.Cells(coord.StartRow + 1, lngIDCol), mobjRepSheet.Cells(extendRowsRefTo, lngIDCol))

        ' Sort
        mobjRepSheet.Sort.SortFields.Clear()
        ' Sort fields are cleared just above because the sheet's Sort object keeps fields from
        ' earlier sorts, and stale keys would apply too. Rows lngCurRow to extendRowsRefTo are
        ' ordered ascending by ID.
        mobjRepSheet.Sort.SortFields.Add(Key:=objSortKey, SortOn:=0, Order:=1, DataOption:=0)
        With mobjRepSheet.Sort
            .SetRange(mobjRepSheet.Range(lngCurRow & ":" & extendRowsRefTo))
            .Header = 0
            .MatchCase = False
            .Orientation = 1
            .SortMethod = 1
            .Apply()
        End With
    End Sub

    ''' <summary>
    ''' Inserts the new data rows, sets the signs for those rows, and sets up the new outlines setting the hierarchical structure
    ''' of nodes in the report.
    ''' </summary>
    Private Sub InsertNewRowsIntoRepRows(ByVal repNodeGroupToInsertAt As TreeNode(Of RowGroupCoordinate), _
                                         ByVal newNodeGroupToInsertFrom As TreeNode(Of RowGroupCoordinate), _
                                         ByVal signControlValue As Long, _
                                         ByVal newSubGroup As Boolean)
        Dim lngSignControlValue As Long
        Dim repCoordToInsertAt As RowGroupCoordinate
        Dim newCoordToInsertFrom As RowGroupCoordinate
        Dim repBoundary As RowGroupCoordinate
        Dim newBoundary As RowGroupCoordinate
        Dim newFirstChildCoord As RowGroupCoordinate
        Dim lngSignControlColumn As Long
        Dim lngRows As Long
        Dim lngExtendRefTo As Long
        Dim lngModifier As Long
        Dim objParentNode As Object

        repCoordToInsertAt = repNodeGroupToInsertAt.Value
        newCoordToInsertFrom = newNodeGroupToInsertFrom.Value
        lngSignControlColumn = mobjRepSheet.Range(RenderColumns.SIGNCONTROL_NAMED_RANGE).Column

        Dim newNodes As List(Of RowGroupCoordinate) = mobjNewDataCoords.CoordInnerCoordinateList(newCoordToInsertFrom)
        Dim repNodes As List(Of RowGroupCoordinate) = mobjRepDataCoords.CoordInnerCoordinateList(repCoordToInsertAt)

        If newSubGroup Then
            newNodes.Insert(0, newCoordToInsertFrom)
        End If

        ' We will need the start row of the first child of the new data group and the end row of the last child of the new data group
        newBoundary = newNodes(1)
        ' The copied span runs from the StartRow of entry 1 to the EndRow of the last entry, so
        ' the list needs at least two entries. Despite its name, newFirstChildCoord is the last
        ' entry. repNodes must not be empty, because the block goes in below its last entry's
        ' EndRow.
        newFirstChildCoord = newNodes(newNodes.Count - 1)
        ' We will need the end row of the last child of the report group so we know where to put the new data rows
        repBoundary = repNodes(repNodes.Count - 1)

        ' Every staged row gets the value before the copy, so the inserted rows carry it into the
        ' report.
        For i As Long = newBoundary.StartRow To newFirstChildCoord.EndRow
            With mobjRepSheet.Cells(i, lngSignControlColumn)
                'Set the value of the temporary control
                .Value = signControlValue
            End With
        Next i

        ' Copy the new data rows
        mobjRepSheet.Range(newBoundary.StartRow & ":" & newFirstChildCoord.EndRow).Copy()

        ' Select the row below the last child of the report group
        mobjRepSheet.Rows(repBoundary.EndRow + 1).Select()

        ' Get the last row of the inserted rows
        lngExtendRefTo = CLng(repBoundary.EndRow + (newFirstChildCoord.EndRow - newBoundary.StartRow + 1))

        ' The selection is a whole row, so the copied block goes in above it and every row below
        ' moves down by n, the row count of the copied span. Example: staged rows 120 to 124 (n =
        ' 5) placed after a report group ending at row 40 fill rows 41 to 45, and lngExtendRefTo
        ' is 45. The staged block and the report groups after this one then have their coordinates
        ' shifted by n so they stay on their rows. Rows added just below a group's last row lie
        ' outside its SUBTOTAL references, which Excel does not stretch, so FixSubtotals rewrites
        ' them.
        mobjRepSheet.Application.Selection.Insert(Shift:=-4162)

        ' Increase the end row of all newData groups shifted by the number of rows inserted
        mobjNewDataCoords.ShiftCoords(newFirstChildCoord.EndRow - newBoundary.StartRow + 1)

        ' Increase the end row of all child groups shifted by the number of rows inserted
        mobjRepDataCoords.ShiftCoordsAfterCoord(newFirstChildCoord.EndRow - newBoundary.StartRow + 1, repCoordToInsertAt)

        ' Fix Subtotals
        FixSubtotals(repCoordToInsertAt, CStr(lngExtendRefTo))

        ' Fix borders and re sort items
        FixBordersAndResortData(repCoordToInsertAt, CStr(lngExtendRefTo))

        objParentNode = repNodeGroupToInsertAt.Parent
        If Not objParentNode Is Nothing Then
            Dim bolAddedToTop As Boolean = False
            ' Check whether the group is the last child of its parent
            If objParentNode.Nodes.Count > 0 Then
                Dim objLastChild As TreeNode(Of RowGroupCoordinate) = objParentNode.Nodes(objParentNode.Nodes.Count - 1)
                If repNodeGroupToInsertAt Is objLastChild Then
                    bolAddedToTop = True
                End If
            End If

            ' Excel widens a reference only when rows go in inside the referenced span. When this
            ' group is its parent's last child, the new rows land just below every ancestor's
            ' span, so each ancestor's SUBTOTAL and border frame is extended up the chain. When it
            ' is not the last child, the rows are inside the ancestors' spans and Excel's own
            ' adjustment covers them.
            If bolAddedToTop Then
                While Not objParentNode Is Nothing
                    ' Fix the subtotals of the parent group
                    FixSubtotals(CType(objParentNode.Value, RowGroupCoordinate), CStr(lngExtendRefTo))
                    ' Set back the borders
                    FixBordersAndResortData(CType(objParentNode.Value, RowGroupCoordinate), CStr(lngExtendRefTo))
                    objParentNode = objParentNode.Parent
                End While
            End If
        End If

        ' Sum the new number of rows inserted
        mlngNewDataEndRow += newFirstChildCoord.EndRow - newBoundary.StartRow + 1
        ' The staging block sits below the report, so the insertion pushed it down by n. Its
        ' bounds and the report end move by the same count so the final delete still hits the
        ' staged rows.
        mlngNewDataStartRow += newFirstChildCoord.EndRow - newBoundary.StartRow + 1
        mlngReportDataEndRow += newFirstChildCoord.EndRow - newBoundary.StartRow + 1

        ' Set the new end row of the parent group
        repCoordToInsertAt.EndRow += newFirstChildCoord.EndRow - newBoundary.StartRow + 1

    End Sub

    ''' <summary>
    ''' Fills in the grouping descriptions in the new data rows (which currently only have the ID values at this point).
    ''' </summary>
    Private Sub FillInNewDataGroupingLevelDescriptions()
        ' Each staged header row's text is read from the group-by column of its level, so level 1
        ' uses the first group-by column. The text is written into the first visible column with a
        ' leading apostrophe so Excel keeps it as text, and then it is cleared from the group-by
        ' column. Levels deeper than the group-by count are skipped.
        Dim x As Long
        Dim y As Long
        Dim strClassification As String
        Dim lngLevel As Long

        ' Place the corresponding classification in each row 
        For Each newDataCoord As RowGroupCoordinate In mobjNewDataCoords.CoordinateList

            ' Making sure the level does not exceed the group by level, just in case there is any trailing value in the grouping
            If newDataCoord.Level <= marrGroupByCols.Length Then

                ' Classification from report
                strClassification = mobjRepSheet.Cells(newDataCoord.StartRow, marrGroupByCols(newDataCoord.Level - 1)).Value
                'SONAR-20214 pad the string so values don't round
                mobjRepSheet.Cells(newDataCoord.StartRow, mlngFirstVisibleCol).Value = "'" _
                & RDAExcelReportRenderer.GetGroupingDescIndented(strClassification, newDataCoord.Level)

                ' Remove old text
                mobjRepSheet.Cells(newDataCoord.StartRow, marrGroupByCols(newDataCoord.Level - 1)).Value = ""
            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns the grouping description of the given grouping row.
    ''' </summary>
    Private Function GetGroupingDesc(ByVal coord As RowGroupCoordinate) As String
        Return CStr(mobjRepSheet.Cells(coord.StartRow, mlngFirstVisibleCol).Value)
    End Function

    ''' <summary>
    ''' Sets the ID property of the nodes of the given node tree to the grouping description path, with the given prefix.
    ''' </summary>
    Private Sub SetTreeViewNodesText(ByVal nod As TreeNode(Of RowGroupCoordinate), ByVal textPrefix As String)
        Dim strText As String

        ' IDs are the description path joined by "|". Example: North above Retail gives
        ' North|Retail. Matching staged nodes to report nodes depends on these paths being equal.
        strText = GetGroupingDesc(nod.Value)

        ' Setting the text in the node
        nod.ID = textPrefix & strText

        For Each objNode As TreeNode(Of RowGroupCoordinate) In nod.Nodes
            SetTreeViewNodesText(objNode, nod.ID & "|")
        Next
    End Sub

    ''' <summary>
    ''' This walks to the top-level ancestor and reads row StartRow of the XLG_SC range. Every
    ''' insertion under one main group therefore uses the same value, and an empty cell gives 0.
    ''' </summary>
    Private Function GetSignControlValue(reportNod As TreeNode(Of RowGroupCoordinate)) As Object
        Dim theNode As TreeNode(Of RowGroupCoordinate) = reportNod
        Dim signControlValue As Object
        Dim currentRow As RowGroupCoordinate

        While theNode.Parent IsNot Nothing
            theNode = theNode.Parent
        End While
        currentRow = theNode.Value

        signControlValue = CLng(mobjRepSheet.Range(RenderColumns.SIGNCONTROL_NAMED_RANGE).Cells(currentRow.StartRow, 1).Value)
        Return signControlValue
    End Function

    ''' <summary>
    ''' Finds matches for "first level" groups in new data versus report data and inserts the new data rows within the existing "first level" data groups.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InsertDataRowsForExisting1stLevelGroups(Optional ByVal deleteNewGroups As Boolean = False)
        Dim objNewDataTree As Tree(Of RowGroupCoordinate)
        Dim objReportDataTree As Tree(Of RowGroupCoordinate)
        Dim lstNewNods As List(Of TreeNode(Of RowGroupCoordinate))
        Dim lstCurNod As List(Of TreeNode(Of RowGroupCoordinate))
        Dim lstNewAndExistingNodeMatches As New List(Of NewAndExistingNodeMatch)
        Dim blnFoundMatch As Boolean = False
        Dim lstCurrentNodeMatches As New List(Of NewAndExistingNodeMatch)
        Dim lstNodesToInsert As New List(Of TreeNode(Of RowGroupCoordinate))
        Dim nodeToInsertAt As TreeNode(Of RowGroupCoordinate)
        Dim mainGroupCoord As RowGroupCoordinate

        ' Fill in description text first in the new data, since we will need these when inserting new rows into the report
        ' (e.g. a new child in a just added new parent group 1 would not have a match unless the new parent group had a unique identifier in the contents,
        ' which is versus the purpose of adding new data info. So rather, to add a new parent group's child to the report wtih insert of rows, we just
        ' insert the new child level node data underneath the new parent group in the report after we have inserted the new parent group in the report.
        ' The most accurate way to match to get rid of mismatches is then to match on the description column)
        FillInNewDataGroupingLevelDescriptions()

        objReportDataTree = mobjRepDataCoords.DataCoordinateTree
        objNewDataTree = mobjNewDataCoords.DataCoordinateTree

        ' Setting the text to the nodes
        For Each mainGroupCoordNode As TreeNode(Of RowGroupCoordinate) In objReportDataTree.Nodes
            SetTreeViewNodesText(mainGroupCoordNode, "")
        Next

        For Each mainGroupCoordNode As TreeNode(Of RowGroupCoordinate) In objNewDataTree.Nodes
            SetTreeViewNodesText(mainGroupCoordNode, "")
        Next

        ' lstNewNods holds the report's nodes and lstCurNod the staged ones. Both trees are
        ' flattened, so matches are found at any depth by comparing the full description path.
        lstNewNods = objReportDataTree.NodesToList()
        lstCurNod = objNewDataTree.NodesToList()

        ' Find matching text to other nodes and add them to the list
        For Each newNode As TreeNode(Of RowGroupCoordinate) In lstCurNod
            Dim foundMatch As Boolean = False

            ' Main groups are not matched when the report has subgroups
            If Not (newNode.NodeLevel = 1 And marrGroupByCols.Length > 1) Then
                For Each repNode As TreeNode(Of RowGroupCoordinate) In lstNewNods

                    ' If paths repeat, a staged node can match more than one report node, and each
                    ' match is kept.
                    If newNode.ID = repNode.ID Then
                        'We have found a group with a match
                        Dim newNodeMatch As NewAndExistingNodeMatch
                        newNodeMatch = New NewAndExistingNodeMatch
                        newNodeMatch.NewNode = newNode
                        newNodeMatch.ReportNode = repNode
                        lstNewAndExistingNodeMatches.Add(newNodeMatch)

                        foundMatch = True
                    End If
                Next

                'If the new group is likely to be a subgroup of an existing node 
                If (foundMatch = False) AndAlso (((marrGroupByCols.Length = 3) And (newNode.NodeLevel > 1) And (newNode.NodeLevel < marrGroupByCols.Length)) Or ((marrGroupByCols.Length = 2) And (newNode.NodeLevel > 1) And (newNode.NodeLevel <= marrGroupByCols.Length))) Then
                    ' Unmatched nodes become new-subgroup candidates only at level 2, and only for
                    ' two or three group-bys; other counts never queue one. A candidate is dropped
                    ' when any ancestor is already queued, since that ancestor's block already
                    ' carries its rows.
                    Dim isSubgroup As Boolean = True

                    For Each newlyInsertedNode As TreeNode(Of RowGroupCoordinate) In lstNodesToInsert
                        'Check if we test the parent
                        Dim test As TreeNode(Of RowGroupCoordinate) = newNode.Parent

                        While test IsNot Nothing
                            'We check with go back references
                            If test Is newlyInsertedNode Then
                                isSubgroup = False
                            End If
                            test = test.Parent
                        End While
                    Next

                    If isSubgroup Then
                        lstNodesToInsert.Add(newNode)
                    End If


                End If
            End If


        Next

        ' Remove any match which has a child match too
        While blnFoundMatch = False
            Dim blnFoundChildToRemove As Boolean = False
            Dim nodeToRemove As NewAndExistingNodeMatch
            nodeToRemove = New NewAndExistingNodeMatch

            ' Set the init sate
            blnFoundMatch = True

            ' Only the deepest matches are kept. A match whose report node is the direct parent of
            ' another match's report node is removed, one per pass, until a pass finds none.
            ' Without this, the same rows would be inserted once under the parent and again under
            ' the child.
            For Each testNode As NewAndExistingNodeMatch In lstNewAndExistingNodeMatches

                For Each testChildNode As NewAndExistingNodeMatch In lstNewAndExistingNodeMatches
                    If testChildNode.ReportNode.NodeLevel > testNode.ReportNode.NodeLevel AndAlso testChildNode.ReportNode.Parent Is testNode.ReportNode Then
                        blnFoundChildToRemove = True
                        nodeToRemove = testNode
                        blnFoundMatch = False
                        Exit For
                    End If
                Next

                If blnFoundChildToRemove Then
                    Exit For
                End If

            Next

            ' Remove the node found
            If blnFoundChildToRemove Then
                ' The removal waits until both For Each loops have exited, because changing a List
                ' while enumerating it raises. The outer While then starts the scan again.
                lstNewAndExistingNodeMatches.Remove(nodeToRemove)
            End If

        End While

        ' Insert the existing rows into reports
        For Each objNewAndExistingNodeMatch As NewAndExistingNodeMatch In lstNewAndExistingNodeMatches

            ' This is set before each insertion, so RefreshResult changes only when at least one
            ' block was inserted.
            Me.mRefreshResult = RefreshResultTypes.DataChanged

            InsertNewRowsIntoRepRows(objNewAndExistingNodeMatch.ReportNode, objNewAndExistingNodeMatch.NewNode, GetSignControlValue(objNewAndExistingNodeMatch.ReportNode), False)
        Next

        ' Then insert the new subgroups under their parent group in the report
        For Each nodeToInsert As TreeNode(Of RowGroupCoordinate) In lstNodesToInsert

            nodeToInsertAt = Nothing

            ' The report node whose path equals the staged parent's path is the insertion point;
            ' if several match, the last one wins.
            For Each currentNodeToInsertAt As TreeNode(Of RowGroupCoordinate) In lstNewNods
                If currentNodeToInsertAt.ID = nodeToInsert.Parent.ID Then
                    nodeToInsertAt = currentNodeToInsertAt
                End If
            Next

            Me.mRefreshResult = RefreshResultTypes.DataChanged
            InsertNewRowsIntoRepRows(nodeToInsertAt, nodeToInsert, GetSignControlValue(nodeToInsertAt), True)

        Next

        ' The staged block, shifted down by every insertion, is removed whole, and staged rows
        ' that found no match go with it.
        mobjRepSheet.Range(CStr(mlngNewDataStartRow) & ":" & CStr(mlngNewDataEndRow)).EntireRow.Delete()
    End Sub

    ''' <summary>
    ''' Gets the worksheet info from the report.
    ''' </summary>
    Private Sub GetWSInfo()
        Dim x As Integer
        Dim lngNumRows As Long
        Dim lngttlcols As Long
        Dim obj As Object
        Dim tst As Object

        ' Get the group bys

        mlstGroupByCols = New List(Of Long)
        ' Names from XLGENIE_GROUPBY1 upward are read until the first missing one raises. The
        ' swallowed error ends the list, so a gap cuts off later levels, and at most 20 are read.
        Try
            For x = 1 To 20
                tst = mobjRepSheet.Names(String.Format("XLGENIE_GROUPBY{0}", x)).RefersToRange
                mlstGroupByCols.Add(tst.Column)
            Next x
        Catch ex As Exception
        End Try

        ' Get the source ID column
        ' The column could be hidden so we need to look at all the rows
        tst = mobjRepSheet.Names("XLGENIE_SOURCE_ID_COL").RefersToRange
        obj = tst.Worksheet()
        mobjSourceSheet = obj
        lngNumRows = GetUsedRowsIncludingUnusedFirstRows(obj)
        lngttlcols = tst.Column
        ' Source data is read from row 2, below the header, down to the sheet's last used row.
        mobjRng_SourceID = obj.Range(GetXLCol(lngttlcols) & "2:" & GetXLCol(lngttlcols) & lngNumRows)

        Dim lngSourceMainGroupByCol As Long = mobjRepSheet.Names("XLGENIE_SOURCE_MAINGROUPBY_COL").RefersToRange.Column
        mobjRng_SourceMainGroupBy = obj.Range(GetXLCol(lngSourceMainGroupByCol) & "2:" & GetXLCol(lngSourceMainGroupByCol) & lngNumRows)

        Try
            tst = mobjRepSheet.Names("XLGENIE_SOURCE_FILTER_COL").RefersToRange
            obj = tst.Worksheet()
            ' When the optional filter name exists, its sheet replaces mobjSourceSheet, which
            ' RefreshData later passes on.
            mobjSourceSheet = obj
            lngNumRows = GetUsedRowsIncludingUnusedFirstRows(obj)
            lngttlcols = tst.Column
            mobjRng_SourceFilterColumn = obj.Range(GetXLCol(lngttlcols) & "2:" & GetXLCol(lngttlcols) & lngNumRows)
        Catch ex As Exception
            'An exception is raised if the name does not exists
        End Try
        ' Get the report id column
        ' Get the last filled row of the main report tab
        ' TFS 16591:
        tst = mobjRepSheet.Names(RenderColumns.GENIEIDHIDDENCOL_NAMEDRANGE).RefersToRange
        lngNumRows = GetUsedRowsIncludingUnusedFirstRows(mobjRepSheet)
        lngttlcols = tst.Column
        mobjRng_DataStartRow = mobjRepSheet.Names("XLGENIE_DATASTART_ROW").RefersToRange

        mobjRng_ReportID = mobjRepSheet.Range(GetXLCol(lngttlcols) & mobjRng_DataStartRow.Row & _
            ":" & GetXLCol(lngttlcols) & lngNumRows)

        ' Get the row the report will start/end at
        mlngReportDataStartRow = mobjRng_DataStartRow.Row
        mlngReportDataEndRow = GetUsedRowsIncludingUnusedFirstRows(mobjRepSheet) + 1
        marrGroupByCols = mlstGroupByCols.ToArray()

        ' Get the first visible and first measure columns
        mlngFirstVisibleCol = mobjRepSheet.Names("XLGENIE_FIRST_VISIBLE_COL").RefersToRange.Column
        mlngFirstMeasureCol = mobjRepSheet.Names("XLGENIE_FIRST_MEASURE_COL").RefersToRange.Column
        ' This is a column count used as the last column index; the two agree when the used range
        ' begins in column A.
        mlngLastCol = mobjRepSheet.UsedRange.Columns.Count
        ' The report's group tree is rebuilt on every call, so calling GetWSInfo again after rows
        ' move brings positions up to date.
        mobjRepDataCoords = New RowGroupCoordinates(mobjRepSheet, mlngReportDataStartRow, CBool(0), marrGroupByCols.Length)
        mobjRepDataCoords.RefreshCoordinates(mlngReportDataEndRow)
    End Sub

#End Region

    Public Sub RefreshData()
        ' Whatever sheet is active now is reselected in Finally, even after an early exit or an
        ' error.
        Dim lngRptSheetIndex As Object = mobjRepSheet.Parent.ActiveSheet
        Dim objColumnMatchRule As ColumnSet
        ' The report is selected first because the Select and Paste calls in GetNewData act on the
        ' active sheet.
        Try
            ' Select the report work sheet
            mobjRepSheet.Select()

            ' Set the indicator that no data changes have been found yet since refresh
            mRefreshResult = RefreshResultTypes.DataUnchanged

            ' Check valid worksheet
            If Not IsValidGenieWorksheet(mobjRepSheet) Then Exit Sub


            ' Get the worksheet info
            GetWSInfo()
            ' Get new and deleted data
            If GetNewData() Then
                ' This is built only after staging, because the staged rows and their subtotal
                ' rows must exist before their groups can be scanned.
                mobjNewDataCoords = New RowGroupCoordinates(mobjRepSheet, mlngNewDataStartRow, CBool(0), marrGroupByCols.Length)
                ' Scan for the new groups in the new data
                mobjNewDataCoords.RefreshCoordinates()
                ' Set calculation off to speed up
                mobjRepSheet.Application.Calculation = xlCalculationManual
                ' Insert the data rows and new groups
                InsertDataRowsForExisting1stLevelGroups()

            End If
            ' This runs whether or not new rows were found, so the global named-range variables
            ' are refreshed on every call.
            objColumnMatchRule = New ColumnSet(mobjRepSheet.Parent, CStr(mobjSourceSheet.Name))
            SetUpGlobalNamedRangeReportVariables(mobjRepSheet.Parent, objColumnMatchRule, mobjSourceSheet)

        Catch ex As Exception
            Throw ex
        Finally
            If Not mobjRepSheet Is Nothing Then

                ' This also runs after an early exit, recalculating the report and restoring the
                ' calculation mode captured in the constructor.
                mobjRepSheet.Calculate()
                mobjRepSheet.Application.Calculation = mlngOrigCalcMethod
            End If
            lngRptSheetIndex.Select()
        End Try
    End Sub

#Region "New Code"

    Private Function GetDeletedIDs()
        Dim x As Long
        Dim y As Long
        Dim blnRepIDFound As Boolean = False
        Dim blnLeaseIDFound As Boolean = False
        Dim blnOK As Boolean = True

        ' Get the workshet info
        GetWSInfo()

        Dim objRepIDSet As Object = mobjRng_ReportID.Value
        Dim objMasterIDSet As Object = mobjRng_SourceID.Value


        ' Loop to find all report ids that are not in the source data anymore
        For x = LBound(objRepIDSet) + 1 To UBound(objRepIDSet)
            ' The first report element, the data start row, is never checked. Blank report cells
            ' are skipped, so only non-empty IDs found nowhere in the source are listed.
            blnRepIDFound = False
            For y = LBound(objMasterIDSet) To UBound(objMasterIDSet)
                If Not objRepIDSet(x, 1) Is Nothing AndAlso CStr(objRepIDSet(x, 1)) <> "" Then
                    If CStr(objRepIDSet(x, 1)) = CStr(objMasterIDSet(y, 1)) Then
                        blnRepIDFound = True
                        Exit For
                    End If
                End If
            Next y

            ' Flag the rows that are not in the report anymore
            ' SONAR-21082 must catch null entries
            If Not blnRepIDFound AndAlso Not objRepIDSet(x, 1) Is Nothing AndAlso CStr(objRepIDSet(x, 1)) <> "" Then
                mlstDeletedIDS.Add(CStr(objRepIDSet(x, 1)))
            End If

        Next x
        Return blnOK
    End Function

    Private Function GetNewData()
        Dim _
            lngRange,
            i,
            x,
            y As Long
        Dim objRepIDSet As Object
        Dim objMasterIDSet As Object
        Dim obj As Object = Nothing
        Dim blnIDFound As Boolean = False
        Dim lstNewIDs As New List(Of String)
        Dim blnValueFound As Boolean = False
        Dim lngLastRow As Long
        Dim lngCurInsRow As Long
        Dim lngFirstInsRow As Long
        Dim lngNewDataRowsAdded As Long
        Dim arrselectedFilterValues() As String
        Dim mlstSelectedFilterValues As New List(Of String)
        Dim blnFoundValue As Boolean = False
        Dim objSourceSheetFilterColumn As Object = Nothing
        Dim objSourceSheetMainGrpByColumn As Object = Nothing
        Dim blnOK As Boolean = True

        ' -4105 is xlCalculationAutomatic, so the pasted template formulas and the added subtotals
        ' compute while staging. RefreshData switches to manual only after this returns.
        mobjRepSheet.Application.Calculation = xlCalculationAutomatic

        ' Previously, the data row was determined by the empty rows
        ' I changed it with this piece of code to go with the assumption
        ' that every release that adds new columns to the data row template
        ' will have one blank row at the end of it.
        Dim intDataRowTemplate As Long = CLng(mobjRepSheet.Names("XLGENIE_DATAROW_TEMPLATE_ROW").RefersToRange.Row)

        Dim sheet As New ReportSheetInfo(mobjRepSheet)

        Dim arrCustomFilterValues() As String

        Try

            ' The name's value is a formula string, so the first two characters and the last one
            ' are stripped and the rest is split on "<->". Example: ="a<->b" gives a and b. A
            ' missing name, or a value too short for Left, raises here and is caught, which turns
            ' filtering off.
            Dim filterList As String = Mid(CStr(mobjRepSheet.Names("XLGENIE_SOURCE_FILTER_VALS").Value), 3)
            arrCustomFilterValues = Split(Left(filterList, Len(filterList) - 1), "<->")

            For x = 0 To arrCustomFilterValues.Length - 1

                mlstSelectedFilterValues.Add(arrCustomFilterValues(x))

            Next

            blnFoundValue = mlstSelectedFilterValues.Count > 0
        Catch ex As Exception
            blnFoundValue = False
        End Try


        objRepIDSet = mobjRng_ReportID.Value
        objMasterIDSet = mobjRng_SourceID.Value

        objSourceSheetMainGrpByColumn = mobjRng_SourceMainGroupBy.Value

        If blnFoundValue Then
            objSourceSheetFilterColumn = mobjRng_SourceFilterColumn.Value
        End If

        ' Loop to find all master ids that are not in the report
        For x = LBound(objMasterIDSet) + 1 To UBound(objMasterIDSet)

            ' The first source element, sheet row 2, is never considered. Each source ID is
            ' searched across every report ID, so the cost grows with source rows times report
            ' rows.
            blnIDFound = False
            blnOK = True

            ' Search from ID that are in report
            For y = LBound(objRepIDSet) To UBound(objRepIDSet)
                If CStr(objRepIDSet(y, 1)) = CStr(objMasterIDSet(x, 1)) Then
                    blnIDFound = True
                    Exit For
                End If
            Next y

            'SONAR-20246 We dont filter if the source file belongs to a custom source file
            If blnFoundValue Then
                'So let's filter if the custom source file matches any of the recently selected source files in the properties tab

                'Get the filter value
                blnOK = False

                ' x indexes the filter column with the same row as the ID array, since both ranges
                ' start at row 2. A record is kept only if its filter cell equals one of the
                ' selected values.
                For Each filt As String In mlstSelectedFilterValues
                    ' SONAR-21082 check this record only in the selected filters
                    If objSourceSheetFilterColumn(x, 1) = filt Then
                        blnOK = True
                        Exit For
                    End If
                Next
            End If

            If blnOK Then
                ' If not found in the report
                blnOK = False


                ' A record must also belong to one of the report's main groups. The comparison
                ' ignores case, and an empty main-group cell never qualifies.
                For Each filtGroup As String In sheet.Groups

                    ' SONAR-21082 only get records for the selected filters
                    If Not objSourceSheetMainGrpByColumn(x, 1) Is Nothing AndAlso filtGroup.ToUpper() = objSourceSheetMainGrpByColumn(x, 1).ToString().ToUpper() Then
                        blnOK = True
                        Exit For
                    End If
                Next

            End If


            If Not blnIDFound And blnOK Then
                'Add the new ID
                lstNewIDs.Add(CStr(objMasterIDSet(x, 1)))
            End If

        Next x

        ' Filter the new IDs by the reporting tree unit of the report
        Try
            Dim lstTreeIDs As New List(Of String)
            Dim objTreeInfo As New ReportTreeInfo(mobjRepSheet.Parent)
            Dim lngMatchRuleCol As Long = mobjRepSheet.Parent.Worksheets(1).Range(objTreeInfo.ColumnToApplyMatchRuleTo).Column
            Dim lngRawDataRows As Long = mobjRepSheet.Parent.Worksheets(1).Range("RawData").Rows.Count
            Dim strTreeFileName As String = NamedRangeToString(CStr(mobjRepSheet.Names("XLGENIE_REPTREE_FILENAME").Value))
            strTreeFileName = WrapPath(GetReportingTreesPath()) & strTreeFileName
            Dim strUnitID As String = NamedRangeToString(CStr(mobjRepSheet.Names("XLGENIE_REPTREE_UNIT_ID").Value))
            Dim objTree As New ReportTreeEntity(strTreeFileName)
            Dim objUnit As ReportTreeEntity = Nothing

            ' GetAllReportingTreeUnits lists descendants only, so the tree's root entity is never
            ' chosen; when IDs repeat, the last one wins.
            For Each objEntity As ReportTreeEntity In GetAllReportingTreeUnits(objTree)
                If objEntity.ID = strUnitID Then
                    objUnit = objEntity
                End If
            Next

            If objUnit IsNot Nothing Then
                Dim lstColumns As New List(Of Integer)
                Dim strSourceIDColName As String = CStr(mobjRepSheet.Names("XLGENIE_SOURCE_ID_COL").RefersToRange.Name.Name)

                ' A sheet-qualified name such as Data!Col keeps only the part after "!", so it can
                ' be looked up on Worksheets(1).
                If Not String.IsNullOrEmpty(strSourceIDColName) AndAlso strSourceIDColName.IndexOf("!") > 0 Then
                    strSourceIDColName = Split(strSourceIDColName, "!")(1)
                End If

                lstColumns.Add(CInt(mobjRepSheet.Parent.Worksheets(1).Range(strSourceIDColName).Column))
                Dim arrColumns() As Integer = lstColumns.ToArray()
                Dim lstMatches As New List(Of String())
                Dim lstMatchIDs As New List(Of String)

                MatchFinder.FindWorksheetMatches(mobjRepSheet.Parent.Worksheets(1), CInt(lngMatchRuleCol), 2, lngRawDataRows, objUnit, arrColumns, lstMatches, False, objTreeInfo)

                For Each arrMatch As String() In lstMatches
                    lstMatchIDs.Add(arrMatch(0))
                Next

                lstNewIDs = ApplyAnyCustomFiltering(lstNewIDs, strSourceIDColName, lstMatchIDs)
            End If
        Catch ex As Exception
        End Try


        Dim lngIDColumn As Long

        ' Now we get a range somewhere in the report and copy the data row
        ' From this we will also determine the data row.

        lngCurInsRow = GetUsedRowsIncludingUnusedFirstRows(mobjRepSheet) + 2
        lngFirstInsRow = lngCurInsRow

        Dim lngReportIDCol As Long = CLng(mobjRepSheet.Names("XLGENIE_ID_COL").RefersToRange.Column)

        Dim lngNrmlGrpLastRow As Long

        ' If there are no elements, then exit the procedure
        If lstNewIDs.Count = 0 Then
            ' Returning before anything is written leaves the sheet untouched, and RefreshData
            ' then skips the insert phase.
            Return False
        End If

        ' Get the cursor position to start putting updates

        For Each NewID As String In lstNewIDs
            'We copy the first line of data
            mobjRepSheet.Rows(intDataRowTemplate).Select()
            mobjRepSheet.Rows(intDataRowTemplate).Copy()

            ' Then we paste it at the end of the report
            mobjRepSheet.Rows(lngCurInsRow).Select()
            mobjRepSheet.Paste()

            ' We set the row height to what it was before we copied the row data template
            mobjRepSheet.Rows(lngCurInsRow).RowHeight = "12.5"
            ' The leading apostrophe stores the ID as text, so numeric-looking IDs keep their
            ' exact characters for the later string comparisons.
            mobjRepSheet.Cells(lngCurInsRow, 1).Value = "'" & NewID

            ' We put the ID in the appropriate column (reporting ID column)
            mobjRepSheet.Cells(lngCurInsRow, lngReportIDCol).Value = "'" & NewID

            lngCurInsRow = lngCurInsRow + 1

        Next NewID

        ' Each pass sorts only the staged block, on one group-by column, keyed on that column's
        ' first staged row. The columns go last to first and the sort keeps the order of equal
        ' rows, so the first group-by column ends up the outer order the subtotaller needs.
        For Each lngCol In Enumerable.Reverse(mlstGroupByCols)
            'Sort the table based on the values to make it visually appealing
            mobjRepSheet.Range(mobjRepSheet.Cells(lngFirstInsRow, 1), mobjRepSheet.Cells(lngCurInsRow - 1, mobjRepSheet.UsedRange.Columns.Count)).Sort( _
                Key1:=mobjRepSheet.Range(GetXLCol(CInt(lngCol)) & CStr(lngFirstInsRow)) _
                , Order1:=1 _
                )
        Next

        'Introduce the automatic subtotaller
        Dim subtotaller As New CustomExcelSubtotaller
        ' populate the parameters for the subtotal module
        Dim datatypes As New List(Of Long)
        Dim test As Long

        ' Only measure columns whose template-row cell holds a formula are passed to the
        ' subtotaller.
        test = mobjRepSheet.Names("XLGENIE_FIRST_MEASURE_COL").RefersToRange.Column
        For x = test To mobjRepSheet.UsedRange.Columns.Count
            If mobjRepSheet.Cells(intDataRowTemplate, x).Formula <> "" Then
                datatypes.Add(x)
            End If
        Next x

        ' Subtotal rows go above each group, which is the layout FixSubtotals and
        ' FillInNewDataGroupingLevelDescriptions expect at each group's StartRow.
        subtotaller.Subtotal(mobjRepSheet, lngFirstInsRow, lngCurInsRow - 1, mlstGroupByCols.ToArray(), CustomExcelSubtotaller.SubtotalPosition.Top, datatypes.ToArray())

        'Set the group rows to a heading font
        Dim lngUsedRows As Long = GetUsedRowsIncludingUnusedFirstRows(mobjRepSheet)

        RenderDisplayStyle(mobjRepSheet.Parent, mobjRepSheet.Range(lngFirstInsRow & ":" & lngUsedRows), New StyleInfo With {.Font = "name:Arial;size:8"})
        For x = lngFirstInsRow To lngUsedRows
            ' Detail rows sit at outline level group-by count + 1, and any shallower row is made
            ' bold. Example: with two group-bys, levels 1 and 2 are bold and level 3 is plain.
            If mobjRepSheet.Rows(x).OutlineLevel < mlstGroupByCols.Count + 1 Then
                mobjRepSheet.Rows(x).Font.Bold = True
            End If
        Next x

        ' Make sure the update columns are all blank
        For x = lngFirstInsRow To lngUsedRows
            For Each lngCol In mlstGroupByCols
                ' Group-by text is cleared from detail rows only, so header rows keep it for
                ' FillInNewDataGroupingLevelDescriptions to move into the visible column.
                If mobjRepSheet.Rows(x).OutlineLevel = mlstGroupByCols.Count + 1 Then
                    mobjRepSheet.Cells(x, lngCol).ClearContents()
                End If
            Next
        Next

        ' These bounds include the added subtotal rows, and InsertNewRowsIntoRepRows moves them as
        ' rows go in above.
        mlngNewDataStartRow = lngFirstInsRow
        mlngNewDataEndRow = lngUsedRows

        Return True

    End Function

    Private Function ApplyAnyCustomFiltering(ByVal lstIDs As List(Of String), ByVal mstrCustomFilterColumnNamedRange As String, ByVal mlstCustomFilterColumnValuesToFilter As List(Of String)) As List(Of String)
        Dim x As Long
        Dim i As Long
        Dim lngCurRow As Long
        Dim lngFilterColumn As Long
        Dim lngColumnMain As Long
        Dim lstIDsToRemove As New List(Of String)
        Dim lstCustomFilterColumnValues As Object
        Dim lstCustomFilterColumnValuesMainGrp As Object
        Dim objSourceSheet As Object

        ' First check that we have all the necessary info - otherwise return an empty list
        If String.IsNullOrEmpty(mstrCustomFilterColumnNamedRange) Or mlstCustomFilterColumnValuesToFilter Is Nothing Then
            Return New List(Of String)
        End If

        ' The column could be hidden so we need to look at all the rows
        objSourceSheet = mobjRng_SourceID.Worksheet
        lngCurRow = CLng(GetUsedRowsIncludingUnusedFirstRows(objSourceSheet))

        ' Get the filter column from the established named range
        ' since the column has "hidden rows" at times,
        ' lets ignore this and set the first row as 2
        'Note : value must also ignore pre header hidden rows
        With objSourceSheet.Range(mstrCustomFilterColumnNamedRange)
            lngFilterColumn = CLng(.Column)
            lstCustomFilterColumnValues = objSourceSheet.Range(objSourceSheet.Cells(2, lngFilterColumn), objSourceSheet.Cells(lngCurRow, lngFilterColumn)).Value
        End With

        ' The column could be hidden so we need to look at all the rows
        lngColumnMain = CLng(mobjRng_SourceID.Column)
        lstCustomFilterColumnValuesMainGrp = objSourceSheet.Range(objSourceSheet.Cells(2, lngColumnMain), objSourceSheet.Cells(lngCurRow, lngColumnMain)).Value

        ' Find the IDs whose values are in the filter
        For x = LBound(lstCustomFilterColumnValues) To UBound(lstCustomFilterColumnValues)
            For Each strValue As String In mlstCustomFilterColumnValuesToFilter
                If strValue = lstCustomFilterColumnValues(x, 1) Then
                    lstIDsToRemove.Add(CStr(lstCustomFilterColumnValuesMainGrp(x, 1)))
                End If
            Next strValue
        Next x

        Dim lstToOutput As New List(Of String)
        For i = 0 To lstIDs.Count - 1
            ' lstIDsToRemove ends up holding the IDs that are in the match list. This loop gathers
            ' the IDs not among them, and the loop below removes those from lstIDs. The net result
            ' is that lstIDs is changed in place and keeps only IDs the reporting-tree unit
            ' matched. Example: IDs A, B, C with matches B gives B.
            If Not lstIDsToRemove.Contains(lstIDs(i)) Then
                lstToOutput.Add(lstIDs(i))
            End If
        Next

        For Each strID As String In lstToOutput
            lstIDs.Remove(strID)
        Next

        Return lstIDs

    End Function

    Private Function GetAllReportingTreeUnits(ByVal startingFromUnit As ReportTreeEntity) As List(Of ReportTreeEntity)
        Dim lstOutput As New List(Of ReportTreeEntity)

        ' The walk is depth-first with each parent before its children, and the starting unit
        ' itself is not included.
        If Not startingFromUnit.Children Is Nothing Then
            For Each entity As ReportTreeEntity In startingFromUnit.Children
                lstOutput.Add(entity)
                lstOutput.AddRange(GetAllReportingTreeUnits(entity))
            Next
        End If

        Return lstOutput
    End Function

#End Region

    Public ReadOnly Property HasDeletedData() As Boolean
        Get
            Return mlstDeletedIDS.Count > 0
        End Get
    End Property

    Public Sub RemoveDeletedData()
        Dim lngIDSetRowIndex As Long
        Dim lngIDSetColIndex As Long

        For Each strID As String In mlstDeletedIDS

            ' The ID range is re-read for every ID because each delete moves the rows below it up.
            GetWSInfo()

            Dim objRepIDSet As Object = mobjRng_ReportID.Value

            ' Blast em!
            For lngIDSetRowIndex = LBound(objRepIDSet) + 1 To UBound(objRepIDSet)
                If Not objRepIDSet(lngIDSetRowIndex, 1) Is Nothing AndAlso CStr(objRepIDSet(lngIDSetRowIndex, 1)) <> "" Then

                    If CStr(objRepIDSet(lngIDSetRowIndex, 1)) = strID Then
                        ' Array index i maps to sheet row Row + i − 1. Example: an ID range
                        ' starting at row 8 with index 3 deletes row 10. Only the first matching
                        ' row per ID is deleted.
                        mobjRepSheet.Rows(mobjRng_ReportID.Row + lngIDSetRowIndex - 1).Delete()
                        Exit For
                    End If

                End If
            Next

        Next

    End Sub

#Region " New Constructor "

    Public Sub New(ByVal worksheet As Object)
        mobjRepSheet = worksheet
        ' The mode is captured before anything changes Calculation, so RefreshData can restore it.
        mlngOrigCalcMethod = mobjRepSheet.Application.Calculation
        mblnSubtotalAtBottom = False

        ' Deleted IDs are found here, so HasDeletedData is valid straight after New; for an
        ' invalid sheet the list stays empty.
        If IsValidGenieWorksheet(mobjRepSheet) Then
            GetDeletedIDs()
        End If
    End Sub

#End Region

    Public Function DoesWBNameExist(ByVal Name As String, ByVal TheBook As Object) As Boolean

        For Each nm In TheBook.Names
            If nm.Name = Name Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function NamedRangeToString(ByVal NameRange As String) As String

        ' This expects a value like ="abc": the first = is removed, then the first and last
        ' characters, so ="abc" gives abc. Left raises when nothing is left after Mid.
        NameRange = Replace(NameRange, "=", "", 1, 1)
        NameRange = Mid(NameRange, 2)
        NameRange = Left(NameRange, Len(NameRange) - 1)

        Return NameRange
    End Function

    Public Function GetMetaDataPath() As String
        Dim Path As String

        If DoesWBNameExist("ENG_BI_REPOS_PATH", mobjRepSheet.Parent) Then
            Path = NamedRangeToString(mobjRepSheet.Parent.Names.Item("ENG_BI_REPOS_PATH").Value)

        Else
            Throw New Exception("ENG_BI_REPOS_PATH named range does not exist")
        End If

        ' An empty path is returned as is, so GetReportingTreesPath then yields the relative
        ' ReportTrees\.
        If Path.Length > 0 Then
            Path = WrapPath(Path)
        End If


        Return Path
    End Function

    Public Function WrapPath(ByVal Path As String) As String
        ' A trailing backslash is added only when missing, so Trees becomes Trees\ and Trees\
        ' stays the same.
        Return Path & IIf(Right(Path, 1) = "\", "", "\")

    End Function

    Public Function GetReportingTreesPath() As String
        Dim Path As String

        Path = GetMetaDataPath() & "ReportTrees\"

        Return Path

    End Function

End Class
