' Sets up and styles the rows of an Excel report from a report definition stored in the workbook.
' Initiliase loads the parameter set, the report definition and the master row set. It then widens
' the custom group order until every row used by a calculation row is present, and builds two
' parallel structures: a flat row set (mobjRST) for rendering and a tree (mobjRowTree) of master
' rows with account detail children fetched over RDAIPCClient. StyleGroupRows later walks mobjRST
' in the same order, assuming its rows map one to one onto sheet rows from DataStartRow. RunStep
' wraps each stage with timing and optional screen-update suppression.
Imports DALBENO
Imports ValmeVex.XLBI.AdHoc.Report
Imports ValmeVex.XLBI.ExcelFunctions
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge
Imports System.Diagnostics


Partial Public Class RDAExcelReportRenderer

#Region " Tree structure to solve Sort , ShowDetail problem "
#End Region

    ''' <summary>
    ''' Turns one account record into its attribute map. Elements 0 to 2 are the account fields and
    ''' company, and from index 3 on the array holds key/value pairs. For example, a 7-element array
    ''' yields keys at 3 and 5 with values at 4 and 6. Returns Nothing for a null or empty array.
    ''' Returns an empty dictionary when the trailing elements cannot be paired, such as a length of
    ''' 6. A repeated key makes Dictionary.Add throw. The result is typed Object, so the caller
    ''' casts it back.
    ''' </summary>
    Private Function GetAccountAttributesDictionaryFromAccountDetailsArray(accountDetailsArray As String()) As Object
        Dim attributes As Dictionary(Of String, String) = Nothing
        If accountDetailsArray IsNot Nothing AndAlso accountDetailsArray.Length > 0 Then
            attributes = New Dictionary(Of String, String)
            ' (Length - 3) Mod 2 = 0 holds only when the elements after the first three form whole
            ' pairs. For length 1, -2 Mod 2 is 0, but the loop from 3 to 0 never runs.
            If accountDetailsArray IsNot Nothing AndAlso (accountDetailsArray.Length - 3) Mod 2 = 0 Then
                For index As Integer = 3 To UBound(accountDetailsArray, 1) Step 2
                    attributes.Add(accountDetailsArray(index), accountDetailsArray(index + 1))
                Next
            End If
        End If
        Return attributes
    End Function

    ''' <summary>
    ''' Builds mobjRST and mobjRowTree from the report definition. With ShowDetail on, each visible
    ''' data row is followed or preceded by its accounts, filtered by the report's company parameter
    ''' values.
    ''' </summary>
    Private Sub Initiliase()
        Dim companyParameter As Parameter = Nothing
        Dim companyValues As New List(Of String)
        mobjCS = New ColumnSet(mobjWB, "")
        mobjParamSet = New ParameterSet(mobjWB.Application)
        Dim missingRows As List(Of RowSetRowBase)
        ' Only the first parameter flagged as company is used for filtering.
        For Each param As Parameter In mobjParamSet.Parameters
            If param.IsCompany Then
                companyParameter = param
                Exit For
            End If
        Next
        mobjReportDef.LoadFromWorkbook(mobjWB, mstrReportName)
        ' The company parameter is matched to the report parameter by name, ignoring case. If
        ' nothing matches or no values are set, companyValues stays empty, and later every account
        ' is included.
        If companyParameter IsNot Nothing AndAlso Not String.IsNullOrEmpty(companyParameter.Name) AndAlso mobjReportDef.Parameters IsNot Nothing Then
            For Each reportParam As ReportParameter In mobjReportDef.Parameters
                If Not String.IsNullOrEmpty(reportParam.Name) AndAlso reportParam.Name.ToUpper() = companyParameter.Name.ToUpper() Then
                    If reportParam.Values Is Nothing Then
                        Exit For
                    End If
                    For Each value As String In reportParam.Values
                        companyValues.Add(value)
                    Next
                    Exit For
                End If
            Next
        End If
        SubtotalsAtBottom = mobjReportDef.SubtotalsAtBottom
        ' The definition asks for detail rows, but the renderer's SuppressShowDetail flag can
        ' still turn them off.
        ShowDetail = mobjReportDef.ShowDetailRows And Not SuppressShowDetail
        mobjRST = New RowSet()
        mobjRSMaster = New RowSet()
        ' The master rows come from the first vertical group-by column, so the definition needs at
        ' least one.
        mobjRSMaster.LoadFromWorkbook(mobjWB, mobjReportDef.VerticalGroupByColumns(0).Name)
        ' With no custom order defined, the master rows' own order is used, each ID doubling as
        ' the display name.
        If mobjReportDef.CustomGroupOrderItems Is Nothing OrElse mobjReportDef.CustomGroupOrderItems.Length = 0 Then
            For Each row As RowSetRowBase In mobjRSMaster.Rows
                mobjReportDef.AddCustomGroupOrderItem(New ReportGroupOrderItem() With {.ID = row.ID, .Name = row.ID})
            Next
        End If
        missingRows = New List(Of RowSetRowBase)
        ' Repeats until a pass adds nothing, because a row pulled in for one calculation may
        ' itself be a calculation needing further rows. Example: order [A, C] where C uses A and
        ' B. Pass 1 finds B absent, so the order becomes [B, A, C] and B is recorded as missing.
        ' Pass 2 adds nothing and the loop ends.
        If mobjReportDef.CustomGroupOrderItems IsNot Nothing Then
            Dim allFound As Boolean = False
            While Not allFound
                allFound = True
                Dim dataRows As New List(Of RowSetDataRow)
                Dim calcRows As New List(Of RowSetCalcRow)
                For index As Integer = 0 To mobjReportDef.CustomGroupOrderItems.Length - 1
                    For Each row As RowSetRowBase In mobjRSMaster.Rows
                        If row.ID = mobjReportDef.CustomGroupOrderItems(index).ID Then
                            If TypeOf row Is RowSetDataRow Then
                                dataRows.Add(CType(row, RowSetDataRow))
                            ElseIf TypeOf row Is RowSetCalcRow Then
                                calcRows.Add(CType(row, RowSetCalcRow))
                            End If
                        End If
                    Next
                Next
                Dim newRows As New List(Of RowSetRowBase)
                For Each calcRow As RowSetCalcRow In calcRows
                    ' Only elements that are row objects are dependencies; other calculation
                    ' elements are ignored.
                    Dim elements As List(Of Object) = mobjRSMaster.GetCalculationElements(calcRow.Calculation)
                    If elements IsNot Nothing Then
                        For Each element As Object In elements
                            If TypeOf element Is RowSetRowBase Then
                                Dim found As Boolean = False
                                For Each orderItem As ReportGroupOrderItem In mobjReportDef.CustomGroupOrderItems
                                    If orderItem.ID = CType(element, RowSetRowBase).ID Then
                                        found = True
                                        Exit For
                                    End If
                                Next
                                ' Skips IDs already queued this pass, so a row used by several
                                ' calculations is added once.
                                If Not found AndAlso Not newRows.Exists(Function(r) r.ID = CType(element, RowSetRowBase).ID) Then
                                    newRows.Add(CType(element, RowSetRowBase))
                                    allFound = False
                                End If
                            End If
                        Next
                    End If
                Next
                ' Rows added here were not in the user's order; they are kept so calculations work
                ' but are hidden below.
                missingRows.AddRange(newRows)
                Dim newItems As New List(Of ReportGroupOrderItem)
                For Each newRow As RowSetRowBase In newRows
                    newItems.Add(New ReportGroupOrderItem() With {.ID = newRow.ID, .Name = newRow.ID})
                Next
                ' New items go in front of the existing order, so dependencies come before the
                ' calculation rows that use them.
                For Each orderItem As ReportGroupOrderItem In mobjReportDef.CustomGroupOrderItems
                    newItems.Add(orderItem)
                Next
                mobjReportDef.CustomGroupOrderItems = newItems.ToArray()
            End While
        End If
        If mobjReportDef.CustomGroupOrderItems IsNot Nothing AndAlso mobjReportDef.CustomGroupOrderItems.Length > 0 Then
            mobjRST.Name = mobjRSMaster.Name
            mobjRST.ID = mobjRSMaster.ID
            For Each orderItem As ReportGroupOrderItem In mobjReportDef.CustomGroupOrderItems
                ' A spacer adds a blank text row to both mobjRST and the tree, keeping the two
                ' aligned.
                If orderItem.Type = ReportGroupOrderItem.ReportGroupType.spacer Then
                    mobjRST.AddRow(New RowSetTextRow(""))
                    Dim blankNode As New KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String))(New RowSetTextRow(""), Nothing)
                    mobjRowTree.Nodes.Add(New TreeNode(Of KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String)))(blankNode, Nothing, mobjRowTree))
                ElseIf orderItem.Type = ReportGroupOrderItem.ReportGroupType.normal Then
                    Dim isMissing As Boolean = False
                    For Each missingRow As RowSetRowBase In missingRows
                        If missingRow.ID = orderItem.ID Then
                            isMissing = True
                            Exit For
                        End If
                    Next
                    ' Every master row with this ID gets a top-level tree node.
                    For Each masterRow As RowSetRowBase In mobjRSMaster.Rows
                        If masterRow.ID = orderItem.ID Then
                            Dim rowNode As New KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String))(masterRow, Nothing)
                            mobjRowTree.Nodes.Add(New TreeNode(Of KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String)))(rowNode, Nothing, mobjRowTree))
                            If Not SubtotalsAtBottom Then
                                mobjRST.AddRow(masterRow)
                            End If
                            ' Dependency-only rows stay in the row set so formulas can reference
                            ' them, but are hidden and get no detail rows.
                            masterRow.Hidden = isMissing
                            If ShowDetail AndAlso Not isMissing AndAlso TypeOf masterRow Is RowSetDataRow Then
                                Dim dataRow As RowSetDataRow = CType(masterRow, RowSetDataRow)
                                Dim client As RDAIPCClient
                                ' When running out of process, the client is pointed at the Excel
                                ' process that owns the workbook.
                                If OutofProcessInvoker Then
                                    client = New RDAIPCClient(modExcel.GetExcelProcessID(mobjWB.Application))
                                Else
                                    client = New RDAIPCClient()
                                End If
                                Dim accounts As List(Of String())
                                ' A rule link is expanded with GetAccountsForLink; any other link
                                ' type is looked up as an attribute named by DataLinkTypeName.
                                If dataRow.DataLinkType = RowSetDataRow.DataLinkTypes.rule Then
                                    accounts = client.GetAccountsForLink(dataRow.DataLink)
                                Else
                                    accounts = client.GetAccountsForAttribute(dataRow.DataLinkTypeName, dataRow.DataLink)
                                End If
                                ' Client failures are reported through its Error property rather
                                ' than thrown, so they are rethrown here to abort initialisation.
                                If client.Error IsNot Nothing Then
                                    Throw client.Error
                                End If
                                If accounts IsNot Nothing AndAlso accounts.Count > 0 Then
                                    Dim include As Boolean = False
                                    For Each accountDetails As String() In accounts
                                        Dim company As String
                                        ' Element 2 of each account record is its company. Null is
                                        ' treated as empty text so the case-insensitive comparison
                                        ' below cannot fail.
                                        company = accountDetails(2)
                                        If company Is Nothing Then
                                            company = ""
                                        End If
                                        include = False
                                        If companyValues.Count > 0 Then
                                            For Each companyValue As String In companyValues
                                                Dim value As String = companyValue
                                                If value Is Nothing Then
                                                    value = ""
                                                End If
                                                If company.ToUpper() = value.ToUpper() Then
                                                    include = True
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            include = True
                                        End If
                                        If include Then
                                            ' Each account becomes its own rule-linked data row
                                            ' and inherits the parent's SwitchSign so its values
                                            ' show with the same sign convention.
                                            Dim accountRow As New RowSetDataRow(accountDetails(1), accountDetails(0), RowSetDataRow.DataLinkTypes.rule, "") With {.SwitchSign = CType(masterRow, RowSetDataRow).SwitchSign}
                                            Dim attributes As Object = GetAccountAttributesDictionaryFromAccountDetailsArray(accountDetails)
                                            Dim accountNode As New KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String))(accountRow, CType(attributes, Dictionary(Of String, String)))
                                            ' The last top-level node is the one just added for
                                            ' masterRow, so the account becomes its child.
                                            mobjRowTree.Nodes(mobjRowTree.Nodes.Count - 1).Nodes.Add(New TreeNode(Of KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String)))(accountNode, mobjRowTree.Nodes(mobjRowTree.Nodes.Count - 1), mobjRowTree))
                                            mobjRST.AddRow(accountRow)
                                        End If
                                    Next
                                End If
                            End If
                            If SubtotalsAtBottom Then
                                mobjRST.AddRow(masterRow)
                            End If
                        End If
                    Next
                Else
                    ' Only spacer and normal order items are supported; any other type stops
                    ' initialisation.
                    Throw New Exception("Unhandled ReportGroupOrderItem.ReportGroupType")
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive lookup of a column name among the column set's calculated columns. Returns
    ''' False for null or empty names.
    ''' </summary>
    Private Function IsCalcColumn(name As String) As Boolean
        If String.IsNullOrEmpty(name) Then
            Return False
        End If
        For Each calcCol As CalcColumn In mobjCS.CalcColumns
            If calcCol.Name IsNot Nothing AndAlso calcCol.Name.ToUpper() = name.ToUpper() Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs one report stage and appends "StepName -&gt; elapsed" to the mstrSteps log, adding the
    ''' elapsed ticks to mlngTotalTicks. If requested, screen updating is switched off for the stage
    ''' and then returned to its previous value rather than forced on.
    ''' </summary>
    Private Sub RunStep(stepMethod As ReportStep, Optional turnOffScreenUpdate As Boolean = False, Optional SkipIfNoData As Boolean = False)
        Dim watch As New Stopwatch()
        Dim screenUpdating As Boolean = False
        watch.Start()
        If turnOffScreenUpdate Then
            screenUpdating = CBool(mobjWB.Application.ScreenUpdating)
            mobjWB.Application.ScreenUpdating = False
        End If
        mstrSteps &= vbCrLf & stepMethod.Method.Name & " -> "
        stepMethod.Invoke()
        If turnOffScreenUpdate Then
            mobjWB.Application.ScreenUpdating = screenUpdating
        End If
        watch.Stop()
        mlngTotalTicks += watch.Elapsed.Ticks
        mstrSteps &= watch.Elapsed.ToString()
    End Sub

    Private Sub Recalculate()
        mobjSheetTarget.Calculate()
    End Sub

    ''' <summary>
    ''' Excel reports versions such as "16.0". The dot is swapped for the current locale's decimal
    ''' separator so CLng parses it under that culture, giving 16.
    ''' </summary>
    Private Function GetExcelVersion() As Long
        Return CLng(mobjWB.Application.Version.ToString().Replace(".", LanguageSpecifics.GetDecimalPoint()))
    End Function

    ''' <summary>
    ''' Styles the data area in three passes, each assuming the n-th mobjRST row sits on sheet row
    ''' DataStartRow + n. Group header rows from mobjRowGroupCoords are styled first, then
    ''' calculation rows. Number formats are applied last. Header and calculation rows are bold only
    ''' when the report shows detail rows.
    ''' </summary>
    Private Sub StyleGroupRows()
        Dim groupStyle As StyleInfo
        Dim calcStyle As StyleInfo
        Dim coords As List(Of RowGroupCoordinate)
        Dim calcRowIndex As Integer
        Dim formatRowIndex As Integer
        If mobjReportDef.VerticalGroupByColumns.Length <> 0 Then
            groupStyle = New StyleInfo()
            calcStyle = New StyleInfo()
            groupStyle.Color = "#4D4F53"
            calcStyle.Color = "#4D4F53"
            If mobjReportDef.ShowDetailRows Then
                groupStyle.Font = "name:Segoe UI;size:10;fontstyle:bold"
                calcStyle.Font = "name:Segoe UI;size:10;fontstyle:bold"
            Else
                groupStyle.Font = "name:Segoe UI;size:10"
                calcStyle.Font = "name:Segoe UI;size:10"
            End If
            ' Group levels are numbered from 1, one per vertical group-by column.
            For level As Long = 1 To mobjReportDef.VerticalGroupByColumns.Length
                coords = mobjRowGroupCoords(level)
                For Each coord As RowGroupCoordinate In coords
                    modRender.RenderDisplayStyle(mobjWB, mobjSheetTarget.Rows(coord.StartRow), groupStyle)
                Next
            Next
            calcRowIndex = CInt(DataStartRow)
            For Each row As RowSetRowBase In mobjRST.Rows
                If TypeOf row Is RowSetCalcRow Then
                    modRender.RenderDisplayStyle(mobjWB, mobjSheetTarget.Rows(calcRowIndex), calcStyle)
                End If
                calcRowIndex += 1
            Next
            formatRowIndex = CInt(DataStartRow)
            For Each row As RowSetRowBase In mobjRST.Rows
                ' A calculation row's own default format is applied first, so a matching order
                ' item's custom format below overrides it.
                If TypeOf row Is RowSetCalcRow AndAlso Not String.IsNullOrEmpty(CType(row, RowSetCalcRow).CustomDefaultNumberFormat) Then
                    Dim rowFormatStyle As New StyleInfo()
                    rowFormatStyle.Format = CType(row, RowSetCalcRow).CustomDefaultNumberFormat
                    modRender.RenderDisplayStyle(mobjWB, mobjSheetTarget.Range(mobjSheetTarget.Cells(formatRowIndex, mobjRenderCols.FirstMeasureColumn.ColumnNumber), mobjSheetTarget.Cells(formatRowIndex, mobjRenderCols.LastMeasureColumn.ColumnNumber)), rowFormatStyle)
                End If
                For Each orderItem As ReportGroupOrderItem In mobjReportDef.CustomGroupOrderItems
                    If orderItem.ID = row.ID AndAlso Not String.IsNullOrEmpty(orderItem.CustomNumberFormat) Then
                        Dim itemStyle As New StyleInfo()
                        itemStyle.Format = orderItem.CustomNumberFormat
                        modRender.RenderDisplayStyle(mobjWB, mobjSheetTarget.Range(mobjSheetTarget.Cells(formatRowIndex, mobjRenderCols.FirstMeasureColumn.ColumnNumber), mobjSheetTarget.Cells(formatRowIndex, mobjRenderCols.LastMeasureColumn.ColumnNumber)), itemStyle)
                        For Each renderCol As RDARenderColumn In mobjRenderCols.ColumnList
                            ' After an order item's format is applied across the whole measure
                            ' range, calculated columns with a percent format get their own format
                            ' back. Like "*%*" matches any format containing a percent sign.
                            If TypeOf renderCol.NativeColumnSetColumn Is CalcColumn AndAlso Not String.IsNullOrEmpty(renderCol.CustomNumberFormat) AndAlso renderCol.CustomNumberFormat Like "*%*" Then
                                Dim percentStyle As New StyleInfo()
                                percentStyle.Format = renderCol.CustomNumberFormat
                                modRender.RenderDisplayStyle(mobjWB, mobjSheetTarget.Cells(formatRowIndex, renderCol.ColumnNumber), percentStyle)
                            End If
                        Next
                    End If
                Next
                formatRowIndex += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies the base font and colour to every used cell, so it replaces any font and colour
    ''' earlier steps set on those cells if it runs after them.
    ''' </summary>
    Private Sub StyleReport()
        Dim reportStyle As New StyleInfo()
        reportStyle.Color = "#4D4F53"
        reportStyle.Font = "name:Segoe UI;size:10"
        modRender.RenderDisplayStyle(mobjWB, mobjSheetTarget.UsedRange, reportStyle)
    End Sub

End Class
