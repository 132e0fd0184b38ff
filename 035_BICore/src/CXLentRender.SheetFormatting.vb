' Applies the post-render finishing steps to the workbook held in moBook. The helpers walk the
' output sheet slots from OutputSheetLBound to OutputSheetUBound and use OutPutRanges to map each
' slot to a sheet index. They hide or auto-format those sheets, protect the whole book, rename
' sheets after their child reports, or pass the book on for distribution. The events declared here
' let callers follow the refresh, alias, hook and naming stages around these steps.
Imports PLLIB
Imports Microsoft.Office.Interop

Friend Partial Class CXLentRender
    Public Event RefreshingAddins As RefreshingAddinsEventHandler
    Public Event AddinsRefreshed As AddinsRefreshedEventHandler
    Public Event RefreshingFormulae As RefreshingFormulaeEventHandler
    Public Event FormulaeRefreshed As FormulaeRefreshedEventHandler
    Public Event ApplyingFieldAliases As ApplyingFieldAliasesEventHandler
    Public Event FieldAliasesApplied As FieldAliasesAppliedEventHandler
    Public Event RunningPostReportRun As RunningPostReportRunEventHandler
    Public Event PostReportRunRan As PostReportRunRanEventHandler
    Public Event RunningPostHook As RunningPostHookEventHandler
    Public Event PostHookRan As PostHookRanEventHandler
    Public Event ETLStatus As ETLStatusEventHandler
    Public Event NamingRQEReportSheets As NamingRQEReportSheetsEventHandler
    Public Event NamedRQEReportSheets As NamedRQEReportSheetsEventHandler

    Private Function GetVFKeyIn() As String
        Return Chr(3) & Chr(7) & "sd934jn-h3re" & Chr(2) & "W"
    End Function

    Private Function GetVFKeyOut() As String
        Return Chr(7) & Chr(2) & "as63$!3){{~~" & Chr(12) & Chr(8)
    End Function

    ''' <summary>
    ''' Only records the request in mblnAttemptedCancel; nothing here stops work in progress.
    ''' </summary>
    Public Sub Cancel()
        Me.mblnAttemptedCancel = True
    End Sub

    ''' <summary>
    ''' Passes the current workbook to a new CDistributer and then drops the instance.
    ''' </summary>
    Private Sub DistributeReport()
        Dim o As CDistributer = New CDistributer
        Call o.Distribute(moBook)
        o = Nothing
    End Sub

    Private Sub Format_OXML(ByRef oRenderConfig As CXLentRenderConfig)
        Dim oShT As Object, strProtectKY As String
        Dim lngHiddenSheetNo As Integer

        ' Each slot's OutPutRanges entry is converted to a sheet index, so slot 2 holding "5"
        ' hides moBook.Sheets(5).
        For iLoop As Integer = Me.OutputSheetLBound To Me.OutputSheetUBound
            lngHiddenSheetNo = CInt(OutPutRanges(iLoop))
            oShT = moBook.Sheets.Item(lngHiddenSheetNo)
            If Me.HideDataSheet Then
                oShT.Visible = Excel.XlSheetVisibility.xlSheetHidden
            End If
        Next
    End Sub

    Private Sub Format_Renamed(ByRef oRenderConfig As CXLentRenderConfig)
        'FORMAT OUTPUT SHEET
        Dim oShT As Object, strProtectKY As String
        Dim oChart, oSheet As Object
        Dim lngHiddenSheetNo As Integer

        ' Consolidation sheets are formatted only when their used range holds more than one cell.
        ' Other sheets are formatted only when they hold no pivot tables.
        For iLoop As Integer = Me.OutputSheetLBound To Me.OutputSheetUBound
            lngHiddenSheetNo = CInt(OutPutRanges(iLoop))
            oShT = moBook.Sheets(lngHiddenSheetNo)
            If Me.AutoFormatDataSheet Then
                If Me.IsConsolidationReport Then
                    If oShT.UsedRange.count > 1 Then
                        ' Resume Next lets a failing AutoFormat or AutoFit pass silently, and GoTo
                        ' 0 restores normal error raising afterwards.
                        On Error Resume Next
                        oShT.UsedRange.Rows(1).AutoFormat(Excel.XlRangeAutoFormat.xlRangeAutoFormatClassic1)
                        oShT.UsedRange.EntireColumn.AutoFit()
                        On Error GoTo 0
                    End If
                Else
                    On Error Resume Next
                    If oShT.PivotTables.count = 0 Then
                        oShT.UsedRange.Rows(1).AutoFormat(Excel.XlRangeAutoFormat.xlRangeAutoFormatClassic1)
                        oShT.UsedRange.EntireColumn.AutoFit()
                    End If
                    On Error GoTo 0
                End If
            End If
            If Me.HideDataSheet Then
                oShT.Visible = Excel.XlSheetVisibility.xlSheetHidden
            End If
        Next

        ' Chart colours are repaired only when three things hold together: the config flag is set,
        ' Excel reports version 12 or later, and the template file format code is 56.
        If oRenderConfig.RepairChartColorsForExcel12 Then
            If Not (modIxsaNixAdmin.goIxsaNixFactory.ExcelVersion() < 12) Then
                If Me.OutputTemplateFileFormat = 56 Then
                    'this fixes colors
                    Call FixExcel12Graphs()
                End If
            End If
        End If

        If Me.ProtectBook Then
            ' Any non-empty password sorts above "" and is used as given. Otherwise a new GUID
            ' becomes the key, and this code keeps no copy of it.
            strProtectKY = IIf(Me.ProtectBookPassword > "", Me.ProtectBookPassword, modGUID.GetGUID())
            Call moBook.Protect(strProtectKY, True, oRenderConfig.DoLockWokbookWindows)
            ' Every chart sheet and worksheet is locked with the same key as the book.
            For Each oChart In moBook.Charts
                Call oChart.Protect(strProtectKY, True, True, True)
            Next
            For Each oSheet In moBook.Worksheets
                Call oSheet.Protect(strProtectKY, True, True, True)
            Next
        End If
    End Sub

    Private Sub NameRQEReportSheets(ByRef oRenderConfig As CXLentRenderConfig)
        Dim oShT As Object
        Dim lngHiddenSheetNo As Integer
        Dim lngChildReportID As Integer
        Dim oChildReport As CXLentReport
        Dim oIBrowsable As IBrowsable
        Dim oContainer As CXLentContainer
        Dim bRQEContainer As Boolean

        ' ChildReportIDs and OutPutRanges are read with the same index, so both must cover the
        ' full slot range.
        For iLoop As Integer = Me.OutputSheetLBound To Me.OutputSheetUBound
            lngChildReportID = CInt(Me.ChildReportIDs(iLoop))
            oChildReport = modIxsaNixReport.GetReport(lngChildReportID)
            oContainer = oChildReport.MyContainer
            oIBrowsable = oChildReport
            bRQEContainer = oContainer.UseRQEForExec
            ' Only sheets whose report container uses RQE execution take the report's browsable
            ' name; other sheets keep their names.
            If bRQEContainer Then
                lngHiddenSheetNo = CInt(OutPutRanges(iLoop))
                oShT = moBook.Sheets(lngHiddenSheetNo)
                oShT.Name = oIBrowsable.Name
            End If
            oContainer = Nothing
            oChildReport = Nothing
            oIBrowsable = Nothing
        Next
    End Sub

    Private Function DoNamingOfRQEReportSheets() As Boolean
        ' Always returns False.
        Return False
    End Function

End Class
