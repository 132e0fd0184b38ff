''' <summary>
''' Applies percentage what-if adjustments to a report worksheet held as a late-bound Excel object.
''' Only when the sheet passes IsValidGenieWorksheet, the constructor reads named ranges to collect
''' the analyzable measure columns, the blocks of grouped rows and the outline level of detail rows,
''' and keeps them in fields. The two public analyze methods then use those stored groups and that
''' data level to rewrite pipe-separated factor strings in the what-if parameter range. Excel is
''' switched to manual calculation while they write.
''' </summary>
Public Class WhatIFAnalyzer
    Private mobjRepSheet As Object
    Private mlstColumns As New List(Of WhatIFColumn)
    Private mlstGroupings As New List(Of WhatIFGrouping)
    ''' <summary>
    ''' Outline level of detail rows; the analyze methods rewrite only rows at this level.
    ''' </summary>
    Private mlngDataLevel As Long

    Public Sub New(ByVal worksheet As Object)
        mobjRepSheet = worksheet
        ' On a sheet that fails the check, both lists stay empty and the data level stays 0, which
        ' no Excel outline level matches, since those start at 1.
        If IsValidGenieWorksheet(worksheet) Then
            Me.DetermineAnalyzableColumns()
            Me.DetermineAnalyzableGroups()
            Me.DetermineDataLevel()
        End If
    End Sub

    Public ReadOnly Property AnalyzableColumns() As List(Of WhatIFColumn)
        Get
            Return mlstColumns
        End Get
    End Property

    Public ReadOnly Property AnalyzableGroups() As List(Of WhatIFGrouping)
        Get
            Return mlstGroupings
        End Get
    End Property
    ''' <summary>
    ''' Counts consecutive XLGENIE_GROUPBYn names from 1, then adds one for the detail level below
    ''' them. Example: GROUPBY1 and GROUPBY2 defined with GROUPBY3 absent gives 2 + 1 = 3; with none
    ''' defined the level is 1, and it is at most 21.
    ''' </summary>
    Private Sub DetermineDataLevel()
        Try
            For iCntr As Integer = 1 To 20
                ' Reading RefersToRange raises an error when the name is absent or is not a range,
                ' which ends the count at the last name found.
                Dim objCheckRange As Object = mobjRepSheet.Names(String.Format("XLGENIE_GROUPBY{0}", iCntr)).RefersToRange
                mlngDataLevel = iCntr
            Next
        Catch err As Exception
            'The following lines allow this function to finish regardless of Excel errors.
        End Try
        mlngDataLevel += 1
    End Sub

    ''' <summary>
    ''' Collects the measure columns, from the first measure column to the last used column, whose
    ''' XLG_WI_COL cell holds a value and whose data template row has a formula.
    ''' </summary>
    Private Sub DetermineAnalyzableColumns()
        Dim objCell As Object
        Dim objRow As Object
        Dim objFirstCol As Object
        Dim objHeadR As Object
        Dim iCol As Object
        Dim strDesc As String = ""

        objCell = mobjRepSheet.Range("XLG_WI_COL")
        objRow = mobjRepSheet.Range("XLGENIE_DATAROW_TEMPLATE_ROW")
        objFirstCol = mobjRepSheet.Range("XLGENIE_FIRST_MEASURE_COL")
        objHeadR = mobjRepSheet.Range("XLGENIE_COLUMNHEADINGS_ROW")


        ' The upper bound is the last used column's index.
        For iCol = objFirstCol.Column To mobjRepSheet.UsedRange.Column + mobjRepSheet.UsedRange.Columns.Count - 1
            If CStr(objCell.Cells(1, iCol).Value) <> "" Then
                If mobjRepSheet.Cells(objRow.Row, iCol).Formula <> "" Then
                    ' A merged cell spanning this column in the row above the headings prefixes
                    ' the description: merged "Sales" over "Q1" gives "Sales Q1". With headings on
                    ' row 1, strDesc stays empty.
                    If objHeadR.Row > 1 Then
                        If mobjRepSheet.Cells(objHeadR.Row - 1, iCol).MergeArea.Columns.Count > 1 Then
                            strDesc = CStr(mobjRepSheet.Cells(objHeadR.Row - 1, iCol).MergeArea.Cells(1, 1).Value) & " "
                        Else
                            strDesc = ""
                        End If
                    End If
                    mlstColumns.Add(New WhatIFColumn With {
                        .Description = (strDesc & mobjRepSheet.Cells(objHeadR.Row, iCol).Value),
                        .Column = CInt(CStr(objCell.Cells(1, iCol).Value))
                    })
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits the data rows into groups. An outline-level-1 row whose sign-control cell is 1 or -1
    ''' opens a new group, and each following deeper row moves that group's DataEndRow forward.
    ''' </summary>
    Private Sub DetermineAnalyzableGroups()
        Dim objGrping As WhatIFGrouping = Nothing
        Dim objFirstVisCol As Object
        Dim objSCRange As Object
        Dim objDataStartRow As Object

        objFirstVisCol = mobjRepSheet.Range("XLGENIE_FIRST_VISIBLE_COL")
        objSCRange = mobjRepSheet.Range(RenderColumns.SIGNCONTROL_NAMED_RANGE)
        objDataStartRow = mobjRepSheet.Range("XLGENIE_DATASTART_ROW")

        For iRow As Object = objDataStartRow.Row To GetUsedRowsIncludingUnusedFirstRows(mobjRepSheet)
            If mobjRepSheet.Rows(iRow).OutlineLevel = 1 Then
                ' A level-1 row with any other sign-control value neither opens a group nor
                ' extends the current one.
                If Val(CStr(mobjRepSheet.Cells(iRow, objSCRange.Column).Value)) = 1 Or Val(CStr(mobjRepSheet.Cells(iRow, objSCRange.Column).Value)) = -1 Then
                    If Not objGrping Is Nothing Then
                        ' A group is kept only if it spans at least two data rows. Group row 10
                        ' with data rows 11 to 14 gives start 11 and end 14 and is kept; a single
                        ' data row 11 gives end 11 and is dropped.
                        If objGrping.DataEndRow > objGrping.DataStartRow Then
                            mlstGroupings.Add(objGrping)
                        End If
                    End If
                    objGrping = New WhatIFGrouping
                    objGrping.Description = mobjRepSheet.Cells(iRow, objFirstVisCol.Column).Value
                    objGrping.GroupRow = iRow
                    objGrping.DataStartRow = iRow + 1
                End If
            Else
                objGrping.DataEndRow = iRow 'Keep resetting until the actual dataend is found.
            End If
        Next

        'Add the last grouping.
        If Not objGrping Is Nothing AndAlso objGrping.DataEndRow > objGrping.DataStartRow Then
            mlstGroupings.Add(objGrping)
        End If
    End Sub

    ''' <summary>
    ''' Sets one column's factor to 1 + value/100 on each detail row of the group and leaves the
    ''' other factors in each string unchanged; it always returns True.
    ''' </summary>
    Public Function WhatIFAnalyzeGroupColumn(ByVal group As WhatIFGrouping, ByVal column As WhatIFColumn, ByVal value As Long) As Object
        Dim objWIF_PRM As Object
        Dim strValue As String
        Dim astrValues() As String
        Dim iRow As Long

        ' Manual calculation avoids a recalculation after every cell write; automatic calculation
        ' is set again once the loop ends.
        mobjRepSheet.Application.Calculation = xlCalculationManual

        objWIF_PRM = mobjRepSheet.Range(RenderColumns.WHATIF_PARAMS_NAMED_RANGE)

        For iRow = group.DataStartRow To group.DataEndRow
            strValue = objWIF_PRM.Cells(iRow, 1).Value
            If Not String.IsNullOrEmpty(strValue) Then
                ' Only detail rows at mlngDataLevel change, so subtotal rows inside the group keep
                ' their strings.
                If mobjRepSheet.Rows(iRow).OutlineLevel = mlngDataLevel Then
                    astrValues = Split(strValue, "|")
                    ' The percentage becomes a two-decimal factor: value 15 gives "1.15" and value
                    ' -20 gives "0.80".
                    astrValues(column.Column - 1) = Format(1 + (value / 100), "0.00")
                    strValue = ""
                    ' Rejoins the parts with "|" in their original order.
                    For Each val As String In astrValues
                        If Not strValue = "" Then
                            strValue = strValue & "|"
                        End If
                        strValue = strValue & val
                    Next
                    objWIF_PRM.Cells(iRow, 1).Value = strValue
                End If
            End If
        Next    'iRow - Data Rows

        mobjRepSheet.Application.Calculation = xlAutomatic
        Return True

    End Function


    ''' <summary>
    ''' Works like WhatIFAnalyzeGroupColumn but overwrites every factor in a detail row's string
    ''' with the same value, so all columns of the group change together. For example, "1.00|1.10"
    ''' with value 5 becomes "1.05|1.05".
    ''' </summary>
    Public Function WhatIFAnalyzeGroup(ByVal group As WhatIFGrouping, ByVal value As Long) As Object
        Dim objWIF_PRM As Object
        Dim strValue As String
        Dim astrValues() As String

        objWIF_PRM = mobjRepSheet.Range(RenderColumns.WHATIF_PARAMS_NAMED_RANGE)
        mobjRepSheet.Application.Calculation = xlCalculationManual

        For iRow As Long = group.DataStartRow To group.DataEndRow
            strValue = objWIF_PRM.Cells(iRow, 1).Value
            If Not String.IsNullOrEmpty(strValue) Then
                If mobjRepSheet.Rows(iRow).OutlineLevel = mlngDataLevel Then
                    astrValues = Split(strValue, "|")
                    For iVal As Integer = 0 To astrValues.Length - 1
                        astrValues(iVal) = Format(1 + (value / 100), "0.00")
                    Next
                    strValue = ""
                    For Each val As String In astrValues
                        If Not strValue = "" Then
                            strValue = strValue & "|"
                        End If
                        strValue = strValue & val
                    Next
                    objWIF_PRM.Cells(iRow, 1).Value = strValue
                End If
            End If
        Next    'iRow - Data Rows

        mobjRepSheet.Application.Calculation = xlAutomatic
        Return True

    End Function

End Class

''' <summary>
''' A measure column found by DetermineAnalyzableColumns: a display description plus its 1-based
''' index into each parameter string.
''' </summary>
Public Class WhatIFColumn
    Private mstrDesc As String
    Private mlngColumn As Long

    Public Property Description() As String
        Get
            Return mstrDesc
        End Get
        Set(ByVal Value As String)
            mstrDesc = Value
        End Set
    End Property
    Public Property Column() As Long
        Get
            Return mlngColumn
        End Get
        Set(ByVal Value As Long)
            mlngColumn = Value
        End Set
    End Property
End Class

''' <summary>
''' A block of rows found by DetermineAnalyzableGroups: GroupRow is the heading row, and
''' DataStartRow to DataEndRow are the inclusive worksheet rows the analyze methods iterate.
''' </summary>
Public Class WhatIFGrouping
    Private mstrDesc As String
    Private mlngGroupRow As Long
    Private mlngDataStartRow As Long
    Private mlngDataEndRow As Long

    Public Property Description() As String
        Get
            Return mstrDesc
        End Get
        Set(ByVal Value As String)
            mstrDesc = Value
        End Set
    End Property
    Public Property GroupRow() As Long
        Get
            Return mlngGroupRow
        End Get
        Set(ByVal Value As Long)
            mlngGroupRow = Value
        End Set
    End Property
    Public Property DataStartRow() As Long
        Get
            Return mlngDataStartRow
        End Get
        Set(ByVal Value As Long)
            mlngDataStartRow = Value
        End Set
    End Property
    Public Property DataEndRow() As Long
        Get
            Return mlngDataEndRow
        End Get
        Set(ByVal Value As Long)
            mlngDataEndRow = Value
        End Set
    End Property
End Class
