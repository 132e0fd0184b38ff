' Renders a named report layout into an Excel workbook that is handled late-bound as Object.
' RenderReport runs a fixed, ordered sequence of parameterless steps through RunStep and raises
' ProgressDescription and Progress events between them. It keeps the caller's filter and header
' options, the workbook, the report name and a step log in member fields that the whole class
' shares. While it runs, it forces the thread culture to en-US and makes Excel non-interactive,
' and its Finally block always puts both back. SetReportHeadingTextHeadingIfDefined is one of the
' late steps and writes the styled heading lines into the top rows of the target sheet.
Imports System.Threading
Imports Evdavia.NET.ReportingTrees
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Evdavia.NET.Formulas
Imports ValmeVex.ExcelFunctions

Imports Evdavia.NET.ReportTreeInterfaces
Imports Evdavia.NET.Publishing

Partial Public Class RDAExcelReportRenderer



    ''' <summary>
    ''' Steps are passed with AddressOf and take no arguments. For that reason the optional filter
    ''' and header values are copied into member fields instead of being handed to each step. Any
    ''' failure is rethrown to the caller after the culture and Excel settings have been restored.
    ''' </summary>
    Public Sub RenderReport(ByVal workbook As Object,
                            ByVal reportName As String,
                            ByVal afterRenderSaveAndClose As Boolean,
                            Optional ByVal customFilterColumnNamedRange As String = "",
                            Optional ByVal customFilterColumnValuesToFilter As List(Of String) = Nothing,
                            Optional ByVal customRuntimeReportHeaderAddOn As String = "",
                            Optional ByVal reportingTreeUnit As ReportTreeEntity = Nothing)

        Dim blnOldScreenUpdating As Boolean
        Dim blnOldInteractive As Boolean
        Dim blnOldDisplayAlerts As Boolean
        ' Set only in the Catch block. The Finally block reads it to decide whether to select the
        ' first data cell, so nothing is selected after a failure.
        Dim blnErrorInExcel As Boolean = False

        ' Captured before anything changes, so the Finally block can restore the caller's culture
        ' whether the render succeeds or fails.
        Dim oCult As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

        Dim stpwTimer As New Stopwatch

        ' Checked before the Try and before any setting is captured or changed. An exception here
        ' therefore leaves Excel and the thread exactly as they were.
        If IsExcelInEditMode(workbook.Application) Then
            Throw New Exception(LangResource.GetResValue("ERR_CELL_EDITED_EXCEL_LAYOUT_GENERATOR",
                                                         "A cell is currently being edited in Excel, please finish editing this cell before trying again."))
        End If

        ' All three settings are captured before the Try, so the Finally block puts back what they
        ' were also when a check below fails. DisplayAlerts is not changed here but is still restored.
        blnOldScreenUpdating = workbook.Application.ScreenUpdating
        blnOldInteractive = workbook.Application.Interactive
        blnOldDisplayAlerts = workbook.Application.DisplayAlerts

        Try
            ' Every step below runs under en-US conventions, for example a period as the decimal
            ' separator, whatever culture the caller uses.
            System.Threading.Thread.CurrentThread.CurrentCulture = _
                                   New System.Globalization.CultureInfo("en-US")

            mstrCustomFilterColumnNamedRange = customFilterColumnNamedRange
            mlstCustomFilterColumnValuesToFilter = customFilterColumnValuesToFilter
            mstrCustomRuntimeHeaderAddOn = customRuntimeReportHeaderAddOn

            ' These checks sit inside the Try, so a failed assertion still restores the culture in
            ' the Finally block.
            SecurityChecker.AssertGenieAllowedForWorkbook(workbook)
            WorkbookInspector.AssertWorkbookFirstSheetValid(workbook)

            stpwTimer.Start()
            ' The step log and tick total are reset on each call. The log later gets an ERROR
            ' entry on failure or a TOTAL TIME line on success.
            mstrSteps = ""
            mlngTotalTicks = 0

            'grab the workbook and put it through first
            mobjWB = workbook

            ' Interactive = False keeps the user from editing the workbook while the steps modify
            ' it. Both values are reset in the Finally block.
            workbook.Application.ScreenUpdating = True
            workbook.Application.Interactive = False

            'now set the name of this layout 
            mstrReportName = reportName

            mobjWB.Activate()

            RunStep(AddressOf RunPreRunCustomScriptsIfAvailable, False, False)

            RaiseEvent ProgressDescription("Initialising")
            RunStep(AddressOf Initiliase, False, False)
            RaiseEvent Progress(1)

            RaiseEvent ProgressDescription("Setting up columns")
            RunStep(AddressOf SetUpRenderColumns, False, False)
            RaiseEvent Progress(2)

            ' Checked right after the columns are set up and before any sheet is created or
            ' calculation is switched off, so an oversized layout stops early. For example, 300
            ' columns against a limit of 256 gives a message that names both numbers.
            If mobjRenderCols.ColumnList.Count > GetExcelMaxColumns() Then

                'don't want to let design continue
                Throw New Exception(
                    String.Format(LangResource.GetResValue("ERR_REPORTDESIGNER_RENDERER_TOO_MANY_COLUMNS",
                                                           "This layout has resulted in more columns ({0}) than Excel can handle ({1}) - please try removing some columns or if you have have used the Group field in your layout then try reducing the number of options selected"),
                                  mobjRenderCols.ColumnList.Count,
                                  GetExcelMaxColumns()))
            End If

            RaiseEvent ProgressDescription("Switching off autocalculation")
            RunStep(AddressOf SwitchOffAutoCalculation, False, False)
            RaiseEvent Progress(3)

            RaiseEvent ProgressDescription("Setting up new layout sheet")
            RunStep(AddressOf SetUpReportSheet, False, False)
            RaiseEvent Progress(6)

            RaiseEvent ProgressDescription("Determine language specifics")
            RunStep(AddressOf DetermineLanguageSpecifics, False, False)
            RaiseEvent Progress(6)

            ' This block must come after SetUpReportSheet because it reads the target sheet's
            ' name. Nothing happens when no reporting tree unit is passed or its directive is
            ' empty.
            RaiseEvent ProgressDescription("Autocreating any distribution links")
            If reportingTreeUnit IsNot Nothing Then
                If Not String.IsNullOrEmpty(reportingTreeUnit.DistributionDirective) Then

                    Dim objLinkSwitch As New WorkbookPublishingInfo(workbook)
                    Dim blnHasChange As Boolean = False
                    ' Options are split on a semicolon followed by a space. A directive of "A; B"
                    ' gives two options, while "A;B" stays as one.
                    For Each strOption As String In Split(reportingTreeUnit.DistributionDirective, "; ")
                        Dim blnExists As Boolean = False

                        Dim strLinkName As String = GetDirectiveFileNameFromName(strOption)

                        ' A link counts as existing only when both the sheet name and the
                        ' directive name match. If A is already linked to this sheet, only B is
                        ' added.
                        For Each objLink As WorksheetPublishingDirectiveLink In objLinkSwitch.PublishingDirectiveLinks
                            If objLink.SheetName = mobjSheetTarget.Name And
                                objLink.PublishingDirectiveName = strLinkName Then
                                blnExists = True
                                Exit For
                            End If
                        Next

                        If Not blnExists Then
                            'add it 
                            Dim objNewLink As New WorksheetPublishingDirectiveLink
                            objNewLink.PublishingDirectiveName = strLinkName
                            objNewLink.SheetName = mobjSheetTarget.Name

                            objLinkSwitch.PublishingDirectiveLinks.Add(objNewLink)
                            blnHasChange = True
                        End If
                    Next

                    ' Save is called at most once per render, and only when at least one link was
                    ' added.
                    If blnHasChange Then
                        objLinkSwitch.Save()
                    End If
                End If
            End If

            RaiseEvent Progress(7)
            RaiseEvent ProgressDescription("Rendering columns")
            RunStep(AddressOf RenderColumns, True, False)
            RaiseEvent Progress(35)


            RaiseEvent ProgressDescription("Hiding hidden rows")
            RunStep(AddressOf HideHiddenRows, False, False)
            RaiseEvent Progress(35)

            RaiseEvent ProgressDescription("Rendering detail bands")
            RunStep(AddressOf RenderDetailBands, False, False)
            RaiseEvent Progress(36)

            RaiseEvent ProgressDescription("Tracking rows and groups")
            RunStep(AddressOf SetRowGroupCoordinates, False, False)
            RaiseEvent Progress(53)

            RaiseEvent ProgressDescription("Mapping data groups")
            ' From here the Progress values stay level across several steps, such as 53, 63 and
            ' 64. A listener should not expect each step to raise the value.
            RunStep(AddressOf MapDataGroups, False, True)
            RaiseEvent Progress(53)

            RaiseEvent ProgressDescription("Applying report display formats")
            RunStep(AddressOf StyleReport, False, False)
            RaiseEvent Progress(54)

            RaiseEvent ProgressDescription("Applying data column display formats")
            RunStep(AddressOf StyleDataColumns, False, True)
            RaiseEvent Progress(55)

            RaiseEvent ProgressDescription("Applying group row display formats")
            RunStep(AddressOf StyleGroupRows, False, True)
            RaiseEvent Progress(57)

            RaiseEvent ProgressDescription("Setting up page field")
            RunStep(AddressOf RenderPageFieldRowIfHasPageField, False, False)
            RaiseEvent Progress(58)

            RaiseEvent ProgressDescription("Rendering column headings")
            RunStep(AddressOf RenderColumnHeadings, False, False)
            RaiseEvent Progress(59)

            RaiseEvent ProgressDescription("Rendering horizontally grouped columns")
            RunStep(AddressOf RenderColumnGroupHeadingsIfHaveHorizontalGroupBy, False, False)
            RaiseEvent Progress(60)

            RaiseEvent ProgressDescription("Applying heading display formats")
            RunStep(AddressOf FancifyHeadings, False, False)
            RaiseEvent Progress(61)

            RaiseEvent ProgressDescription("Rendering report heading")
            RunStep(AddressOf PrepareReportHeadingIfDefined, False, False)
            RaiseEvent Progress(63)

            RaiseEvent ProgressDescription("Rendering report parameters")
            RunStep(AddressOf RenderReportParameters, False, False)
            RaiseEvent Progress(63)


            RaiseEvent ProgressDescription("Rendering column values")
            RunStep(AddressOf RenderColumnRDAMetaData, False, False)
            RaiseEvent Progress(63)

            RaiseEvent ProgressDescription("Hide column values")
            RunStep(AddressOf HideColumnRDAMetaData, False, False)
            RaiseEvent Progress(63)

            RaiseEvent ProgressDescription("Freezing panes")
            RunStep(AddressOf FreezePanesIfNecessary, False, False)
            RaiseEvent Progress(64)

            RaiseEvent ProgressDescription("Collapsing groupings")
            RunStep(AddressOf CollapseGroupings, False, False)
            RaiseEvent Progress(64)

            RaiseEvent ProgressDescription("Switching on auto calculation")
            RunStep(AddressOf SwitchOnAutoCalculation, False, False)
            RaiseEvent Progress(65)

            RaiseEvent ProgressDescription("Rendering data row formulae")
            RunStep(AddressOf RenderColumnsFormulae, False, True)
            RaiseEvent Progress(70)


            RaiseEvent ProgressDescription("Rendering subtotal rows")
            RunStep(AddressOf RenderSubTotalRows, False, True)
            RaiseEvent Progress(76)

            RaiseEvent ProgressDescription("Rendering calculated row formulae")
            RunStep(AddressOf RenderCalculatedRowFormulae, False, True)
            RaiseEvent Progress(81)

            RaiseEvent ProgressDescription("Clearing spacer measure columns")
            RunStep(AddressOf ClearMeasureSpacerCols, False, False)
            RaiseEvent Progress(88)

            RaiseEvent ProgressDescription("Rendering report heading text")
            RunStep(AddressOf SetReportHeadingTextHeadingIfDefined, False, False)
            RaiseEvent Progress(93)

            RaiseEvent ProgressDescription("Excluding zero detail rows if required")
            ' Called directly rather than through RunStep. Calculation is switched off around the
            ' zero-row exclusion and switched back on straight afterwards.
            SwitchOffAutoCalculation()
            ExcludeZeroDetailRowsIfRequired()
            SwitchOnAutoCalculation()
            RaiseEvent Progress(93)

            RaiseEvent ProgressDescription("Removing parameter named ranges")
            ' Runs after all formula steps and the heading text, which all run before it.
            RunStep(AddressOf RemoveParameterNamedRanges, False, False)
            RaiseEvent Progress(94)

            RaiseEvent ProgressDescription("Rendering autofitting text columns")
            RunStep(AddressOf AutoFitVisibleLeftCols, False, False)
            RaiseEvent Progress(95)

            RaiseEvent ProgressDescription("Rendering autofitting measure columns")
            RunStep(AddressOf AutoFitMeasureCols, False, False)
            RaiseEvent Progress(95)

            RaiseEvent ProgressDescription("Setting active cell")
            RunStep(AddressOf SetActiveCell, False, False)
            RaiseEvent Progress(96)

            RaiseEvent ProgressDescription("Turning off gridlines")
            RunStep(AddressOf SwitchOffGridLines, False, False)
            RaiseEvent Progress(97)

            RaiseEvent ProgressDescription("Running any custom scripts")
            RunStep(AddressOf RunCustomScriptsIfAvailable, False, False)
            RaiseEvent Progress(100)

        Catch ex As Exception
            ' The message is added to the step log before the bare Throw, which rethrows the
            ' exception with its original stack trace.
            mstrSteps += "ERROR" & vbCrLf & vbCrLf & ex.Message
            blnErrorInExcel = True
            Throw

        Finally

            ' Restored in every case, so the caller's culture and Excel's screen updating,
            ' interaction and alert settings match what they were on entry.
            System.Threading.Thread.CurrentThread.CurrentCulture = oCult

            workbook.Application.ScreenUpdating = blnOldScreenUpdating
            workbook.Application.Interactive = blnOldInteractive
            workbook.Application.DisplayAlerts = blnOldDisplayAlerts

            If Not blnErrorInExcel Then
                ' Only after a successful render: selects the cell at DataStartRow in the first
                ' visible column.
                mobjSheetTarget.Cells(DataStartRow, mobjRenderCols.FirstVisibleColumn.ColumnNumber).Select()
            End If
        End Try

        ' Not reached when an exception is rethrown, so the total time is logged only for
        ' successful renders.
        mstrSteps += vbCrLf & vbCrLf & "TOTAL TIME : " & stpwTimer.Elapsed.ToString

    End Sub

    ''' <summary>
    ''' Writes each entry of marrReportHeadings down the first visible column, one per row starting
    ''' at row 1. For example, two headings go to rows 1 and 2. Nothing is written when
    ''' ReportHeading is null or empty. This step runs after PrepareReportHeadingIfDefined and after
    ''' calculation has been switched back on.
    ''' </summary>
    Private Sub SetReportHeadingTextHeadingIfDefined()
        'need to change heading color and size
        If Not String.IsNullOrEmpty(mobjReportDef.ReportHeading) Then

            ' A single style object is built once and applied to every heading cell, so all lines
            ' share the same colour and font.
            Dim objStyle As New StyleInfo
            objStyle.Color = "#4D4F53"
            objStyle.Font = "name:Segoe UI Semibold;size:24"


            ' UBound of an array with no elements is -1, so in that case the loop body does not
            ' run.
            For i As Int16 = 0 To UBound(marrReportHeadings)

                Dim strHeading As String = marrReportHeadings(i)
                mobjSheetTarget.Cells(i + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber).Value = strHeading
                ' The cell is styled after its value is set, using the same row offset of i + 1 as
                ' the line above.
                RenderDisplayStyle(mobjWB, mobjSheetTarget.Cells(i + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber), objStyle)

            Next
        End If
    End Sub

End Class
