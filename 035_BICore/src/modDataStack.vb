' Keeps five module-level last-in-first-out stacks, for recordsets, Excel formula values, formula
' column values, cube details and cube defaults, plus an accumulator for parameter selections.
' Each stack function doubles as push, pop and count. A supplied argument is pushed, a missing one
' pops the top item, and StackCountOnly only reports the size. Items sit in an array from index 1
' upward and, except in the cube stack, beside a parallel array of logical-set numbers that groups
' consecutive pushes. An emptied stack is set back to Nothing, so IsArray tells whether it holds
' anything.
Imports ADODB

Module modDataStack

    ''' <summary>
    ''' Recordsets pushed by DataStack. Items occupy indexes 1 through the upper bound, and index 0
    ''' is never filled.
    ''' </summary>
    Private gvntDataStack As Object
    ''' <summary>
    ''' Logical-set number for each slot of gvntDataStack, always kept at the same upper bound.
    ''' </summary>
    Private gvntDataStackLogicalSet As Object

    ''' <summary>
    ''' Same layout as the data stack pair, used by ExcelFormulaeStack.
    ''' </summary>
    Private gvntExcelFormulaeStack As Object
    Private gvntExcelFormulaeStackLogicalSet As Object

    ''' <summary>
    ''' Same layout again, used by ExcelFormulaColumnStack.
    ''' </summary>
    Private gvntExcelFormulaeColumnStack As Object
    Private gvntExcelFormulaeColumnStackLogicalSet As Object

    ''' <summary>
    ''' Used by CubeStack. Its logical-set array is only sized when the first cube item is pushed.
    ''' </summary>
    Private gvntCubeStack As Object
    Private gvntCubeStackLogicalSet As Object

    ''' <summary>
    ''' Same layout as the data stack pair, used by CubeDefaultStack.
    ''' </summary>
    Private gvntCubeDefaultStack As Object
    Private gvntCubeDefaultStackLogicalSet As Object

    ''' <summary>
    ''' Parameter selections merged by ParamsToStack. This holds one combined value rather than a
    ''' stack of separate entries.
    ''' </summary>
    Private   gvntParamsStack As Object

    ''' <summary>
    ''' Pushes Data when it is supplied. Otherwise it pops and returns the top recordset, with that
    ''' item's logical-set number in LogicalDataSet. Popping an empty stack returns Nothing and
    ''' leaves LogicalDataSet as passed.
    ''' </summary>
    Public   Function DataStack(Optional ByRef Data As Recordset = Nothing, _
                                Optional ByRef StackCount As Integer = 0, _
                                Optional ByVal StackCountOnly As Boolean = False, _
                                Optional ByRef LogicalDataSet As Integer = 0, _
                                Optional ByVal IncrementLogicalDataSet As Boolean = False) As Recordset


        If IsArray(gvntDataStack) Then
            ' StackCount is taken from the array bounds before any push or pop, so it describes
            ' the stack as it was on entry. It is zero when the stack is Nothing.
            StackCount = UBound(gvntDataStack) - LBound(gvntDataStack) + 1
        Else
            StackCount = 0
        End If

        If StackCountOnly Then Exit Function

        If Data Is Nothing Then

            If IsArray(gvntDataStack) Then
                DataStack = gvntDataStack(UBound(gvntDataStack))
                LogicalDataSet = gvntDataStackLogicalSet(UBound(gvntDataStackLogicalSet))
                ' Removing the last item sets both arrays to Nothing rather than shrinking them to
                ' a bound of 0, so IsArray reports empty and the next push starts fresh at index
                ' 1.
                If UBound(gvntDataStack) = 1 Then
                    gvntDataStack = Nothing
                    gvntDataStackLogicalSet = Nothing
                Else
                    ReDim Preserve gvntDataStack(UBound(gvntDataStack) - 1)
                    ReDim Preserve gvntDataStackLogicalSet(UBound(gvntDataStackLogicalSet) - 1)
                End If
            Else
                DataStack = Nothing

            End If
        Else
            Dim intLastLogicalDataSet As Integer

            ' The first push creates slots 0 and 1, uses slot 1, and starts numbering from 0.
            If Not IsArray(gvntDataStack) Then
                ReDim gvntDataStack(1)
                ReDim gvntDataStackLogicalSet(1)

                intLastLogicalDataSet = 0
            Else
                ReDim Preserve gvntDataStack(UBound(gvntDataStack) + 1)
                ' The previous top's logical number is read before the parallel array grows. After
                ' the ReDim, the top slot is the new empty one.
                intLastLogicalDataSet = gvntDataStackLogicalSet(UBound(gvntDataStackLogicalSet))
                ReDim Preserve gvntDataStackLogicalSet(UBound(gvntDataStackLogicalSet) + 1)
            End If

            gvntDataStack(UBound(gvntDataStack)) = Data
            ' Each push inherits the current top's number, plus 1 when IncrementLogicalDataSet is
            ' True. Pushing A, then B with increment, then C gives 0, 1, 1, and popping C returns
            ' LogicalDataSet 1.
            gvntDataStackLogicalSet(UBound(gvntDataStackLogicalSet)) = intLastLogicalDataSet + IIf(IncrementLogicalDataSet, 1, 0)
        End If

    End Function
    ''' <summary>
    ''' Merges vntParamSelections into the accumulated selections through Union2DArrays, or stores
    ''' them as they are when nothing is accumulated yet. Only with PopStack True does it return the
    ''' accumulated value and reset it to Nothing, so adding and popping can happen in one call.
    ''' Without PopStack the result is Nothing.
    ''' </summary>
    Public   Function ParamsToStack(Optional ByVal vntParamSelections As Object = Nothing, Optional PopStack As Boolean = False) As Object


        If Not IsNothing(vntParamSelections) Then
            If IsNothing(gvntParamsStack) Then
                gvntParamsStack = vntParamSelections
            Else

                gvntParamsStack = Union2DArrays(gvntParamsStack, vntParamSelections)


            End If

        End If
        If PopStack Then

            ParamsToStack = gvntParamsStack
            gvntParamsStack = Nothing
        End If


    End Function
    Public   Function DataStackCount() As Integer

        ' Passes this function's own return value as the ByRef StackCount, and StackCountOnly
        ' stops DataStack before any push or pop.
        Call DataStack(StackCount:=DataStackCount, StackCountOnly:=True)

    End Function
    ''' <summary>
    ''' Follows the same push, pop, count and logical-set rules as DataStack, but holds arbitrary
    ''' values. An argument counts as absent when IsNothing is True for it.
    ''' </summary>
    Public   Function ExcelFormulaeStack(Optional ByRef ExcelFormulae As Object = Nothing, _
                                         Optional ByRef StackCount As Integer = 0, _
                                         Optional ByVal StackCountOnly As Boolean = False, _
                                         Optional ByRef LogicalDataSet As Integer = 0, _
                                         Optional ByVal IncrementLogicalDataSet As Boolean = False) As Object


        If IsArray(gvntExcelFormulaeStack) Then
            StackCount = UBound(gvntExcelFormulaeStack) - LBound(gvntExcelFormulaeStack) + 1
        Else
            StackCount = 0
        End If

        If StackCountOnly Then Exit Function

        If IsNothing(ExcelFormulae) Then

            If IsArray(gvntExcelFormulaeStack) Then
                ExcelFormulaeStack = gvntExcelFormulaeStack(UBound(gvntExcelFormulaeStack))
                LogicalDataSet = gvntExcelFormulaeStackLogicalSet(UBound(gvntExcelFormulaeStackLogicalSet))
                ' Popping the last item resets both arrays to Nothing, as in DataStack.
                If UBound(gvntExcelFormulaeStack) = 1 Then
                    gvntExcelFormulaeStack = Nothing
                    gvntExcelFormulaeStackLogicalSet = Nothing
                Else
                    ReDim Preserve gvntExcelFormulaeStack(UBound(gvntExcelFormulaeStack) - 1)
                    ReDim Preserve gvntExcelFormulaeStackLogicalSet(UBound(gvntExcelFormulaeStackLogicalSet) - 1)
                End If
            Else
                ExcelFormulaeStack = Nothing

            End If
        Else
            Dim intLastLogicalDataSet As Integer

            If Not IsArray(gvntExcelFormulaeStack) Then
                ReDim gvntExcelFormulaeStack(1)
                ReDim gvntExcelFormulaeStackLogicalSet(1)

                intLastLogicalDataSet = 0
            Else
                ReDim Preserve gvntExcelFormulaeStack(UBound(gvntExcelFormulaeStack) + 1)
                intLastLogicalDataSet = gvntExcelFormulaeStackLogicalSet(UBound(gvntExcelFormulaeStackLogicalSet))
                ReDim Preserve gvntExcelFormulaeStackLogicalSet(UBound(gvntExcelFormulaeStackLogicalSet) + 1)
            End If

            gvntExcelFormulaeStack(UBound(gvntExcelFormulaeStack)) = ExcelFormulae
            ' The new item's number continues from the current top's number, plus any increment.
            gvntExcelFormulaeStackLogicalSet(UBound(gvntExcelFormulaeStackLogicalSet)) = intLastLogicalDataSet + IIf(IncrementLogicalDataSet, 1, 0)
        End If

    End Function
    ''' <summary>
    ''' Follows the same rules as ExcelFormulaeStack, applied to the formula column arrays.
    ''' </summary>
    Public   Function ExcelFormulaColumnStack(Optional ByRef ExcelFormulaColumn As Object = Nothing, _
                                              Optional ByRef StackCount As Integer = 0, _
                                              Optional ByVal StackCountOnly As Boolean = False, _
                                              Optional ByRef LogicalDataSet As Integer = 0, _
                                              Optional ByVal IncrementLogicalDataSet As Boolean = False) As Object


        If IsArray(gvntExcelFormulaeColumnStack) Then
            StackCount = UBound(gvntExcelFormulaeColumnStack) - LBound(gvntExcelFormulaeColumnStack) + 1
        Else
            StackCount = 0
        End If

        If StackCountOnly Then Exit Function

        If IsNothing(ExcelFormulaColumn) Then

            If IsArray(gvntExcelFormulaeColumnStack) Then
                ExcelFormulaColumnStack = gvntExcelFormulaeColumnStack(UBound(gvntExcelFormulaeColumnStack))
                LogicalDataSet = gvntExcelFormulaeColumnStackLogicalSet(UBound(gvntExcelFormulaeColumnStackLogicalSet))
                ' Emptying the stack returns both arrays to Nothing, so the next push recreates
                ' them from index 1.
                If UBound(gvntExcelFormulaeColumnStack) = 1 Then
                    gvntExcelFormulaeColumnStack = Nothing
                    gvntExcelFormulaeColumnStackLogicalSet = Nothing
                Else
                    ReDim Preserve gvntExcelFormulaeColumnStack(UBound(gvntExcelFormulaeColumnStack) - 1)
                    ReDim Preserve gvntExcelFormulaeColumnStackLogicalSet(UBound(gvntExcelFormulaeColumnStackLogicalSet) - 1)
                End If
            Else
                ExcelFormulaColumnStack = Nothing

            End If
        Else
            Dim intLastLogicalDataSet As Integer

            If Not IsArray(gvntExcelFormulaeColumnStack) Then
                ReDim gvntExcelFormulaeColumnStack(1)
                ReDim gvntExcelFormulaeColumnStackLogicalSet(1)

                intLastLogicalDataSet = 0
            Else
                ReDim Preserve gvntExcelFormulaeColumnStack(UBound(gvntExcelFormulaeColumnStack) + 1)
                intLastLogicalDataSet = gvntExcelFormulaeColumnStackLogicalSet(UBound(gvntExcelFormulaeColumnStackLogicalSet))
                ReDim Preserve gvntExcelFormulaeColumnStackLogicalSet(UBound(gvntExcelFormulaeColumnStackLogicalSet) + 1)
            End If

            gvntExcelFormulaeColumnStack(UBound(gvntExcelFormulaeColumnStack)) = ExcelFormulaColumn
            gvntExcelFormulaeColumnStackLogicalSet(UBound(gvntExcelFormulaeColumnStackLogicalSet)) = intLastLogicalDataSet + IIf(IncrementLogicalDataSet, 1, 0)
        End If

    End Function
    ''' <summary>
    ''' Pushes or pops cube details with the same bounds rules as the other stacks. It keeps only
    ''' the items, and LogicalCubeSet is left as the caller passed it.
    ''' </summary>
    Public   Function CubeStack(Optional ByRef CubeDetails As Object = Nothing, _
                                Optional ByRef StackCount As Integer = 0, _
                                Optional ByVal StackCountOnly As Boolean = False, _
                                Optional ByRef LogicalCubeSet As Integer = 0, _
                                Optional ByVal IncrementLogicalCubeSet As Boolean = False) As Object


        If IsArray(gvntCubeStack) Then
            StackCount = UBound(gvntCubeStack) - LBound(gvntCubeStack) + 1
        Else
            StackCount = 0
        End If

        If StackCountOnly Then Exit Function

        If IsNothing(CubeDetails) Then

            If IsArray(gvntCubeStack) Then
                CubeStack = gvntCubeStack(UBound(gvntCubeStack))

                ' Popping the last item resets the stack to Nothing, so the next push recreates
                ' it.
                If UBound(gvntCubeStack) = 1 Then
                    gvntCubeStack = Nothing
                Else
                    ReDim Preserve gvntCubeStack(UBound(gvntCubeStack) - 1)

                End If
            Else
                CubeStack = Nothing

            End If
        Else

            If Not IsArray(gvntCubeStack) Then
                ReDim gvntCubeStack(1)
                ReDim gvntCubeStackLogicalSet(1)

            Else
                ReDim Preserve gvntCubeStack(UBound(gvntCubeStack) + 1)


            End If

            ' The new item always goes into the top slot just created, starting at index 1.
            gvntCubeStack(UBound(gvntCubeStack)) = CubeDetails


        End If

    End Function
    ''' <summary>
    ''' Follows the same push, pop, count and logical-set rules as DataStack, for cube default
    ''' values.
    ''' </summary>
    Public   Function CubeDefaultStack(Optional ByRef CubeDefaults As Object = Nothing, _
                                       Optional ByRef StackCount As Integer = 0, _
                                       Optional ByVal StackCountOnly As Boolean = False, _
                                       Optional ByRef LogicalDataSet As Integer = 0, _
                                       Optional ByVal IncrementLogicalDataSet As Boolean = False) As Object


        If IsArray(gvntCubeDefaultStack) Then
            StackCount = UBound(gvntCubeDefaultStack) - LBound(gvntCubeDefaultStack) + 1
        Else
            StackCount = 0
        End If

        If StackCountOnly Then Exit Function

        If IsNothing(CubeDefaults) Then

            If IsArray(gvntCubeDefaultStack) Then
                CubeDefaultStack = gvntCubeDefaultStack(UBound(gvntCubeDefaultStack))
                LogicalDataSet = gvntCubeDefaultStackLogicalSet(UBound(gvntCubeDefaultStackLogicalSet))
                ' Popping the last item sets both arrays to Nothing instead of leaving an empty
                ' slot 0.
                If UBound(gvntCubeDefaultStack) = 1 Then
                    gvntCubeDefaultStack = Nothing
                    gvntCubeDefaultStackLogicalSet = Nothing
                Else
                    ReDim Preserve gvntCubeDefaultStack(UBound(gvntCubeDefaultStack) - 1)
                    ReDim Preserve gvntCubeDefaultStackLogicalSet(UBound(gvntCubeDefaultStackLogicalSet) - 1)
                End If
            Else
                CubeDefaultStack = Nothing

            End If
        Else
            Dim intLastLogicalDataSet As Integer

            If Not IsArray(gvntCubeDefaultStack) Then
                ReDim gvntCubeDefaultStack(1)
                ReDim gvntCubeDefaultStackLogicalSet(1)

                intLastLogicalDataSet = 0
            Else
                ReDim Preserve gvntCubeDefaultStack(UBound(gvntCubeDefaultStack) + 1)
                intLastLogicalDataSet = gvntCubeDefaultStackLogicalSet(UBound(gvntCubeDefaultStackLogicalSet))
                ReDim Preserve gvntCubeDefaultStackLogicalSet(UBound(gvntCubeDefaultStackLogicalSet) + 1)
            End If

            gvntCubeDefaultStack(UBound(gvntCubeDefaultStack)) = CubeDefaults
            ' After a pop, the next push takes its number from the item now on top, not from the
            ' one removed.
            gvntCubeDefaultStackLogicalSet(UBound(gvntCubeDefaultStackLogicalSet)) = intLastLogicalDataSet + IIf(IncrementLogicalDataSet, 1, 0)
        End If

    End Function
End Module
