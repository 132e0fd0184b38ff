' Replaces each [CELLVALUE(Sheet!Cell)] token in a text with the value of that cell from a
' late-bound workbook object. ExtractFormulae first swaps the tokens, in order, for numbered
' placeholders and collects them. The public method then checks each token's sheet and range with
' DoesSheetExist and DoesRangeExist. It writes the cell value, an invalid-sheet message or a
' missing-range marker into that token's placeholder.
Imports System

Public Class Parser

  Public Function SubStituteExcelValues(TheString As String, ByRef Book As Object) As String
    Dim strDBId As Object
    Dim i As Integer

    Dim arrFormulae As Object

    Dim II As Integer
    Dim ListCount As Integer

    ' Each pass removes the first remaining token, and i numbers placeholders in step with the
    ' array index, e.g. "Total [CELLVALUE(Data!B2)]" becomes "Total [[0]]".
    Do
      strDBId = ExtractFormulae(TheString, i)
      i = i + 1
      If IsNothing(strDBId) = False Then
        If ListCount = 0 Then
          ReDim arrFormulae(ListCount)
        Else
          ReDim Preserve arrFormulae(ListCount)
        End If
        arrFormulae(ListCount) = strDBId
        ListCount += 1
      End If
    Loop Until IsNothing(strDBId)

    ' Turns "[[0]]" into "[0]"; doubled brackets already present in the text collapse too.
    TheString = Strings.Replace(TheString, "[[", "[")
    TheString = Strings.Replace(TheString, "]]", "]")

    If ListCount > 0 Then
      For II = 0 To ListCount - 1
        arrFormulae(II) = Replace(arrFormulae(II), "[CELLVALUE(", "")
        arrFormulae(II) = Replace(arrFormulae(II), ")]", "")
        Dim SheetRef As Boolean = False
        Dim SheetName As String
        Dim strCell As String = arrFormulae(II)
        Dim objSheet As Object
        ' Only "Data!B2"-style references are resolved; a missing sheet part, ACTIVESHEET, or an
        ' unknown sheet gets the localized invalid-sheet text.
        If strCell.Contains("!") Then
          Dim arr = strCell.Split("!")
          SheetName = arr(arr.GetLowerBound(0))
          strCell = arr(arr.GetLowerBound(0) + 1)
          If SheetName.ToUpper = "ACTIVESHEET" Then
            SheetRef = True
          ElseIf DoesSheetExist(SheetName, Book) Then
            objSheet = Book.WorkSheets(SheetName)
          Else
            SheetRef = True
          End If
        Else
          SheetRef = True
        End If
        If SheetRef = False Then
          If DoesRangeExist(strCell, objSheet) Then
            Dim objCell = objSheet.Range(strCell)
            Dim strCellvalue As String = ""

            ' An empty cell gives an empty string; an array value is joined from its non-empty
            ' items with "; ".
            If objCell.Value Is Nothing Then
            ElseIf TypeOf objCell.Value Is String Then
              strCellvalue = objCell.Value
            ElseIf TypeOf objCell.Value Is Array Then
              For Each Value In objCell.Value
                If Not String.IsNullOrEmpty(Value) Then
                  strCellvalue += Value & "; "
                End If
              Next
              If strCellvalue.IndexOf("; ") >= 0 Then
                'remove trailing delimiter
                strCellvalue = strCellvalue.Substring(0, strCellvalue.Length - 2)
              End If
            Else
              strCellvalue = objCell.Value.ToString()
            End If
            ' Any "[n]" in the text is replaced, not only the placeholder this token produced.
            TheString = Strings.Replace(TheString, "[" & CStr(II) & "]", strCellvalue)
          Else
            TheString = Strings.Replace(TheString, "[" & CStr(II) & "]", "[MISSING RANGE <" & strCell & ">]")
          End If
        Else
          TheString = Strings.Replace(TheString, "[" & CStr(II) & "]", GetResValue("PARSER_INVALIDSHEETREF", "[Invalid Sheet Reference]"))
        End If
      Next
    End If

    Return TheString

  End Function

  ''' <summary>
  ''' Returns InStr's 1-based position of the first token start, or 0 when there is none.
  ''' </summary>
  Private Function FindCellValueVarStart(ByVal Data As String) As Integer
    Return InStr(Data, "[CELLVALUE")
  End Function

  Private Function FindCellValueVarEnd(ByVal StartAt As Integer, ByVal Data As String) As Integer
    ' The token ends at the first "]" after its start.
    Return InStr(StartAt, Data, "]")
  End Function

  ''' <summary>
  ''' Returns the token with its brackets and rewrites DataString in place with "[[n]]". It returns
  ''' Nothing when there is no start or no closing bracket, which ends the caller's loop.
  ''' </summary>
  Private Function ExtractFormulae(ByRef DataString As String, ByVal lngFormulaNumber As Integer) As Object
    Dim intStart As Integer
    Dim intEnd As Integer
    Dim strReturn As Object = Nothing

    intStart = FindCellValueVarStart(DataString)

    If intStart > 0 Then
      intEnd = FindCellValueVarEnd(intStart, DataString)

      If intEnd > 0 Then
        strReturn = Mid(DataString, intStart, intEnd - intStart + 1)
        DataString = Left(DataString, intStart - 1) & "[[" & CStr(lngFormulaNumber) & "]]" & Mid(DataString, intEnd + 1)
      End If
    End If
    Return strReturn
  End Function

  ''' <summary>
  ''' Reading Column forces the lookup; any exception counts as the range not existing.
  ''' </summary>
  Function DoesRangeExist(ByVal Name As String, ByRef TheSheet As Object) As Boolean
    Try
      Dim DidResult As String

      DidResult = TheSheet.Range(Name).Column
      DoesRangeExist = True
    Catch ex As Exception
      DoesRangeExist = False
    End Try

    'This function can be used to check whether any range or cell exists in a sheet
    'Just put the cell reference in the name variable.
    'The value can be anything A1 to E45987 or a named range

  End Function
  ''' <summary>
  ''' Reading Name succeeds only when the sheet exists; any exception gives False.
  ''' </summary>
  Function DoesSheetExist(ByVal Name As String, ByRef TheBook As Object) As Boolean
    Try
      Dim DidResult As String

      DidResult = TheBook.Sheets(Name).Name
      DoesSheetExist = True
    Catch ex As Exception
      DoesSheetExist = False
    End Try
  End Function

End Class
