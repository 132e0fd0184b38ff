''' <summary>
''' Evaluates a report variable to a string. It first rebuilds every ReportVariable as a Variable,
''' whose Calc setter converts the calculation to an Excel formula at once. Constants, references to
''' other variables, FIRSTVALUEOF, MONTHADD and FORMATDATE are resolved in .NET, recursing through
''' Evaluate where one variable names another. Every other calculation is expanded by
''' GetVariableExcelFormula into one formula, written into cell A1 of a very hidden evaluation
''' sheet, and the value Excel computes is read back. That cell is shared, so each such evaluation
''' overwrites the last.
''' </summary>
Public Class VariableEvaluator
    Private Const EVALUATOR_SHEET_NAME As String = "ALXLBIEVALUATION"

    ''' <summary>
    ''' Creates the sheet only on first need and makes it very hidden, so it stays out of the
    ''' workbook's visible and unhideable sheet tabs.
    ''' </summary>
    Private Shared Sub CreateEvaluationSheetIfNotExist(ByVal workbook As Object)
        If Not DoesSheetExist(workbook, EVALUATOR_SHEET_NAME, False) Then
            Call CreateNewSheet(workbook, EVALUATOR_SHEET_NAME)
            MakeSheetVeryHidden(workbook, EVALUATOR_SHEET_NAME)
        End If
    End Sub

    'Return a variable by name from a given variable list
    Private Shared Function GetVariableByName(ByVal variableName As String, ByVal variableList As List(Of ReportVariable)) As ReportVariable

        ' Walks the list in order and returns the first variable whose name equals the given one,
        ' or Nothing when no name matches.
        For Each rptvarCurrent As ReportVariable In variableList
            If rptvarCurrent.Name = variableName Then
                Return rptvarCurrent
            End If
        Next

        Return Nothing
    End Function

    Public Shared Function Evaluate(ByVal workbook As Object _
                                                                       , ByVal sourceSheetName As String _
                                                                       , ByVal variable As ReportVariable _
                                                                       , ByVal variableList As List(Of ReportVariable)) As String

        Dim lstAllvariables As New List(Of Variable)

        'THiS FUNCTION NOW USES the sheet/backgroundqueries/etc INSTEAD OF A SPECIAL FORMULA TO PERFORM THE CALCULATION
        Dim objVariableToEvaluate As New Variable
        objVariableToEvaluate.Name = variable.Name
        ' Assigning Calc runs the formula conversion immediately, so a WHERE clause using an
        ' operator other than = or IN throws here, before any sheet work.
        objVariableToEvaluate.Calc = variable.Calculation

        For Each rptvarCurrent As ReportVariable In variableList
            Dim objCurrentVar As New Variable
            objCurrentVar.Name = rptvarCurrent.Name
            objCurrentVar.Calc = rptvarCurrent.Calculation

            lstAllvariables.Add(objCurrentVar)
        Next

        'First build anything in the sheet that needs to be built
        CreateEvaluationSheetIfNotExist(workbook)

        Dim objSheet As Object = workbook.Worksheets(EVALUATOR_SHEET_NAME)

        Dim strEvaledValue As String = ""

        ' Static local, so the tick total keeps growing across every call in the process, nested
        ' recursive calls included; it only feeds the debug string below.
        Static lngTotalFunctionTime As Long

        'SPECIAL CONSTANT
        If Not objVariableToEvaluate.Name Like "@@CONST_*" Then
            Dim lngStartTicks As Long = Now.Ticks

            ' A Calc starting with @@ is taken as another variable's name and that variable is
            ' evaluated instead, with the same list.
            If objVariableToEvaluate.Calc Like "@@*" Then 'The calc refers to another variable - evaluate that one
                strEvaledValue = Evaluate(workbook, sourceSheetName, GetVariableByName(objVariableToEvaluate.Calc, variableList), variableList)
            ElseIf objVariableToEvaluate.Func.ToUpper = "FIRSTVALUEOF" Then

                ' Cells(2, 1) is the first cell under the range's header row, the same cell the
                ' INDEX(range, 2, 1) formula built for FIRSTVALUEOF would return.
                strEvaledValue = workbook.Worksheets(sourceSheetName).Range(objVariableToEvaluate.FuncArg1.Replace("$$SOURCE.", "")).Cells(2, 1).Value
            ElseIf objVariableToEvaluate.Func.ToUpper = "MONTHADD" Then

                ' FuncArg1 names another variable holding the date. Numeric text is read as an OLE
                ' Automation date serial, as Excel stores dates, and any other text is parsed by
                ' CDate.
                Dim strFakeDate As String = Evaluate(workbook, sourceSheetName, GetVariableByName(objVariableToEvaluate.FuncArg1, variableList), variableList)
                Dim dtmDate As Date
                Try
                    If IsNumeric(strFakeDate) Then
                        dtmDate = Date.FromOADate(CDbl(strFakeDate))
                    Else
                        dtmDate = CDate(strFakeDate)
                    End If
                Catch ex As Exception
                    ' Text that cannot be read as a date falls back to 1 January 1900 instead of
                    ' failing the evaluation.
                    dtmDate = CDate("01 January 1900")

                End Try

                ' DateAdd keeps the day within the target month, e.g. 31 January plus 1 month
                ' gives the last day of February.
                strEvaledValue = DateAdd(DateInterval.Month, CLng(objVariableToEvaluate.FuncArg2), dtmDate)
            ElseIf objVariableToEvaluate.Func.ToUpper = "FORMATDATE" Then
                Dim strFakeDate As String = Evaluate(workbook, sourceSheetName, GetVariableByName(objVariableToEvaluate.FuncArg1, variableList), variableList)
                Dim dtmDate As Date
                Try
                    If IsNumeric(strFakeDate) Then
                        dtmDate = Date.FromOADate(CDbl(strFakeDate))
                    Else
                        dtmDate = CDate(strFakeDate)
                    End If
                Catch ex As Exception
                    dtmDate = CDate("01 January 1900")

                End Try

                ' Variable has already stripped single quotes from FuncArg2; double quotes are
                ' removed here, and what is left is used as a .NET date format string.
                strEvaledValue = Format(dtmDate, objVariableToEvaluate.FuncArg2.Replace("""", ""))
            Else
                ' All remaining functions go through Excel: A1 receives the fully expanded formula
                ' and its computed value is read back as a string.
                objSheet.Cells(1, 1).Formula = "=" & GetVariableExcelFormula(sourceSheetName, objVariableToEvaluate, lstAllvariables)
                strEvaledValue = objSheet.Cells(1, 1).Value
            End If

            Dim lngEndTicks As Long = Now.Ticks
            lngTotalFunctionTime += (lngEndTicks - lngStartTicks)
        Else
            strEvaledValue = objVariableToEvaluate.Calc
        End If

        Dim strDebug As String = objVariableToEvaluate.Name & vbTab & New TimeSpan(lngTotalFunctionTime).TotalSeconds & "." & New TimeSpan(lngTotalFunctionTime).TotalMilliseconds & vbNewLine

        Return strEvaledValue

    End Function

    Public Shared Function GetVariableExcelFormula(ByVal sourceSheetName As String _
                                                    , ByVal variable As Variable _
                                                    , ByVal variableList As List(Of Variable)) As String
        Dim strFinalFormula As String = variable.CalcAsExcelFormula

        'This will change everything unless we reverse it
        variableList.Reverse()
        ' First pass: each variable's FinalCalc starts from its own formula, and every other
        ' variable's name in it is replaced by that variable's single-level formula. Replacements
        ' follow the reversed order, so text inserted earlier can be matched by later names.
        For Each objCurrentVariableTopLevel As Variable In variableList
            objCurrentVariableTopLevel.FinalCalc = objCurrentVariableTopLevel.CalcAsExcelFormula
            For Each objCurrentVariableLowerLevel As Variable In variableList
                If objCurrentVariableLowerLevel.Name <> objCurrentVariableTopLevel.Name Then
                    objCurrentVariableTopLevel.FinalCalc = Replace(objCurrentVariableTopLevel.FinalCalc, objCurrentVariableLowerLevel.Name, objCurrentVariableLowerLevel.CalcAsExcelFormula)
                End If
            Next
        Next

        ' Second pass replaces any remaining occurrence of a variable's own name in its FinalCalc
        ' with its own formula.
        For Each objCurrentVariableTopLevel As Variable In variableList
            objCurrentVariableTopLevel.FinalCalc = Replace(objCurrentVariableTopLevel.FinalCalc, objCurrentVariableTopLevel.Name, objCurrentVariableTopLevel.CalcAsExcelFormula)
        Next

        ' The target formula then has every variable name replaced by that variable's expanded
        ' FinalCalc.
        For Each objCurrentVariable As Variable In variableList
            strFinalFormula = Replace(strFinalFormula, objCurrentVariable.Name, objCurrentVariable.FinalCalc)
        Next

        ' Both prefixes become the sheet reference, quoted only where Excel needs it. Example:
        ' "$$SOURCE.A:A" with sheet Data gives "Data!A:A", with sheet "My Data" "'My Data'!A:A".
        Dim strSheetRef As String = sourceSheetName
        ' A name starting with a digit is quoted too, and embedded single quotes are doubled, e.g.
        ' Q'1 becomes 'Q''1'.
        If strSheetRef Like "*[!A-Za-z0-9_.]*" OrElse strSheetRef Like "#*" Then strSheetRef = "'" & Replace(strSheetRef, "'", "''") & "'"
        strFinalFormula = Replace(strFinalFormula, "$$SOURCE.", strSheetRef & "!")

        ' The current-row prefix maps to the same whole-sheet reference. The earlier replace
        ' cannot consume it, because "$$SOURCE." needs a dot straight after SOURCE.
        strFinalFormula = Replace(strFinalFormula, "$$SOURCECURRENTROW.", strSheetRef & "!")


        'Cleanup just in case list passed in again
        variableList.Reverse()

        Return strFinalFormula
    End Function

End Class
