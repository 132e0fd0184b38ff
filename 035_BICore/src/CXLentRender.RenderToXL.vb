Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class CXLentRender

    ''' <summary>
    ''' How a report lays out its data in the book: a list of rows, or a pivot table over them.
    ''' </summary>
    Public Enum eReportRenderingType
        eList = 0
        ePivot = 1
    End Enum

    ''' <summary>
    ''' Renders the data as the render settings (CXLentRenderConfig) allow: a data pump, ETL script
    ''' or cloner report loads its target instead of a book; otherwise the rows go to the first
    ''' output sheet of a new book (on the output template when there is one) under a row of field
    ''' names, at most LimitRows when 0 or above; the data columns and book values are named, the
    ''' parameter sheet written, pivots refreshed, the sheets formatted, the book saved to
    ''' OutputFile when one is named and, in an unattended run, published by its directives. An
    ''' error ends the render: it is kept in LastError, raised as the Error event and, unattended,
    ''' logged. Returns whether it finished without errors.
    ''' </summary>
    Public Function RenderToXL(ByRef Data As Recordset, Optional ByVal LimitRows As Integer = -1, Optional ByVal CloseBook As Boolean = False,
                               Optional ByVal Params As Object = Nothing, Optional ByVal Formulae As Object = Nothing, Optional ByVal Aliases As Object = Nothing) As Boolean
        On Error GoTo ErrHandler
        mdtStartTime = Now
        moRenderSession = New CSession
        Dim oRenderConfig As New CXLentRenderConfig
        If IsArray(Params) Then UserParams = Params
        If TypeOf Aliases Is Collection Then FieldAliases = Aliases
        If Not IsArray(OutPutRanges) Then OutPutRanges = New Object() {DATA_OUTPUT_SHEET_INDEX}

        If ReportID > 0 Then
            With ThisReport(ReportID)
                If .IsDataPump() Or .IsETLScript() Or .IsDBCloner() Then
                    PumpData(Data, ReportID)
                    GoTo RenderDone
                End If
            End With
        End If

        RaiseEvent CreatingBook()
        If Trim(MapNull(OutputTemplate, "")) > "" Then
            moBook = goIxsaNixFactory(True, True, False, False).Workbooks.Add(OutputTemplate)
        Else
            moBook = goIxsaNixFactory(True, True, False, False).Workbooks.Add()
        End If
        mblnBookIsOpen = True
        Do While moBook.Sheets.Count < CInt(MinimumSheetsRequired)
            moBook.Sheets.Add()
        Loop
        RaiseEvent BookCreated()

        RaiseEvent RenderingData()
        Dim oSheet As Object = CurrOutPutSheetObj
        For i As Integer = 0 To Data.Fields.Count - 1
            oSheet.Cells(1, i + 1).Value = Data.Fields(i).Name
        Next
        DataSetToExcel(Data, oSheet.Range("A2"), eDataToExcelMethod.eCopyRecordset, LimitRows)
        CurrOutPutSheetRowOffset = oSheet.UsedRange.Rows.Count + 1
        RaiseEvent DataRendered()

        If oRenderConfig.DoNameRangeAndFormulae And Not RawQuery Then
            RaiseEvent NamingRanges()
            AddNameRanges(New Object() {Data.Fields.Count}, moBook, Formulae)
            RaiseEvent RangesNamed()
            If oRenderConfig.DoFormulaeRefresh And IsArray(Formulae) Then
                RaiseEvent RefreshingFormulae()
                SetFormulae(oSheet, Formulae)
                RaiseEvent FormulaeRefreshed()
            End If
        End If
        If ParamsOnSecondSheet Then
            RaiseEvent WritingParameterSheet()
            WritePartameters(moBook)
            RaiseEvent ParameterSheetWritten()
        End If
        If oRenderConfig.DoRefreshPivots Then
            RaiseEvent RefreshingPivotTables()
            RefreshPivotTables(moBook)
            RaiseEvent PivotTablesRefreshed()
        End If
        If Not FieldAliases Is Nothing Then
            RaiseEvent ApplyingFieldAliases()
            ApplyFieldAliases(moBook, FieldAliases)
            RaiseEvent FieldAliasesApplied()
        End If
        If oRenderConfig.DoFormatting Then
            RaiseEvent Formating()
            Format_Renamed(oRenderConfig)
            RaiseEvent Formatted()
        End If

        If OutputFile > "" And oRenderConfig.DoGenOutputFile Then GenerateOutputFile(OutputFile)
        If RetainRunInstances And oRenderConfig.DoRetainRunInstances Then
            RaiseEvent SavingReport()
            SaveReport()
            RaiseEvent ReportSaved()
        End If
        If AuditRunInstances And oRenderConfig.DoAuditRunInstances Then
            RaiseEvent AuditingReport()
            AuditReport()
            RaiseEvent ReportAudited()
        End If
        If gblnUnattendedExec Then DistributeReport()

        If CloseBook Or CloseWorkbookOnCompletion Then
            RaiseEvent ClosingBook()
            moBook.Close(False)
            mblnBookIsOpen = False
            RaiseEvent BookClosed()
        End If
RenderDone:
        mdtEndTime = Now
        mblnRenderComplete = True
        RaiseEvent Complete()
        Return Not mblnErrorsOccurred

ErrHandler:
        Dim lngErrNumber As Integer = Err.Number
        mblnErrorsOccurred = True
        LastError = Err.Description
        RaiseEvent [Error](LastError, lngErrNumber, False)
        If gblnUnattendedExec Then GLOB.Logger.LogError(lngErrNumber, "", LastError, CLogging.eLogErrorStyles.eSimple)
        Return False
    End Function

End Class
