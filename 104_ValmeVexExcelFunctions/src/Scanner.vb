Option Explicit On

Option Strict On
''' <summary>
''' Turns a GL link into tokens in three passes. The first matches characters, the second folds
''' number, separator, number into AccRange, and the third folds SET(...) into AccSet.
''' </summary>
Friend Class Scanner
    Public Function Scan(ByVal GLLink As String) As List(Of IToken)
        Dim scannedtokens As New List(Of IToken)
        Dim chars() As Char = If(GLLink, "").ToCharArray
        Dim token As IToken
        Dim toadvance As Integer = 0

        ' Empty text yields an empty list.
        If String.IsNullOrEmpty(GLLink) Then
            Return scannedtokens
        End If

        For i = 0 To chars.Length - 1
            'GetIfMatch tries every token type, in order, on the characters starting at position i and returns the first match.
            'The matching token reports in toadvance how many characters it covers, so that those characters
            'are skipped and not matched again as the start of another token.
            token = Tokens.GetIfMatch(i, chars, toadvance)
            If Not token Is Nothing Then
                scannedtokens.Add(token)
            End If
            'skip all the characters we have already determined are part of the match
            i += toadvance - 1
        Next

        'Now specialised token creation for AccRange
        'we match any instance of consecutive tokens of type AccNrFullOrPartial, AccRangeSeperator, AccNrFullOrPartial and
        'replace those three sequntial tokens with AccRange tokens
        Dim tokensWithRanges As New List(Of IToken)
        For i = 0 To scannedtokens.Count - 1
            If i + 2 < scannedtokens.Count AndAlso TypeOf scannedtokens(i) Is AccNrFullOrPartial AndAlso TypeOf scannedtokens(i + 1) Is AccRangeSeparator AndAlso TypeOf scannedtokens(i + 2) Is AccNrFullOrPartial Then
                ' E.g. 100 TO 200 becomes one AccRange with the text "100 TO 200" and the from and
                ' to accounts 100 and 200.
                Dim rangetoken As New AccRange(scannedtokens(i).TokenStartPosition, scannedtokens(i + 2).TokenEndPosition, scannedtokens(i).TokenString + scannedtokens(i + 1).TokenString + scannedtokens(i + 2).TokenString, scannedtokens(i).TokenString, scannedtokens(i + 2).TokenString)
                tokensWithRanges.Add(rangetoken)
                ' Together with Next this moves past all three merged tokens.
                i += 2
            Else
                tokensWithRanges.Add(scannedtokens(i))
            End If
        Next

        scannedtokens = tokensWithRanges

        Dim tokensWithSets As New List(Of IToken)
        'Note THis code bloc is very very similar to AccRange above
        'but accset does not support forced inline replacement in a list
        For i = 0 To scannedtokens.Count - 1
            ' A SET directly followed by ( becomes one AccSet. A [SET] without a following ( is
            ' copied through unchanged, and Parser later reports it as InvalidSET.
            If TypeOf scannedtokens(i) Is [SET] AndAlso i + 1 < scannedtokens.Count AndAlso TypeOf scannedtokens(i + 1) Is ORB Then
                Dim name As String = ""
                Dim numberofoutstanding = 0
                Dim numberofCRBs As Integer = 0
                Dim tokenStart As IToken = scannedtokens(i)
                Dim tokenEnd As IToken = Nothing
                Dim Success As Boolean = False
                Dim skipleapon As Integer = 2
                For ii = i + 2 To scannedtokens.Count - 1
                    If TypeOf scannedtokens(ii) Is CRB Then
                        ' The set closes at the first ) that outnumbers the ( seen inside it, so
                        ' nested brackets stay in the name. E.g. SET(A(1)) gives the name A(1).
                        If numberofCRBs + 1 > numberofoutstanding Then
                            tokenEnd = scannedtokens(ii)
                            Success = True
                            skipleapon += 1
                            Exit For
                        Else
                            name += scannedtokens(ii).TokenString
                            skipleapon += 1
                            numberofCRBs += 1
                        End If
                    Else
                        skipleapon += 1
                        name += scannedtokens(ii).TokenString
                        If TypeOf scannedtokens(ii) Is ORB Then
                            numberofoutstanding += 1
                        End If
                    End If
                Next

                If Success Then
                    ' The token text is cut from the raw characters, so it is the input exactly as
                    ' typed from the SET token to the closing bracket.
                    Dim settoken As New AccSet(tokenStart.TokenStartPosition, tokenEnd.TokenEndPosition, New String(chars, tokenStart.TokenStartPosition, tokenEnd.TokenEndPosition - tokenStart.TokenStartPosition + 1), name)
                    tokensWithSets.Add(settoken)

                    ' skipleapon counts SET, the opening bracket, the inner tokens and the closing
                    ' bracket. With Next this moves past all of them.
                    i += skipleapon - 1
                Else
                    tokensWithSets.Add(scannedtokens(i))
                End If
            Else
                tokensWithSets.Add(scannedtokens(i))
            End If
        Next

        scannedtokens = tokensWithSets

        Return scannedtokens
    End Function
End Class
