' Reads a report's run_addins setting and its filter expression records and turns them into
' 1-based two-dimensional arrays that describe Power BI measures, Power BI relationships and query
' parameters. It also replaces mandatory passthrough tags in a SQL statement with PARAM
' placeholders, and opens the report's Excel template for editing. Each array keeps one field per
' row and one entry per column. Only the last dimension can grow under ReDim Preserve, so every
' new entry adds a column. Row 0 and column 0 stay empty, so callers read from index 1.
Imports System.ComponentModel
Imports BICore.PublicEnums
Imports ADODB
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.CodeDom
Imports BICore.PublicEnums.eIxsaNixEntityType
Imports System.IO


Partial Friend Class CXLentReport
    Implements PLLIB.IBrowsable
    Implements PLLIB.IEditable
    Implements PLLIB.IDeletable
    Implements PLLIB.IDescribable
    Implements PLLIB.IDisplay
    Implements PLLIB.ICopy
    Implements PLLIB.IParseable
    Implements PLLIB.ICustomMethods
    Implements PLLIB.ISignalUI
    Implements PLLIB.IMoveable
    Implements PLLIB.IPermissionCheck
    Implements _IExposeMandatoryFields




    ''' <summary>
    ''' Splits run_addins on ";" and reads each entry as name=table@expression. For example
    ''' "Total=Sales@SUM(Amount)" gives row 1 "Total", row 2 "Sales" and row 3 "SUM(Amount)".
    ''' Without "@", the whole right side becomes the table and the expression is empty. Entries
    ''' without "=" are skipped.
    ''' </summary>
    Public Function GetPowerBIDataModelMeasures(ReportID) As Object
        Dim pvarReportAddins As String
        Dim p() As String
        Dim pvarDelim As String
        Dim pX As String
        Dim pvarMeasure As String
        Dim pvarMeasureExpression As String
        Dim pvarTable As String
        Dim ppvarMeasures As Object
        Dim pvarNextMeasure As String
        Dim plngCommaPos As Short
        Dim i As Integer

        ' Separator between entries and separator between the table and the expression.
        pvarDelim = ";"
        pX = "@"

        '------------------------------------------------
        ' Fetch "report.run_addins"
        '------------------------------------------------
        pvarReportAddins = MapNull(GData.GetDataValue("SELECT run_addins FROM [report] WHERE id = " & ReportID), "")


        '------------------------------------------------
        ' Parse "report.run_addins"
        '------------------------------------------------
        If pvarReportAddins = "" Then
            ' Leaving here returns Nothing, so callers must test IsArray before indexing.
            Exit Function
        Else
            p = Split(pvarReportAddins, pvarDelim)

            For i = LBound(p) To UBound(p)

                pvarNextMeasure = p(i)
                ' The position of the first "=" splits name from definition, so any later "="
                ' stays in the definition.
                plngCommaPos = InStr(1, pvarNextMeasure, "=")

                If plngCommaPos > 0 Then
                    pvarMeasure = Trim(Mid(pvarNextMeasure, 1, plngCommaPos - 1))
                    pvarMeasureExpression = Trim(Mid(pvarNextMeasure, plngCommaPos + 1))
                    If InStr(1, pvarMeasureExpression, pX) > 0 Then
                        ' Only the parts before and after the first "@" are kept.
                        pvarTable = Split(pvarMeasureExpression, pX)(0)
                        pvarMeasureExpression = Split(pvarMeasureExpression, pX)(1)
                    Else
                        pvarTable = pvarMeasureExpression
                        pvarMeasureExpression = ""
                    End If

                    If IsArray(ppvarMeasures) = False Then
                        ' The first entry creates rows 0 to 3 and columns 0 to 1 and is written to
                        ' column 1.
                        ReDim ppvarMeasures(3, 1)
                    Else
                        ' Each later entry widens the array by one column, which becomes the new
                        ' UBound written below.
                        ReDim Preserve ppvarMeasures(3, UBound(ppvarMeasures, 2) + 1)
                    End If

                    ppvarMeasures(1, UBound(ppvarMeasures, 2)) = pvarMeasure
                    ppvarMeasures(2, UBound(ppvarMeasures, 2)) = pvarTable
                    ppvarMeasures(3, UBound(ppvarMeasures, 2)) = pvarMeasureExpression
                End If
            Next i
        End If
        GetPowerBIDataModelMeasures = ppvarMeasures

    End Function

    ''' <summary>
    ''' Parses run_addins only when it begins with "POWERBIRELATIONSHIPS:". For example
    ''' "POWERBIRELATIONSHIPS:[Sales].[CustID] = [Customer].[ID]" yields rows Sales, CustID,
    ''' Customer and ID. Otherwise it returns Nothing.
    ''' </summary>
    Public Function GetPowerBIDataModelRelationships(UnionReportID) As Object
        Dim pvarReportAddins As String
        Dim pvarNextRelationship As String
        Dim pvarRelationshipList As String
        Dim vllngNext As Integer

        Const kRelationshipPrefix As String = "POWERBIRELATIONSHIPS:"
        Const kListDelim As String = ";"
        Dim p() As String
        Dim ppvarRelationships As Object
        Dim pvarSourceEntityName As String
        Dim pvarDestEntityName As String
        Dim pvarSourceColumn As String
        Dim pvarDestColumn As String
        Dim pvarLeft As Object

        Const kEqual As String = "="
        Const kDot As String = "."


        pvarReportAddins = MapNull(GData.GetDataValue("SELECT run_addins FROM [report] WHERE id = " & UnionReportID), "")


        ' Like with a trailing "*" acts as a prefix test.
        If pvarReportAddins <> "" And pvarReportAddins Like kRelationshipPrefix & "*" Then
            ' Replace removes every occurrence of the prefix, not just the leading one.
            pvarRelationshipList = Replace(pvarReportAddins, kRelationshipPrefix, "")
            ' Spaces around "=" are collapsed in this order, so the two sides split below carry no
            ' padding from the operator.
            pvarRelationshipList = Replace(pvarRelationshipList, " = ", "=")
            pvarRelationshipList = Replace(pvarRelationshipList, "= ", "=")
            pvarRelationshipList = Replace(pvarRelationshipList, " =", "=")
            p = Split(pvarRelationshipList, kListDelim)

            For vllngNext = LBound(p) To UBound(p)
                pvarNextRelationship = p(vllngNext)
                ' Side 0 is the source and side 1 the destination. Each side splits at its dots
                ' into entity (part 0) and column (part 1).
                pvarLeft = Split(pvarNextRelationship, kEqual)
                pvarSourceEntityName = Split(pvarLeft(0), kDot)(0)
                pvarSourceColumn = Split(pvarLeft(0), kDot)(1)
                pvarDestEntityName = Split(pvarLeft(1), kDot)(0)
                pvarDestColumn = Split(pvarLeft(1), kDot)(1)

                If IsArray(ppvarRelationships) = False Then
                    ReDim ppvarRelationships(4, 1)
                Else
                    ReDim Preserve ppvarRelationships(4, UBound(ppvarRelationships, 2) + 1)
                End If

                ' Square brackets are stripped, so "[Sales]" is stored as "Sales".
                ppvarRelationships(1, UBound(ppvarRelationships, 2)) = Replace(Replace(pvarSourceEntityName, "[", ""), "]", "")
                ppvarRelationships(2, UBound(ppvarRelationships, 2)) = Replace(Replace(pvarSourceColumn, "[", ""), "]", "")
                ppvarRelationships(3, UBound(ppvarRelationships, 2)) = Replace(Replace(pvarDestEntityName, "[", ""), "]", "")
                ppvarRelationships(4, UBound(ppvarRelationships, 2)) = Replace(Replace(pvarDestColumn, "[", ""), "]", "")
            Next vllngNext

        End If

        GetPowerBIDataModelRelationships = ppvarRelationships

    End Function

    ''' <summary>
    ''' Walks the report's expression rows of entity type 4 and builds one column per row. The six
    ''' rows hold the ID, the alias, the type code, the lookup value, the mandatory flag and the
    ''' mandatory tag. It returns Nothing when there are no rows.
    ''' </summary>
    Public Function GetRQEParamDefs(ReportID) As Object

        Dim prsExprSelect As ADODB.Recordset
        Dim parrExpr As Object
        'NEW SPLIT
        Dim blnIsUnion As Boolean
        Dim blnIsETL As Boolean
        'END NEW SPLIT
        blnIsUnion = IsUnionReport()
        blnIsETL = IsETLPackage()


        prsExprSelect = GetReportExpressionData(ReportID, Nothing, False)
        ' The recordset filter hides every other row, so the loop below sees only these.
        prsExprSelect.Filter = " report_entity_type_id = " & CStr(4)

        If HasRecords(prsExprSelect) Then

            Do While prsExprSelect.EOF = False And prsExprSelect.BOF = False
                Dim pvarParamID As String
                Dim pvarFieldAlias As String
                Dim pvarFieldType As String
                Dim pvarFilterOperator As String
                Dim pvarFilterValue As String
                Dim blnIsMandatory As Boolean
                Dim pvarMandatoryFieldTag As String

                pvarParamID = prsExprSelect.Fields("ID").Value
                pvarFieldAlias = prsExprSelect.Fields("report_entity_name").Value
                pvarFieldType = ""
                pvarFilterValue = ""
                pvarFilterOperator = ""
                blnIsMandatory = False
                pvarMandatoryFieldTag = ""
                ' An is_raw_field value of 3 marks the parameter as mandatory. Its
                ' expression_source becomes the tag that
                ' SubstituteRQESQLStatementPassthroughVarsWithParamPlaceholders looks for in SQL.
                If prsExprSelect.Fields("is_raw_field").Value = 3 Then
                    blnIsMandatory = True
                    pvarMandatoryFieldTag = prsExprSelect.Fields("expression_source").Value
                End If
                ' The date test comes before every lookup type, so a date field gets "DATE" with
                ' no lookup value even when it has a lookup.
                If IsIn(TreatAsDates, prsExprSelect.Fields("adtype").Value) Then
                    pvarFilterValue = ""
                    pvarFilterOperator = ""
                    pvarFieldType = "DATE"
                ElseIf prsExprSelect.Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eDirectContainer Then
                    ' Direct container lookups build their SQL from the expression source instead
                    ' of reading the stored Lookup column.
                    pvarFilterValue = GetLookupSQL(GetSQLCESafeValue(prsExprSelect, "expression_source"), True, False)
                    pvarFilterOperator = ""
                    pvarFieldType = "SINGLESELECT"
                ElseIf prsExprSelect.Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eSQLLookup Then
                    pvarFilterValue = MapNull(prsExprSelect.Fields("Lookup").Value, "")
                    pvarFilterOperator = ""
                    pvarFieldType = "SINGLESELECT"
                ElseIf prsExprSelect.Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eSQLLookupPair Then
                    pvarFilterValue = MapNull(prsExprSelect.Fields("Lookup").Value, "")
                    ' Pair lookups append "IDANDTEXT", so row 3 holds for example
                    ' "SINGLESELECTIDANDTEXT".
                    pvarFilterOperator = "IDANDTEXT"
                    pvarFieldType = "SINGLESELECT"
                ElseIf prsExprSelect.Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eSQLLookupMultiselect Then
                    pvarFilterValue = MapNull(prsExprSelect.Fields("Lookup").Value, "")
                    pvarFilterOperator = ""
                    pvarFieldType = "MULTISELECT"
                ElseIf prsExprSelect.Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eSQLLookupPairMultiselect Then
                    pvarFilterValue = MapNull(prsExprSelect.Fields("Lookup").Value, "")
                    pvarFilterOperator = "IDANDTEXT"
                    pvarFieldType = "MULTISELECT"
                End If

                ' In and NotIn override the type chosen above. A pair lookup with In becomes
                ' "MULTISELECTIDANDTEXT", and a date field with In becomes "MULTISELECT".
                If prsExprSelect.Fields("operator_id").Value = CXLentOperator.eOperators.eIn Or prsExprSelect.Fields("operator_id").Value = CXLentOperator.eOperators.eNotIn Then
                    pvarFieldType = "MULTISELECT"
                End If

                If IsArray(parrExpr) = False Then
                    ReDim parrExpr(6, 1)
                Else
                    ReDim Preserve parrExpr(6, UBound(parrExpr, 2) + 1)
                End If

                parrExpr(1, UBound(parrExpr, 2)) = pvarParamID
                parrExpr(2, UBound(parrExpr, 2)) = pvarFieldAlias
                ' The type and the operator are joined into one code. A field with no lookup, no
                ' date type and another operator leaves this empty.
                parrExpr(3, UBound(parrExpr, 2)) = pvarFieldType & pvarFilterOperator
                parrExpr(4, UBound(parrExpr, 2)) = pvarFilterValue
                parrExpr(5, UBound(parrExpr, 2)) = blnIsMandatory
                parrExpr(6, UBound(parrExpr, 2)) = pvarMandatoryFieldTag


                prsExprSelect.MoveNext()
            Loop
        End If
        GetRQEParamDefs = parrExpr

        ' The array is already assigned, so closing the recordset does not affect the result.
        If prsExprSelect.State = ObjectStateEnum.adStateOpen Then prsExprSelect.Close()
        prsExprSelect = Nothing
    End Function
    ''' <summary>
    ''' For each report or subreport ID, every mandatory parameter's tag is replaced everywhere in
    ''' the SQL by an empty PARAM element named with its ID. For example, tag "{REGION}" with ID 17
    ''' becomes "&lt;PARAM:17&gt;&lt;/PARAM:17&gt;".
    ''' </summary>
    Private Function SubstituteRQESQLStatementPassthroughVarsWithParamPlaceholders(ByVal SQL, arrReportOrSubreportIds) As Object
        Dim i As Int16
        Dim pSQL As Object
        Dim j As Int16
        Dim arrParmDefs
        Dim pvarVarName As String


        pSQL = SQL


        For i = LBound(arrReportOrSubreportIds) To UBound(arrReportOrSubreportIds)
            arrParmDefs = GetRQEParamDefs(arrReportOrSubreportIds(i))
            If IsArray(arrParmDefs) Then
                ' Starting at LBound includes the empty column 0, whose flag is not True, so it is
                ' passed over.
                For j = LBound(arrParmDefs, 2) To UBound(arrParmDefs, 2)
                    pvarVarName = arrParmDefs(1, j)
                    If arrParmDefs(5, j) = True Then
                        pSQL = Replace(pSQL, arrParmDefs(6, j), "<PARAM:" & pvarVarName & "></PARAM:" & pvarVarName & ">")
                    End If
                Next
            End If
        Next

        SubstituteRQESQLStatementPassthroughVarsWithParamPlaceholders = pSQL
    End Function

    ''' <summary>
    ''' Brackets a field name that contains a space when it neither starts with "[" nor ends with
    ''' "]". For example "Order Date" becomes "[Order Date]", while "[Order Date]" and "OrderDate"
    ''' are returned unchanged.
    ''' </summary>
    Private Function WrapFieldIfSpaces(ByVal Field As String) As String
        If (InStr(Field, " ") > 0) And (Left(Field, 1) <> "[") And (Right(Field, 1) <> "]") Then
            WrapFieldIfSpaces = "[" & Field & "]"
        Else
            WrapFieldIfSpaces = Field
        End If
    End Function


    Public Function Design(Optional ByVal NoPrompts As Boolean = False) As Object
        'DESCRIPTION:
        '   This function is called by the Windows Application.
        '   It determines which template should be opened, then opens it in Excel.
        'PARAMETERS:
        '   NoPrompts- Whether the user is not asked to confirm editing the template.
        '   (optional)
        'RETURNS:
        '   A Boolean indicating success.
        AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.ReportDefinitionViewProperties, PLLIB.eSecuredActions.ReportDefinitionEditProperties}, -1)
        Dim pvarTemplateFile As String
        Dim pvarTemplateFileNoPath As String
        Dim pblnConfirmEdit As Boolean
        Dim pvarApp As Object ' Excel Like Object
        Dim pintExcelVersion As Integer
        Dim pvarWkbk As Object
        'IS USING TEMPLATE

        'If using blueprint template file, check template file and use the latter if former doesn't exist
        pvarTemplateFile = TemplateFile
        If IsUsingBluePrintTemplate() Then
            If Not DoesFileExist(pvarTemplateFile, False) Then
                pvarTemplateFile = BluePrintTemplateFile
            End If
        End If

        'END IS USING TEMPLATE
        pvarTemplateFileNoPath = StripFileFromPath(pvarTemplateFile)
        ' Any non-empty path passes this test, and an empty one falls through to the NO_TEMPLATE
        ' message.
        If pvarTemplateFile > "" Then
            ' A missing template raises FILE_NOT_EXIST with the path, so the user is told and
            ' Excel is not asked to open it.
            If Not DoesFileExist(pvarTemplateFile, False) Then GLOB.AXLentAdmin.Errors("FILE_NOT_EXIST").RaiseMe(pvarTemplateFile)

            ' With NoPrompts the EDIT_TEMPLATE question is skipped and editing goes ahead.
            If NoPrompts = True Then
                pblnConfirmEdit = True
            Else
                pblnConfirmEdit = GLOB.AXLentAdmin.AskYesNoQuestion("EDIT_TEMPLATE", Nothing, "") = vbYes
            End If

            If pblnConfirmEdit = True Then
                ' The template is checked against the running Excel version before it is opened.
                pintExcelVersion = goIxsaNixFactory.ExcelVersion()
                pvarApp = goIxsaNixFactory(True, True, True, False)
                IsExcelTemplateSupportedByVersion(pvarTemplateFile, pintExcelVersion, True)
                pvarWkbk = pvarApp
                ' A workbook already open under the same file name is reused instead of being
                ' opened a second time.
                If WorkbookOpen(pvarApp, pvarTemplateFileNoPath) Then
                    Design = pvarWkbk.Workbooks(pvarTemplateFileNoPath)
                Else
                    ' The 0 passed as UpdateLinks keeps Excel from refreshing external links, and
                    ' Editable asks for an editable copy.
                    Design = pvarWkbk.Workbooks.Open(pvarTemplateFile, 0S, , , , , , , , Editable:=True)
                End If
                If Design Is Nothing Then
                Else
                    With Design
                        .Application.Visible = True
                        .Application.WindowState = -4137 'xlMaximized
                        .ActiveSheet.Activate()
                    End With
                    ' Screen updating is switched back on so that the shown workbook repaints.
                    pvarWkbk.ScreenUpdating = 1
                    ' The window is found by its caption, which is built from the template's file
                    ' name.
                    ActivateWindow("Microsoft Excel - " & StripFileFromPath(pvarTemplateFile))
                End If
                pvarWkbk = Nothing
            End If
        Else
            MsgBox(GLOB.AXLentAdmin.Messages("NO_TEMPLATE").Value, MsgBoxStyle.Information)
        End If
        ' The workbook reference is released first. Then every path that raised no error returns
        ' True, whether or not the user confirmed.
        Design = Nothing
        pvarApp = Nothing
        Design = True

    End Function


End Class
