''' <summary>
''' Matches account-number strings against patterns in three ways: a case-sensitive or
''' case-insensitive prefix match in which '?' stands for any single character, and an inclusive
''' range test that turns account text into one unsigned number before comparing it. All state is a
''' set of shared character lookup tables. The shared constructor fills them once, before any shared
''' member runs, and afterwards they are only read. The prefix matcher compares letter ranks so that
''' 'a' and 'A' count as equal, while the range test uses the case-folded ASCII table to rewrite
''' letters as digit pairs. There is no instance state, so the public constructor does nothing.
''' </summary>
Friend Class AccountMatcher
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Shared field initializers run before this body, so every dictionary already exists when
    ''' LoadHashes fills it. Dictionary.Add throws on a duplicate key, so the tables must be loaded
    ''' exactly once, which running them from the shared constructor ensures.
    ''' </summary>
    Shared Sub New()
        LoadHashes()
    End Sub
    Private Shared Sub LoadHashes()
        ' Maps each digit character to its ASCII code, e.g. '7' to 55.
        _numericcharshash.Add("0", 48)
        _numericcharshash.Add("1", 49)
        _numericcharshash.Add("2", 50)
        _numericcharshash.Add("3", 51)
        _numericcharshash.Add("4", 52)
        _numericcharshash.Add("5", 53)
        _numericcharshash.Add("6", 54)
        _numericcharshash.Add("7", 55)
        _numericcharshash.Add("8", 56)
        _numericcharshash.Add("9", 57)

        ' Gives the digits ranks 0 to 9. These ranks, together with the case-insensitive letter
        ' ranks, are copied into the alphanumeric table used for membership tests.
        _numericcharsrankhash.Add("0", 0)
        _numericcharsrankhash.Add("1", 1)
        _numericcharsrankhash.Add("2", 2)
        _numericcharsrankhash.Add("3", 3)
        _numericcharsrankhash.Add("4", 4)
        _numericcharsrankhash.Add("5", 5)
        _numericcharsrankhash.Add("6", 6)
        _numericcharsrankhash.Add("7", 7)
        _numericcharsrankhash.Add("8", 8)
        _numericcharsrankhash.Add("9", 9)

        _bigalphabethash.Add("A", 65)
        _bigalphabethash.Add("B", 66)
        _bigalphabethash.Add("C", 67)
        _bigalphabethash.Add("D", 68)
        _bigalphabethash.Add("E", 69)
        _bigalphabethash.Add("F", 70)
        _bigalphabethash.Add("G", 71)
        _bigalphabethash.Add("H", 72)
        _bigalphabethash.Add("I", 73)
        _bigalphabethash.Add("J", 74)
        _bigalphabethash.Add("K", 75)
        _bigalphabethash.Add("L", 76)
        _bigalphabethash.Add("M", 77)
        _bigalphabethash.Add("N", 78)
        _bigalphabethash.Add("O", 79)
        _bigalphabethash.Add("P", 80)
        _bigalphabethash.Add("Q", 81)
        _bigalphabethash.Add("R", 82)
        _bigalphabethash.Add("S", 83)
        _bigalphabethash.Add("T", 84)
        _bigalphabethash.Add("U", 85)
        _bigalphabethash.Add("V", 86)
        _bigalphabethash.Add("W", 87)
        _bigalphabethash.Add("X", 88)
        _bigalphabethash.Add("Y", 89)
        _bigalphabethash.Add("Z", 90)

        _bigalphabetrankhash.Add("A", 36)
        _bigalphabetrankhash.Add("B", 37)
        _bigalphabetrankhash.Add("C", 38)
        _bigalphabetrankhash.Add("D", 39)
        _bigalphabetrankhash.Add("E", 40)
        _bigalphabetrankhash.Add("F", 41)
        _bigalphabetrankhash.Add("G", 42)
        _bigalphabetrankhash.Add("H", 43)
        _bigalphabetrankhash.Add("I", 44)
        _bigalphabetrankhash.Add("J", 45)
        _bigalphabetrankhash.Add("K", 46)
        _bigalphabetrankhash.Add("L", 47)
        _bigalphabetrankhash.Add("M", 48)
        _bigalphabetrankhash.Add("N", 50)
        _bigalphabetrankhash.Add("O", 51)
        _bigalphabetrankhash.Add("P", 52)
        _bigalphabetrankhash.Add("Q", 53)
        _bigalphabetrankhash.Add("R", 54)
        _bigalphabetrankhash.Add("S", 55)
        _bigalphabetrankhash.Add("T", 56)
        _bigalphabetrankhash.Add("U", 57)
        _bigalphabetrankhash.Add("V", 58)
        _bigalphabetrankhash.Add("W", 59)
        _bigalphabetrankhash.Add("X", 60)
        _bigalphabetrankhash.Add("Y", 61)
        _bigalphabetrankhash.Add("Z", 62)

        _smallalphabethash.Add("a", 97)
        _smallalphabethash.Add("b", 98)
        _smallalphabethash.Add("c", 99)
        _smallalphabethash.Add("d", 100)
        _smallalphabethash.Add("e", 101)
        _smallalphabethash.Add("f", 102)
        _smallalphabethash.Add("g", 103)
        _smallalphabethash.Add("h", 104)
        _smallalphabethash.Add("i", 105)
        _smallalphabethash.Add("j", 106)
        _smallalphabethash.Add("k", 107)
        _smallalphabethash.Add("l", 108)
        _smallalphabethash.Add("m", 109)
        _smallalphabethash.Add("n", 110)
        _smallalphabethash.Add("o", 111)
        _smallalphabethash.Add("p", 112)
        _smallalphabethash.Add("q", 113)
        _smallalphabethash.Add("r", 114)
        _smallalphabethash.Add("s", 115)
        _smallalphabethash.Add("t", 116)
        _smallalphabethash.Add("u", 117)
        _smallalphabethash.Add("v", 118)
        _smallalphabethash.Add("w", 119)
        _smallalphabethash.Add("x", 120)
        _smallalphabethash.Add("y", 121)
        _smallalphabethash.Add("z", 122)

        _smallalphabetrankhash.Add("a", 10)
        _smallalphabetrankhash.Add("b", 11)
        _smallalphabetrankhash.Add("c", 12)
        _smallalphabetrankhash.Add("d", 13)
        _smallalphabetrankhash.Add("e", 14)
        _smallalphabetrankhash.Add("f", 15)
        _smallalphabetrankhash.Add("g", 16)
        _smallalphabetrankhash.Add("h", 17)
        _smallalphabetrankhash.Add("i", 18)
        _smallalphabetrankhash.Add("j", 19)
        _smallalphabetrankhash.Add("k", 20)
        _smallalphabetrankhash.Add("l", 21)
        _smallalphabetrankhash.Add("m", 22)
        _smallalphabetrankhash.Add("n", 23)
        _smallalphabetrankhash.Add("o", 24)
        _smallalphabetrankhash.Add("p", 25)
        _smallalphabetrankhash.Add("q", 26)
        _smallalphabetrankhash.Add("r", 27)
        _smallalphabetrankhash.Add("s", 28)
        _smallalphabetrankhash.Add("t", 29)
        _smallalphabetrankhash.Add("u", 30)
        _smallalphabetrankhash.Add("v", 31)
        _smallalphabetrankhash.Add("w", 32)
        _smallalphabetrankhash.Add("x", 33)
        _smallalphabetrankhash.Add("y", 34)
        _smallalphabetrankhash.Add("z", 35)

        ' Both cases of a letter get the same rank (A and a are 0, Z and z are 25). Comparing
        ' ranks is how StartsWithPatternCaseInsensitive ignores case. IsAlpha tests membership in
        ' this table, and its 52 keys drive the letter replacement in the range test.
        _caseinsensitivealphabetrankhash.Add("A", 0)
        _caseinsensitivealphabetrankhash.Add("B", 1)
        _caseinsensitivealphabetrankhash.Add("C", 2)
        _caseinsensitivealphabetrankhash.Add("D", 3)
        _caseinsensitivealphabetrankhash.Add("E", 4)
        _caseinsensitivealphabetrankhash.Add("F", 5)
        _caseinsensitivealphabetrankhash.Add("G", 6)
        _caseinsensitivealphabetrankhash.Add("H", 7)
        _caseinsensitivealphabetrankhash.Add("I", 8)
        _caseinsensitivealphabetrankhash.Add("J", 9)
        _caseinsensitivealphabetrankhash.Add("K", 10)
        _caseinsensitivealphabetrankhash.Add("L", 11)
        _caseinsensitivealphabetrankhash.Add("M", 12)
        _caseinsensitivealphabetrankhash.Add("N", 13)
        _caseinsensitivealphabetrankhash.Add("O", 14)
        _caseinsensitivealphabetrankhash.Add("P", 15)
        _caseinsensitivealphabetrankhash.Add("Q", 16)
        _caseinsensitivealphabetrankhash.Add("R", 17)
        _caseinsensitivealphabetrankhash.Add("S", 18)
        _caseinsensitivealphabetrankhash.Add("T", 19)
        _caseinsensitivealphabetrankhash.Add("U", 20)
        _caseinsensitivealphabetrankhash.Add("V", 21)
        _caseinsensitivealphabetrankhash.Add("W", 22)
        _caseinsensitivealphabetrankhash.Add("X", 23)
        _caseinsensitivealphabetrankhash.Add("Y", 24)
        _caseinsensitivealphabetrankhash.Add("Z", 25)

        _caseinsensitivealphabetrankhash.Add("a", 0)
        _caseinsensitivealphabetrankhash.Add("b", 1)
        _caseinsensitivealphabetrankhash.Add("c", 2)
        _caseinsensitivealphabetrankhash.Add("d", 3)
        _caseinsensitivealphabetrankhash.Add("e", 4)
        _caseinsensitivealphabetrankhash.Add("f", 5)
        _caseinsensitivealphabetrankhash.Add("g", 6)
        _caseinsensitivealphabetrankhash.Add("h", 7)
        _caseinsensitivealphabetrankhash.Add("i", 8)
        _caseinsensitivealphabetrankhash.Add("j", 9)
        _caseinsensitivealphabetrankhash.Add("k", 10)
        _caseinsensitivealphabetrankhash.Add("l", 11)
        _caseinsensitivealphabetrankhash.Add("m", 12)
        _caseinsensitivealphabetrankhash.Add("n", 13)
        _caseinsensitivealphabetrankhash.Add("o", 14)
        _caseinsensitivealphabetrankhash.Add("p", 15)
        _caseinsensitivealphabetrankhash.Add("q", 16)
        _caseinsensitivealphabetrankhash.Add("r", 17)
        _caseinsensitivealphabetrankhash.Add("s", 18)
        _caseinsensitivealphabetrankhash.Add("t", 19)
        _caseinsensitivealphabetrankhash.Add("u", 20)
        _caseinsensitivealphabetrankhash.Add("v", 21)
        _caseinsensitivealphabetrankhash.Add("w", 22)
        _caseinsensitivealphabetrankhash.Add("x", 23)
        _caseinsensitivealphabetrankhash.Add("y", 24)
        _caseinsensitivealphabetrankhash.Add("z", 25)

        ' Merges digits and letters into one table whose values overlap, since both '0' and 'a'
        ' have rank 0. The shown code only asks whether a character is a key, so the overlap does
        ' not affect it. Any character outside these 62 keys, '?' included, counts as
        ' non-alphanumeric.
        For Each kvp In _numericcharsrankhash
            _alphanumericcharscaseinsensitiverankhash.Add(kvp.Key, kvp.Value)
        Next

        For Each kvp In _caseinsensitivealphabetrankhash
            _alphanumericcharscaseinsensitiverankhash.Add(kvp.Key, kvp.Value)
        Next
        ' Collects every character code from 1 to 255 that is not an ASCII digit or letter, keyed
        ' by the character with its code as the value. Codes 128 to 255 become the characters with
        ' those code points.
        For i As Integer = 1 To 255
            If Not ((i >= 48 And i <= 57) Or (i >= 65 And i <= 90) Or (i >= 97 And i <= 122)) Then
                _nonalphnumericcharshash.Add(Convert.ToChar(i), i)
            End If

        Next

        ' Maps each code from 1 to 255 to itself, except lowercase a to z, which fold to the
        ' uppercase code, e.g. 'a' (97) to 65 and 'z' (122) to 90. The range test relies on every
        ' letter mapping to a two-digit number.
        For i As Integer = 1 To 255
            If i >= 97 And i <= 122 Then
                _asciicharscaseinsensitivehash.Add(Convert.ToChar(i), i - 32)
            Else
                'Default ascii value
                _asciicharscaseinsensitivehash.Add(Convert.ToChar(i), i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True when tocheck is at least as long as pattern and every pattern position either
    ''' is '?' or equals tocheck at the same index, with letters matching regardless of case.
    ''' Characters past the pattern's length are ignored, so an empty pattern matches any string,
    ''' while a tocheck shorter than the pattern fails at once. Example: tocheck "4000-abc" with
    ''' pattern "4?00-A" passes, because '?' skips index 1 and 'a' and 'A' share rank 0. A Nothing
    ''' argument throws on .Length.
    ''' </summary>
    Public Shared Function StartsWithPatternCaseInsensitive(tocheck As String, pattern As String) As Boolean
        Dim fit As Boolean = False
        Dim tocheckLength As Long = tocheck.Length
        Dim patternlength As Long = pattern.Length
        ' The result becomes True only when the length test passes. Each mismatch then clears it
        ' and leaves the loop.
        If tocheckLength >= patternlength Then
            fit = True
            For i As Integer = 0 To CType(patternlength - 1, Integer)
                If pattern(i) <> "?"(0) Then
                    If pattern(i) <> tocheck(i) Then
                        ' Unequal characters still match when both are letters of the same rank,
                        ' which happens only for the two cases of one letter. A mismatch between
                        ' digits or punctuation, or between a letter and a non-letter, fails.
                        If _caseinsensitivealphabetrankhash.ContainsKey(pattern(i)) AndAlso _caseinsensitivealphabetrankhash.ContainsKey(tocheck(i)) Then
                            If _caseinsensitivealphabetrankhash(pattern(i)) = _caseinsensitivealphabetrankhash(tocheck(i)) Then
                                Continue For
                            Else
                                fit = False
                                Exit For
                            End If
                        Else
                            fit = False
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        Return fit
    End Function

    ''' <summary>
    ''' Uses the same prefix rule as the case-insensitive version, except that any differing
    ''' character fails unless the pattern has '?' there, so "a" does not match "A".
    ''' </summary>
    Public Shared Function StartsWithPatternCaseSensitive(tocheck As String, pattern As String) As Boolean
        Dim fit As Boolean = False
        Dim tocheckLength As Long = tocheck.Length
        Dim patternlength As Long = pattern.Length
        If tocheckLength >= patternlength Then
            fit = True
            For i As Integer = 0 To CType(patternlength - 1, Integer)
                If pattern(i) <> "?"(0) Then
                    If pattern(i) <> tocheck(i) Then
                        fit = False
                        Exit For
                    End If
                End If
            Next
        End If
        Return fit
    End Function

    Private Shared Function IsWildCard(check As Char) As Boolean
        Return check = "?"(0)
    End Function

    Private Shared Function IsAlpha(check As Char) As Boolean
        Return _caseinsensitivealphabetrankhash.ContainsKey(check)
    End Function

    Private Shared Function IsDigit(check As Char) As Boolean
        Return _numericcharsrankhash.ContainsKey(check)
    End Function

    ''' <summary>
    ''' Returns True for '?' as well, since the wildcard is not a key of the alphanumeric table.
    ''' IsNonAlphaNumericAndNotWildCard below excludes it.
    ''' </summary>
    Private Shared Function IsNonAlphaNumeric(check As Char) As Boolean
        Return Not _alphanumericcharscaseinsensitiverankhash.ContainsKey(check)
    End Function

    Private Shared Function IsNonAlphaNumericAndNotWildCard(check As Char) As Boolean
        Return Not _alphanumericcharscaseinsensitiverankhash.ContainsKey(check) AndAlso check <> "?"(0)
    End Function

    Private Shared Function IsAlphaNumericOrWildCard(check As Char) As Boolean
        Return _alphanumericcharscaseinsensitiverankhash.ContainsKey(check) OrElse check = "?"(0)
    End Function

    ''' <summary>
    ''' Tests whether the leading part of tocheck falls inclusively between fromPattern and
    ''' toPattern by turning all three into unsigned integers. The raw patterns must have equal
    ''' length, and tocheck must be at least that long. Each '?' becomes '0' in the lower bound and
    ''' '9' in the upper, dashes are dropped, and each letter becomes its two-digit uppercase code.
    ''' tocheck is then cut to the length of the converted upper bound before parsing. Example: from
    ''' "4100", to "41??" and tocheck "4150-10" give 4100, 4199 and "415010" cut to 4150, so the
    ''' result is True.
    ''' </summary>
    Public Shared Function StartsWithRangePatternCaseInsensitive(tocheck As String, fromPattern As String, toPattern As String) As Boolean
        Dim result As Boolean = False
        Dim tocheckLength As Integer = tocheck.Length
        Dim frompatternlength As Integer = fromPattern.Length
        Dim topatternlength As Integer = toPattern.Length
        ' These lengths are measured on the raw strings, before dashes are removed or letters are
        ' widened to two digits.
        If topatternlength = frompatternlength And tocheckLength >= topatternlength Then
            Dim local_tocheck As String = tocheck
            Dim local_frompattern As String = fromPattern
            Dim local_topattern As String = toPattern


            ' Filling wildcards with the smallest and the largest digit makes the bounds span
            ' every value those positions can take.
            local_frompattern = local_frompattern.Replace("?", "0")
            local_frompattern = local_frompattern.Replace("-", "")

            local_topattern = local_topattern.Replace("?", "9")
            local_topattern = local_topattern.Replace("-", "")

            local_tocheck = local_tocheck.Replace("-", "")

            ' Every replacement is made of digits, so later passes of this loop never rewrite an
            ' earlier replacement; e.g. "A1" becomes "651".
            For Each replacechar As Char In _caseinsensitivealphabetrankhash.Keys
                'each letter is replaced by its case insensitive ascii value, which is always two digits
                local_frompattern = local_frompattern.Replace(replacechar.ToString, _asciicharscaseinsensitivehash(replacechar).ToString)
                local_topattern = local_topattern.Replace(replacechar.ToString, _asciicharscaseinsensitivehash(replacechar).ToString)
                local_tocheck = local_tocheck.Replace(replacechar.ToString, _asciicharscaseinsensitivehash(replacechar).ToString)
            Next
            ' Letters widen the strings unevenly, so the converted upper bound can outgrow
            ' tocheck. For example, to "AB" becomes "6566" while tocheck "12-3" becomes "123";
            ' there is nothing to cut, and the result is False.
            If local_topattern.Length > local_tocheck.Length Then
                Return False
            Else

                'The length of topattern determines the length of characters to be compared.
                local_tocheck = local_tocheck.Substring(0, local_topattern.Length)
                Dim L_CheckValue As ULong = 0
                Dim F_CheckValue As ULong = 0
                Dim T_CheckValue As ULong = 0


                ' All three strings must parse as ULong, otherwise the result stays False. A
                ' string that still holds a non-digit character such as '.', or whose value
                ' exceeds the range of ULong, fails here. Empty patterns also reach this point as
                ' empty strings and fail, so they never match.
                If ULong.TryParse(local_tocheck, L_CheckValue) Then
                    If ULong.TryParse(local_frompattern, F_CheckValue) Then
                        If ULong.TryParse(local_topattern, T_CheckValue) Then
                            ' Both ends are inclusive, so a value equal to either bound matches.
                            If L_CheckValue >= F_CheckValue AndAlso L_CheckValue <= T_CheckValue Then
                                result = True
                            End If
                        End If
                    End If
                End If



            End If

        End If
        Return result
    End Function

    ''' <summary>
    ''' These lookup tables are shared by all callers. Only LoadHashes writes them, once, and
    ''' Dictionary supports concurrent reads as long as nothing writes.
    ''' </summary>
    Private Shared _numericcharshash As New Dictionary(Of Char, Integer)
    Private Shared _smallalphabethash As New Dictionary(Of Char, Integer)
    Private Shared _bigalphabethash As New Dictionary(Of Char, Integer)
    Private Shared _numericcharsrankhash As New Dictionary(Of Char, Integer)
    Private Shared _smallalphabetrankhash As New Dictionary(Of Char, Integer)
    Private Shared _bigalphabetrankhash As New Dictionary(Of Char, Integer)
    Private Shared _caseinsensitivealphabetrankhash As New Dictionary(Of Char, Integer)

    Private Shared _commoncharshash As New Dictionary(Of Char, Integer)
    Private Shared _nonalphnumericcharshash As New Dictionary(Of Char, Integer)
    Private Shared _asciicharshash As New Dictionary(Of Char, Integer)

    Private Shared _asciicharscaseinsensitivehash As New Dictionary(Of Char, Integer)
    Private Shared _alphanumericcharscaseinsensitiverankhash As New Dictionary(Of Char, Integer)

End Class
