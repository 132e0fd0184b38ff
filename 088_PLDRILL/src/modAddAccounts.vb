Option Explicit On

Module modAddAccounts

    ''' <summary>
    ''' Returns a 2-by-n array: row 0 holds the source values judged missing and row 1 their sheet
    ''' row numbers. Returns Nothing when no row qualifies, so callers should test IsArray.
    ''' </summary>
    Function GetMissingList(ByRef oSSheet As Object, ByRef oTSheet As Object, SourceCol As Integer, TargetCol As Integer, RangeColSource As Integer, RangeColTarget As Integer, Optional ByRef RowIndexes As Object = Nothing, Optional IgnoreThese As Object = Nothing, Optional TargetSheetStartRow As Integer = 1, Optional OnlyHandleNumerics As Boolean = False, Optional AccountType As Integer = 0)
        '_____________________________________________________________
        'THE VALUES THAT ARE IN THE SOURCE SHEET IN SOURCECOL
        'BUT NOT IN THE TARGET SHEET IN TARGETCOL
        'THE OFFICIAL LIST OF UNMISSING VALUES CAN BE FOUND IN THE TARGET (RANGECOLTARGET)
        '_____________________________________________________________
        Dim TTypeCol, a, tSheetCol
        Dim BalTypeOK
        Dim UserInput As Integer, UsedRangeRows As Integer, TARow As Integer
        Dim tMatchString, SourceSheetAnswer
        Dim IsPresent As Boolean
        If TargetSheetStartRow = 1 Then
            ' A start row of 1 means begin at the first used row of the source sheet.
            UserInput = CInt(oSSheet.UsedRange.Row)
        Else
            UserInput = TargetSheetStartRow
        End If
        UsedRangeRows = (CInt(oSSheet.UsedRange.Row + oSSheet.UsedRange.Rows.Count - 1))

        tSheetCol = modGeneral.GetCollArray(oTSheet, TargetCol, RangeColTarget, 1, OnlyHandleNumerics)

        'OVERA BS AND LIABILITY/ REV AND EXP FLAG
        If AccountType > 0 Then
            ' Without a Type column the wizard hides its type choice, so no type filter applies.
            If DoesRangeExist("Type", oSSheet, False) = True Then TTypeCol = oSSheet.Range("Type").Column Else AccountType = 0
        End If
        For TARow = UserInput To UsedRangeRows
            tMatchString = (oSSheet.Cells(TARow, SourceCol)).Value
            If AccountType > 0 Then BalTypeOK = (oSSheet.Cells(TARow, TTypeCol)).Value Else BalTypeOK = ""

            If OnlyHandleNumerics = True Then 'this needs to be the key field eg trustcode
                ' Non-numeric keys are looked up as an empty string.
                If IsNumeric(tMatchString) = False Then tMatchString = ""
            End If

            ' Any error raised by the lookup counts as not found, so that row is listed.
            On Error Resume Next
            IsPresent = modGeneral.IsIn(tSheetCol, tMatchString)
            If Err.Number <> 0 Then
                IsPresent = False
                Err.Clear()
            End If
            On Error GoTo 0

            If Not IsPresent And AccountType > 0 Then

                If AccountType = 0 Then
                    IsPresent = True ' no account type required
                ElseIf AccountType = 1 Then 'is b/s
                    '0  if the cell in column i = "B" or "R" then don’t add the account
                    '(could be any capital case)
                    a = UCase(BalTypeOK) = "B" Or UCase(BalTypeOK) = "R"
                    ' Types B or R, in any case, stay missing and are listed; every other type is
                    ' treated as present and skipped.
                    IsPresent = Not (a) ' opposite logic
                ElseIf AccountType = 2 Then 'is PnL
                    '1. If the cell in column I is “I” then don’t add the account
                    '(could be any capital case)
                    a = UCase(BalTypeOK)
                    ' Only type I, in any case, stays missing and is listed.
                    IsPresent = Not (a = "I")
                End If
            End If

            If Microsoft.VisualBasic.IsArray(IgnoreThese) = True Then
                ' The ignore list can only remove a row from the result, never add one.
                If IsPresent = False Then IsPresent = modGeneral.IsIn(IgnoreThese, tMatchString)
            End If

            If IsPresent = False Then
                If IsArray(SourceSheetAnswer) Then
                    ' ReDim Preserve can grow only the last dimension, so entries run along the
                    ' second one; after three hits the bounds are (1, 2).
                    ReDim Preserve SourceSheetAnswer(1, UBound(SourceSheetAnswer, 2) + 1)
                Else
                    ReDim SourceSheetAnswer(1, 0)
                End If
                SourceSheetAnswer(0, UBound(SourceSheetAnswer, 2)) = tMatchString
                SourceSheetAnswer(1, UBound(SourceSheetAnswer, 2)) = TARow
            End If
        Next

        GetMissingList = SourceSheetAnswer
    End Function
End Module
