' Validates an infix expression against caller-supplied operator strings and allowed operand
' names, and gathers every problem into a ParseResult instead of stopping at the first. Parse
' checks bracket counts, then operand names, then stray characters. Only when those pass does it
' run a structural pass, which repeatedly takes the innermost bracket group, checks it and its
' neighbours, and replaces it with the placeholder "expr". GetDistinctOperands splits an
' expression the same way to list the names it uses.
Option Explicit On

Imports System
Imports System.Collections.Generic

Public Class ExpressionParser

  ''' <summary>
  ''' ErrorData holds the count of unmatched brackets for bracket errors and the offending name or
  ''' character for operand and character errors. It is empty for MissingOperand and
  ''' InvalidExpression.
  ''' </summary>
  Public Class ParseError
    Public Type As ErrorType
    Public ErrorData As String
    Public Enum ErrorType
      MissingOpeningBrackets = 1
      MissingClosingBrackets = 2
      InvalidCharacter = 3
      InvalidOperand = 4
      MissingOperand = 5
      InvalidExpression = 6
    End Enum
  End Class

  ''' <summary>
  ''' Parse sets Success to True first and only clears it when adding an error, so it is False
  ''' exactly when Errors is non-empty.
  ''' </summary>
  Public Class ParseResult
    Public Success As Boolean
    Public Errors As New List(Of ParseError)
  End Class


  Private mlstOperators As New List(Of String)
  Private mlstLegalOperands As New List(Of String)

  ''' <summary>
  ''' Keeps the caller's list objects rather than copies, so later changes to them affect later
  ''' parses. Both must be non-null for Parse.
  ''' </summary>
  Public Sub New(ByVal operators As List(Of String), ByVal legalOperands As List(Of String))
    Me.mlstOperators = operators
    Me.mlstLegalOperands = legalOperands
  End Sub

  ''' <summary>
  ''' Returns the zero-based index of each occurrence of the character, or Nothing for a null or
  ''' empty string. For "(a+(b))" and "(" it gives {0, 3}.
  ''' </summary>
  Private Function GetCharPositions(ByVal fromString As String, ByVal charToCheck As Char) As Integer()
    If String.IsNullOrEmpty(fromString) Then Return Nothing
    Return fromString.Select(Function(obj, index) New With {.cindex = index, .c = fromString(index)}).Where(Function(obj, x) obj.c = charToCheck).Select(Function(obj, cout) obj.cindex).ToArray
  End Function

  Public ReadOnly Property DistinctOperands(ByVal expression As String) As List(Of String)
    Get
      Return GetDistinctOperands(expression)
    End Get
  End Property

  ''' <summary>
  ''' Turns the brackets and each operator into "|" in list order, splits, and trims the non-empty
  ''' pieces before removing duplicates. With operators {"+", "-"}, "(a + b)-a" becomes "|a | b||a"
  ''' and yields {"a", "b"}.
  ''' </summary>
  Private Function GetDistinctOperands(ByVal fromExpression As String) As List(Of String)

    Dim lst As New List(Of String)

    Dim tmpexpression As String = fromExpression

    tmpexpression = Replace(tmpexpression, "(", "|")
    tmpexpression = Replace(tmpexpression, ")", "|")

    For Each d As String In Me.mlstOperators
      tmpexpression = Replace(tmpexpression, d, "|")
    Next

    Dim strArr() As String = Split(tmpexpression, "|")

    For Each itm As String In strArr
      If Not String.IsNullOrEmpty(itm) Then
        lst.Add(Trim(itm))
      End If
    Next

    Return lst.Distinct.ToList

  End Function

  Public Function Parse(ByVal expression As String) As ParseResult

    Dim oRet As New ParseResult
    Dim lstOperands As New List(Of String)
    Dim lstOperators As New List(Of String)

    oRet.Success = True

          lstOperators = Me.mlstOperators

          For Each l As String In Me.mlstLegalOperands.ToArray
              If l <> "" Then
                  lstOperands.Add(l)
              End If
          Next

    ' 1. Check for missing brackets
    Dim strOriginalExpr As String
    Dim strExpr As String
    strOriginalExpr = expression
    strExpr = strOriginalExpr

    strExpr = Replace(strOriginalExpr, " ", "")
    ' Counts each bracket by the length lost when it is removed. "((a)" gives 2 opening and 1
    ' closing, so one MissingClosingBrackets error with ErrorData "1". Only totals are compared,
    ' so ")a(" passes this step.
    Dim intNumOpeningBrackets As Long = (strOriginalExpr.Length - Replace(strOriginalExpr, "(", "").Length)
    Dim intNumClosingBrackets As Long = (strOriginalExpr.Length - Replace(strOriginalExpr, ")", "").Length)

    If intNumClosingBrackets > intNumOpeningBrackets Then
      oRet.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.MissingOpeningBrackets, .ErrorData = intNumClosingBrackets - intNumOpeningBrackets})
      oRet.Success = False
    End If

    If intNumClosingBrackets < intNumOpeningBrackets Then
      oRet.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.MissingClosingBrackets, .ErrorData = intNumOpeningBrackets - intNumClosingBrackets})
      oRet.Success = False
    End If

    ' 2. Check that all operands are valid
    Dim strValidChars As String = ""
    strValidChars = strExpr
    ' Brackets and operators become "|" separators in the space-free text. Then every character
    ' other than ASCII letters, digits, "_" and "|" is dropped; step 3 reports those.
    strValidChars = Replace(strValidChars, "(", "|")
    strValidChars = Replace(strValidChars, ")", "|")

    For Each l As String In lstOperators
      strValidChars = Replace(strValidChars, l, "|")
    Next

    Dim strValidOperands As String = ""

    If Not String.IsNullOrEmpty(strValidChars) Then
      For i As Integer = 0 To strValidChars.Length - 1
        Dim strValidChar As String
        strValidChar = strValidChars(i)

        If Asc(strValidChar) >= 65 And Asc(strValidChar) <= 90 Then strValidOperands = strValidOperands & strValidChar
        If Asc(strValidChar) >= 97 And Asc(strValidChar) <= 122 Then strValidOperands = strValidOperands & strValidChar
        If Asc(strValidChar) >= 48 And Asc(strValidChar) <= 57 Then strValidOperands = strValidOperands & strValidChar
        If strValidChar = "|" Or strValidChar = "_" Then strValidOperands = strValidOperands & strValidChar
      Next
      strValidChars = strValidOperands
    End If

    Dim strOperands() As String = Split(strValidChars, "|")

    For Each strOperand As String In strOperands
      ' Numeric pieces are accepted without being listed. Any other piece must exactly match a
      ' legal entry, and each failing occurrence adds its own InvalidOperand error.
      If Trim(strOperand) <> "" And Not IsNumeric(strOperand) Then

        If lstOperands.Select(Function(strValidCol) strValidCol).Where(Function(strValidCol) strValidCol = strOperand).Count = 0 Then
          oRet.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidOperand, .ErrorData = strOperand})
          oRet.Success = False
        End If

      End If
    Next

    ' 3. Check for illegal characters
    strExpr = strOriginalExpr
    ' Strips everything the grammar allows, so what remains is illegal. Each leftover character is
    ' reported separately, so "a#b$" gives two InvalidCharacter errors when neither symbol is an
    ' operator.
    strExpr = Replace(strExpr, " ", "")
    strExpr = Replace(strExpr, "(", "")
    strExpr = Replace(strExpr, ")", "")

    For Each l As String In lstOperators
      strExpr = Replace(strExpr, l, "")
    Next

    For i As Integer = 65 To 90
      strExpr = Replace(strExpr, Chr(i), "")
    Next

    For i As Integer = 97 To 122
      strExpr = Replace(strExpr, Chr(i), "")
    Next

    For i As Integer = 48 To 57
      strExpr = Replace(strExpr, Chr(i), "")
    Next

    strExpr = Replace(strExpr, "_", "")

    If Not String.IsNullOrEmpty(strExpr) Then
      For i As Integer = 0 To strExpr.Length - 1
        oRet.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidCharacter, .ErrorData = strExpr(i)})
        oRet.Success = False
      Next
    End If

    ' 4.

    If oRet.Success Then

      Dim strExp As String = ""
      Dim allProcessed As Boolean = False
      ' These flags limit MissingOperand and InvalidExpression to one error each per Parse.
      Dim blnDontShowMissingOperandsMessage As Boolean = False
      Dim blnDontShowInvalidExpression As Boolean = False
      Dim lngStartPos As Integer
      Dim lngEndPos As Integer
      ' Wrapping the whole expression in one more bracket pair makes the top level the final
      ' group, so it gets the same checks as any bracketed part.
      strExpr = "(" & strOriginalExpr & ")"
      Dim arOpenBrackets() As Integer
      Dim arClosingBrackets() As Integer

      While (Not allProcessed)

        arOpenBrackets = GetCharPositions(strExpr, "(")
        arClosingBrackets = GetCharPositions(strExpr, ")")

        If arOpenBrackets.Length > 0 Then

          ' The last "(" has no "(" after it, so the nearest ")" after it closes it. For
          ' "((a+b)*c)" the start is 1, the end is 5 and the group is "a+b". The string then
          ' becomes "(expr*c)", then "expr", and the loop ends.
          lngStartPos = arOpenBrackets(arOpenBrackets.Length - 1)
          lngEndPos = arClosingBrackets.Where(Function(xpos) xpos > lngStartPos).Select(Function(xpos) xpos).Min
          strExp = strExpr.Substring(lngStartPos + 1, lngEndPos - lngStartPos - 1)
          strExp = strExp.Replace(" ", "")

          If String.IsNullOrEmpty(strExp) Then
            If Not blnDontShowInvalidExpression Then
              oRet.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidExpression, .ErrorData = ""})
              oRet.Success = False
              blnDontShowInvalidExpression = True
            End If
          Else

            ' A leading minus is taken as a sign and dropped. A group that is only "-" is invalid.
            If strExp.Substring(0, 1) = "-" Then
              If strExp.Length > 1 Then
                strExp = strExp.Substring(1)
              Else
                strExp = ""
                If Not blnDontShowInvalidExpression Then
                  oRet.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidExpression, .ErrorData = ""})
                  oRet.Success = False
                  blnDontShowInvalidExpression = True
                End If
              End If
            End If

            ' A minus right after an operator is also a sign, so "a*-b" is checked as "a*b".
            For Each itm As String In lstOperators
              strExp = strExp.Replace(itm & "-", itm)
            Next

            For Each itm As String In lstOperators
              strExp = strExp.Replace(itm, "|")
            Next

            Dim strOperands1() As String = Split(strExp, "|")

            ' Once operators become "|", an empty piece means an operator lacks an operand, as in
            ' "a+" giving {"a", ""}.
            If (strOperands1.Where(Function(strOperand As String) strOperand = "").Select(Function(strOperand As String) strOperand).Count > 0) Then
              If Not blnDontShowMissingOperandsMessage Then

                oRet.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.MissingOperand, .ErrorData = ""})
                oRet.Success = False

                blnDontShowMissingOperandsMessage = True
              End If
            End If

          End If


          ' The text before the group must be empty or end in "(", "-" or an operator, and the
          ' text after must be empty or start with ")" or an operator. So "(a)(b)" fails: when "b"
          ' is the group, the text before it is "((a)".
          Dim strBefore As String = strExpr.Substring(0, lngStartPos).TrimEnd()
          Dim strAfter As String = strExpr.Substring(lngEndPos + 1).TrimStart()
          If (strBefore <> "" AndAlso Not strBefore.EndsWith("(") AndAlso Not strBefore.EndsWith("-") AndAlso Not lstOperators.Any(Function(op) strBefore.EndsWith(op))) OrElse (strAfter <> "" AndAlso Not strAfter.StartsWith(")") AndAlso Not lstOperators.Any(Function(op) strAfter.StartsWith(op))) Then
            If Not blnDontShowInvalidExpression Then
              oRet.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidExpression, .ErrorData = ""})
              oRet.Success = False
              blnDontShowInvalidExpression = True
            End If
          End If

          ' The group and its brackets become the single operand "expr" for enclosing groups. Each
          ' pass removes one bracket pair until none is left.
          strExpr = strExpr.Substring(0, lngStartPos) & "expr" & strExpr.Substring(lngEndPos + 1)

        Else
          allProcessed = True
        End If

      End While

    End If

    Return oRet

  End Function

End Class
