' Late-bound helpers that drive Excel through Object references: finding sheets and heading
' columns, finding a column's last filled row, inserting rows, turning column numbers into
' letters, and querying Excel's process and edit state. Excel is reached late-bound, so the module
' mirrors Excel enumeration values as its own constants. GetUsedRangeRowEnd chains
' BindExistingSheet, DoesSheetExist, SafeSelectSheet and LocateCol. It changes the selection while
' it works and reselects the previously active sheet at the end.
Imports ValmeVex.Data.Interfaces
Imports Evdavia.Core.Constants

Module modExcel

   ''' <summary>
   ''' Activates the sheet's workbook first when another workbook is active, then selects the sheet.
   ''' </summary>
   Public Sub SafeSelectSheet(ByRef TheSheet As Object)

      If TheSheet.Parent IsNot TheSheet.Parent.Application.ActiveWorkbook Then
         TheSheet.Parent.Activate()
      End If

      TheSheet.Select()

   End Sub


   Public Function DoesSheetExist(ByRef TheBook As Object, ByVal SheetName As String, Optional ByVal Raiserror As Boolean = False) As Boolean

      On Error Resume Next

      TheBook.Worksheets(SheetName)

      If Err.Number <> 0 Then

         Select Case Err.Number

            ' Error 9 is the subscript-out-of-range error raised when no worksheet has that name.
            ' It becomes False, or a descriptive error 9 when Raiserror is True.
            Case 9 : 'Can't find it
               DoesSheetExist = False
               If Raiserror = True Then
                  On Error GoTo 0
                  Err.Raise(9, "", "The worksheet [" & SheetName & "] that was specified does not exist.")
               Else
                  Exit Function
               End If

            Case Else : 'Fall out - someone else handles it
               ' The number and description are copied before On Error GoTo 0, which clears Err,
               ' so the original error reaches the caller unchanged.
               Dim errNumber As Integer = Err.Number
               Dim errDescription As String = Err.Description
               On Error GoTo 0
               Err.Raise(errNumber, , errDescription)
               Exit Function

         End Select

      Else : 'It's there
         DoesSheetExist = True
         Exit Function

      End If

      On Error GoTo 0
      Exit Function

   End Function


   ''' <summary>
   ''' Mirrors of Excel enumeration values. xlSolid, xlAutomatic and xlThemeColorLight2 are public
   ''' fields rather than constants, so any code can reassign them.
   ''' </summary>
   Public xlSolid = 1
   Public xlAutomatic = -4105
   Public Const xlNone = -4142

   Public xlThemeColorLight2 = 4

   Public Const xlFillDefault = 0
   Public Const xlSum = -4157
   Public Const xlDown = -4121
   Public Const xlOR = 2
   Public Const xlEdgeLeft = 7
   Public Const xlEdgeBottom = 9
   Public Const xlEdgeRight = 10
   Public Const xlEdgeTop = 8
   Public Const xlInsideHorizontal = 12
   Public Const xlInsideVertical = 11
   Public Const xlThick = 4
   Public Const xlThin = 2
   Public Const xlMedium = -4138
   Public Const xlHairline = 1
   Public Const xlContinuous = 1
   Public Const xlDash = -4115
   Public Const xlDashDot = 4
   Public Const xlDashDotDot = 5
   Public Const xlDot = -4118
   Public Const xlDouble = -4119
   Public Const xlLineStyleNone = -4142
   Public Const xlSlantDashDot = 13
   Public Const xlAscending = 1
   Public Const xlCenter = -4108
   Public Const xlBottom = -4107
   Public Const xlTop = -4160
   Public Const xlRight = -4152
   Public Const xlLeft = -4131
   Public Const xlDatabase = 1
   Public Const xlPivotTableVersion12 = 3
   Public Const xlPageField = 3
   Public Const xlValues = -4163
   Public Const xlWhole = 1
   Public Const xlPart = 2
   Public Const xlByRows = 1
   Public Const xlNext = 1
   Public Const xlValidateList = 3
   Public Const xlValidAlertStop = 1
   Public Const xlBetween = 1
   Public Const xlCalculationManual = -4135
   Public Const xlCalculationAutomatic = -4105
   Public Const xlCalculationSemiautomatic = 2
   Public Const xlToLeft = -4159
   Public Const xlToRight = -4161
   Public Const xlAbove = 0
   Public Const xlBelow = 1
   Public Const xlGuess = 0
   Public Const xlTopToBottom = 1
   Public Const xlSortNormal = 0
   Public Const xlFormatFromLeftOrAbove = 0
   Public Const xlFormatFromRightOrBelow = 1
   Public Const XL_PASTE_COLUMN_WIDTHS = 8
   Public Const XL_PASTE_VALUES = -4163
   Public Const xlSortColumns = 1
   Public Const xlSortRows = 2
   Public Const xlSortOnValues = 0
   Public Const xlPinYin = 1
   Public Const xlCellTypeVisible = 12
   Public Const xlSheetVisible = -1
   Public Const xlSheetHidden = 0
   Public Const xlSheetVeryHidden = 2

   ''' <summary>
   ''' Raiserror is passed as True, so a missing sheet reaches the caller as error 9.
   ''' </summary>
   Public Function BindExistingSheet(ByRef TheBook As Object, ByVal SheetName As String) As Object
      If DoesSheetExist(TheBook, SheetName, True) = True Then
         BindExistingSheet = TheBook.Worksheets(SheetName)
      Else
         BindExistingSheet = Nothing
      End If
   End Function

   ''' <summary>
   ''' Returns the last non-empty row of one column, even across blank gaps. CheckCol may be a
   ''' column number, a letter when ColMayBeAlphas is True, or a row-1 heading resolved by
   ''' LocateCol.
   ''' </summary>
   Public Function GetUsedRangeRowEnd(ByRef TheBook As Object, ByVal SheetName As String, Optional ByVal CheckCol As Object = "", Optional ByVal ColMayBeAlphas As Boolean = False) As Long
      Dim xlDown As Long = -4121
      Dim xlUp As Long = -4162

      Dim MaxRow As Object
      Dim MaxRowUp As Object

      Dim ActiveSheet As Object

      Dim aSheet As Object


      ActiveSheet = TheBook.ActiveSheet

      aSheet = BindExistingSheet(TheBook, SheetName)

      SafeSelectSheet(aSheet)

      If IsNumeric(CheckCol) Then

         CheckCol = CLng(CheckCol)

      ElseIf ColMayBeAlphas Then

         ' A letter such as C becomes the range "C:C", whose Column property gives 3.
         CheckCol = aSheet.Columns(CheckCol & ":" & CheckCol).Column

      Else : 'Find the column name

         CheckCol = LocateCol(TheBook, SheetName, CheckCol)

      End If

      MaxRow = aSheet.Range(aSheet.Cells(1, CheckCol), aSheet.Cells(1, CheckCol))

      ' Each End(xlDown) jumps to the next edge of a filled block, and the loop repeats until the
      ' row stops increasing at the sheet's bottom row. For data in rows 1-5 and 9-12 the jumps go
      ' 5, 9, 12 and then the last sheet row, and xlUp then returns 12.
      MaxRowUp = MaxRow.Rows.End(xlDown)

      While MaxRowUp.Row > MaxRow.Row
         MaxRow = MaxRowUp
         MaxRowUp = MaxRow.Rows.End(xlDown)
      End While

      MaxRowUp = MaxRow.Rows.End(xlUp)

      GetUsedRangeRowEnd = MaxRowUp.Row


      aSheet = Nothing

      SafeSelectSheet(ActiveSheet)

      ActiveSheet = Nothing

   End Function


   ''' <summary>
   ''' Scans row 1 across the used range's columns for a cell equal to Title. It returns the first
   ''' match's column number as a string, or "-1" when nothing matches.
   ''' </summary>
   Public Function LocateCol(ByRef TheBook As Object, ByVal Sheet As String, ByVal Title As String) As String
      Dim Col As Long
      Dim MaxCol As Long
      Dim MinCol As Long
      Dim xlToRight As Long = -4161

      Dim aSheet As Object


      'UPGRADE_WARNING: Couldn't resolve default property of object TheBook.Worksheets(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
      aSheet = TheBook.Worksheets(Sheet)

      LocateCol = -1

         With aSheet

            ' Starting at UsedRange.Column skips leading blank columns, so a used range of C1:F20
            ' checks columns 3 to 6.
            MinCol = CLng(.UsedRange.Column)
            ' The last used column, so headings after a gap in row 1 are searched too.
            MaxCol = CLng(.UsedRange.Column + .UsedRange.Columns.Count - 1)

            For Col = MinCol To MaxCol

            If .Cells(1, Col).Value = Title Then
               LocateCol = CStr(Col)
               Exit For
            End If

         Next Col

       End With


   End Function

   ''' <summary>
   ''' Each insert at the same range pushes the previous new row down, so RowCount new rows end up
   ''' where the range was, formatted from below. A count of zero or less inserts nothing.
   ''' </summary>
   Public Sub InsertMultipleRows(ByRef InsertAtRng As Object, ByVal RowCount As Long)

      'UPGRADE_WARNING: Couldn't resolve default property of object InsertAtRng. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
      Dim lLoop As Long

      For lLoop = 1 To RowCount
         InsertAtRng.Insert(Shift:=xlDown, CopyOrigin:=xlFormatFromRightOrBelow)
      Next lLoop

   End Sub

   ''' <summary>
   ''' Same loop, but the new cells take their format from above or to the left.
   ''' </summary>
   Public Sub InsertMultipleRowsWithFormatCopiedFromAbove(ByRef InsertAtRng As Object, ByVal RowCount As Long)

      Dim lLoop As Long

      For lLoop = 1 To RowCount
         InsertAtRng.Insert(Shift:=xlDown, CopyOrigin:=xlFormatFromLeftOrAbove)
      Next lLoop

   End Sub


   ''' <summary>
   ''' Converts a 1-based column number to letters as base-26 digits with no zero digit: a remainder
   ''' of 0 means Z and borrows one from the higher digit. Numbers past 16384, Excel's last column,
   ''' are rejected.
   ''' </summary>
   Public Function GetXLCol(ByVal Col As Integer) As String

      If Col > 16384 Then
            Throw New Exception("Can't handle this many columns in Excel : " & Col)
      End If

      Dim Ret As String = ""

      Dim Rem_ As Long
      Dim Cur_ As Long = Col


      ' At first, we sort out which letter in the word.
      ' I add extra special cases for Z being 26 and AA being 27.
      ' If you only want A - Z, then change that bit.
      Do While (Cur_)
         If (Cur_ = 26) Then
            If Col = 26 Then
               Ret &= "Z"
            Else
               Ret &= "A"
            End If
            Exit Do

         Else
            Rem_ = Cur_ Mod 26
            Cur_ = Cur_ \ 26


            ' A quotient past 26 needs several leading letters and is built recursively: 703 gives
            ' quotient 27 and remainder 1, so "AA" plus "A" makes "AAA".
            If Cur_ > 0 Then
               If Cur_ > 26 Then
                  If Rem_ = 0 Then
                     ' A remainder of 0 borrows one: 702 gives quotient 27, so GetXLCol(26) "Z"
                     ' plus "Z" makes "ZZ".
                     Ret &= GetXLCol(Cur_ - 1) & "Z"
                     GoTo aab
                  Else

                     Ret &= GetXLCol(Cur_)
                     Ret &= Chr(AscW("A"c) + Rem_ - 1)
                     Cur_ = 0
                     Exit Do

                  End If
               ElseIf Rem_ = 0 Then
                  ' 52 gives quotient 2 and remainder 0, so the letter before B, then Z: "AZ".
                  Ret &= Chr(AscW("A"c) + Cur_ - 2) & "Z"
               Else
                     Ret &= Chr(AscW("A"c) + Cur_ - 1)
               End If

            End If

aab:
            If Rem_ > 0 Then
               Ret &= Chr(AscW("A"c) + Rem_ - 1)
            End If

            If Rem_ > 26 Then
               Cur_ = Rem_ Mod 26
            Else
               Cur_ = 0
            End If
         End If
      Loop

      GetXLCol = Ret

   End Function


 ''' <summary>
 ''' Returns the absolute row number of the used range's last row, so blank rows above it are
 ''' counted: a used range of B3:D10 has 8 rows and returns 10.
 ''' </summary>
 Public Function GetUsedRowsIncludingUnusedFirstRows(ByVal worksheet) As Object

    Const xlDown As Integer = -4121

    If worksheet.UsedRange.Rows.Count > 0 Then

        GetUsedRowsIncludingUnusedFirstRows = _
                worksheet.UsedRange.Rows( _
                   worksheet.UsedRange.Rows.Count _
                ).Row

    Else

        GetUsedRowsIncludingUnusedFirstRows = 0

    End If

End Function

   ''' <summary>
   ''' Asks user32 which process owns Excel's main window. The call's own return value, the thread
   ''' id, is ignored.
   ''' </summary>
   Public Function GetExcelProcessID(ByVal excelApplication As Object) As Integer

      Dim p_id As IntPtr
      GetWindowThreadProcessId(excelApplication.hWnd, p_id)
      Return p_id.ToInt32()
   End Function

   Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpdwProcessId As IntPtr) As IntPtr

   ''' <summary>
   ''' Probes Excel by calling Goto with an invalid reference. Only a failure whose message begins
   ''' "Goto method" counts as edit mode; success or any other failure gives False.
   ''' </summary>
   Friend Function IsExcelInEditMode(ByVal oExcel As Object) As Boolean
      Dim bExcelIsBusy As Boolean = False
      Try
         oExcel.Goto("###")
      Catch exp As System.Exception
         If exp.Message.StartsWith("Goto method") Then
            bExcelIsBusy = True
         End If
      End Try
      IsExcelInEditMode = bExcelIsBusy
   End Function

End Module
