' Builds the SQL text for a report from its stored expression rows, or returns just one clause of
' it, as chosen by ThisClauseOnly. One pass over the report's expression recordset sorts each row
' by entity type into the select list, the GROUP BY list, WHERE filters, parameter conditions,
' HAVING filters and the ORDER BY list. During that pass, counters track opening and closing logic
' brackets so that unbalanced groups can be closed afterwards. The FROM list then comes from
' source expressions read while walking the container's child rows, and a row mask clause from
' GetRowMaskClause is added to the filter. When SubSysVars is True, the method first calls itself
' once with SubSysVars False and loads the container's system variable lists. At the end it passes
' every clause string through date and general system variable substitution before returning the
' requested piece.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports BICore.UpgradeSupport

Imports ADOR

Partial Class CXLentReport
    Implements PLLIB.IBrowsable, PLLIB.IEditable, PLLIB.IDeletable, PLLIB.IDescribable, PLLIB.IDisplay, PLLIB.ICopy, PLLIB.IParseable, PLLIB.ICustomMethods, PLLIB.ISignalUI, PLLIB.IMoveable, PLLIB.IPermissionCheck, _IExposeMandatoryFields

    ''' ************************************************************************************************************
    ''' FILE NAME:   CReport.cls
    '''
    ''' DESCRIPTION: This class represents the Report Entity.
    '''              It is a container of Container Properties and adds the Selects and
    '''              Where clauses collection
    ''' ************************************************************************************************************
    ''' ************************************************************************************************************
    ''' MODIFICATIONS
    ''' reason    -   Creation
    ''' ************************************************************************************************************
    Public Function GetSQLNormal(Optional ByVal LimitRows As Integer = -1, Optional ByVal DateFormat As String = "", Optional ByVal DateDelimiter As String = "", Optional ByVal ThisClauseOnly As String = "SQL", Optional ByVal SubstituteParams As Boolean = False, Optional ByVal ParamVals As Object = Nothing, Optional ByVal MatchParamIdentifiers As Boolean = True, Optional ByVal SubSysVars As _
    Boolean = True) As String
        ' Clause buffers grow by string concatenation during the loop; each stays Nothing until
        ' its first append, and Visual Basic concatenates a Nothing string as empty text.
        Dim SelectClauseStr As String
        Dim FromClauseStr As String
        Dim GroupByClauseStr As String
        Dim OrderByClauseStr As String
        Dim FilterClauseStr As String
        Dim ParamsClauseStr As String
        Dim VariablesStr As String
        Dim HavingStr As String


        ' FiltersStr holds WHERE conditions from filter rows without an aggregator, HavingStr
        ' holds those with one, and VariablesStr holds conditions built from parameter rows;
        ' FilterClauseStr later joins FiltersStr and VariablesStr.
        Dim AggsClauseStr As String
        Dim FiltersStr As String
        Dim ParamStr As String

        Dim Label As String
        Dim strSQL As String
        Dim rsData As ADODB.Recordset
        Dim strOperandExpr As String
        ' lngSubQueryParamCount indexes avarSubQueryParams, which records the operator id of each
        ' parameter that needs a comparator and is later passed to SubstituteParameters together
        ' with ParamVals.
        Dim lngSubQueryParamCount As Integer
        Dim avarSubQueryParams As Object
        ' Bracket counters: dblHavingFilt and dblWhereFilt count opening and closing breakers on
        ' plain filters, dblAggFilt and dblHaving do the same for aggregate filters, and
        ' dblSubQueryParams and dblParams do it for parameters.
        Dim dblHavingFilt As Integer
        Dim dblWhereFilt As Integer
        Dim dblParams As Integer
        Dim dblSubQueryParams As Integer
        Dim objOperator As CXLentOperator
        Dim lngOperator As CXLentOperator.eOperators
        Dim strAggWrapper As String
        Dim strAggComparator As String
        Dim strWrapper As String
        Dim strComparator As String
        Dim strTempFilterDesc As String
        Dim strParam As String
        Dim vaDisplayAliases As Object
        Dim dblHaving As Integer
        Dim dblAggFilt As Integer
        Dim lngAggCount As Integer
        Dim lngAggFilt As Integer
        ' Each flag stays True until the first condition of its group is written, so only that
        ' first condition gets the [PRE_PARENTHESIS_HERE] placeholder.
        Dim xFirstFilt As Boolean
        Dim xFirstAggFilt As Boolean
        Dim xFirstParam As Boolean
        Dim objBrowse As PLLIB.IBrowsable
        Dim objChildren As PLLIB.IBrowsable
        Dim booOrFilters As Boolean
        Dim booColToCol As Boolean
        Dim objLookupData As CLookupData
        Dim strExpressionPart As String

        ' lngDupFieldCount counts display rows in recordset order and numbers the Column_n
        ' aliases, so the third display row gets Column_3.
        Dim lngDupFieldCount As Integer
        Dim strAlias As String

        Dim aSysVars As Object
        Dim aDateSysVars As Object


        '' PREPARE LITERAL SUPPORT CONSTANTS
        Dim booSupportsLiterals As Boolean
        Dim booSupportsNonAliasGroup As Boolean
        Dim booHasAggregates As Boolean
        ' Capability flags are read once before the loop. They decide whether Excel expressions
        ' become quoted literals, and whether the select list and GROUP BY use Column_n aliases.
        booSupportsLiterals = SupportsLiterals
        booSupportsNonAliasGroup = SupportsNonAliasGroupBy
        booHasAggregates = HasAggregateDisplays

        ' The loop emits rows in recordset order, so the order of this recordset fixes the order
        ' of select columns, conditions and sort keys.
        rsData = GetReportExpressionData(ID, Nothing, True)

        ' CREATE INSTANCE OF Operator Object
        objOperator = New CXLentOperator
        ' The operator object is refreshed once here. Each filter and parameter row then positions
        ' it with SSeek and reads tech_op, Name and needs_comparator from its current record.
        PLLIBICast_definst.CastXBrowsable(objOperator).Refresh()

        ' PREPROCESS GLOBAL VARIABLES - THEY NEED TO BE INSERTED AT TOP OF SEPARATE LINE
        If SubSysVars Then

            ' This block runs only when SubSysVars is True, and the inner call passes SubSysVars
            ' False, so it skips this block and the recursion stays one level deep; the returned
            ' text is not kept.
            Call GetSQLNormal(LimitRows, DateFormat, DateDelimiter, "VARIABLES", SubstituteParams, ParamVals, MatchParamIdentifiers, SubSysVars:=False)

            ' aSysVars feeds SubstituteSysVars for filter operands and for the finished strings;
            ' aDateSysVars, fetched with True, goes to the date preparation step at the end. When
            ' SubSysVars is False, both stay Nothing.
            aSysVars = GetContainerSysVarList(MyContainer.ID, False)

            aDateSysVars = GetContainerSysVarList(MyContainer.ID, True)

        End If

        ' GET LOOKUP OBJECT TO REGISTER ALIASES FOR AGGREGATORS
        objLookupData = goIxsaNixFactory.GetLookupDataObject(CXLentFactory.eSupportedLookupObjects.eAggregates)


        With rsData
            ' An empty recordset skips the whole loop and leaves every clause buffer empty, so
            ' only the FROM part and any row mask clause are produced.
            If Not (.EOF And .BOF) Then

                ' The per-report counters and first-condition flags are set here, before the loop
                ' reads any row.
                lngAggCount = 0

                dblHavingFilt = 0
                dblWhereFilt = 0
                dblSubQueryParams = 0
                dblParams = 0

                xFirstFilt = True
                xFirstAggFilt = True
                xFirstParam = True

                lngAggFilt = 0


                Do While Not .EOF


                    ' Each display row adds one select item and, when it is not aggregated, one
                    ' GROUP BY entry.
                    If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eDisplay Then

                        lngDupFieldCount += 1

                        'is this an aggregator, or a dupview?
                        If MapNull(.Fields("Aggregator").Value, 0) > 0 Then
                            ' OK, we have an aggregator
                            ' get an instance of the aggregator object
                            If objLookupData.SSeek(.Fields("Aggregator").Value) Then
                                ' A known aggregator wraps the expression in its lookup code and a
                                ' closing bracket; if the code were SUM, the item would become
                                ' SUM(expr). lngAggCount later decides whether GROUP BY is kept at
                                ' all.
                                lngAggCount += 1
                                strAggWrapper = objLookupData.Code & "("
                                strAggComparator = ")"

                            Else
                                ' An aggregator id missing from the lookup raises
                                ' UNKNOWN_AGGREGATOR with the row's entity name and this report's
                                ' Name.
                                GLOB.AXLentAdmin.Errors("UNKNOWN_AGGREGATOR").RaiseMe(New Object() {.Fields("report_entity_name").Value, Name})
                            End If
                        Else
                            ' Plain displays get empty wrappers, and an empty wrapper is what
                            ' qualifies a row for GROUP BY below.
                            strAggWrapper = ""
                            strAggComparator = ""
                        End If


                        '---------------------------------------
                        ' FORMAT EXPRESSION
                        '---------------------------------------
                        If booSupportsLiterals Then
                            ' With literal support, an Excel expression becomes a quoted string
                            ' starting with =, so expression abc yields '=abc'. Other expressions
                            ' are used as stored.
                            strExpressionPart = IIf(.Fields("is_raw_field").Value = eExpressionTypes.eExcelExpr, "'=", "") & GetSQLCESafeValue(CType(rsData, ADOR.Recordset), "expression_source") & IIf(.Fields("is_raw_field").Value = eExpressionTypes.eExcelExpr, "'", "")
                        Else
                            ' Without literal support, an Excel expression is replaced by the
                            ' number 0, so the select list still has an item at that position;
                            ' other expressions pass through unchanged.
                            strExpressionPart = IIf(.Fields("is_raw_field").Value = eExpressionTypes.eExcelExpr, 0, GetSQLCESafeValue(CType(rsData, ADOR.Recordset), "expression_source"))
                        End If


                        '-------------------------------------------------
                        ' This is the New Alias Format for Dup Columns in the select clause
                        '-------------------------------------------------
                        strAlias = "Column_" & lngDupFieldCount

                        ' The select item is appended here without its alias or separator; both
                        ' are added further down, once any duplicate name is known.
                        SelectClauseStr = SelectClauseStr & strAggWrapper & strExpressionPart & strAggComparator


                        ' IF GROUP BY SUPPORTED, AND AGGREGATES ARE AVAILABLE, CONSTRUCT QUERY ACCORDINGLY
                        If FeatureSupported(21) Then

                            ' Aggregated items and Excel expressions never enter GROUP BY. In this
                            ' branch, a row whose ommit_in_group_by is -1 (True) is also left out,
                            ' while a Null value counts as not omitted.
                            If (strAggWrapper = "" And .Fields("is_raw_field").Value <> eExpressionTypes.eExcelExpr) And (IsDBNull(.Fields("ommit_in_group_by").Value) OrElse .Fields("ommit_in_group_by").Value <> -1) Then

                                ' When the database cannot group by non-alias expressions and the
                                ' report has aggregates, GROUP BY lists the Column_n alias that
                                ' the select list gives the same item further down.
                                If Not booSupportsNonAliasGroup And booHasAggregates Then
                                    GroupByClauseStr = GroupByClauseStr & strAlias & ", " & vbNewLine

                                Else
                                    ' Otherwise the full expression is repeated in GROUP BY. Each
                                    ' entry ends with a comma and newline, which are trimmed after
                                    ' the loop.
                                    GroupByClauseStr = GroupByClauseStr & strExpressionPart & ", " & vbNewLine

                                End If

                            End If


                        Else
                            ' ONLY APPEND THE GROUP BY IF NO WRAPPER EXISTS
                            If (strAggWrapper = "" And .Fields("is_raw_field").Value <> eExpressionTypes.eExcelExpr) Then
                                ' Without feature 21, the ommit_in_group_by column is ignored and
                                ' only the wrapper and Excel checks apply.
                                If Not booSupportsNonAliasGroup And booHasAggregates Then
                                    GroupByClauseStr = GroupByClauseStr & strAlias & ", " & vbNewLine

                                Else
                                    GroupByClauseStr = GroupByClauseStr & strExpressionPart & ", " & vbNewLine

                                End If

                            End If
                        End If '' end IF formated expr


                        '' CHECK IF THIS IS A DUP COLUMN NAME - START
                        'Varibale for duplicate field name '
                        Dim strDupName As String

                        Dim intDupAttempt As Integer
                        ' Duplicate detection compares the row's expression_source with every name
                        ' already stored in vaDisplayAliases.
                        intDupAttempt = 1

                        Dim strName As String
                        strName = MapNull(GetSQLCESafeValue(CType(rsData, ADOR.Recordset), "expression_source"), "")

                        strDupName = strName

                        '-- Check if the Given Display Alias (or name) is a duplicate --'
                        Do Until Not IsIn(vaDisplayAliases, strDupName)

                            ' Each clash advances the counter and tries DupFieldName_n from n = 2
                            ' upward. For three display rows with the same expression, the first
                            ' keeps its text, the second becomes DupFieldName_2, and the third
                            ' clashes with DupFieldName_2 and takes DupFieldName_3.
                            intDupAttempt = intDupAttempt + 1

                            strDupName = "DupFieldName_" & CStr(intDupAttempt)

                        Loop

                        strName = strDupName

                        '-------------------------------------------------------------'
                        ' Add the field to the VariantArray                          '
                        '-------------------------------------------------------------'

                        ' WithGroupBy_method, and has aggs
                        If (Not booSupportsNonAliasGroup And booHasAggregates) Then
                            ' In alias mode every select item is named Column_n so GROUP BY can
                            ' refer to it; the duplicate-checked name is then only stored, not
                            ' emitted.
                            SelectClauseStr = SelectClauseStr & " AS """ & strAlias & """ "
                        Else
                            ' Outside alias mode, only a renamed duplicate gets an AS clause; the
                            ' first occurrence of a name carries no alias.
                            If intDupAttempt > 1 Then
                                SelectClauseStr = SelectClauseStr & " AS """ & strName & """ "
                            End If
                        End If

                        ' Every item ends with a comma and newline; the last four characters are
                        ' removed after the loop.
                        SelectClauseStr = SelectClauseStr & ", " & vbNewLine


                        ' The first ReDim creates indices 0 and 1 and stores the name at index 1,
                        ' so names start at index 1. Each later row grows the array by one and
                        ' stores at the new top index.
                        If IsArray(vaDisplayAliases) Then
                            ReDim Preserve vaDisplayAliases(UBound(vaDisplayAliases) + 1)
                        Else
                            ReDim vaDisplayAliases(1)
                        End If
                        vaDisplayAliases(UBound(vaDisplayAliases)) = strName
                        '' CHECK FOR DUPS - END


                    End If ' end display type


                    '''---------------------------------------------------------------------------------------------
                    ''' Handle the where clause
                    '''---------------------------------------------------------------------------------------------
                    ''' WRAPPER - built via syntax: OP1.., => OP1..,[<wrapper>[< OP1 >]<comparator>]..,
                    ''' COMPARATOR - built via syntax: OP1.., => OP....[<wrapper>[< OP1 >]<comparator>]....,
                    '''---------------------------------------------------------------------------------------------
                    If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eFilter Or .Fields("report_entity_type_id").Value = enumRptEntityGroups.eAggFilter Then

                        ' SELECT THE OPERATOR TECH SETTING
                        lngOperator = .Fields("operator_id").Value

                        ' BUILD THE ARRAY OF OPERATORS THAT DO NOT HAVE PARAMS
                        Dim VariantType As Object
                        ' Parallel query operators are excluded here, so a filter row using one
                        ' adds nothing to any clause.
                        VariantType = New Object() {CXLentOperator.eOperators.eNotInParallelQuery, CXLentOperator.eOperators.eInParallelQuery}

                        If Not IsIn(VariantType, lngOperator) Then

                            ' APPEND COMPARATOR Where appropriate
                            strWrapper = GetDataTypeAttribute(.Fields("adtype").Value, "WRAPPER", DateDelimiter)
                            ' The wrapper comes from the row's ADO data type. Aggregate filters
                            ' count toward lngAggFilt, which keeps GROUP BY alive, and their
                            ' wrapper may be replaced by OverRideWrapperForAggs based on the
                            ' aggregator.
                            If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eAggFilter Then
                                lngAggFilt = lngAggFilt + 1
                                strWrapper = OverRideWrapperForAggs(strWrapper, .Fields("Aggregator").Value)
                            End If


                            ' SELECT THE OPERATOR TYPE
                            With PLLIBICast_definst.CastXBrowsable(objOperator)
                                ' SSeek moves the operator object to this operator id. The Name
                                ' and tech_op read next, and needs_comparator read after the
                                ' operand is built, all come from this record.
                                .SSeek(lngOperator)

                                ' Store the Desc of the Operator
                                strTempFilterDesc = .Name

                                ' CACHE THE COMPARATOR AND WRAPPER LOGIC
                                strComparator = .RawData.Fields("tech_op").Value
                            End With


                            ' SET THE BOOLEAN OR FILTER AND DETERMINE THE CONSTANT USED TO CONNECT MULTIPLE FILTERS
                            booOrFilters = MapNull(.Fields("boolean_or_filter").Value, False)

                            ' SET FILTER-BETWEEN OPERATOR
                            If strComparator = "" Then
                                ' An operator with an empty tech_op uses its Name as the SQL
                                ' comparator text.
                                strComparator = strTempFilterDesc
                            End If


                            ' HANDLE CASE of comp specified as Passthrough
                            strOperandExpr = SubstituteSysVars(MapNull(.Fields("Comparator").Value, ""), False, False, False, aSysVars, Nothing, False)

                            ' SET THE CHECK BOX Where Col-To-Col is supported
                            If FeatureSupported(7) Then
                                ' A filter is column-to-column only when feature 7 is supported
                                ' and filt_type is eColToCol; a Null filt_type counts as eNormal.
                                If MapNull(.Fields("filt_type").Value, CXLentRptEntity.eSpecialFiltType.eNormal) = CXLentRptEntity.eSpecialFiltType.eColToCol Then
                                    booColToCol = True
                                Else
                                    booColToCol = False
                                End If
                            Else
                                booColToCol = False
                            End If

                            ' DECIPHER COLUMN TO COLUMN FROM NON BUILT_IN OPERATORS
                            ' REMOVE THE WRAPPER IF COL TO COL
                            If booColToCol Then

                                ' Column-to-column operands are not wrapped. A numeric operand is
                                ' taken as an expression id and resolved to its source text by
                                ' GetExpressionSource; any other text is used as written.
                                strWrapper = ""
                                If IsNumeric(strOperandExpr) Then
                                    ' GET HERE IF rawfields was selected.
                                    ' get here if col and existing display again
                                    strOperandExpr = GetExpressionSource(strOperandExpr)
                                Else
                                    ' GET HERE IF RAWFIELD CHOSEN IN THE FILTER Col-Col IN FILTER section
                                    strOperandExpr = strOperandExpr
                                End If
                            Else
                                ' PARSE/FORMAT THE DATA TYPE ACCORDING TO ITS TYPE
                                If (lngOperator <> CXLentOperator.eOperators.eIn) And (lngOperator <> CXLentOperator.eOperators.eNotIn) Then
                                    ' For ordinary operands, IsCorrectType formats the value for
                                    ' the column's ADO type using DateFormat and DateDelimiter. IN
                                    ' and NOT IN lists skip this step and are handled by WrapParam
                                    ' below.
                                    strOperandExpr = IsCorrectType(strOperandExpr, .Fields("adtype").Value, True, DateFormat, DateDelimiter)
                                End If
                            End If

                            ' FORMAT FOR ' SINGLE QUOTE STRING
                            If InStr(strOperandExpr, "'") > 0 Then ' format it for single quote strings
                                ' An operand containing a single quote goes through
                                ' ReplaceSingleQuotes before any wrapper is added.
                                strOperandExpr = ReplaceSingleQuotes(strOperandExpr)
                            End If


                            ' In a template operator, << and >> become the wrapper before PARAM
                            ' is replaced with the operand, so any << or >> inside the operand
                            ' text is left alone. For example, "LIKE <<%PARAM%>>" with
                            ' wrapper ' and operand abc gives "LIKE '%abc%'".
                            If strComparator Like "*<<*PARAM*>>*" Then
                                strComparator = Replace(strComparator, "<<", strWrapper)
                                strComparator = Replace(strComparator, ">>", strWrapper)
                                strComparator = Replace(strComparator, "PARAM", strOperandExpr)

                                ' The operand now sits inside the comparator, so it is cleared to
                                ' keep it from being appended a second time.
                                strOperandExpr = ""
                            Else
                                If lngOperator = CXLentOperator.eOperators.eIn Or lngOperator = CXLentOperator.eOperators.eNotIn Then


                                    ' IN and NOT IN lists are formatted by WrapParam for the data
                                    ' type and then put in brackets.
                                    strOperandExpr = WrapParam(strOperandExpr, .Fields("adtype").Value)
                                    strOperandExpr = "(" & strOperandExpr & ")"
                                Else
                                    If lngOperator = CXLentOperator.eOperators.eInSubQuery Or lngOperator = CXLentOperator.eOperators.eNotInSubQuery Then
                                        If IsNumeric(strOperandExpr) Then
                                            ' A numeric subquery operand is read as another
                                            ' report's id and replaced by that report's SQL from
                                            ' GetReportSQL, which receives the same ParamVals.
                                            ' Other text is used as a literal subquery. Both are
                                            ' bracketed, starting on a new line.
                                            strOperandExpr = "(" & vbNewLine & GetReportSQL(strOperandExpr, -1, DateFormat, DateDelimiter, "SQL", True, ParamVals, False) & ")"
                                        Else
                                            strOperandExpr = "(" & vbNewLine & strOperandExpr & ")"
                                        End If
                                    Else
                                        If lngOperator = CXLentOperator.eOperators.eInParallelQuery Or lngOperator = CXLentOperator.eOperators.eNotInParallelQuery Then

                                            Debugger.Break()

                                        Else

                                            ' Any other operator surrounds the operand with the
                                            ' data type wrapper, so with wrapper ' the operand abc
                                            ' becomes 'abc'.
                                            strOperandExpr = strWrapper & strOperandExpr & strWrapper
                                        End If
                                    End If
                                End If
                            End If

                            ' For operators flagged as not needing a comparator, only the
                            ' expression and comparator text are kept, and the operand built above
                            ' is dropped.
                            If Not PLLIBICast_definst.CastXBrowsable(objOperator).RawData.Fields("needs_comparator").Value Then
                                strOperandExpr = ""
                            End If


                            ' Only the first filter gets the placeholder, and it is later replaced
                            ' with the missing opening brackets. Normal filters use xFirstFilt
                            ' and aggregate filters use xFirstAggFilt, so each gets its own
                            ' first placeholder.
                            Label = IIf(booOrFilters, "OR ", "AND ") & IIf(IIf(.Fields("report_entity_type_id").Value = enumRptEntityGroups.eAggFilter, xFirstAggFilt, xFirstFilt), "[PRE_PARENTHESIS_HERE]", "")


                            ' Clearing the flag for the group just used makes later rows of that
                            ' group start with only the connector; for example, a second OR filter
                            ' begins with "OR ".
                            If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eAggFilter Then
                                xFirstAggFilt = False
                            Else
                                xFirstFilt = False
                            End If

                            ' An opening breaker adds " (" after the connector. It is counted in
                            ' dblHavingFilt for plain filters and in dblAggFilt for aggregate
                            ' filters.
                            If MapNull(.Fields("pre_logic_breaker").Value, False) Then
                                Label = Label & " ("

                                If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eFilter Then
                                    dblHavingFilt = dblHavingFilt + 1
                                Else
                                    If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eAggFilter Then
                                        dblAggFilt = dblAggFilt + 1
                                    End If
                                End If
                            End If
                            ' IS THIS AN AGG FILTER
                            ' APPEND THE COMPARATOR Where appropriate

                            Label = Label & GetSQLExpression(rsData) & " " & strComparator & " " & strOperandExpr

                            ' A closing breaker adds " ) " after the condition and is counted in
                            ' dblWhereFilt or dblHaving. The opening and closing counts are
                            ' compared after the loop.
                            If MapNull(.Fields("suf_logic_breaker").Value, False) Then
                                Label = Label & " ) "

                                If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eFilter Then
                                    dblWhereFilt = dblWhereFilt + 1
                                Else
                                    If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eAggFilter Then
                                        dblHaving = dblHaving + 1
                                    End If
                                End If

                            End If

                            ' SELECT CLAUSES
                            ' IS THIS AN AGG FILTER
                            If MapNull(.Fields("Aggregator").Value, 0) > 0 Then
                                ' Routing uses the Aggregator field, not the entity type: any
                                ' filter whose aggregator is above 0 goes to HAVING, and all
                                ' others go to WHERE.
                                HavingStr = HavingStr & Label & vbNewLine
                            Else ' IS A WHERE FILTER, THEN
                                FiltersStr = FiltersStr & Label & vbNewLine
                            End If
                        End If
                    End If


                    '---------------------------------------------------------------------------------------------
                    ' Handle the parameters
                    '---------------------------------------------------------------------------------------------
                    If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eParameter Or .Fields("report_entity_type_id").Value = enumRptEntityGroups.eAggParameter Then

                        ' APPEND COMPARATOR Where appropriate
                        strWrapper = GetDataTypeAttribute(.Fields("adtype").Value, "WRAPPER", DateDelimiter)

                        ' SELECT THE OPERATOR TECH SETTING
                        lngOperator = .Fields("operator_id").Value


                        ' Parameters look up their operator the same way filters do, but their
                        ' operand is a tagged placeholder instead of a value.
                        With PLLIBICast_definst.CastXBrowsable(objOperator)
                            .SSeek(lngOperator)

                            strTempFilterDesc = .Name

                            ' CACHE THE COMPARATOR AND WRAPPER LOGIC
                            strComparator = .RawData.Fields("tech_op").Value
                        End With


                        ' SET THE BOOLEAN OR PARAM AND DETERMINE THE CONSTANT USED TO CONNECT MULTIPLE FILTERS
                        booOrFilters = MapNull(.Fields("boolean_or_filter").Value, False)

                        ' set comparator
                        If strComparator = "" Then
                            strComparator = strTempFilterDesc
                        End If

                        ' The placeholder pairs an opening and a closing PARAM tag around the row
                        ' ID; for ID 12 it is <PARAM:12></PARAM:12>. SubstituteParameters fills it
                        ' when SubstituteParams is set.
                        strParam = "<PARAM:" & .Fields("ID").Value & ">" & "</PARAM:" & .Fields("ID").Value & ">"
                        ' Template comparators absorb the placeholder just as they do for filters.
                        ' IN and NOT IN get it in brackets, and every other operator gets it
                        ' between data type wrappers.
                        If strComparator Like "*<<*PARAM*>>*" Then
                            strComparator = Replace(strComparator, "<<", strWrapper)
                            strComparator = Replace(strComparator, ">>", strWrapper)
                            strComparator = Replace(strComparator, "PARAM", strParam)

                            strParam = ""
                        Else
                            If lngOperator = CXLentOperator.eOperators.eIn Or lngOperator = CXLentOperator.eOperators.eNotIn Then
                                strParam = "(" & strParam & ")"
                            Else
                                strParam = strWrapper & strParam & strWrapper
                            End If
                        End If


                        If PLLIBICast_definst.CastXBrowsable(objOperator).RawData.Fields("needs_comparator").Value Then
                            ' When ParamVals is an array, each parameter needing a comparator
                            ' records its operator id in avarSubQueryParams. That array is sized
                            ' on first use to the upper bound of ParamVals' second dimension and
                            ' filled from its lower bound. With columns 0 to 2, three such
                            ' parameters fill slots 0, 1 and 2, and a fourth raises
                            ' SUB_QUERY_PARAMETER_COUNT_MISMATCH.
                            If IsArray(ParamVals) Then
                                If Not IsArray(avarSubQueryParams) Then
                                    ReDim avarSubQueryParams(UBound(ParamVals, 2))
                                    lngSubQueryParamCount = LBound(ParamVals, 2)
                                End If
                                If lngSubQueryParamCount > UBound(avarSubQueryParams, 1) Then
                                    ' raise a parameter count mismatch error
                                    GLOB.AXLentAdmin.Errors("SUB_QUERY_PARAMETER_COUNT_MISMATCH").RaiseMe()
                                Else
                                    avarSubQueryParams(lngSubQueryParamCount) = lngOperator
                                End If

                                ' The passthrough branch below reads ParamVals at this counter
                                ' minus one, which is the column of the parameter counted last.
                                lngSubQueryParamCount = lngSubQueryParamCount + 1
                            End If
                        Else
                            ' FILTER DOES NOT REQUIRE A COMPARATOR
                            ' full payload:  "<wrapper><param_id><wrapper>" must be parsed out
                            strParam = ""
                        End If

                        ' the foll code treats passthrough variables
                        If MapNull(.Fields("is_raw_field").Value, 0) <> eExpressionTypes.ePassThroughParam Then
                            ' Non-passthrough parameters become conditions in VariablesStr using
                            ' the same connector, placeholder and breaker scheme as filters, with
                            ' xFirstParam, dblSubQueryParams for openings and dblParams for
                            ' closings.
                            VariablesStr = VariablesStr & IIf(booOrFilters, "OR ", "AND ") & IIf(xFirstParam, "[PRE_PARENTHESIS_HERE]", "")
                            xFirstParam = False

                            If MapNull(.Fields("pre_logic_breaker").Value, False) Then
                                VariablesStr = VariablesStr & " ("
                                dblSubQueryParams = dblSubQueryParams + 1

                            End If

                            VariablesStr = VariablesStr & GetSQLExpression(rsData) & " " & strComparator & " " & strParam

                            If MapNull(.Fields("suf_logic_breaker").Value, False) Then
                                VariablesStr = VariablesStr & " ) "

                                dblParams = dblParams + 1

                            End If

                            VariablesStr = VariablesStr & vbNewLine
                        Else
                            ' HANDLE THE PASSTHRUOGH PARAM
                            If IsArray(ParamVals) Then
                                ' Passthrough parameters add no condition. When ParamVals is an
                                ' array, the expression text goes through SubstituteSysVars with
                                ' the value in row 2 of the last counted parameter's column, and
                                ' the returned string is not kept.
                                SubstituteSysVars(CStr(GetSQLExpression(rsData)), False, False, False, aSysVars, ParamVals(2, lngSubQueryParamCount - 1), False)
                            End If
                        End If

                    End If


                    '---------------------------------------------------------------------------------------------
                    ' Handle the order by clause
                    '---------------------------------------------------------------------------------------------
                    If .Fields("report_entity_type_id").Value = enumRptEntityGroups.eSort Then

                        ' Each sort row appends the expression, then a blank or DESC, then a
                        ' comma; a Null descending flag sorts ascending. Two keys with the second
                        ' descending give "a , b DESC, " before the trailing comma is cut.
                        OrderByClauseStr = OrderByClauseStr & GetSQLExpression(rsData)
                        OrderByClauseStr = OrderByClauseStr & IIf(MapNull(.Fields("descending").Value, False) = False, " ", " DESC")
                        OrderByClauseStr = OrderByClauseStr & ", "
                    End If

                    ' MoveNext sits outside every type branch, so rows of any other entity type
                    ' are simply passed over.
                    .MoveNext()
                Loop ' display not eof yet
            End If   ' valid display rs
        End With

        '---------------------------------------------------------------
        '    Build '( and ')' for FILTERS, PARAMS, and Aggs
        '---------------------------------------------------------------
        If dblWhereFilt - dblHavingFilt > 0 Then
            ' Unmatched closing breakers are balanced by placing that many opening brackets at the
            ' first condition's placeholder. For two filters with a closing breaker only on the
            ' second, closings are 1 and openings 0, so the text reads AND (a ... AND b ... ).
            FiltersStr = Replace(FiltersStr, "[PRE_PARENTHESIS_HERE]", New String("(", dblWhereFilt - dblHavingFilt))
        Else
            ' When brackets are balanced, or openings outnumber closings, the placeholder is
            ' simply removed.
            FiltersStr = Replace(FiltersStr, "[PRE_PARENTHESIS_HERE]", "")
        End If

        If dblHavingFilt - dblWhereFilt > 0 Then
            ' Surplus opening breakers are closed by appending the missing brackets at the end of
            ' the text.
            FiltersStr = FiltersStr & New String(")", dblHavingFilt - dblWhereFilt)
        End If


        ' Aggregate filters are balanced the same way, with dblHaving as closings and dblAggFilt
        ' as openings.
        If dblHaving - dblAggFilt > 0 Then

            HavingStr = Replace(HavingStr, "[PRE_PARENTHESIS_HERE]", New String("(", dblHaving - dblAggFilt))
        Else
            HavingStr = Replace(HavingStr, "[PRE_PARENTHESIS_HERE]", "")
        End If
        If dblAggFilt - dblHaving > 0 Then
            HavingStr = HavingStr & New String(")", dblAggFilt - dblHaving)
        End If

        ' Parameter conditions use dblParams as closings and dblSubQueryParams as openings.
        If dblParams - dblSubQueryParams > 0 Then
            VariablesStr = Replace(VariablesStr, "[PRE_PARENTHESIS_HERE]", New String("(", dblParams - dblSubQueryParams))
        Else
            VariablesStr = Replace(VariablesStr, "[PRE_PARENTHESIS_HERE]", "")
        End If
        If dblSubQueryParams - dblParams > 0 Then
            VariablesStr = VariablesStr & New String(")", dblSubQueryParams - dblParams)
        End If

        ' Parameter conditions follow the plain filters, and the leading AND or OR kept on
        ' VariablesStr joins the two when both exist.
        FilterClauseStr = FiltersStr & VariablesStr

        AggsClauseStr = HavingStr & ParamStr


        '-------------------------------------------
        '   Trim end of SelectClauseStr if needed
        '-------------------------------------------
        ' Remove the ", "
        If VB.Right(SelectClauseStr, 4) = ", " & vbNewLine Then
            ' vbNewLine is two characters, so the trailing comma, space and newline make four.
            SelectClauseStr = VB.Left(SelectClauseStr, Len(SelectClauseStr) - 4)
        End If

        '-------------------------------------------
        '   Trim end of GroupByClauseStr if needed
        '-------------------------------------------
        ' Remove the ", "
        If VB.Right(GroupByClauseStr, 4) = ", " & vbNewLine Then
            GroupByClauseStr = VB.Left(GroupByClauseStr, Len(GroupByClauseStr) - 4)
        End If

        ' GROUP BY is dropped entirely when the report has no aggregated displays and no aggregate
        ' filters, even though plain items were collected above.
        If (lngAggCount + lngAggFilt) <= 0 Then
            GroupByClauseStr = ""
        End If


        '----------------------------------------
        '   Left Trim of the WhereClauseStr if needed
        '----------------------------------------
        If VB.Left(FilterClauseStr, 4) = "AND " Then
            ' Only the first connector of the combined filter is removed; when FiltersStr is
            ' empty, this removes the connector that began VariablesStr.
            FilterClauseStr = Mid(FilterClauseStr, 5)
        End If
        ' The OR check runs after the AND check, so whichever connector begins the text is removed
        ' exactly once.
        If VB.Left(FilterClauseStr, 3) = "OR " Then
            FilterClauseStr = Mid(FilterClauseStr, 4)
        End If

        '----------------------------------------
        '   Left trim ", " from OrderByClauseStr
        '----------------------------------------
        ' Bug #3517 removed the ","
        If VB.Right(OrderByClauseStr, 2) = ", " Then
            ' The sort list loses its final comma and space.
            OrderByClauseStr = VB.Left(OrderByClauseStr, Len(OrderByClauseStr) - 2)
        End If

        '----------------------------------------
        '   Left trim "AND " from VariablesStr
        '----------------------------------------
        If VB.Left(VariablesStr, 4) = "AND " Then
            ' These separate strings are trimmed after FilterClauseStr was already built, so the
            ' trims only shape the FILT, PARAM and HAVING results and the HAVING clause.
            VariablesStr = Mid(VariablesStr, 5)
        End If

        If VB.Left(VariablesStr, 3) = "OR " Then
            VariablesStr = Mid(VariablesStr, 4)
        End If

        '----------------------------------------
        '   Left trim "AND " from FiltersStr
        '----------------------------------------
        If VB.Left(FiltersStr, 4) = "AND " Then
            FiltersStr = Mid(FiltersStr, 5)
        End If
        If VB.Left(FiltersStr, 3) = "OR " Then
            FiltersStr = Mid(FiltersStr, 4)
        End If

        '----------------------------------------
        '   Left trim "AND " from AggsClauseStr
        '----------------------------------------
        If VB.Left(AggsClauseStr, 4) = "AND " Then
            ' AggsClauseStr is the text placed after HAVING, so its leading connector is removed
            ' before it is wrapped in brackets.
            AggsClauseStr = Mid(AggsClauseStr, 5)
        End If
        If VB.Left(AggsClauseStr, 3) = "OR " Then
            AggsClauseStr = Mid(AggsClauseStr, 4)
        End If
        '----------------------------------------
        '   Left trim "AND " from ParamStr
        '----------------------------------------
        If VB.Left(ParamStr, 4) = "AND " Then
            ParamStr = Mid(ParamStr, 5)
        End If

        If VB.Left(ParamStr, 3) = "OR " Then
            ParamStr = Mid(ParamStr, 4)
        End If
        '----------------------------------------
        '   Left trim "AND " from HavingStr
        '----------------------------------------
        If VB.Left(HavingStr, 4) = "AND " Then
            HavingStr = Mid(HavingStr, 5)
        End If

        If VB.Left(HavingStr, 3) = "OR " Then
            HavingStr = Mid(HavingStr, 4)
        End If

        '----------------------------------------
        ' BUILD THE OPERAND 1 AND 2 PAIRS
        ' WRAP PARANTHESIS BACKETS AROUND ENTIRE FILTER STMT
        '----------------------------------------

        If Trim(FilterClauseStr) > "" Then
            ' Wrapping keeps all report conditions as one group, so a row mask or an existing
            ' WHERE joined later with AND applies to the whole filter rather than only its last OR
            ' branch.
            FilterClauseStr = "(" & FilterClauseStr & ")"
        End If

        If Trim(AggsClauseStr) > "" Then
            AggsClauseStr = "(" & AggsClauseStr & ")"
        End If

        '------------------------------------------
        ' GET ALL THE CONTAINER STATIC SOURCE EXPRESSIONS
        '------------------------------------------
        Children.Refresh()
        ' The FROM list comes from the child collection found at position 1 of Children, and each
        ' of its rows adds one source expression.
        Children.SSeek(1)
        objChildren = Children.Children
        objChildren.Refresh()
        If Not objChildren.NoData Then
            With objChildren
                .MoveFirst()
                Do While Not .EOF

                    objBrowse = MyContainer
                    ' is_join on objBrowse selects the branch. An ER model container first gets
                    ' its connection parents set, and every branch appends SourceExpr followed by
                    ' a comma.
                    If objBrowse.RawData.Fields("is_join").Value = CXLentContainer.eContainerTypes.eJoin Then
                        FromClauseStr = FromClauseStr & XCast.CastXContainer(objBrowse).SourceExpr & ", "
                    ElseIf objBrowse.RawData.Fields("is_join").Value = CXLentContainer.eContainerTypes.eERModel Then

                        ' this is the foll two lines since we take this stuff from the parent container collection (me)
                        objBrowse.Parent = MyConnection
                        objBrowse.Parent.Parent = MyConnectionType

                        FromClauseStr = FromClauseStr & XCast.CastXContainer(objBrowse).SourceExpr & ", "
                    Else
                        FromClauseStr = FromClauseStr & XCast.CastXContainer(objBrowse).SourceExpr & ", "
                    End If

                    ' get the next row
                    .MoveNext()
                Loop
            End With
        End If

        '---------------------------------------
        ' remove the trailing ", "
        '---------------------------------------
        If Right(FromClauseStr, 2) = ", " Then
            ' The trailing separator is removed here; with no child rows, FromClauseStr stays
            ' empty.
            FromClauseStr = Left(FromClauseStr, Len(FromClauseStr) - 2)
        End If

        '---------------------------------------
        ' Format SQL components
        '---------------------------------------
        If SubstituteParams Then
            If IsArray(ParamVals) Then
                ' Parameter placeholders are replaced only in FilterClauseStr, before it enters
                ' the statement, so the FILT and PARAM results still carry the PARAM tags.
                FilterClauseStr = SubstituteParameters(FilterClauseStr, ParamVals, MatchParamIdentifiers, avarSubQueryParams)
            End If
        End If

        ' BUILD THE SQL STATEMENT
        strSQL = "SELECT " & IIf(RawData.Fields("distinct_rows").Value = True, " DISTINCT ", "") & IIf(LimitRows <= 0, "", "TOP " & CStr(LimitRows)) & vbNewLine & SelectClauseStr & vbNewLine & "FROM " & FromClauseStr & vbNewLine

        '---------------------------------------------------------------------
        '   Append SQL WHERE CLAUSE SECTION if necessary
        '---------------------------------------------------------------------


        Dim strRowMaskClause As String

        ' The row mask clause is derived from the finished FROM text. When present, it is ANDed
        ' after the bracketed report filter (or becomes the whole filter) and is also stored in
        ' the session under ROW_MASK_FILTER.
        strRowMaskClause = Trim(GetRowMaskClause(FromClauseStr))

        If Len(Trim(strRowMaskClause)) > 0 Then
            If Len(Trim(FilterClauseStr)) > 0 Then
                FilterClauseStr = FilterClauseStr & " AND " & strRowMaskClause

            Else
                FilterClauseStr = FilterClauseStr & strRowMaskClause

            End If

            GSesh("ROW_MASK_FILTER") = Trim(strRowMaskClause)


        End If

        If Len(FilterClauseStr) > 0 Then

            ' If the FROM text already contains a WHERE clause, the filter is appended with AND
            ' instead of opening a second WHERE.
            strSQL = strSQL & vbNewLine & IIf(DoesContainWhereClause(FromClauseStr), "AND ", "WHERE " & vbNewLine) & FilterClauseStr & vbNewLine

        End If

        '---------------------------------------------------------------------
        '   Append GROUP-BY CLAUSE SECTION if necessary
        '---------------------------------------------------------------------
        If Len(GroupByClauseStr) > 0 Then

            ' GROUP BY, HAVING and ORDER BY are each appended only when their text is non-empty,
            ' in that order, after the WHERE part.
            strSQL = strSQL & "GROUP BY " & vbNewLine & GroupByClauseStr & vbNewLine
        End If

        '--------------------------------------------------------------------------------''''-
        '                               Append HAVING CLAUSE  if necessary
        '---------------------------------------------------------------------
        If Len(AggsClauseStr) > 0 Then

            strSQL = strSQL & "HAVING " & vbNewLine & AggsClauseStr & vbNewLine
        End If

        '--------------------------------------------------------------------------------''''-
        '                               Append ORDER BY CLAUSE  if necessary
        '---------------------------------------------------------------------

        If Len(OrderByClauseStr) > 0 Then
            strSQL = strSQL & "ORDER BY " & vbNewLine & OrderByClauseStr & vbNewLine
        End If

        ' For containers run through the SQL planner, stored hints go after ORDER BY, and
        ' unattended runs add the uqeproperty_interactive tag set to false at the very end.
        If XCast.CastXContainer(MyContainer).UseSQLPlannerForExec Then
            If Len(XCast.CastXContainer(MyContainer).SQLPlannerHints) > 0 Then
                strSQL = strSQL & vbNewLine & XCast.CastXContainer(MyContainer).SQLPlannerHints
            End If
            If gblnUnattendedExec Then
                strSQL = strSQL & "<uqeproperty_interactive>false</uqeproperty_interactive>"
            End If
        End If


        ' **************************************************************************************************************
        ' SUPPORT FOR DATE TYPE PASS THROUGH VARIABLES
        ' PREPARES FORMATED DATE VARIABLES PULLED ABOVE FOR INSERTION INTO FINAL SQL STATEMENT
        ' **************************************************************************************************************


        objOperator = Nothing

        ' IF PASSTHROUGH VARS EXIST AND SHOULD BE INCLUDED
        If IsArray(aDateSysVars) Then

            ' Date pass-through preparation runs only when the system variable lists were loaded,
            ' that is, when SubSysVars is True. It covers the full statement and each separate
            ' clause string before general substitution runs.
            strSQL = PrepareForDateTypePassThroughVars(strSQL, aSysVars, aDateSysVars, DateDelimiter)
            SelectClauseStr = PrepareForDateTypePassThroughVars(SelectClauseStr, aSysVars, aDateSysVars, DateDelimiter)
            FromClauseStr = PrepareForDateTypePassThroughVars(FromClauseStr, aSysVars, aDateSysVars, DateDelimiter)
            FilterClauseStr = PrepareForDateTypePassThroughVars(FilterClauseStr, aSysVars, aDateSysVars, DateDelimiter)
            OrderByClauseStr = PrepareForDateTypePassThroughVars(OrderByClauseStr, aSysVars, aDateSysVars, DateDelimiter)
            GroupByClauseStr = PrepareForDateTypePassThroughVars(GroupByClauseStr, aSysVars, aDateSysVars, DateDelimiter)
            FiltersStr = PrepareForDateTypePassThroughVars(FiltersStr, aSysVars, aDateSysVars, DateDelimiter)
            VariablesStr = PrepareForDateTypePassThroughVars(VariablesStr, aSysVars, aDateSysVars, DateDelimiter)
            AggsClauseStr = PrepareForDateTypePassThroughVars(AggsClauseStr, aSysVars, aDateSysVars, DateDelimiter)

        End If

        ' END OF DATE TYPE SYSVAR SUPPORT
        '******************************************************************************************************************


        If SubSysVars Then
            ' General system variable substitution then runs on the same strings. Each clause is
            ' substituted separately because a single-clause result is taken from its own string,
            ' not from strSQL.
            strSQL = SubstituteSysVars(strSQL, False, False, False, aSysVars, Nothing, True)
            SelectClauseStr = SubstituteSysVars(SelectClauseStr, False, False, False, aSysVars, Nothing, True)
            FromClauseStr = SubstituteSysVars(FromClauseStr, False, False, False, aSysVars, Nothing, True)
            FilterClauseStr = SubstituteSysVars(FilterClauseStr, False, False, False, aSysVars, Nothing, True)
            OrderByClauseStr = SubstituteSysVars(OrderByClauseStr, False, False, False, aSysVars, Nothing, True)
            GroupByClauseStr = SubstituteSysVars(GroupByClauseStr, False, False, False, aSysVars, Nothing, True)
            FiltersStr = SubstituteSysVars(FiltersStr, False, False, False, aSysVars, Nothing, True)
            VariablesStr = SubstituteSysVars(VariablesStr, False, False, False, aSysVars, Nothing, True)
            AggsClauseStr = SubstituteSysVars(AggsClauseStr, False, False, False, aSysVars, Nothing, True)
            ' With substitution on, the VARIABLES result is an empty string.
            ParamsClauseStr = ""

        End If

        '----------------------------------------------------------------------
        ' PROCESS THIS CLAUSE ONLY SECTION
        '----------------------------------------------------------------------
        Select Case ThisClauseOnly

            ' ThisClauseOnly picks which text is returned; a value not listed here leaves the
            ' function result unset.
            Case "SQL"
                GetSQLNormal = strSQL
            Case "SELECT"
                GetSQLNormal = SelectClauseStr
            Case "FROM"
                GetSQLNormal = FromClauseStr
            Case "WHERE"
                GetSQLNormal = FilterClauseStr
            Case "ORDER"
                GetSQLNormal = OrderByClauseStr
            Case "GROUP"
                GetSQLNormal = GroupByClauseStr
            Case "FILT"
                GetSQLNormal = FiltersStr
            Case "PARAM"
                GetSQLNormal = VariablesStr
            Case "HAVING"
                GetSQLNormal = AggsClauseStr
            Case "VARIABLES"
                GetSQLNormal = ParamsClauseStr
        End Select


    End Function


End Class
