' Helpers for CXLentRender's Excel output translate between its output formats, Excel save-format
' codes and file extensions, store values in a workbook as defined names (optionally scrambled or
' split into chunks), rename pivot data fields to configured aliases and toggle a chart flag for
' rendering speed. The format helpers are plain lookups with no shared state. The workbook helpers
' work on a late-bound workbook passed in, or on the moBook member for charts. ApplyFieldAliases
' stores its aliases through AddBookDefinedNameScrambled and calls VIPFieldRenameBackTo to rebuild
' a "<function> of <field>" caption.
Imports VB = Microsoft.VisualBasic
Imports BICore.libBIEnums
Imports BICore.modIxsaNixAdmin
Imports System.Runtime.InteropServices
Imports BILanguageConversionRoutines
Imports BIUTILIB3
Imports BICore.XCast
Imports PLCOMMONLIB.modErrorHandler
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel

Partial Friend Class CXLentRender
    ''' <summary>
    ''' Compressed formats get -1 because they have no Excel save format of their own. Any value not
    ''' listed, ePDF included, raises an error, so callers must handle PDF before asking for an
    ''' Excel format.
    ''' </summary>
    Private Function MapFormatToXLFormat(ID As eSupportedOutputFormats) As eExcelOutputFormats
        Select Case ID
            Case eSupportedOutputFormats.eXLS
                MapFormatToXLFormat = eExcelOutputFormats.xlNormal
            Case eSupportedOutputFormats.eHTM
                MapFormatToXLFormat = eExcelOutputFormats.xlHtml
            Case eSupportedOutputFormats.eMHT
                MapFormatToXLFormat = eExcelOutputFormats.xlWebArchive
            Case eSupportedOutputFormats.eSLK
                MapFormatToXLFormat = eExcelOutputFormats.xlSYLK
            Case eSupportedOutputFormats.eXML
                MapFormatToXLFormat = eExcelOutputFormats.xlXMLSpreadsheet
            Case eSupportedOutputFormats.eCSV
                MapFormatToXLFormat = eExcelOutputFormats.xlCSV
            Case eSupportedOutputFormats.eCAB
                MapFormatToXLFormat = -1 'Something outrageous !
            Case eSupportedOutputFormats.eXLSOnlyCAB
                MapFormatToXLFormat = -1 'Something outrageous !
            Case eSupportedOutputFormats.eGZIP
                MapFormatToXLFormat = -1 'Something outrageous !
            Case eSupportedOutputFormats.eXLSB
                MapFormatToXLFormat = eExcelOutputFormats.xlExcel12
            Case eSupportedOutputFormats.eXLSM
                MapFormatToXLFormat = eExcelOutputFormats.xlOpenXMLWorkbookMacroEnabled
            Case eSupportedOutputFormats.eXLSX
                MapFormatToXLFormat = eExcelOutputFormats.xlOpenXMLWorkbook
            Case Else

                Err.Raise(vbObjectError, , GLOB.AXLentAdmin.GetLabel("ERR_UNSUPPORTED_OUTPUT_FORMAT", ID))
        End Select

    End Function
    ''' <summary>
    ''' Stores value as a workbook name that refers to a string constant, so it travels inside the
    ''' file. Scrambling, prefixing and the "@" strip all happen before the name is used. For
    ''' example, Name "Region" with defaults and no scrambling gives "SV_Region", and with
    ''' scrambling gives "SV_ENCPT_Region".
    ''' </summary>
    Private Sub AddBookDefinedNameScrambled(ByRef TheBook As Object, Name As String _
                        , value As String, ScrambleData As Boolean _
                        , Optional PrefixName As String = "SV" _
                        , Optional Visible As Boolean = False _
                        , Optional DeleteFirstIfExists As Boolean = False _
                        , Optional SplitRangeIfOver255chars As Boolean = False)
        On Error GoTo err_

        ' The last five characters of the unprefixed name are scrambled together with the value,
        ' so the stored text is tied to its name.
        If ScrambleData Then value = modScrambler.Scramble(Right(Name, 5) & value, "<scrambler-key>", False)

        PrefixName = PrefixName & IIf(ScrambleData, "_ENCPT", "")
        ' The underscore is added only when the prefix is non-empty, which is how the recursive
        ' chunk calls below pass a finished name through unchanged.
        Name = PrefixName & IIf(PrefixName > "", "_", "") & Replace(Name, "@", "")

        ' Long values are split into chunks of 251 characters. With the quotes and "=" this gives
        ' a refers-to text of 254 characters. A 600-character value is stored as Name, Name_2 and
        ' Name_3, holding 251, 251 and 98 characters.
        If SplitRangeIfOver255chars And Len(value) > 252 Then
            Dim iCursor As Integer

            iCursor = 1
            Dim sNameTEsted As String
            sNameTEsted = Name
            ' Old chunks from an earlier run are cleared first: Name, then Name_2, Name_3 and so
            ' on, stopping at the first missing name or at 255 tries.
            Do While modExcelExtensions.DoesNameExist(sNameTEsted, TheBook, False) And iCursor < 255
                TheBook.Names(sNameTEsted).Delete()
                iCursor += 1
                sNameTEsted = Name & IIf(iCursor > 1, "_" & CStr(iCursor), "")
            Loop

            Dim s255Chars As String
            Dim sNameToTry As String

            iCursor = 1
            s255Chars = value
            sNameToTry = Name
            Do While Len(s255Chars) > 0
                ' The recursive call passes an empty prefix, ScrambleData False and the split flag
                ' at its default, so each chunk is stored as given and never split again.
                AddBookDefinedNameScrambled(TheBook, sNameToTry, Left(s255Chars, 251), False, "", Visible, DeleteFirstIfExists)
                If Len(s255Chars) > 251 Then s255Chars = Mid(s255Chars, 252) Else s255Chars = ""

                iCursor += 1
                sNameToTry = Name & IIf(iCursor > 1, "_" & CStr(iCursor), "")
            Loop

            Exit Sub
        End If


        If DeleteFirstIfExists Then
            If DoesNameExist(Name, TheBook, False) Then TheBook.Names(Name).Delete()
        End If

        If gblnTracing Then TraceLogMsg("AddRange : " & Name, "CALL ROUTINE")
        ' The value sits between doubled quotes, so the name holds a text constant rather than a
        ' cell reference.
        With TheBook.Names.Add(Name:=Name, RefersToR1C1:="=""" & value & """")
            ' While tracing, every name is made visible whatever the caller asked for.
            If gblnTracing Then
                .Visible = True
            Else
                .Visible = Visible
            End If
        End With
        Exit Sub
err_:
        Dim sErr As String
        Dim iErr As Integer
        ' Number and description are saved before TraceLogMsg runs, so the error raised again
        ' below is the original one even if tracing touches Err.
        sErr = Err.Description
        iErr = Err.Number
        If gblnTracing Then TraceLogMsg("AddRangeErr : " & Name & " : " & Err.Description, "CALL ROUTINE")

        Err.Raise(iErr, "", sErr)

    End Sub
    ''' <summary>
    ''' Advances the member cursor by one; its only side effect is on that field.
    ''' </summary>
    Private Sub CurrChildReportSourceContainerTypeIncrment()
        mlngChildReportSourceContainerTypeCursor = mlngChildReportSourceContainerTypeCursor + 1
    End Sub
    Private Sub CurrChildReportTypeIncrment()
        mlngChildReportTypeCursor = mlngChildReportTypeCursor + 1
    End Sub
    ''' <summary>
    ''' Works in two passes. First, every configured VIP field that has an alias is stored as a
    ''' visible "VIP_" name. Then each pivot data field is renamed to its alias, or its alias
    ''' caption is put back to the default form.
    ''' </summary>
    Private Sub ApplyFieldAliases(ByRef TheBook As Object, ByRef colFieldAliases As Collection)
        On Error GoTo err_
        Dim PT As Excel.PivotTable
        Dim PF As Excel.PivotField
        Dim sWs As Excel.Worksheet
        Dim vHot
        Dim iCursor As Integer
        Dim sHot As String
        Dim sAlias As String
        Dim bAliasApplied As Boolean
        If GSesh("VIPConfigFields") > "" Then
            vHot = Split(GSesh("VIPConfigFields"), ",")
            If IsArray(vHot) Then
                For iCursor = LBound(vHot) To UBound(vHot)
                    sHot = vHot(iCursor)
                    ' Drops everything up to the first dot. "Sales.Amount" becomes "Amount"; with
                    ' no dot, InStr returns 0 and the whole entry is kept.
                    sHot = Mid(sHot, InStr(sHot, ".") + 1)
                    If IsInCollection(colFieldAliases, sHot) Then
                        AddBookDefinedNameScrambled(TheBook, sHot, colFieldAliases(sHot), False, "VIP", True)
                    End If
                Next
            End If
        End If
        For Each sWs In TheBook.Worksheets
            For Each PT In sWs.PivotTables
                ' The flag is reset for each pivot table. It turns on once any data field in that
                ' table, not containing "Tot", has an alias that differs from its source name.
                ' Because it is checked in field order, only fields after the first aliased one,
                ' or that one itself, can be reverted.
                bAliasApplied = False
                For Each PF In PT.DataFields
                    sAlias = ""
                    sAlias = GetVIPFieldAliasValue(PF.SourceName, colFieldAliases)
                    If PF.SourceName <> sAlias And Not PF.SourceName Like "*Tot*" And Not bAliasApplied Then bAliasApplied = True
                    ' A field is renamed only to a non-empty alias that differs from both its
                    ' current caption and its source name.
                    If PF.Name <> sAlias And sAlias > "" And PF.SourceName <> sAlias Then
                        PF.Name = sAlias
                    Else
                        ' A field without its own alias but with a custom caption (not its source
                        ' name and not "Sum of <source>") gets its default caption back, but only
                        ' in a table where aliasing has happened.
                        If sAlias = PF.SourceName And PF.Name <> PF.SourceName And PF.Name <> "Sum of " & PF.SourceName And bAliasApplied And Not PF.SourceName Like "*Tot*" Then
                            PF.Name = VIPFieldRenameBackTo(PF)
                        End If
                    End If
                Next
            Next
        Next
        Exit Sub
err_:
        GLOB.Logger.LogError(Err.Number, Err.Source, GLOB.AXLentAdmin.GetLabel("ERR_APPLYING_FIELD_ALIASING", Err.Description), CLogging.eLogErrorStyles.eSimple)
        ' Resume Next logs each failure and carries on with the next statement, so one bad field
        ' or table does not stop the rest.
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds "&lt;function&gt; of &lt;source&gt;" from the data field's summary function code. For
    ''' example, a field summing "Qty" gives "Sum of Qty". An unlisted code leaves the prefix empty,
    ''' so the result is " Qty" with a leading space.
    ''' </summary>
    Private Function VIPFieldRenameBackTo(ByRef oPF) As String
        Select Case oPF.Function
            Case -4106
                VIPFieldRenameBackTo = "Average of"
            Case -4112
                VIPFieldRenameBackTo = "Count of"
            Case -4113
                VIPFieldRenameBackTo = "Count Numbers of"
            Case -4136
                VIPFieldRenameBackTo = "Max of"
            Case -4139
                VIPFieldRenameBackTo = "Min of"
            Case -4149
                VIPFieldRenameBackTo = "Product of"
            Case -4155
                VIPFieldRenameBackTo = "StDev of"
            Case -4156
                VIPFieldRenameBackTo = "StDevP of"
            Case -4157
                VIPFieldRenameBackTo = "Sum of"
            Case 1000
                VIPFieldRenameBackTo = "Unknown of"
            Case -4164
                VIPFieldRenameBackTo = "Var of"
            Case -4165
                VIPFieldRenameBackTo = "VarP of"

        End Select
        VIPFieldRenameBackTo = VIPFieldRenameBackTo & " " & oPF.SourceName
        Exit Function


    End Function
    Private Sub FixExcel12Graphs()
        'FIXING PERFORMANCE ON GRAPH RENDERING
        'This is for XL12 (OFF07) or higher. See KB929928: Performance strongly degraded on PC with specific charts in Excel 2007 (Main)
        'and Office 2007 runs out of memory when you create or reproportion a PivotChart report.
        'Basically, Microsoft found a performance and memory leak issue related to Sub
        'InvalidateVaryByCategories in VaryColors.cpp. In XL12, every time a property is changed that
        'has an impact on the number of data points/labels that are displayed, the flag
        'vary_by_categories_valid is invalidated by calling InvalidateVaryByCategories in class
        'CSeriesGroup from VaryColors.cpp. The memory leak and the performance issue both come from
        'VaryByCategories() being re-evaluated every time and the only workaround is this one. For
        'more info, refer to KB article 929928 (http://support.microsoft.com/kb/929928/en-us).
        '************************************************************************************
        '*  Performance Workaround: Toggle the vary_by_categories_valid flag off and on     *
        '************************************************************************************

        'This is up to XL2003. Stand Alone charts
        Dim oXlCht As Excel.Chart
        ' Chart sheets are handled here; charts embedded on sheets are handled in the loop below.
        ' Toggling False then True leaves the flag on for every first chart group, whatever it was
        ' before.
        For Each oXlCht In moBook.Charts
            oXlCht.ChartGroups(1).VaryByCategories = False
            oXlCht.ChartGroups(1).VaryByCategories = True
        Next
        'This is XL2007+ Charts on Cells
        Dim oXLCO As Excel.ChartObject
        ' Left as Object because Sheets holds both worksheets and chart sheets, and both are asked
        ' for ChartObjects late-bound.
        Dim oSheet
        For Each oSheet In moBook.Sheets
            For Each oXLCO In oSheet.ChartObjects
                oXLCO.Chart.ChartGroups(1).VaryByCategories = False
                oXLCO.Chart.ChartGroups(1).VaryByCategories = True
            Next
        Next
    End Sub
    ''' <summary>
    ''' True only for the CAB, XLS-only CAB and GZIP formats. The result is untyped, so callers get
    ''' a boxed Boolean.
    ''' </summary>
    Private Function IsCompressedFormat(OutputFormat As eSupportedOutputFormats)
        Return IsIn(New Object() {eSupportedOutputFormats.eCAB, eSupportedOutputFormats.eGZIP, eSupportedOutputFormats.eXLSOnlyCAB}, OutputFormat)
    End Function
    ''' <summary>
    ''' Both CAB variants share "cab". Any other format never assigns the result, so it comes back
    ''' as Nothing.
    ''' </summary>
    Private Function GetCompressedFormatExtension(OutputFormat As eSupportedOutputFormats)
        If OutputFormat = eSupportedOutputFormats.eCAB Then
            GetCompressedFormatExtension = "cab"
        ElseIf OutputFormat = eSupportedOutputFormats.eXLSOnlyCAB Then
            GetCompressedFormatExtension = "cab"
        ElseIf OutputFormat = eSupportedOutputFormats.eGZIP Then
            GetCompressedFormatExtension = "gz"
        End If
    End Function
    Private Function GetFileExtensionFromFormat(eOutPutFormat As eSupportedOutputFormats) As String
        ' Switch evaluates every pair and returns Null when no condition matches. The default
        ' given to MapNull covers that case.
        GetFileExtensionFromFormat = MapNull(Switch(eOutPutFormat = eSupportedOutputFormats.eCSV, "csv" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eHTM, "htm" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eMHT, "mht" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eSLK, "slk" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eXLS, "xls" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eXLSX, "xlsx" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eXLSM, "xlsm" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eXLSB, "xlsb" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eXML, "xml" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eCAB, "cab" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eXLSOnlyCAB, "cab" _
                                                    , eOutPutFormat = eSupportedOutputFormats.eGZIP, "gz" _
                                                    , eOutPutFormat = eSupportedOutputFormats.ePDF, "pdf" _
                                                    ), "")
    End Function
    Private Function GetOutputFileFormatFromExtension(strExtension As String) As eSupportedOutputFormats

        ' Matching ignores case but expects no leading dot. "XLSX" maps to eXLSX, while ".xlsx"
        ' matches nothing and falls to the default 0.
        strExtension = LCase(strExtension)

        ' "cab" always gives eCAB, so a file written as eXLSOnlyCAB reads back as eCAB.
        GetOutputFileFormatFromExtension = MapNull(Switch(strExtension = "csv", eSupportedOutputFormats.eCSV _
                                            , strExtension = "htm", eSupportedOutputFormats.eHTM _
                                            , strExtension = "mht", eSupportedOutputFormats.eMHT _
                                            , strExtension = "slk", eSupportedOutputFormats.eSLK _
                                            , strExtension = "xls", eSupportedOutputFormats.eXLS _
                                            , strExtension = "xlsx", eSupportedOutputFormats.eXLSX _
                                            , strExtension = "xlsm", eSupportedOutputFormats.eXLSM _
                                            , strExtension = "xlsb", eSupportedOutputFormats.eXLSB _
                                            , strExtension = "xml", eSupportedOutputFormats.eXML _
                                            , strExtension = "cab", eSupportedOutputFormats.eCAB _
                                            , strExtension = "gz", eSupportedOutputFormats.eGZIP _
                                            , strExtension = "pdf", eSupportedOutputFormats.ePDF _
                                            ), 0)


    End Function
    ''' <summary>
    ''' Loads a report by ID through the browsable interface and returns it as a CXLentReport.
    ''' </summary>
    Private Function ThisReport(ID As Integer) As CXLentReport
        Dim iBrws As PLLIB.IBrowsable
        iBrws = New CXLentReport
        With XCast.CastXReport(iBrws)
            ' The flag is set before Refresh, so the refreshed list also includes hidden reports
            ' and SSeek can land on one.
            .OverRideHiddenReportsFlag = True
        End With
        iBrws.Refresh()
        iBrws.SSeek(ID)
        ThisReport = iBrws
        iBrws = Nothing
    End Function
End Class
