' Replaces every delimited string literal in an expression with a unique placeholder token, and
' can later put the literals back. The constructor runs the tokenization once. ExpressionTokenized
' then holds the rewritten text, and TokenActualValueMap holds each token with the literal it
' replaced, delimiters included. The indexer looks up a token by its literal.
' GetUntokenizedExpressionFromExpressionUsingCurrentTokens reverses the substitution on any text
' that uses those tokens.
Imports System.Collections.Generic
Imports VB = Microsoft.VisualBasic


Public Class StringTokenizer
    Private mstrExpression As String
    Private mstrExpressionTokenized As String
    Private mlstTokenValueMap As List(Of TokenActualValuePair)
    Private mstrStringDelimiter As String
    Private mstrStringEscapeSequence As String

    ''' <summary>
    ''' A null or empty expression skips tokenization, so ExpressionTokenized stays Nothing and the
    ''' map stays empty.
    ''' </summary>
    Public Sub New(ByVal expressionToTokenize As String, ByVal StringDelimiter As String, ByVal StringEscapeSequence As String)
        mlstTokenValueMap = New List(Of TokenActualValuePair)()
        mstrExpression = expressionToTokenize
        mstrStringDelimiter = StringDelimiter
        mstrStringEscapeSequence = StringEscapeSequence
        If Not String.IsNullOrEmpty(expressionToTokenize) Then
            TokenizeExpressionStrings()
        End If
    End Sub

    Public ReadOnly Property TokenActualValueMap() As List(Of TokenActualValuePair)
        Get
            Return mlstTokenValueMap
        End Get
    End Property


    ''' <summary>
    ''' Default property: returns the token of the first pair whose literal equals the operand
    ''' exactly (case-sensitive, delimiters included), or an empty string when none matches.
    ''' </summary>
    Default Public ReadOnly Property TokenForOperand(ByVal operand As String) As String

        Get

            For Each kvp As TokenActualValuePair In mlstTokenValueMap
                If (kvp.ActualValue = operand) Then
                    Return kvp.Token
                End If
            Next

            Return ""

        End Get

    End Property


    Public ReadOnly Property ExpressionTokenized() As String
        Get
            Return mstrExpressionTokenized
        End Get
    End Property


    Public Function GetUntokenizedExpressionFromExpressionUsingCurrentTokens(ByVal expressionUsingCurrentTokens As String) As String

        Dim strExpressionWithNoTokens As String = expressionUsingCurrentTokens

        If (mlstTokenValueMap.Count >= 1) Then


            Dim index As Long

            ' Restores literals from the newest token back to the first, replacing every
            ' case-sensitive occurrence of each token.
            For index = (mlstTokenValueMap.Count - 1) To 0 Step -1

                Dim tvpTokenValuePair As TokenActualValuePair = mlstTokenValueMap.Item(index)

                strExpressionWithNoTokens = strExpressionWithNoTokens.Replace(tvpTokenValuePair.Token, tvpTokenValuePair.ActualValue)

            Next

        End If

        Return strExpressionWithNoTokens

    End Function


    Private Sub TokenizeExpressionStrings()


        Dim strExpression As String = mstrExpression
        Dim index As Long

        Dim blnDontStopLooping As Boolean = False
        Dim intTokenCount As Integer = 1
        Dim strCurrentToken As String = ""
        Dim strTokenThatWasAssignedToString As String = ""

        Dim blnContinuedStringIdentified As Boolean = False
        Dim cursorString As String = ""

        mstrExpressionTokenized = mstrExpression

        ' Each pass rebuilds mstrExpressionTokenized from the previous result. Any pass that
        ' creates a token forces another pass, so the loop ends after a pass that finds no
        ' complete literal.
        Do While (blnDontStopLooping = False)

            strExpression = mstrExpressionTokenized
            mstrExpressionTokenized = ""
            blnDontStopLooping = True

            For index = 0 To (strExpression.Length - 1)
                cursorString = strExpression.Chars(index)
                If (blnContinuedStringIdentified) Then

                    ' *** CHECK: are we at an escape sequence?
                    If (((mstrStringEscapeSequence.Length + index) > strExpression.Length) _
                        OrElse String.Compare(strExpression.Substring(index, mstrStringEscapeSequence.Length), mstrStringEscapeSequence) <> 0) Then

                        ' *** if no escape sequence, append the character
                        strCurrentToken = strCurrentToken & cursorString
                        ' The escape check runs before this delimiter test, so a delimiter that
                        ' begins an escape sequence (for example a doubled delimiter used as the
                        ' escape) stays inside the literal instead of closing it.
                        If (String.Compare(cursorString, mstrStringDelimiter) = 0) Then

                            blnContinuedStringIdentified = False
                            strTokenThatWasAssignedToString = ""


                            ' A token is « and » around intTokenCount+5 Ø characters. With
                            ' delimiter " the literals in a = "x" & "y" become «ØØØØØØ» and
                            ' «ØØØØØØØ». The differing lengths plus the closing » keep any token
                            ' from appearing inside another.
                            For strTokenIndex As Integer = 1 To (intTokenCount + 5)

                                strTokenThatWasAssignedToString = strTokenThatWasAssignedToString & "Ø"

                            Next

                            strTokenThatWasAssignedToString = "«" & strTokenThatWasAssignedToString & "»"

                            intTokenCount = intTokenCount + 1

                            blnDontStopLooping = False
                            mlstTokenValueMap.Add(New TokenActualValuePair() With {.Token = strTokenThatWasAssignedToString, .ActualValue = strCurrentToken})

                            mstrExpressionTokenized = mstrExpressionTokenized & strTokenThatWasAssignedToString

                        End If
                    Else
                        ' *** append the escape sequence, skip reading the escape sequence
                        strCurrentToken = strCurrentToken & mstrStringEscapeSequence
                        ' Skips the rest of the escape sequence; the For loop's own step moves
                        ' past its first character.
                        index = index + (mstrStringEscapeSequence.Length - 1)

                    End If
                Else
                    ' *** Look for string delimiter
                    If (String.Compare(cursorString, mstrStringDelimiter) = 0) Then

                        ' An opening delimiter starts a new literal that includes the delimiter
                        ' itself. Nothing is written to the output until the literal closes.
                        blnContinuedStringIdentified = True
                        strCurrentToken = cursorString

                    Else
                        mstrExpressionTokenized = mstrExpressionTokenized & cursorString

                    End If

                End If

            Next

            ' A literal still open at the end of the text is written back unchanged and gets no
            ' token.
            If (blnContinuedStringIdentified) Then
                mstrExpressionTokenized = mstrExpressionTokenized & strCurrentToken
                blnContinuedStringIdentified = False
            End If

        Loop


    End Sub


End Class
