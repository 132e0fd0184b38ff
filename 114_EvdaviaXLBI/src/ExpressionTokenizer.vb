''' <summary>
''' Replaces each distinct operand of an arithmetic expression with a unique placeholder token and
''' records which token stands for which operand. The constructor runs the whole pass, so
''' ExpressionTokenized and TokenActualValueMap are complete as soon as an instance exists. Operands
''' are found by splitting on + - * / after dropping parentheses. They are then substituted so that
''' an operand contained in another operand is replaced only after the longer one, which keeps the
''' longer text intact.
''' </summary>
Public Class ExpressionTokenizer

    Private mstrExpression As String
    Private mstrExpressionTokenized As String
    ''' <summary>
    ''' Entries are added in substitution order, and each entry's token is one Ø longer than the
    ''' previous entry's.
    ''' </summary>
    Private mlstTokenValueMap As New List(Of TokenActualValuePair)

    Public Sub New(expressionToTokenize As String)
        mstrExpression = expressionToTokenize
        TokenizeExpressionOperands()
    End Sub
    Public ReadOnly Property TokenActualValueMap As List(Of TokenActualValuePair)
        Get
            Return mlstTokenValueMap
        End Get
    End Property
    ''' <summary>
    ''' Linear search of the map that returns an empty string when no recorded operand matches.
    ''' </summary>
    Public ReadOnly Property TokenForOperand(operand As String) As String
        Get
            For Each t As TokenActualValuePair In mlstTokenValueMap
                If t.ActualValue = operand Then
                    Return t.Token
                End If
            Next
            Return ""
        End Get
    End Property
    Public ReadOnly Property ExpressionTokenized As String
        Get
            Return mstrExpressionTokenized
        End Get
    End Property

    Private Sub TokenizeExpressionOperands()

        ' Parentheses are removed rather than split on, so "(A+B)*C" yields A, B and C, while a
        ' leading sign as in "-A" yields an empty first operand.
        Dim strEXpressionOperands() As String = Split(Replace(Replace(Replace(Replace(Replace(Replace(mstrExpression, "+", "|"), "/", "|"), "-", "|"), "*", "|"), "(", ""), ")", ""), "|")

        Dim lstOperandsNoDupes As New List(Of String)

        For Each operand In strEXpressionOperands

            ' Duplicates are compared after trimming and case-sensitively, so "a" and "A" both
            ' stay.
            If lstOperandsNoDupes.IndexOf(Trim(operand)) < 0 Then
                lstOperandsNoDupes.Add(Trim(operand))
            End If

        Next

        Dim lstOperandsInOrder As New List(Of String)
        Dim blnTokenizeComplete As Boolean = False
        Dim intMostCharsInToken As Integer = 1

        'copy to operand list
        For Each operand In lstOperandsNoDupes
            lstOperandsInOrder.Add(operand)
        Next

        mlstTokenValueMap.Clear()
        mstrExpressionTokenized = mstrExpression


        'loop until every operand is tokenized

        While blnTokenizeComplete = False


            'get the operand that does not have a duplicate within another operand
            Dim strShortestOperandWithoutDupes As String = ""

            ' Picks the first remaining operand not found, case-insensitively, inside any other
            ' remaining operand. For operands AB and A this is AB, so A is replaced later and
            ' cannot cut into AB.
            For Each operand In lstOperandsInOrder

                'search other operands for a duplicate
                Dim blnDuplicateFound As Boolean = False

                For Each innerOperand In lstOperandsInOrder

                    If Not String.Equals(innerOperand, operand, StringComparison.CurrentCultureIgnoreCase) Then

                        If InStr(innerOperand, operand, CompareMethod.Text) > 0 Then
                            blnDuplicateFound = True
                            Exit For
                        End If

                    End If

                Next

                If blnDuplicateFound = False Then
                    strShortestOperandWithoutDupes = operand
                    Exit For
                End If

            Next

            'add the operand to the token value map and update the operand list
            Dim pair As New TokenActualValuePair
            Dim strToken As String = ""

            ' Token width is intMostCharsInToken + 5 Ø characters, which is 6 on the first pass
            ' and 7 on the second, so no two tokens have the same length.
            For intX As Integer = 1 To intMostCharsInToken + 5
                strToken &= "Ø"
            Next

            ' The « » delimiters stop a shorter token from matching inside a longer one, since
            ' «ØØØØØØ» never occurs within «ØØØØØØØ».
            strToken = ChrW(171) & strToken & ChrW(187)

            pair.ActualValue = strShortestOperandWithoutDupes
            pair.Token = strToken
            ' Replace compares case-sensitively by default, unlike the InStr search above. Tracing
            ' "AB+A" gives "«ØØØØØØ»+A" first, then "«ØØØØØØ»+«ØØØØØØØ»".
            mstrExpressionTokenized = Replace(mstrExpressionTokenized, strShortestOperandWithoutDupes, strToken)

            mlstTokenValueMap.Add(pair)

            lstOperandsInOrder.Remove(strShortestOperandWithoutDupes)

            'if no more operands then it has finished tokenizing
            If lstOperandsInOrder.Count = 0 Then blnTokenizeComplete = True
            intMostCharsInToken += 1

        End While

    End Sub

End Class
