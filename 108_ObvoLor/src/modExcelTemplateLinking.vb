' Clears cell contents, not formats, in late-bound Excel worksheets, either for a row/column
' rectangle or for a named range written as "Sheet!Range". Both paths first make the sheet visible
' if it is not. They then remove any AutoFilter, which is not restored afterwards, clear the
' range, and put back the sheet's original Visible value. ClearBookRangeName finds the sheet and
' range, raises an error if either is missing, and passes the range to ClearRange. ClearRange can
' activate the sheet and then reactivate whichever sheet was active before.
Option Explicit On
Option Infer Off
Imports Microsoft.Office.Interop.Excel
Imports excel = Microsoft.Office.Interop.Excel
Module modExcelTemplateLinking
    ''' <summary>
    ''' Arguments are column first, but Cells takes row first. C1=2, R1=3, C2=4, R2=10 clears
    ''' B3:D10.
    ''' </summary>
    Public Sub ClearSheetRange(ByRef TheSheet As Object, ByVal C1 As Integer, ByVal R1 As Integer, ByVal C2 As Integer, ByVal R2 As Integer)
        Dim ShowSheetAfterClear As Integer
        Dim TheRange As Object

        ' Stored as a number so that a hidden sheet goes back to its exact earlier state after the
        ' clear.
        ShowSheetAfterClear = TheSheet.Visible
        If Not TheSheet.Visible = Excel.XlSheetVisibility.xlSheetVisible Then TheSheet.Visible = XlSheetVisibility.xlSheetVisible
        TheSheet.Activate
        If TheSheet.AutoFilterMode = True Then TheSheet.AutoFilter.Range.AutoFilter()
        ' Builds the range from address strings first. If that throws, it passes the Cell objects
        ' directly, which gives the same rectangle.
        Try
            TheRange = TheSheet.Range(TheSheet.Cells(R1, C1).Address, TheSheet.Cells(R2, C2).Address)
        Catch Ex As Exception
            TheRange = TheSheet.Range(TheSheet.Cells(R1, C1), TheSheet.Cells(R2, C2))
        End Try

        TheRange.ClearContents()
        TheSheet.Visible = ShowSheetAfterClear
    End Sub

    Public Sub ClearBookRangeName(ByRef TheBook As Object, ByVal RangeName As String, _
        Optional ByVal ActivateSheetBeforeClear As Boolean = True, _
        Optional ByVal ReturnToOriginalActiveSheet As Boolean = False)
        Dim SheetDotBeforeSheet As Integer
        Dim SheetName As String
        Dim TheRangeName As String
        Dim TheSheet As Object
        Dim TheRange As Object

        ' Splits at the first "!", so "Data ! Totals" gives sheet "Data" and range "Totals".
        ' Without "!", the book's first sheet is used.
        SheetDotBeforeSheet = InStr(RangeName, "!")
        If SheetDotBeforeSheet > 0 Then
            SheetName = Trim(Left(RangeName, SheetDotBeforeSheet - 1))
            TheRangeName = Trim(Mid(RangeName, SheetDotBeforeSheet + 1))
        Else
            SheetName = Trim(TheBook.Sheets(1).Name())
            TheRangeName = Trim(RangeName)
        End If

        ' Each missing sheet or range raises its own keyed error, naming the sheet or the full
        ' range text.
        If DoesSheetExist(TheBook, SheetName, False) Then
            TheSheet = BindExistingSheet(TheBook, SheetName)
            If DoesRangeExist(TheRangeName, TheSheet, False) Then
                TheRange = TheSheet.Range(TheRangeName)
                ClearRange(TheRange, ActivateSheetBeforeClear, ReturnToOriginalActiveSheet)
            Else
                GLOB.AXLentAdmin.Errors("SPECFIED_RANGE_FOR_RANGE_CLEAR_DOES_NTO_EXIST").RaiseMe(New Object() {RangeName})
            End If
        Else
            GLOB.AXLentAdmin.Errors("SPECFIED_SHEET_FOR_RANGE_CLEAR_DOES_NTO_EXIST").RaiseMe(New Object() {SheetName})
        End If
        TheRange = Nothing
    End Sub

    Private Sub ClearRange(ByRef Range As Object, _
                Optional ByVal ActivateSheetBeforeClear As Boolean = True, _
                Optional ByVal ReturnToOriginalActiveSheet As Boolean = False)
        Dim ShowSheetAfterClear As Integer
        Dim TheSheet As Object
        Dim SheetWasActive As excel._Worksheet

        TheSheet = Range.Worksheet()
        ' The previous sheet only needs saving when this call will activate another sheet and the
        ' caller wants it back.
        If ReturnToOriginalActiveSheet And ActivateSheetBeforeClear Then SheetWasActive = TheSheet.Workbook.ActiveSheet

        ShowSheetAfterClear = TheSheet.Visible
        If Not TheSheet.Visible = Excel.XlSheetVisibility.xlSheetVisible Then TheSheet.Visible = excel.XlSheetVisibility.xlSheetVisible
        If ActivateSheetBeforeClear Then TheSheet.Activate()
        If TheSheet.AutoFilterMode = True Then TheSheet.AutoFilter.Range.AutoFilter()
        Range.ClearContents()
        TheSheet.Visible = ShowSheetAfterClear

        If ReturnToOriginalActiveSheet And ActivateSheetBeforeClear Then
            If SheetWasActive IsNot Nothing Then
                ' The earlier sheet is reactivated only if it is visible.
                If SheetWasActive.Visible = Excel.XlSheetVisibility.xlSheetVisible Then SheetWasActive.Activate()
            End If
        End If
    End Sub
End Module
