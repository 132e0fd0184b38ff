''' <summary>
''' Turns a variable calc such as SUM(x) WHERE y='A' into an Excel formula text; the parse reruns
''' every time Calc is set.
''' </summary>
Public Class Variable

    ''' <summary>
    ''' One AND-joined WHERE condition; RHSEqOrInValues holds one value for = and one entry per
    ''' listed value for IN.
    ''' </summary>
    Public Structure WhereCondition
        Public LHSWhereCondColumn As String
        Public Op As String 'Only = and IN implemented for now
        Public RHSEqOrInValues As List(Of String) 'Used for = an IN operator
    End Structure

    Public Name As String
    Public mstrCalc As String
    Private mstrCalcAsExcelFormula As String
    Private mstrFuncType As String
    Private mstrFuncArg1 As String
    Private mstrFuncArg2 As String

#Region " Properties "
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Name is assigned before Calc because setting Calc parses at once, and DISTINCTLIST builds
    ''' its result from Name.
    ''' </summary>
    Public Sub New(ByVal xelVariable As XElement)
        Name = xelVariable.Attribute("name").Value
        Calc = xelVariable.Attribute("value").Value
    End Sub

    ''' <summary>
    ''' Each read reparses Calc in full to refresh the function fields.
    ''' </summary>
    Public ReadOnly Property Func() As String
        Get
            'Probably better way to do this but easiest is to call this - to fill in all data variables
            GetVariableCalcAsExcelFomula(Calc)

            Return mstrFuncType
        End Get
    End Property

    Public ReadOnly Property FuncArg1() As String
        Get
            'Probably better way to do this but easiest is to call this - to fill in all data variables
            GetVariableCalcAsExcelFomula(Calc)

            Return mstrFuncArg1
        End Get
    End Property

    Public ReadOnly Property FuncArg2() As String
        Get
            'Probably better way to do this but easiest is to call this - to fill in all data variables
            GetVariableCalcAsExcelFomula(Calc)

            Return mstrFuncArg2
        End Get
    End Property

    Public Property Calc() As String
        Get
            Return mstrCalc
        End Get
        Set(ByVal value As String)
            ' Setting Calc reparses immediately, so Name must already hold its final value for
            ' DISTINCTLIST.
            mstrCalc = value

            'Fill in excel formula version of calc
            mstrCalcAsExcelFormula = GetVariableCalcAsExcelFomula(mstrCalc)
        End Set
    End Property

    Public ReadOnly Property CalcAsExcelFormula() As String
        Get
            Return mstrCalcAsExcelFormula
        End Get
    End Property

    'We're assuming we'll never use the FUNC args in the WHERE - ie no LOOKUPXL(COL1, COL1, "COL2=" + LOOKUPXL(COL3, COL1, "COL1=10"))
    Public FinalCalc As String
#End Region


#Region " Private Methods "

    'Gets the actual excel formula
    Private Function GetVariableCalcAsExcelFomula(ByVal calc As String) As String
        ' Sets mstrFuncType and the argument fields only when a known function is recognised;
        ' otherwise they keep earlier values.
        Dim strFinalExcelFormula As String
        Dim strFuncType As String = ""
        Dim strFuncFullCalc As String = ""
        Dim strFuncArguments As String = ""
        Dim strRemainingFuncCalc As String = ""
        Dim strWhereCalc As String = ""
        Dim bolOutputHasWhere As Boolean = False
        Dim strCurrentWhereCreteria As String
        Dim mlstWhereConditions As New List(Of WhereCondition)

        ' Blank or whitespace-only calcs give "" and leave the function fields untouched.
        If Trim(calc) = "" Then
            Return ""
        End If

        strFinalExcelFormula = calc

        'Tokenise nested variable calcs
        Dim stkTokeniser As New StringTokenizer(strFinalExcelFormula, "'", "''")
        ' The tokenizer is kept until the end, where its tokens restore the final formula. For SUM
        ' without WHERE this tokenized calc is the formula.
        strFinalExcelFormula = stkTokeniser.ExpressionTokenized

        'Separate out the WHERE section
        Dim arrstrWhereSplit() As String = Split(calc, "WHERE", , vbTextCompare)
        strFuncFullCalc = LTrim(arrstrWhereSplit(0))
        If UBound(arrstrWhereSplit) = 1 Then
            strWhereCalc = Trim(arrstrWhereSplit(1))
        End If

        'Get the function perform
        If strFuncFullCalc.ToUpper Like "SUM(*" Then
            strFuncType = "SUM"
        End If
        If strFuncFullCalc.ToUpper Like "VALUEOF(*" Then
            strFuncType = "VALUEOF"
        End If
        If strFuncFullCalc.ToUpper Like "FIRSTVALUEOF(*" Then
            strFuncType = "FIRSTVALUEOF"
        End If
        If strFuncFullCalc.ToUpper Like "MAX(*" Then
            strFuncType = "MAX"
        End If
        If strFuncFullCalc.ToUpper Like "MIN(*" Then
            strFuncType = "MIN"
        End If
        If strFuncFullCalc.ToUpper Like "MONTHADD(*" Then
            strFuncType = "MONTHADD"
        End If
        If strFuncFullCalc.ToUpper Like "FORMATDATE(*" Then
            strFuncType = "FORMATDATE"
        End If
        If strFuncFullCalc.ToUpper Like "FORMATYMDPERIOD(*" Then
            strFuncType = "FORMATYMDPERIOD"
        End If
        If strFuncFullCalc.ToUpper Like "FORMATDMYPERIOD(*" Then
            strFuncType = "FORMATDMYPERIOD"
        End If
        If strFuncFullCalc.ToUpper Like "CONVERT_INTYMDDATE_TODATE(*" Then
            strFuncType = "CONVERT_INTYMDDATE_TODATE"
        End If
        If strFuncFullCalc.ToUpper Like "CONCAT(*" Then
            strFuncType = "CONCAT"
        End If
        ' Unlike the others, this needs a comma and the text must end with ")".
        If strFuncFullCalc.ToUpper Like "DISTINCTLIST(*,*)" Then
            strFuncType = "DISTINCTLIST"
        End If

        'Nothing of these functions - simply just return the calc
        If strFuncType = "" Then
            Return calc
        End If

        mstrFuncType = strFuncType

        'Build the final excel formula
        strRemainingFuncCalc = Replace(strFuncFullCalc, strFuncType & "(", "", 1, , vbTextCompare)
        strRemainingFuncCalc = Replace(strRemainingFuncCalc, ")", "", , , vbTextCompare)

        strFuncArguments = strRemainingFuncCalc
        ' Defaults to the whole argument list; two-argument functions overwrite it below with the
        ' part before the first comma.
        mstrFuncArg1 = strFuncArguments

        'We have wheres!
        If strWhereCalc <> "" Then
            bolOutputHasWhere = True

            strWhereCalc = Replace(strWhereCalc, "WHERE", "", 1, 1, vbTextCompare)
            strWhereCalc = LTrim(strWhereCalc)

            'Get all the conditions - AND only
            Dim arrstrConditions() As String = Split(strWhereCalc, " AND ")
            Dim objSingleCondition As WhereCondition
            For Each strCurrentWhereCreteria In arrstrConditions
                objSingleCondition = New WhereCondition
                objSingleCondition.RHSEqOrInValues = New List(Of String)
                ' = is tested first, so any condition containing "=" is treated as equality.
                If strCurrentWhereCreteria Like "*=*" Then
                    objSingleCondition.Op = "="
                ElseIf strCurrentWhereCreteria.ToUpper Like "* IN *" Or strCurrentWhereCreteria.ToUpper Like "* IN(*" Then
                    objSingleCondition.Op = "IN"
                Else
                    Throw New Exception(LangResource.GetResValue("DALBENO_VARIABLE_GETVARIABLECALCASEXCELFOMULA_INVALID_OPERATOR", "Invalid operator for WHERE clause - can only use = or IN"))
                End If

                Dim arrstrWhereColumnAndValue() As String = Split(strCurrentWhereCreteria, objSingleCondition.Op)

                objSingleCondition.LHSWhereCondColumn = arrstrWhereColumnAndValue(0)
                ' The value is what remains after the column and operator. Example: "COL1='A'"
                ' gives column "COL1" and value "'A'".
                Dim whereValue As String = Replace(strCurrentWhereCreteria, objSingleCondition.LHSWhereCondColumn & objSingleCondition.Op, "", 1, , vbTextCompare)
                If objSingleCondition.Op = "=" Then
                    objSingleCondition.RHSEqOrInValues.Add(Trim(whereValue))
                ElseIf objSingleCondition.Op = "IN" Then
                    ' Example: "COL IN ('A','B')" leaves "('A','B')", then the first "(" and last
                    ' character are dropped, giving 'A' and 'B'.
                    whereValue = Trim(whereValue)
                    whereValue = Replace(whereValue, "(", "", 1, 1, vbTextCompare)
                    whereValue = Mid(whereValue, 1, whereValue.Length - 1) 'remove last ")"
                    Dim arrstrWhereInValues() As String = Split(whereValue, ",")
                    For Each currentInValue As String In arrstrWhereInValues
                        currentInValue = Trim(currentInValue)
                        objSingleCondition.RHSEqOrInValues.Add(currentInValue)
                    Next
                Else
                    Throw New Exception(objSingleCondition.Op & LangResource.GetResValue("DALBENO_VARIABLE_GETVARIABLECALCASEXCELFOMULA_OPERATOR_NOT_IMPLEMENTED", " operator for WHERE not implemented"))
                End If

                mlstWhereConditions.Add(objSingleCondition)
            Next
        End If

        'SUMIFS functionality
        If strFuncType = "SUM" Then
            ' Without WHERE, SUM(range) is already valid Excel, so the tokenized calc is kept as
            ' it is.
            If bolOutputHasWhere Then
                'SUMIFS(A1:A1000, B1:B1000, "X", C1:C1000, "Y"
                strFinalExcelFormula = ""

                ' When the first condition is IN, the other conditions are ignored. Example: C IN
                ' ('X','Y') gives SUMIFS(A,C,"X")+SUMIFS(A,C,"Y").
                If mlstWhereConditions(0).Op = "IN" Then 'Only first condition for IN supported
                    'SUMIFS(A1:A100, C1:C100,"A") + SUMIFS(A1:A100, C1:C100,"B") + SUMIFS(A1:A100, C1:C100,"C")
                    For Each strSingleInValue As String In mlstWhereConditions(0).RHSEqOrInValues 'Only first condition for IN supported
                        If strFinalExcelFormula <> "" Then
                            strFinalExcelFormula &= "+"
                        End If
                        strFinalExcelFormula &= "SUMIFS(" & strFuncArguments & "," & mlstWhereConditions(0).LHSWhereCondColumn & "," & strSingleInValue & ")" 'Only first condition for IN supported
                    Next
                Else
                    ' Each condition adds a range/criteria pair using only its first value.
                    strFinalExcelFormula = "SUMIFS(" & strFuncArguments

                    Dim objWhereCondition As WhereCondition
                    For Each objWhereCondition In mlstWhereConditions
                        strFinalExcelFormula &= "," & objWhereCondition.LHSWhereCondColumn & "," & objWhereCondition.RHSEqOrInValues(0)
                    Next

                    strFinalExcelFormula &= ")" 'End of SUMIFS(
                End If
            End If
        End If

        'VALUEOF
        If strFuncType = "VALUEOF" Then
            'INDEX(D1:D, MATCH("CHARLIE CHAPLIN",C1:C,0))
            Dim objWhereCondition As WhereCondition
            ' VALUEOF needs a WHERE clause; without one, index 0 throws. MATCH type 0 finds the
            ' first exact match.
            objWhereCondition = mlstWhereConditions(0)

            strFinalExcelFormula = "INDEX(" & strFuncArguments & ", MATCH(" & objWhereCondition.RHSEqOrInValues(0) & "," & objWhereCondition.LHSWhereCondColumn & ",0))"
        End If

        If strFuncType = "FIRSTVALUEOF" Then
            ' Row 2 is the first row below the header; Evaluate reads the same cell directly.
            strFinalExcelFormula = String.Format("INDEX({0}, 2, 1)", strFuncArguments)
        End If

        If strFuncType = "MAX" Then
            strFinalExcelFormula = String.Format("MAX({0})", strFuncArguments)
        End If

        If strFuncType = "MIN" Then
            strFinalExcelFormula = String.Format("MIN({0})", strFuncArguments)
        End If

        'FORMULA LOGIC:
        'Step 1 - get the YEAR value
        'The YEAR changes when the month plus the months added crosses a year boundary.
        '
        'Step 2 - get the MONTH value
        'M = MOD(MONTH(A) + b,12) + IF(MOD(MONTH(A) + b,12)=0,12,0)
        'A remainder of 0 means the 12th month (December).
        '
        'Step 3 - get the DAY value
        'The number of days in the resulting month, with one day added to February in years divisible by 4.
        Dim strFinalFormulaStep1 As String
        Dim strFinalFormulaStep2 As String

        If strFuncType = "MONTHADD" Then
            ' Example: A = 15 Nov 2020, b = 3, so MONTH+b = 14. Year is 2020 - 1 +
            ' CEILING(14/12,1) = 2021. Month is MOD(14,12) = 2. Day is 28, giving DATE(2021,2,28).
            ' The day is always the target month's length, so the input day is never used.
            Dim strAfterPlusBefore As String = "YEAR({0}) + IF(SIGN(MONTH({0})+{1})>=0,-1,0) + CEILING(((MONTH({0})+{1})/12), SIGN(MONTH({0})+{1})*1)"
            Dim strInbetweenPlusBefore As String = "MOD(MONTH({0})+{1}, 12) + IF(MOD(MONTH({0})+{1}, 12)=0,12,0)"
            Dim strLeapYearCheck As String = "INDEX({0},{1}) + IF(AND({1}=2,MOD({2},4)=0),1,0)"
            Dim strDatePart As String
            Dim strMonthsAdd As String

            ' The arguments must contain a comma; with none, InStr returns 0 and Left gets length
            ' -1 and throws. The same holds for FORMATDATE, FORMATYMDPERIOD, CONCAT and
            ' DISTINCTLIST.
            Dim intIndexComma As Integer = InStr(strFuncArguments, ",")
            strDatePart = Left(strFuncArguments, intIndexComma - 1)
            strMonthsAdd = Mid(strFuncArguments, intIndexComma + 1)

            mstrFuncArg1 = strDatePart
            mstrFuncArg2 = strMonthsAdd

            strAfterPlusBefore = String.Format(strAfterPlusBefore, strDatePart, strMonthsAdd)
            strInbetweenPlusBefore = String.Format(strInbetweenPlusBefore, strDatePart, strMonthsAdd)
            strLeapYearCheck = String.Format(strLeapYearCheck, "{31,28,31,30,31,30,31,31,30,31,30,31}", strInbetweenPlusBefore, strAfterPlusBefore)

            strFinalExcelFormula = String.Format("DATE({0},{1},{2})", strAfterPlusBefore, strInbetweenPlusBefore, strLeapYearCheck)
        End If

        If strFuncType = "FORMATDATE" Then
            'TEXT(DATE, FORMAT) formats the date
            Dim strDatePart As String
            Dim strFormat As String

            Dim intIndexComma As Integer = InStr(strFuncArguments, ",")
            strDatePart = Left(strFuncArguments, intIndexComma - 1)
            strFormat = Mid(strFuncArguments, intIndexComma + 1)

            mstrFuncArg1 = strDatePart
            mstrFuncArg2 = strFormat

            strFinalExcelFormula = "TEXT(" & strDatePart & ", " & strFormat & ")"
        End If

        If strFuncType = "FORMATYMDPERIOD" Then
            'TEXT(Date,Format)
            'Assuming of the format FORMATYMD(YYYYMM, 'MMM-YY')

            Dim strIntYMDPeriod As String
            Dim strFormat As String

            Dim intIndexComma As Integer = InStr(strFuncArguments, ",")
            strIntYMDPeriod = Left(strFuncArguments, intIndexComma - 1)
            strFormat = Mid(strFuncArguments, intIndexComma + 1)

            mstrFuncArg2 = strFormat

            ' Year is taken from characters 1-4 and month from characters 5-6 of the period text.
            ' FuncArg1 keeps the full argument list here.
            strFinalFormulaStep1 = "DATE(MID(" & strIntYMDPeriod & ", 1, 4), MID(" & strIntYMDPeriod & ", 5, 2), MID(" & strIntYMDPeriod & ", 5, 2))"
            strFinalFormulaStep2 = "TEXT(" & strFinalFormulaStep1 & ", " & strFormat & ")"

            strFinalExcelFormula = strFinalFormulaStep2
        End If

        If strFuncType = "CONVERT_INTYMDDATE_TODATE" Then 'Ie tk1date, tk1year, tk1month
            ' Expects YYYYMMDD text. Example: 20210315 gives DATE(2021,03,15). The whole argument
            ' list is used, with no comma split.
            strFinalExcelFormula = "DATE(MID(" & strFuncArguments & ", 1, 4), MID(" & strFuncArguments & ", 5, 2), MID(" & strFuncArguments & ", 7, 2))"

        End If

        If strFuncType = "CONCAT" Then
            'CONCATENATE(A,B,C)

            Dim strString1 As String
            Dim strString2 As String

            Dim intIndexComma As Integer = InStr(strFuncArguments, ",")
            strString1 = Left(strFuncArguments, intIndexComma - 1)
            ' Everything after the first comma passes through, so further commas become further
            ' CONCATENATE arguments.
            strString2 = Mid(strFuncArguments, intIndexComma + 1)

            mstrFuncArg1 = strString1
            mstrFuncArg2 = strString2

            strFinalExcelFormula = "CONCATENATE(" & strString1 & ", " & strString2 & ")"

        End If

        If strFuncType = "DISTINCTLIST" Then
            Dim strString1 As String
            Dim strString2 As String

            Dim intIndexComma As Integer = InStr(strFuncArguments, ",")
            strString1 = Left(strFuncArguments, intIndexComma - 1)
            strString2 = Mid(strFuncArguments, intIndexComma + 1)

            mstrFuncArg1 = strString1
            mstrFuncArg2 = strString2

            'Final name of named range when the distinct list is added as a GLOBAL
            strFinalExcelFormula = "XLGENIE_GLOBAL_" & Replace(Me.Name, "@@GLOBAL_", "", , , vbBinaryCompare)

        End If

        'All functions will have this UNTOKENISER CALL
        strFinalExcelFormula = stkTokeniser.GetUntokenizedExpressionFromExpressionUsingCurrentTokens(strFinalExcelFormula)

        'Double quotes are doubled, escaped single quotes ('') are kept aside as &&SQUOT;; while the remaining
        'single quotes become double quotes, and are then restored as single quotes.
        strFinalExcelFormula = strFinalExcelFormula.Replace("""", """""")

        ' Parking '' first stops the next line from turning it into "". Example: 'O''Brien'
        ' becomes "O'Brien".
        strFinalExcelFormula = strFinalExcelFormula.Replace("''", "&&SQUOT;;")

        strFinalExcelFormula = strFinalExcelFormula.Replace("'", """")

        strFinalExcelFormula = strFinalExcelFormula.Replace("&&SQUOT;;", "'")

        ' Callers get bare text, e.g. 'MMM-YY' becomes MMM-YY.
        mstrFuncArg1 = Replace(mstrFuncArg1, "'", "")
        mstrFuncArg2 = Replace(mstrFuncArg2, "'", "")

        Return strFinalExcelFormula
    End Function

#End Region


End Class
