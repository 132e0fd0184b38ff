''' <summary>
''' Checks an expression against the operator list and the legal operand names. All checks run, so a
''' single call reports every error found.
''' </summary>
Public Class ExpressionParser
    ''' <summary>
    ''' Used to check the validity of the names or columns in the parse expression as well as the number of operators and
    ''' brackets being used.
    ''' </summary>
    ''' <remarks></remarks>

    '''<summary>
    ''' The list of operators available for this parsing instance.
    ''' </summary>
    Private mlstOperators As New List(Of String)

    ''' <summary>
    ''' List of distinct operands allowed as input into the expression.
    ''' </summary>
    Private mlstLegalOperands As New List(Of String)

    ''' <summary>
    ''' The other special characters to allow, apart from the operators defined by the field
    ''' mlstOperators - Use to allow Colons - especially for Object Parameter values etc...
    ''' </summary>
    ''' <remarks></remarks>
    Private mlstOtherSpecialCharactersToAllow As List(Of Char)

    ''' <summary>
    ''' No extra special characters are allowed with this overload.
    ''' </summary>
    Public Sub New(operators As List(Of String), legalOperands As List(Of String))
        mlstOperators = operators
        mlstLegalOperands = legalOperands
        mlstOtherSpecialCharactersToAllow = New List(Of Char)
    End Sub


    ''' <summary>
    ''' Nothing for otherSpecialCharactersToAllow is treated as an empty list.
    ''' </summary>
    Public Sub New(operators As List(Of String), legalOperands As List(Of String), otherSpecialCharactersToAllow As List(Of Char))
        mlstOperators = operators
        mlstLegalOperands = legalOperands
        If otherSpecialCharactersToAllow IsNot Nothing Then
            mlstOtherSpecialCharactersToAllow = otherSpecialCharactersToAllow
        Else
            mlstOtherSpecialCharactersToAllow = New List(Of Char)
        End If
    End Sub


    ''' <summary>
    ''' Returns the zero-based index of each occurrence, or Nothing for a null or empty string.
    ''' Parse always passes bracketed text, which is never empty.
    ''' </summary>
    Private Function GetCharPositions(fromString As String, charToCheck As Char) As Integer()
        If String.IsNullOrEmpty(fromString) Then Return Nothing

        Return fromString.Select(Function(obj, index) New With {.cindex = index, .c = fromString(index)}).Where(Function(obj, x) obj.c = charToCheck).Select(Function(obj, cout) obj.cindex).ToArray()

    End Function

    ''' <summary>
    '''  List of operands found in the expression most probably columns used but not restricted to columns 
    ''' </summary>
    Default Public ReadOnly Property DistinctOperands(expression As String) As List(Of String)
        Get
            Return GetDistinctOperands(expression)
        End Get
    End Property

    ''' <summary>
    ''' Return a distinct list of operands in the expression that have been identified that represent operands.
    ''' Operands can be numbers, static row name, calc column names etc...
    ''' </summary>
    ''' <param name="fromExpression">The expression from which we shall extract the operands from.  This would typically be a calc row formula</param>
    ''' <returns>A list of strings which represents the numbers, static row names, calc column names etc...</returns>
    Private Function GetDistinctOperands(fromExpression As String) As List(Of String)
        Dim lstOperands As New List(Of String)
        Dim sanitizedExpression = fromExpression

        'bracket are replaced to help match the number of closing and open brackets.
        sanitizedExpression = Replace(sanitizedExpression, "(", "|")
        sanitizedExpression = Replace(sanitizedExpression, ")", "|")
        ' Operators are replaced in list order. A longer operator must come before any shorter one
        ' it contains, e.g. "<=" before "<", or "<" leaves a stray "=".
        For Each strOperator In mlstOperators
            sanitizedExpression = Replace(sanitizedExpression, strOperator, "|")
        Next
        For Each strOperand In Split(sanitizedExpression, "|")
            If Not String.IsNullOrEmpty(strOperand) Then lstOperands.Add(Trim(strOperand))
        Next
        ' Distinct is case-sensitive. For example, "(Sales-Cost)/Sales" with operators "-" and "/"
        ' gives Sales and Cost.
        Return lstOperands.Distinct().ToList()
    End Function

    Public Function Parse(expression As String) As ParseResult
        ' This function checks if the given expression can be processed (initially by a parser)

        ' Initialize the ParseResult object
        Dim objResult As New ParseResult
        Dim lstLegalOperands As New List(Of String)
        Dim lstOperators As New List(Of String)

        ' This function works mainly on a sanitized expression, I mean all spaces removed.
        ' The sotreExpression is the string which is used to store that expression.

        Dim sotreExpression As String
        Dim sanitizedExpression As String

        ' Starts True, and any error found clears it.
        objResult.Success = True

        ' initialize the list of lstLegalOperands and lstOperators the expression is to be structured
        lstOperators = Me.mlstOperators
        ' Empty names are dropped so an empty piece never counts as legal.
        For Each strOperand In Me.mlstLegalOperands.ToArray()
            If strOperand <> "" Then lstLegalOperands.Add(strOperand)
        Next

        ' Assign the given expression to the the store
        sotreExpression = expression

        ' We work on a copy and not on the string proper. Just in case there were errors,
        ' we need a representation of the original string which the user entered

        sanitizedExpression = sotreExpression
        ' Operand names are checked with their spaces removed, so "Net Sales" is looked up as
        ' "NetSales".
        sanitizedExpression = Replace(sotreExpression, " ", "")
        ' Check if the number of ( and ) match.
        Dim objOpeningBrackets As Long = sotreExpression.Length - Replace(sotreExpression, "(", "").Length
        Dim objClosingBrackets As Long = sotreExpression.Length - Replace(sotreExpression, ")", "").Length

        If objClosingBrackets > objOpeningBrackets Then
            objResult.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.MissingOpeningBrackets, .ErrorData = CStr(objClosingBrackets - objOpeningBrackets)})
            objResult.Success = False

        End If

        If objClosingBrackets < objOpeningBrackets Then
            objResult.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.MissingClosingBrackets, .ErrorData = CStr(objOpeningBrackets - objClosingBrackets)})
            objResult.Success = False
        End If

        ' Now do the actual work proper. In the following  operators are replaced by |
        sanitizedExpression = Replace(sanitizedExpression, "(", "|")
        sanitizedExpression = Replace(sanitizedExpression, ")", "|")
        ' Same ordering rule as above: longer operators must come first.
        For Each strOperator In lstOperators
            sanitizedExpression = Replace(sanitizedExpression, strOperator, "|")
        Next

        ' We check for any additional characteristics in the intersted in the string
        ' these can be assignd as illegal or invalid characters.

        Dim strClean As String = ""
        Dim index As Integer

        If Not String.IsNullOrEmpty(sanitizedExpression) Then

            ' Characters outside A-Z, a-z, 0-9, "|", "_" and the extra set are dropped silently
            ' here. The character check further down reports them.
            For index = 0 To sanitizedExpression.Length - 1
                Dim c As String
                c = sanitizedExpression(index)
                ' These are good characters and therefore should remain here
                If Asc(c) >= 65 AndAlso Asc(c) <= 90 Then
                    ' capital letters
                    strClean = strClean & c
                ElseIf Asc(c) >= 97 AndAlso Asc(c) <= 122 Then
                    ' small letters
                    strClean = strClean & c
                ElseIf Asc(c) >= 48 AndAlso Asc(c) <= 57 Then
                    ' Digits as they could form part of an operand
                    strClean = strClean & c
                ElseIf c = "|" OrElse c = "_" Then

                    strClean = strClean & c
                ElseIf mlstOtherSpecialCharactersToAllow.Contains(CChar(c)) Then
                    strClean = strClean & c
                End If
            Next

            sanitizedExpression = strClean
        End If

        ' Numbers skip the name lookup. A "." is removed by the filter above unless it is an
        ' operator or an allowed extra character, so "1.5" is checked as "15". Name matching is
        ' exact and case-sensitive.
        For Each strOperand In Split(sanitizedExpression, "|")
            If Trim(strOperand) <> "" And Not IsNumeric(strOperand) Then
                If lstLegalOperands.Where(Function(strValidCol) strValidCol = strOperand).Count() = 0 Then
                    objResult.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidOperand, .ErrorData = strOperand})
                    objResult.Success = False
                End If

            End If
        Next

        ' Now we have to check the expression for the existance of unwanted characters, characters
        ' that have not been addressed so far get into the bin and tossed out
        ' So the bin should be empty when we move on. All other characters should have been moved
        ' to the list of strOperands.

        sanitizedExpression = sotreExpression
        sanitizedExpression = Replace(sanitizedExpression, " ", "")
        sanitizedExpression = Replace(sanitizedExpression, "(", "")
        sanitizedExpression = Replace(sanitizedExpression, ")", "")
        For Each strOperator In lstOperators
            sanitizedExpression = Replace(sanitizedExpression, strOperator, "")
        Next

        ' Valid characters will be A b  c and position of all operands as digits

        For index = 65 To 90
            sanitizedExpression = Replace(sanitizedExpression, Chr(index), "")
        Next
        For index = 97 To 122
            sanitizedExpression = Replace(sanitizedExpression, Chr(index), "")
        Next
        For index = 48 To 57
            sanitizedExpression = Replace(sanitizedExpression, Chr(index), "")
        Next

        sanitizedExpression = Replace(sanitizedExpression, "_", "")


        'expand here for other special characters

        For Each otherSpecialChar As Char In mlstOtherSpecialCharactersToAllow
            sanitizedExpression = Replace(sanitizedExpression, CType(otherSpecialChar, String), "")
        Next

        If Not String.IsNullOrEmpty(sanitizedExpression) Then
            For index = 0 To sanitizedExpression.Length - 1
                objResult.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidCharacter, .ErrorData = sanitizedExpression(index)})
                objResult.Success = False
            Next
        End If
        ' Now we check if the expression in consistent with what we expected

        ' make sure the expression is bound by ()
        If objResult.Success Then
            Dim stroperand As String = ""
            Dim bolParsingComplete As Boolean = False
            Dim bolParsingError As Boolean = False
            Dim tempMiddle As Boolean = False

            ' The original text, with spaces, is wrapped so the whole expression is checked as one
            ' more bracket level.
            sanitizedExpression = "(" & expression & ")"

            ' Now the heavy part of what has to be done. It will be done at the level of an ordinary expression
            ' we will extract the first available terns. And treat it in pretty much the way we treated the complete
            ' expression. When we have made the traverse across the original expression, we should be able to isolate
            ' all errors which may possibly exist
            ' Lets assume we have or not  just initialised the parsing.

            While bolParsingComplete = False
                ' Each pass takes the last "(" and the nearest ")" after it, which is always an
                ' innermost pair. That pair is replaced by "expr", e.g. "(a*(b+c))" becomes
                ' "(a*expr)", then "expr", and the loop ends.
                Dim arrOpeningBrackets As Integer() = GetCharPositions(sanitizedExpression, "("c)
                Dim arrClosingBrackets As Integer() = GetCharPositions(sanitizedExpression, ")"c)

                If arrOpeningBrackets.Length > 0 Then
                    Dim xstartBracket As Integer = arrOpeningBrackets(arrOpeningBrackets.Length - 1)
                    Dim xendBracket As Integer = (From xpos In arrClosingBrackets
                                                  Where xpos > xstartBracket
                                                  Select xpos).Min()


                    ' identified a pair of (). We now extract the root operation within and treat it, basicall
                    ' x should be less than y.
                    ' Should a syntactic error break out, we need the user to correct the expression.
                    stroperand = sanitizedExpression.Substring(xstartBracket + 1, xendBracket - xstartBracket - 1)


                    stroperand = stroperand.Replace(" ", "")
                    If String.IsNullOrEmpty(stroperand) Then
                        ' this isthings like ()
                        ' An error has occured and should be flagged
                        If bolParsingError = False Then
                            objResult.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidExpression, .ErrorData = ""})
                            objResult.Success = False
                            bolParsingError = True

                        End If
                    Else
                        ' A leading minus is taken as unary and dropped. A lone "-" is an invalid
                        ' expression.
                        If stroperand.Substring(0, 1) = "-" Then
                            If stroperand.Length > 1 Then
                                stroperand = stroperand.Substring(1)
                            Else
                                stroperand = ""
                                If bolParsingError = False Then
                                    objResult.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidExpression, .ErrorData = ""})
                                    objResult.Success = False
                                    bolParsingError = True

                                End If
                            End If
                        End If

                        ' here we aggregate all the left operator and right operator
                        ' Lets first of all remove MINUS SIGNS after any operator
                        ' Especially in the case of the NOT operator - But we will put that here to handle the general case
                        For Each operator1 In lstOperators
                            ' A minus straight after an operator is taken as unary, so "a*-b" is
                            ' checked as "a*b".
                            stroperand = stroperand.Replace(operator1 & "-", operator1)
                        Next
                        For Each operator1 In lstOperators
                            stroperand = stroperand.Replace(operator1, "|")
                        Next
                        Dim arroperand = Split(stroperand, "|")
                        ' An empty piece means an operator at the start or end, or two operators
                        ' in a row, e.g. "a+" or "a+*b". tempMiddle limits this to one
                        ' MissingOperand error per parse.
                        If (From stroperand1 In arroperand
                           Where stroperand1 = ""
                           Select stroperand1).Count() > 0 Then
                            If tempMiddle = False Then
                                objResult.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.MissingOperand, .ErrorData = ""})
                                objResult.Success = False
                                tempMiddle = True
                            End If
                        End If
                    End If

                    ' A group needs an operator, a bracket or the end on each side, so "a(b)" and "(a)(b)" are invalid.
                    Dim strBefore As String = sanitizedExpression.Substring(0, xstartBracket).TrimEnd()
                    Dim strAfter As String = sanitizedExpression.Substring(xendBracket + 1).TrimStart()
                    If (strBefore <> "" AndAlso Not strBefore.EndsWith("(") AndAlso Not strBefore.EndsWith("-") AndAlso Not lstOperators.Any(Function(op) strBefore.EndsWith(op))) OrElse (strAfter <> "" AndAlso Not strAfter.StartsWith(")") AndAlso Not lstOperators.Any(Function(op) strAfter.StartsWith(op))) Then
                        If bolParsingError = False Then
                            objResult.Errors.Add(New ParseError With {.Type = ParseError.ErrorType.InvalidExpression, .ErrorData = ""})
                            objResult.Success = False
                            bolParsingError = True
                        End If
                    End If

                    sanitizedExpression = sanitizedExpression.Substring(0, xstartBracket) & "expr" & sanitizedExpression.Substring(xendBracket + 1)
                Else
                    bolParsingComplete = True
                End If
            End While

        End If

        Return objResult
    End Function

    Public Class ParseResult
        Public Success As Boolean
        Public Errors As List(Of ParseError)

        ''' <summary>
        ''' Errors is never Nothing after construction.
        ''' </summary>
        Public Sub New()
            Errors = New List(Of ParseError)
        End Sub
    End Class

    ''' <summary>
    ''' ErrorData holds the bracket shortfall as text for the bracket errors. It holds the offending
    ''' operand or character for the invalid ones, and is empty for MissingOperand and
    ''' InvalidExpression.
    ''' </summary>
    Public Class ParseError
        Public Enum ErrorType
            MissingOpeningBrackets = 1
            MissingClosingBrackets = 2
            InvalidCharacter = 3
            InvalidOperand = 4
            MissingOperand = 5
            InvalidExpression = 6
        End Enum

        Public Type As ErrorType
        Public ErrorData As String
    End Class

End Class
