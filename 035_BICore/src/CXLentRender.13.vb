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
    ''' Writes the data into a new book (on the output template when there is one): the rows go to
    ''' the first output sheet from A1 (at most LimitRows when above 0), the book is formatted and
    ''' saved to OutputFile when one is named. Returns whether it finished without errors.
    ''' </summary>
    Public Function RenderToXL(ByRef Data As Recordset, Optional ByVal LimitRows As Integer = -1, Optional ByVal CloseBook As Boolean = False,
                               Optional ByVal Params As Object = Nothing, Optional ByVal Formulae As Object = Nothing, Optional ByVal Aliases As Object = Nothing) As Boolean
        mdtStartTime = Now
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
        Dim oSheet As Object = Me(CInt(OutPutRanges(LBound(OutPutRanges))), False)
        For i As Integer = 0 To Data.Fields.Count - 1
            oSheet.Cells(1, i + 1).Value = Data.Fields(i).Name
        Next
        DataSetToExcel(Data, oSheet.Range("A2"), eDataToExcelMethod.eCopyRecordset, LimitRows)
        RaiseEvent DataRendered()

        If AutoFormatDataSheet Then
            RaiseEvent Formating()
            oSheet.Rows(1).Font.Bold = True
            oSheet.Columns.AutoFit()
            RaiseEvent Formatted()
        End If
        If HideDataSheet Then oSheet.Visible = xlSheetHidden

        If OutputFile > "" Then
            RaiseEvent SavingReport()
            moBook.SaveAs(OutputFile)
            SavedAs = OutputFile
            RaiseEvent ReportSaved()
        End If
        If CloseBook Or CloseWorkbookOnCompletion Then
            moBook.Close(False)
            mblnBookIsOpen = False
        End If
        mdtEndTime = Now
        mblnRenderComplete = True
        RaiseEvent Complete()
        Return Not mblnErrorsOccurred
    End Function

End Class
