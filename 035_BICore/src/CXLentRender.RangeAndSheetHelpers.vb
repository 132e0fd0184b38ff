' Supports rendering an Excel workbook through late-bound objects. It names used ranges and cells
' at sheet level, re-enters flagged column formulas, cleans text into usable range names, reloads
' installed add-ins, and shows and activates the output sheet around a render. Several helpers
' read or advance shared class state: the output-sheet cursor over OutPutRanges, the child report
' cursor, the per-sheet offsets in moRenderSession and the last active sheet.
' ToggleActiveSheetForRender must be called once before and once after a render, because the
' second call restores what the first stored. Many helpers report failures through the Error event
' or ignore them instead of throwing.
Partial Friend Class CXLentRender


    'Only step through the above if the sheet being rendered is the next one in the array

    Private Sub AddUsedDataRangeName(ByRef DataSheet As Object, strName As String, ByRef Range As Object)
        Dim RngName As Object
        On Error Resume Next
        ' If working out the rendered range raises any error, the sheet's whole used range is
        ' named instead.
        RngName = GetSheetRenderedRange(DataSheet)
        If Err.Number Then
            On Error GoTo 0
            RngName = DataSheet.UsedRange
        Else
            On Error GoTo 0
        End If

        ' The sheet-qualified form, such as 'Data'!Totals, makes the name local to that sheet, so
        ' the same strName can exist on several sheets.
        RngName.Name = "'" & DataSheet.Name & "'!" & strName
    End Sub

    Private Sub SetFormulae(ByRef oDataSheet As Object, arrXLFormulaCols As Object)
        Dim strTemplatePath As String

        On Error GoTo GhErrorHandler

        Dim i As Integer
        Dim rRowCount As Integer
        Dim strErrContext As String

        With oDataSheet
            rRowCount = oDataSheet.UsedRange.Rows.count

            ' Index i maps to worksheet column i + 1, so a zero-based array flagging index 0 with
            ' 1 rewrites column A from row 1 down to the used row count.
            For i = LBound(arrXLFormulaCols) To UBound(arrXLFormulaCols)

                If arrXLFormulaCols(i) = 1 Then
                    With .Range(.Cells(1, i + 1), .Cells(rRowCount, i + 1))
                        On Error GoTo GhErrorHandler
                        strErrContext = strTemplatePath
                        ' Assigning the range's formulas back to itself makes Excel parse the
                        ' cells again and recalculate them.
                        .Formula = .Formula
                    End With
                End If
            Next i
        End With


        Exit Sub
GhErrorHandler:
        Dim errMessage As String
        errMessage = modIxsaNixAdmin.GLOB.AXLentAdmin.Errors("ERROR_SETTING_FORMULA").DDescription(New Object() {strErrContext, Err.Description})
        RaiseEvent [Error](errMessage, modIxsaNixAdmin.GLOB.AXLentAdmin.Errors("ERROR_SETTING_FORMULA").Number, True)

        ' Resume Next continues after the failing statement, so the remaining flagged columns are
        ' still processed after the event is raised.
        Resume Next

    End Sub

    ''' <summary>
    ''' Keeps ASCII letters and digits and turns every other character into an underscore. A leading
    ''' digit gets an underscore in front, so "1 Sales%" becomes "_1_Sales_".
    ''' </summary>
    Private Function LegitimiseNamedRange(ByVal Name As String, ByRef SheetName As String) As String

        Dim i As Integer
        Dim strChar As String
        Dim intAsc As Integer
        Dim strName As String

        ' The Static collection lasts across calls on this instance and records every sheet!name
        ' key handed out, so the same name on the same sheet comes back as "Sales_", then
        ' "Sales__".
        Static ColNmes As Collection

        If ColNmes Is Nothing Then ColNmes = New Collection

        For i = 1 To Len(Name)

            strChar = Mid(Name, i, 1)
            intAsc = Asc(strChar)
            If (intAsc >= 65 And intAsc <= 90) Or (intAsc >= 97 And intAsc <= 122) Then
                'If we are an alphabetic character
                strName = strName & strChar
            ElseIf intAsc >= 48 And intAsc <= 57 Then
                '0 to 9
                If i = 1 Then
                    'We cannot start with a number
                    strName = strName & "_" & strChar
                Else
                    strName = strName & strChar
                End If
            Else
                strName = strName & "_"
            End If

        Next i

        Dim sKey As String
        sKey = SheetName & "!" & strName

        Do While IsInCollection(ColNmes, sKey)
            sKey = sKey & "_"
            strName = strName & "_"
        Loop

        ColNmes.Add(sKey, sKey)

        LegitimiseNamedRange = strName
    End Function

    Public Sub RefreshAddins(ByRef XLInst As Object)

        Dim i As Integer
        Dim errmessage As String
        Dim excluded As String
        Dim excluded_() As String
        Dim s As String
        On Error GoTo GhErrorHandler

        ' The exclusion setting is upper-cased and stripped of spaces so it is in the same form as
        ' each add-in name below.
        excluded = UCase(GAPP("AddinsToExludeRefresh", "EXCEL Control"))
        excluded = Replace(excluded, " ", "")
        excluded_ = Split(excluded, ",")

        With XLInst
            For i = 1 To .AddIns.count
                s = UCase(.AddIns(i).Name)
                s = Replace(s, " ", "")
                If s.Equals("ValmeVex.ExcelFunctions1.1.xll", StringComparison.InvariantCultureIgnoreCase) OrElse s.Equals("Report Designer Add-in 1.2.0", StringComparison.InvariantCultureIgnoreCase) Then
                    If .AddIns(i).Installed Then
                        .AddIns(i).Installed = False
                    End If

                ElseIf Not ExistsInArray(s, excluded_) Then
                    If .AddIns(i).Installed Then
                        .AddIns(i).Installed = False
                        .AddIns(i).Installed = True
                    End If
                End If
            Next i
        End With
        Exit Sub
' There is no Resume here, so add-ins after the failing one are skipped once the event is raised.
GhErrorHandler:
        errmessage = modIxsaNixAdmin.GLOB.AXLentAdmin.Errors("ERROR_REFRESHING_ADDINS").DDescription(New Object() {Err.Description})
        RaiseEvent [Error](errmessage, modIxsaNixAdmin.GLOB.AXLentAdmin.Errors("ERROR_REFRESHING_ADDINS").Number, True)

    End Sub

    Private Function ExistsInArray(ByRef value As String, ByRef arrayToCheck() As String) As Boolean

        Dim i As Short

        ExistsInArray = False

        For i = LBound(arrayToCheck) To UBound(arrayToCheck)
            ' The comparison is exact, so both sides must already be normalised by the caller.
            If arrayToCheck(i) = value Then
                ExistsInArray = True
                Exit For
            End If
        Next i

    End Function

    ''' <summary>
    ''' A name prefixed with the raw sheet name, quoted or not, is True, and any other sheet prefix
    ''' is False. An unqualified name is resolved through Application.Range and its worksheet is
    ''' compared. Any error, such as an unknown name, yields False.
    ''' </summary>
    Private Function IsRangeOnRawDataSheet(ByRef TheBook As Object, ByVal RangeName As String, ByVal RawDataSheetName As String) As Object

        On Error GoTo GhErrorHandler
        If RangeName Like RawDataSheetName & "!*" Or RangeName Like "'" & RawDataSheetName & "'" & "!*" Then
            IsRangeOnRawDataSheet = True
            Exit Function
        Else
            If InStr(RangeName, "!") Then
                IsRangeOnRawDataSheet = False
                Exit Function
            End If

            With TheBook.Application.Range(RangeName)
                If .Worksheet.Name = RawDataSheetName Then
                    IsRangeOnRawDataSheet = True
                Else
                    IsRangeOnRawDataSheet = False
                End If
            End With
        End If
        Exit Function
GhErrorHandler:
        IsRangeOnRawDataSheet = False
        Err.Clear()

    End Function

    Private Sub ToggleActiveSheetForRender(ByRef TheBook As Object, blnPostRender As Boolean)

        ' Holds the output sheet's visibility between the pre-render call and the post-render
        ' call, so the two calls must come in pairs.
        Static lngSheetVisibility As Integer

        ' Errors are ignored so that failing to activate or unhide a sheet does not stop the
        ' render.
        On Error Resume Next

        Dim oOutputSheet As Object = CurrOutPutSheetObj
        If Not blnPostRender Then
            'New code added to make the Output sheet visible / Render happens on Hidden sheets also since v5.20.1
            'This is the issue resolved at Task #3013
            If Not TheBook.ActiveSheet Is Nothing Then
                mshtLastActive = TheBook.ActiveSheet
            ElseIf Not TheBook.ActiveChart Is Nothing Then
                mshtLastActive = TheBook.ActiveChart
            End If
            With oOutputSheet
                lngSheetVisibility = .Visible
                ' Only a plainly hidden sheet is unhidden. A sheet with any other hidden state
                ' keeps its visibility.
                If lngSheetVisibility = xlSheetHidden Then
                    .Visible = True
                End If
            End With
            oOutputSheet.Activate()
        Else
            If Not mshtLastActive Is Nothing Then
                mshtLastActive.Activate()
                mshtLastActive = Nothing
            End If
            ' Puts back the visibility stored by the pre-render call, hiding the sheet again if it
            ' was hidden before.
            oOutputSheet.Visible = lngSheetVisibility
            lngSheetVisibility = 0
        End If
        oOutputSheet = Nothing
    End Sub

    Private Sub TrySetAppCalcMethodNoFail(ByRef oApp As Object, CalcMethod As Integer)

        On Error Resume Next
        oApp.Calculation = CalcMethod

    End Sub

    ''' <summary>
    ''' IgnoreErrors decides whether a failed naming is silently skipped or raised to the caller.
    ''' </summary>
    Private Sub TryNameCell(ByRef oSheet As Object, CellName As Object, Row As Integer, Col As Integer, IgnoreErrors As Boolean)

        If IgnoreErrors Then
            On Error Resume Next
        End If
        With oSheet
            .Range(.Cells(Row, Col), .Cells(Row, Col)).Name = "'" & .Name & "'!" & CellName
        End With

    End Sub

    Private Sub CurrOutputSheetIncrment()

        ' The cursor stops at the last index of OutPutRanges, so extra calls keep pointing at the
        ' last range.
        If mlngOutputSheetSetCursor < UBound(OutPutRanges) Then mlngOutputSheetSetCursor += 1
    End Sub

    Private Sub CurrChildReportIncrment()
        ' A value of -1 means not started, so the first call sets the cursor to LBound + 1, which
        ' is 1 for a zero-based array. Later calls add 1.
        mlngChildReportCursor = IIf(mlngChildReportCursor = -1, LBound(ChildReportIDs), mlngChildReportCursor) + 1
    End Sub

    Private Function GetSheetRenderedRange(Sheet As Object) As Object

        ' The session stores a one-based offset per sheet under OFFSET_ plus the sheet name. A
        ' value of 11 gives rows 1 to 10 across the used range's column count.
        Dim lOffSet As Integer = moRenderSession("OFFSET_" & Sheet.Name)

        Dim UsedRange As Object = Sheet.UsedRange
        lOffSet -= 1 'Change to zero based.
        Dim ColCount As Integer = UsedRange.Columns.count
        UsedRange = Sheet.Range(Sheet.Cells(1, 1), Sheet.Cells(lOffSet, ColCount))
        Return UsedRange

    End Function

    Private Sub SetExtenderMode(ByRef oExtender As Object)

        On Error Resume Next
        ' set this flag to see if we are running in
        ' unattended mode (where no dialog boxes should be used)
        oExtender.Unattended = (modIxsaNixAdmin.eLaunchMode = modIxsaNixAdmin.eRunMode.eWebServer Or modIxsaNixAdmin.eLaunchMode = modIxsaNixAdmin.eRunMode.eRunReportRequest Or modIxsaNixAdmin.eLaunchMode = modIxsaNixAdmin.eRunMode.eRunReportRequestCmd)
    End Sub

    Private Function BuildXLFormulaArray(ByVal Formula As String, ByVal Rows As Integer) As Object
        Dim arrFormula As Object = Nothing
        Dim i As Integer

        If Rows > 0 Then
            ' The bounds are 0 to Rows and 0 to 1, and only elements (1..Rows, 1) are filled.
            ' Formula "A1*2" with Rows 3 fills three "=A1*2" entries, and Rows of zero or less
            ' returns Nothing.
            arrFormula = New Object(Rows, 1) {}
            For i = 1 To Rows
                arrFormula(i, 1) = "=" & Formula
            Next i
        End If
        Return arrFormula
    End Function

End Class
