''' <summary>
''' Clears cell contents on worksheets, addressed either by coordinates or by a range name that may
''' carry a sheet prefix. Both clearing paths temporarily make the sheet visible and turn off an
''' active AutoFilter before clearing. Afterwards they put the sheet's previous visibility back.
''' ClearBookRangeName checks that the sheet and the range exist, raising named errors if not,
''' before delegating to ClearRange.
''' </summary>
Module modExcelTemplateLinking

    ''' <summary>
    ''' Cells takes (row, column), so C1/R1 and C2/R2 are the column and row of opposite corners.
    ''' The range is built first from address strings; if that throws, it is built from the cell
    ''' objects instead.
    ''' </summary>
    Public Sub ClearSheetRange(ByRef TheSheet As Object, ByVal C1 As Integer, ByVal R1 As Integer, ByVal C2 As Integer, ByVal R2 As Integer)
        Dim cNull As Object
        Dim prevState As Integer = TheSheet.Visible
        If Not TheSheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible Then TheSheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible
        TheSheet.Activate()
        ' Calling AutoFilter on the filter's range switches the filter off, and it is not switched
        ' back on afterwards.
        If TheSheet.AutoFilterMode = True Then TheSheet.AutoFilter.Range.AutoFilter
        Try
            cNull = TheSheet.Range(TheSheet.Cells(R1, C1).Address, TheSheet.Cells(R2, C2).Address)
        Catch ex As Exception
            cNull = TheSheet.Range(TheSheet.Cells(R1, C1), TheSheet.Cells(R2, C2))
        End Try
        cNull.ClearContents()
        ' Only visibility is restored; the sheet stays the active one.
        TheSheet.Visible = prevState
    End Sub

    Public Sub ClearBookRangeName(ByRef TheBook As Object, ByVal RangeName As String, Optional ActivateSheetBeforeClear As Boolean = True, Optional ReturnToOriginalActiveSheet As Boolean = False)
        Dim r As Object
        Dim sheetName As String
        Dim rng As String
        ' For example, "Data!A1:C5" gives sheet "Data" and range "A1:C5". A name without "!" is
        ' looked up on the workbook's first sheet.
        Dim indx As Integer = InStr(RangeName, "!")
        If indx > 0 Then
            sheetName = Trim(Left(RangeName, indx - 1))
            rng = Trim(Mid(RangeName, indx + 1))
        Else
            sheetName = Trim(TheBook.Sheets(1).Name)
            rng = Trim(RangeName)
        End If
        If DoesSheetExist(TheBook, sheetName) Then
            r = modExcelExtensions.BindExistingSheet(TheBook, sheetName)
            If DoesRangeExist(rng, r) Then
                r = r.Range(rng)
                ClearRange(r, ActivateSheetBeforeClear, ReturnToOriginalActiveSheet)
            Else
                GLOB.AXLentAdmin.Errors("SPECFIED_RANGE_FOR_RANGE_CLEAR_DOES_NTO_EXIST").RaiseMe(New Object() {RangeName})
            End If
        Else
            GLOB.AXLentAdmin.Errors("SPECFIED_SHEET_FOR_RANGE_CLEAR_DOES_NTO_EXIST").RaiseMe(New Object() {sheetName})
        End If
        r = Nothing
    End Sub

    Private Sub ClearRange(ByRef Range As Object, Optional ActivateSheetBeforeClear As Boolean = True, Optional ReturnToOriginalActiveSheet As Boolean = False)
        Dim prevState As Integer
        Dim rClear
        Dim rangeSheet As Object = Range.Worksheet
        Dim originalActiveSheet As Microsoft.Office.Interop.Excel.Worksheet
        ' The original active sheet is captured only when both flags are set, because only then
        ' does this method change the active sheet and need to switch back.
        If ReturnToOriginalActiveSheet And ActivateSheetBeforeClear Then originalActiveSheet = rangeSheet.Workbook.ActiveSheet
        prevState = rangeSheet.Visible
        If Not rangeSheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible Then rangeSheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible

        If ActivateSheetBeforeClear Then rangeSheet.Activate()
        If rangeSheet.AutoFilterMode = True Then rangeSheet.AutoFilter.Range.AutoFilter
        Range.ClearContents()
        ' Visibility is restored before reactivating the original sheet, which is reactivated only
        ' if it is itself visible.
        rangeSheet.Visible = prevState
        If ReturnToOriginalActiveSheet And ActivateSheetBeforeClear Then
            If originalActiveSheet IsNot Nothing Then
                If originalActiveSheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible Then originalActiveSheet.Activate()
            End If
        End If
    End Sub


End Module
