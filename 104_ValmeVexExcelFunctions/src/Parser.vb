Option Explicit On
Option Strict On

''' <summary>
''' Validates a GL link and builds its expression tree. Parse runs the checks in a fixed order and
''' returns the first one that fails. ParseErrorPosition then holds the zero-based character index
''' where the offending token starts.
''' </summary>
Friend Class Parser
    Enum ParseResult
        Valid
        InvalidBrackets
        InvalidSET
        InvalidRange
        InvalidExpression
        InvalidChars
    End Enum

    ''' <summary>
    ''' Parse does not reset this, so it only describes the most recent failed check.
    ''' </summary>
    Private mintParseErrorPosition As Integer

    Public ReadOnly Property ParseErrorPosition() As Integer
        Get
            Return mintParseErrorPosition
        End Get
    End Property

    ''' <summary>
    ''' expressionTree is replaced only when the result is Valid. On any failure the caller's value
    ''' is left as it was.
    ''' </summary>
    Public Function Parse(ByVal GLLink As String, ByRef expressionTree As GLLinkExpressionTree) As Parser.ParseResult

        Dim tokens As List(Of Global.ValmeVex.ExcelFunctions.IToken)
        Dim strippedtokens As List(Of Global.ValmeVex.ExcelFunctions.IToken)

        ' In this mode none of the checks run. The whole text, brackets and spaces included,
        ' becomes one account number spanning 0 to Length - 1, and the result is always Valid.
        If ThisAddIn.CurrentWorkbookFinancialEngineConfig.UseFullAccountNumbersOnly = True Then
            strippedtokens = New List(Of Global.ValmeVex.ExcelFunctions.IToken)()
            strippedtokens.Add(New AccNrFullOrPartial(0, GLLink.Length - 1, GLLink))
        Else
            Dim sc As New Scanner
            ' The unstripped list is kept because AccountSetsValid is run on it.
            tokens = sc.Scan(GLLink)

            'Strip out spaces since they have no meaning at an expression level.
            'spaces are used for seperating tokens and will have already done this process
            strippedtokens = Me.StripSpaces(tokens)

            'Replace the COMMA seperator with the PLUS sign so as to simplify the hierarchy of account numbers with identical depths.
            strippedtokens = Me.ReplaceCOMMAWithPLUS(strippedtokens)

            'Check brackets
            If Me.BracketsValid(strippedtokens) = False Then
                ' Brackets are checked before anything else, so the later checks and
                ' StripUnecessaryBrackets can rely on every ( having a matching ).
                Return ParseResult.InvalidBrackets
            End If

            ' Brackets belonging to a SET(...) were folded into the AccSet token by the scanner,
            ' so they took no part in the bracket check.
            If Me.AccountSetsValid(tokens) = False Then
                Return ParseResult.InvalidSET
            End If

            If AccRangesValid(strippedtokens) = False Then
                Return ParseResult.InvalidRange
            End If

            If MathExpressionValid(strippedtokens) = False Then
                Return ParseResult.InvalidExpression
            End If

            If CharsValid(strippedtokens) = False Then
                Return ParseResult.InvalidChars
            End If

            'Remove those brackets which have no function so the expression is simpler for deepsearch scenarios
            'e.g. (100) , 100+(200-300) - brackets at start and end of expression are unnecessary
            'e.g. 100+(200-300) , (200-300) and 200-300 and (200) can be considered equivalent
            StripUnecessaryBrackets(strippedtokens)
        End If
        'Build the expression tree
        BuildExpressionTree(expressionTree, strippedtokens)
        ' Also reached in full-account mode, where no check was made.
        Return ParseResult.Valid
    End Function

    Private Sub BuildExpressionTree(ByRef expressionTree As GLLinkExpressionTree, ByVal tokens As List(Of IToken))
        ' This list is empty at the top level, so a top-level operand is negated only by its own
        ' preceding minus.
        Dim operators As New List(Of GLLinkExpressionTreeNode.OperatorTypes)

        expressionTree = New GLLinkExpressionTree()

        'start a flow of recursive calls to build a tree of GLLinkExpressionTreeNodes
        BuildExpressionTreeNodes(expressionTree.Nodes, tokens, 0, operators)
    End Sub

    ''' <summary>
    ''' Adds the operands and bracketed groups starting at fromTokenIndex to nodes. Returns the
    ''' index of the last token it consumed, so the caller can resume after it. The operator list
    ''' holds the sign of every enclosing group.
    ''' </summary>
    Private Function BuildExpressionTreeNodes(ByVal nodes As List(Of GLLinkExpressionTreeNode), ByVal tokens As List(Of IToken), ByVal fromTokenIndex As Integer, ByVal outerExpressionOperatorsThatWillBeAppliedToOperand As List(Of GLLinkExpressionTreeNode.OperatorTypes)) As Integer
        Dim intPos As Integer = 0
        Dim blnNestedExpression As Boolean = False

        ' Anything already in nodes is discarded; each call fills its list from scratch.
        nodes.Clear()

        For i = fromTokenIndex To tokens.Count - 1
            intPos = i

            If TypeOf tokens(i) Is ORB Then
                blnNestedExpression = True
                ' A group node carries no text and no operand. Its sign comes from a MINUS
                ' directly before the bracket, otherwise it is PLUS.
                Dim node As New GLLinkExpressionTreeNode("", If(i > 0 AndAlso TypeOf tokens(i - 1) Is MINUS, GLLinkExpressionTreeNode.OperatorTypes.MINUS, GLLinkExpressionTreeNode.OperatorTypes.PLUS), Nothing)
                Dim nestedOperators As New List(Of GLLinkExpressionTreeNode.OperatorTypes)
                nestedOperators.AddRange(outerExpressionOperatorsThatWillBeAppliedToOperand)
                ' The group's own sign is appended so every operand inside it sees that sign when
                ' counting minuses.
                nestedOperators.Add(node.OperatorType)

                intPos = BuildExpressionTreeNodes(node.Nodes, tokens, i + 1, nestedOperators)
                ' The loop continues after the last token the nested call consumed.
                i = intPos
                blnNestedExpression = False
                nodes.Add(node)
            ElseIf TypeOf tokens(i) Is AccLinkBase Then
                Dim va As GLLinkOperand
                If TypeOf tokens(i) Is AccNrFullOrPartial Then
                    ' The Link of a full or part account number is its token text, so both
                    ' arguments hold the same string.
                    va = New GLFullOrPartAccountNumber(tokens(i).TokenString, CType(tokens(i), AccNrFullOrPartial).Link)
                ElseIf TypeOf tokens(i) Is AccRange Then
                    'break apart the range token into its from and to accounts
                    va = New GLAccountRange(tokens(i).TokenString, CType(tokens(i), AccRange).FromAccLink, CType(tokens(i), AccRange).ToAccLink)
                ElseIf TypeOf tokens(i) Is AccSet Then
                    'call the accountSetManager to fetch the corresponding GLAccountSet
                    va = ThisAddIn.CurrentWBAccSetManager.GetAccountSet(CType(tokens(i), AccSet).SetName)
                Else
                    ' Reached only by an AccLinkBase subtype other than the three handled here.
                    Throw New Exception("Unhandled acclink operand")
                End If

                'create the node for this operand
                Dim n As New GLLinkExpressionTreeNode(tokens(i).TokenString, If(i > 0 AndAlso TypeOf tokens(i - 1) Is MINUS, GLLinkExpressionTreeNode.OperatorTypes.MINUS, GLLinkExpressionTreeNode.OperatorTypes.PLUS), va)

                'Now determine whether we need to ask the operand to negate itself
                If ((From x In outerExpressionOperatorsThatWillBeAppliedToOperand Where x = GLLinkExpressionTreeNode.OperatorTypes.MINUS Select x).Count + If(n.OperatorType = GLLinkExpressionTreeNode.OperatorTypes.MINUS, 1, 0)) Mod 2 <> 0 Then
                    ' An odd number of minuses across the enclosing groups and this operand flips
                    ' its sign. E.g. in 100-(200-300), 200 sees one minus and is negated, while
                    ' 300 sees two and is not.
                    va.SetDrilldownNegate(True)
                End If

                'finally, add this node to the current collection of nodes
                nodes.Add(n)
            ElseIf TypeOf tokens(i) Is CRB And blnNestedExpression = False Then
                'We are at a point where this is the termination of an expression that spans the entire Gllink or a sub expression that does not have any brackets
                'all we are to do in this instance is return as are done processing.
                Exit For
            End If
        Next

        If outerExpressionOperatorsThatWillBeAppliedToOperand.Count > 0 Then
            outerExpressionOperatorsThatWillBeAppliedToOperand.RemoveAt(outerExpressionOperatorsThatWillBeAppliedToOperand.Count - 1)
        End If
        Return intPos
    End Function

    ''' <summary>
    ''' Replaces tokens with a list from which brackets that change nothing are removed. Brackets
    ''' must already be balanced. E.g. ((100)) loses its inner pair to the (acc) rule and its outer
    ''' pair to the whole-expression rule in one pass.
    ''' </summary>
    Private Sub StripUnecessaryBrackets(ByRef tokens As List(Of IToken))
        Dim strippedtokens As New List(Of IToken)

        For i = 0 To tokens.Count - 1
            'scan for ( --> acc --> ) pattern
            If i + 2 < tokens.Count AndAlso TypeOf tokens(i) Is ORB AndAlso TypeOf tokens(i + 1) Is AccLinkBase AndAlso TypeOf tokens(i + 2) Is CRB Then
                'found (acc) pattern
                strippedtokens.Add(tokens(i + 1))
                'now advance i past the ( acc and )
                i += 2
            Else
                strippedtokens.Add(tokens(i))
            End If
        Next

        'So by now we wont have removed all necessary brackets, because we have yet to handled expressions where the start and end bracket are around the entire expression
        'or when other brackets is supersetting the entire expression inside it.
        'so check for if the entire expression is surrounded by () and if so, strip them
        If strippedtokens.Count > 1 AndAlso TypeOf strippedtokens(0) Is ORB AndAlso TypeOf strippedtokens(strippedtokens.Count - 1) Is CRB AndAlso OuterBracketsEncloseAll(strippedtokens) Then
            ' Count - 1 is read after the first removal, so it still addresses the closing
            ' bracket.
            strippedtokens.RemoveAt(0)
            strippedtokens.RemoveAt(strippedtokens.Count - 1)
        End If

        'ok so recall we only stripped out brackets where ( is followed by acc followed by )
        'however there is potential now to be some further opportunity to strip out brackets 
        'e.g 100+(200+(300)), >>  100 + 200 + 300 <<

        'so let's recurse call upon ourselves make sure we do not recurse infintely, if the stripped tokens count is the same as before.
        If strippedtokens.Count < tokens.Count Then
            ' Each recursion needs a strictly shorter list, so the depth is bounded by the token
            ' count and a pass that removes nothing ends it.
            StripUnecessaryBrackets(strippedtokens)
        End If

        'assign these stripped tokens back to the original tokens
        tokens = strippedtokens
    End Sub

    ''' <summary>
    ''' True only when the opening bracket at index 0 stays open until the last token, i.e. the
    ''' depth never falls to zero before it. E.g. (100+200)-(300+400) falls to zero at the first )
    ''' and gives False. The last token is not visited, since it is the closing bracket being
    ''' tested.
    ''' </summary>
    Private Function OuterBracketsEncloseAll(ByVal tokens As List(Of IToken)) As Boolean
        'the first bracket must only be closed by the last token
        Dim depth As Integer = 0
        For i = 0 To tokens.Count - 2
            If TypeOf tokens(i) Is ORB Then
                depth += 1
            ElseIf TypeOf tokens(i) Is CRB Then
                depth -= 1
            End If
            If depth = 0 Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' A [SET] token left after scanning was not directly followed by an opening bracket, so the
    ''' scanner could not fold it into an AccSet.
    ''' </summary>
    Private Function AccountSetsValid(ByVal tokens As List(Of IToken)) As Boolean
        For Each t As IToken In tokens
            If TypeOf t Is [SET] Then
                mintParseErrorPosition = t.TokenStartPosition
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reports the start of the first InvalidChars token.
    ''' </summary>
    Private Function CharsValid(ByVal tokens As List(Of IToken)) As Boolean
        For Each t As IToken In tokens
            If TypeOf t Is InvalidChars Then
                mintParseErrorPosition = t.TokenStartPosition
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Rejects these adjacent pairs: operand operand, + +, - +, ) operand, operand ( and ) (.
    ''' Commas are PLUS by now, so 100,,200 fails as + +. The position reported is that of the first
    ''' token of the pair.
    ''' </summary>
    Private Function MathExpressionValid(ByVal tokens As List(Of IToken)) As Boolean
        Dim i As Integer
        For i = 0 To tokens.Count - 1
            'if we find any token immdiately followed bu another token which is a AccLinkBase, then the math expression is invalid
            If i + 1 < tokens.Count AndAlso TypeOf tokens(i) Is AccLinkBase AndAlso TypeOf tokens(i + 1) Is AccLinkBase Then
                mintParseErrorPosition = tokens(i).TokenStartPosition
                Return False
            ElseIf i + 1 < tokens.Count AndAlso TypeOf tokens(i) Is PLUS AndAlso TypeOf tokens(i + 1) Is PLUS Then
                mintParseErrorPosition = tokens(i).TokenStartPosition
                Return False
            ElseIf i + 1 < tokens.Count AndAlso TypeOf tokens(i) Is MINUS AndAlso TypeOf tokens(i + 1) Is PLUS Then
                mintParseErrorPosition = tokens(i).TokenStartPosition
                Return False
            ElseIf i + 1 < tokens.Count AndAlso TypeOf tokens(i) Is CRB AndAlso TypeOf tokens(i + 1) Is AccLinkBase Then
                mintParseErrorPosition = tokens(i).TokenStartPosition
                Return False
            ElseIf i + 1 < tokens.Count AndAlso TypeOf tokens(i) Is AccLinkBase AndAlso TypeOf tokens(i + 1) Is ORB Then
                mintParseErrorPosition = tokens(i).TokenStartPosition
                Return False
            ElseIf i + 1 < tokens.Count AndAlso TypeOf tokens(i) Is CRB AndAlso TypeOf tokens(i + 1) Is ORB Then
                mintParseErrorPosition = tokens(i).TokenStartPosition
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Any separator the scanner could not merge into an AccRange is checked here. E.g. in 100 TO
    ''' 200 TO 300 the second TO follows an AccRange, not an account number.
    ''' </summary>
    Private Function AccRangesValid(ByVal tokens As List(Of IToken)) As Boolean
        Dim i As Integer

        For i = 0 To tokens.Count - 1
            If TypeOf tokens(i) Is AccRangeSeparator Then
                'they must have an token prior and token after them, and those tokens must be of type FullOrPartAccNumber
                If (i = 0 OrElse i = tokens.Count - 1) Then
                    mintParseErrorPosition = tokens(i).TokenStartPosition
                    Return False
                ElseIf TypeOf tokens(i - 1) IsNot AccNrFullOrPartial Then
                    mintParseErrorPosition = tokens(i).TokenStartPosition
                    Return False
                ElseIf TypeOf tokens(i + 1) IsNot AccNrFullOrPartial Then
                    mintParseErrorPosition = tokens(i).TokenStartPosition
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' A running count catches a ) with no earlier (, e.g. )100( fails at index 0 although the
    ''' totals match. After the loop the totals must be equal.
    ''' </summary>
    Private Function BracketsValid(ByVal tokens As List(Of IToken)) As Boolean
        Dim obrb As Integer = 0
        Dim cbrb As Integer = 0
        Dim intUnclosedOrbPosition As Integer = 0

        For Each token In tokens
            If TypeOf token Is ORB Then
                obrb += 1
                If obrb - cbrb = 1 Then
                    intUnclosedOrbPosition = token.TokenStartPosition
                End If
            End If

            If TypeOf token Is CRB Then
                cbrb += 1
            End If

            If cbrb > obrb Then
                mintParseErrorPosition = token.TokenStartPosition
                Return False
            End If
        Next

        If obrb = cbrb Then
            Return True
        Else
            mintParseErrorPosition = intUnclosedOrbPosition
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each PLUS keeps the comma's positions and its "," text, so later error positions still point
    ''' at the comma. Returns a new list.
    ''' </summary>
    Private Function ReplaceCOMMAWithPLUS(ByVal tokens As List(Of IToken)) As List(Of IToken)
        Dim alteredtokens As New List(Of IToken)
        For Each token In tokens
            If TypeOf token Is COMMA Then
                Dim plustoken As New PLUS(token.TokenStartPosition, token.TokenEndPosition, token.TokenString)
                alteredtokens.Add(plustoken)
            Else
                alteredtokens.Add(token)
            End If
        Next
        Return alteredtokens
    End Function

    Private Function StripSpaces(ByVal tokens As List(Of IToken)) As List(Of IToken)
        Dim alteredtokens As New List(Of IToken)
        For Each token In tokens
            If TypeOf token Is Spaces = False Then
                alteredtokens.Add(token)
            End If
        Next
        Return alteredtokens
    End Function

End Class
