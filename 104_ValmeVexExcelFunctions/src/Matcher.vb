' Tests a string against a pattern in which '?' stands for any one character. There are exact,
' prefix and range forms, and each has case-sensitive or case-insensitive variants. The
' constructor fills the character lookup tables once, and the matching methods below only read
' them, so one instance can serve many comparisons. Case folding in the prefix test works by
' looking letters up in a rank table, so only the ASCII letters A-Z and a-z fold. The range test
' turns each string into one decimal number and compares those numbers.
Option Explicit Off

Imports System
''' <summary>
''' Arguments are not checked: a Nothing tocheck throws in every public method except
''' IsLikeCaseInsensitive, because each of them reads its members.
''' </summary>
Class Matcher
    'This class implements sql wildcard specific character comparisions on the object of type String

    Private _numericcharshash As New Dictionary(Of Char, Integer) 'Hash table to check if a given char is numeric e.g. 0, 1 etc
    Private _smallalphabethash As New Dictionary(Of Char, Integer) 'Hash table to check if a given char is small alphabetic e.g. a b c
    Private _bigalphabethash As New Dictionary(Of Char, Integer) 'Hash table to check if a given char is big alphabetic e.g. A, B, C
    Private _numericcharsrankhash As New Dictionary(Of Char, Integer) 'Hash table to check if a given char is numeric e.g. 0, 1 etc
    Private _smallalphabetrankhash As New Dictionary(Of Char, Integer) 'Hash table to check if a given char is small alphabetic e.g. a b c
    Private _bigalphabetrankhash As New Dictionary(Of Char, Integer) 'Hash table to check if a given char is big alphabetic e.g. A B C
    ''' <summary>
    ''' Maps both cases of each ASCII letter to the same rank from 0 to 25, so two letters are the
    ''' same letter ignoring case exactly when their ranks are equal. Its keys also drive the
    ''' letter-to-code substitution in the range test.
    ''' </summary>
    Private _caseinsensitivealphabetrankhash As New Dictionary(Of Char, Integer)
    Private _commoncharshash As New Dictionary(Of Char, Integer) 'Hash table to check if a given char is a common char like - used 
    Private _nonalphnumericcharshash As New Dictionary(Of Char, Integer) 'Hash table to check if a given char is not alphanumeric 
    Private _asciicharshash As New Dictionary(Of Char, Integer)
    ''' <summary>
    ''' Maps each code from 1 to 255, as a Char, to a number: a to z give their upper-case code, and
    ''' every other char gives its own code.
    ''' </summary>
    Private _asciicharscaseinsensitivehash As New Dictionary(Of Char, Integer)
    ''' <summary>
    ''' Union of the digit ranks 0 to 9 and the letter ranks 0 to 25. The ranks overlap, so this
    ''' table is read only for key membership, that is, whether a char is an ASCII letter or digit.
    ''' </summary>
    Private _alphanumericcharscaseinsensitiverankhash As New Dictionary(Of Char, Integer)

    ''' <summary>
    ''' The tables are filled here before any match method can run, because those methods read them
    ''' without checks.
    ''' </summary>
    Public Sub New()
        LoadHashes()
    End Sub

    Private Sub LoadHashes()
        'Loading the numeric character hash with all the numbers
        _numericcharshash.Add("0", Asc("0"))
        _numericcharshash.Add("1", Asc("1"))
        _numericcharshash.Add("2", Asc("2"))
        _numericcharshash.Add("3", Asc("3"))
        _numericcharshash.Add("4", Asc("4"))
        _numericcharshash.Add("5", Asc("5"))
        _numericcharshash.Add("6", Asc("6"))
        _numericcharshash.Add("7", Asc("7"))
        _numericcharshash.Add("8", Asc("8"))
        _numericcharshash.Add("9", Asc("9"))

        ' A digit's rank equals its value.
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

        _bigalphabethash.Add("A", Asc("A"))
        _bigalphabethash.Add("B", Asc("B"))
        _bigalphabethash.Add("C", Asc("C"))
        _bigalphabethash.Add("D", Asc("D"))
        _bigalphabethash.Add("E", Asc("E"))
        _bigalphabethash.Add("F", Asc("F"))
        _bigalphabethash.Add("G", Asc("G"))
        _bigalphabethash.Add("H", Asc("H"))
        _bigalphabethash.Add("I", Asc("I"))
        _bigalphabethash.Add("J", Asc("J"))
        _bigalphabethash.Add("K", Asc("K"))
        _bigalphabethash.Add("L", Asc("L"))
        _bigalphabethash.Add("M", Asc("M"))
        _bigalphabethash.Add("N", Asc("N"))
        _bigalphabethash.Add("O", Asc("O"))
        _bigalphabethash.Add("P", Asc("P"))
        _bigalphabethash.Add("Q", Asc("Q"))
        _bigalphabethash.Add("R", Asc("R"))
        _bigalphabethash.Add("S", Asc("S"))
        _bigalphabethash.Add("T", Asc("T"))
        _bigalphabethash.Add("U", Asc("U"))
        _bigalphabethash.Add("V", Asc("V"))
        _bigalphabethash.Add("W", Asc("W"))
        _bigalphabethash.Add("X", Asc("X"))
        _bigalphabethash.Add("Y", Asc("Y"))
        _bigalphabethash.Add("Z", Asc("Z"))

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

        _smallalphabethash.Add("a", Asc("a"))
        _smallalphabethash.Add("b", Asc("b"))
        _smallalphabethash.Add("c", Asc("c"))
        _smallalphabethash.Add("d", Asc("d"))
        _smallalphabethash.Add("e", Asc("e"))
        _smallalphabethash.Add("f", Asc("f"))
        _smallalphabethash.Add("g", Asc("g"))
        _smallalphabethash.Add("h", Asc("h"))
        _smallalphabethash.Add("i", Asc("i"))
        _smallalphabethash.Add("j", Asc("j"))
        _smallalphabethash.Add("k", Asc("k"))
        _smallalphabethash.Add("l", Asc("l"))
        _smallalphabethash.Add("m", Asc("m"))
        _smallalphabethash.Add("n", Asc("n"))
        _smallalphabethash.Add("o", Asc("o"))
        _smallalphabethash.Add("p", Asc("p"))
        _smallalphabethash.Add("q", Asc("q"))
        _smallalphabethash.Add("r", Asc("r"))
        _smallalphabethash.Add("s", Asc("s"))
        _smallalphabethash.Add("t", Asc("t"))
        _smallalphabethash.Add("u", Asc("u"))
        _smallalphabethash.Add("v", Asc("v"))
        _smallalphabethash.Add("w", Asc("w"))
        _smallalphabethash.Add("x", Asc("x"))
        _smallalphabethash.Add("y", Asc("y"))
        _smallalphabethash.Add("z", Asc("z"))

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

        ' Lower-case letters get the same ranks as the upper-case ones, which is what lets the
        ' case-insensitive prefix test accept 'a' for 'A'.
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

        ' Digit keys and letter keys never collide, so these two loops add entries without a
        ' duplicate-key exception.
        For Each kvp In _numericcharsrankhash
            _alphanumericcharscaseinsensitiverankhash.Add(kvp.Key, kvp.Value)
        Next

        For Each kvp In _caseinsensitivealphabetrankhash
            _alphanumericcharscaseinsensitiverankhash.Add(kvp.Key, kvp.Value)
        Next

        
        Dim i As Integer
        ' Codes 48-57, 65-90 and 97-122 are the ASCII digits, upper-case letters and lower-case
        ' letters. Every other code from 1 to 255 is added with its code as its value, and code 0
        ' is not added.
        For i = 1 To 255
            If Not (i >= 48 And i <= 57) AndAlso Not (i >= 65 And i <= 90) AndAlso Not (i >= 97 And i <= 122) Then
                _nonalphnumericcharshash.Add(System.Convert.ToChar(i), i)
            End If
        Next

        
        For i = 1 To 255
            ' Subtracting 32 gives the upper-case code, for example 'b' 98 gives 66, so both cases
            ' of a letter map to the same number.
            If i >= 97 And i <= 122 Then
                _asciicharscaseinsensitivehash.Add(System.Convert.ToChar(i), i - 32)
            Else
                _asciicharscaseinsensitivehash.Add(System.Convert.ToChar(i), i)
            End If

        Next


    End Sub


    Public Function IsEqualCaseSensitive(ByVal tocheck As String, ByVal pattern As String) As Boolean

        ' Ordinal comparison that keeps case. A Nothing pattern gives False.
        Return tocheck.Equals(pattern)
    End Function

    Public Function IsEqualCaseInSensitive(ByVal tocheck As String, ByVal pattern As String) As Boolean

        ' OrdinalIgnoreCase folds case for every character, not only the ASCII letters that the
        ' prefix methods fold.
        Return tocheck.Equals(pattern, StringComparison.OrdinalIgnoreCase)

    End Function


    Public Function IsLikeCaseInsensitive(ByVal tocheck As String, ByVal pattern As String) As Boolean


        Return False

    End Function

    ''' <summary>
    ''' True when tocheck begins with pattern, where '?' matches any one char, ASCII letters match
    ''' in either case, and digits and other chars must match exactly. An empty pattern matches any
    ''' string. Example: "ab-12" against "AB1?" drops the dash to give "ab12"; A/a and B/b share
    ''' ranks, 1 equals 1, and '?' accepts 2, so the result is True.
    ''' </summary>
    Public Function StartsWithPatternCaseInsensitive(ByVal tocheck As String, ByVal pattern As String) As Boolean

        ' Dashes in tocheck are ignored only when the pattern has none. If the pattern contains a
        ' dash, every dash in tocheck stays and must line up with the pattern.
        If Not pattern.Contains("-") Then
            tocheck = tocheck.Replace("-", "")
        End If

        Dim bmatch As Boolean = False

        Dim lLenOfStr As Long
        lLenOfStr = tocheck.Length

        Dim lLenOfPattern As Long
        lLenOfPattern = pattern.Length

        Dim i As Integer
        ' This length check runs after dash removal, so "a-b" counts as length 2 against a pattern
        ' without dashes. A tocheck shorter than the pattern returns False.
        If lLenOfStr >= lLenOfPattern Then
            bmatch = True
            For i = 0 To lLenOfPattern - 1

                If pattern.Chars(i) <> "?" AndAlso pattern.Chars(i) <> tocheck.Chars(i) Then
                    ' Two different chars still match when both are ASCII letters of equal rank,
                    ' meaning the same letter in different case. Any other mismatch, such as a
                    ' digit or a non-ASCII letter, ends the loop with False.
                    If _caseinsensitivealphabetrankhash.ContainsKey(pattern.Chars(i)) _
                    AndAlso _caseinsensitivealphabetrankhash.ContainsKey(tocheck.Chars(i)) Then

                        If _caseinsensitivealphabetrankhash.Item(pattern.Chars(i)) = _caseinsensitivealphabetrankhash.Item(tocheck.Chars(i)) Then
                            Continue For
                        Else
                            bmatch = False
                            Exit For
                        End If
                    Else
                        bmatch = False
                        Exit For
                    End If
                Else
                    Continue For
                End If
            Next
        End If

        Return bmatch

    End Function

    ''' <summary>
    ''' Same prefix test as the case-insensitive form, but with no dash removal and no case folding:
    ''' each pattern char must equal the char of tocheck at the same index unless it is '?'. An
    ''' empty pattern gives True, and a shorter tocheck gives False.
    ''' </summary>
    Public Function StartsWithPatternCaseSensitive(ByVal tocheck As String, ByVal pattern As String) As Boolean

        Dim bMatch As Boolean = False
        Dim lLenOfStr As Long = tocheck.Length
        Dim lLenOfPattern As Long = pattern.Length

        Dim i As Integer


        If lLenOfStr >= lLenOfPattern Then
            bMatch = True

            For i = 0 To lLenOfPattern - 1

                If pattern.Chars(i) <> "?" AndAlso pattern.Chars(i) <> tocheck.Chars(i) Then
                    bMatch = False
                    Exit For
                End If
            Next


        End If

        Return bMatch

    End Function

    Private Function IsWildCard(ByVal check As Char) As Boolean

        Return check = "?"
    End Function

    ''' <summary>
    ''' Only ASCII letters count, because the table holds just A-Z and a-z.
    ''' </summary>
    Private Function IsAlpha(ByVal check As Char) As Boolean
       
        Return _caseinsensitivealphabetrankhash.ContainsKey(check)
    End Function

    Private Function IsDigit(ByVal check As Char) As Boolean

        Return _numericcharsrankhash.ContainsKey(check)
    End Function

    ''' <summary>
    ''' True for '?', '-', spaces and any non-ASCII char, since only ASCII letters and digits are
    ''' keys.
    ''' </summary>
    Private Function IsNonAlphaNumeric(ByVal check As Char) As Boolean

        Return Not _alphanumericcharscaseinsensitiverankhash.ContainsKey(check)
    End Function

    Private Function IsNonAlphaNumericAndNotWildCard(ByVal check As Char) As Boolean

        Return Not _alphanumericcharscaseinsensitiverankhash.ContainsKey(check) AndAlso check <> "?"
    End Function

    ''' <summary>
    ''' Exact complement of IsNonAlphaNumericAndNotWildCard.
    ''' </summary>
    Private Function IsAlphaNumericOrWildCard(ByVal check As Char) As Boolean

        Return _alphanumericcharscaseinsensitiverankhash.ContainsKey(check) OrElse check = "?"
    End Function

    ''' <summary>
    ''' True when the leading part of tocheck, read as a number, lies between fromPattern and
    ''' toPattern. Dashes are dropped from all three strings, '?' becomes 0 in the lower bound and 9
    ''' in the upper bound, and each ASCII letter becomes its two-digit upper-case code. Any string
    ''' left with another char, an empty result, or a value above UInt64.MaxValue fails to parse and
    ''' gives False.
    ''' </summary>
    Public Function StartsWithRangePatternCaseInsensitive(ByVal tocheck As String, ByVal fromPattern As String, ByVal toPattern As String) As Boolean


        Dim bMatch As Boolean = False
        Dim lenOfString As Integer = tocheck.Length
        Dim lLenOfFromPattern As Integer = fromPattern.Length
        Dim lLenOfToPattern = toPattern.Length

        ' The bounds must have the same length and tocheck must be at least that long. These
        ' checks use the lengths before dashes are removed and letters are widened.
        If lLenOfToPattern <> lLenOfFromPattern OrElse lenOfString < lLenOfToPattern Then
            Return False
        End If

        Dim tmpstr = tocheck
        Dim frompatternstr = fromPattern
        Dim topatternpstr = toPattern


        ' Widening '?' to the lowest and highest digit lets that position accept any digit. A '?'
        ' in tocheck is not replaced, so if it lands in the compared prefix the parse fails.
        frompatternstr = frompatternstr.Replace("?", "0")
        frompatternstr = frompatternstr.Replace("-", "")
        topatternpstr = topatternpstr.Replace("?", "9")
        topatternpstr = topatternpstr.Replace("-", "")
        tmpstr = tmpstr.Replace("-", "")

        For Each c As Char In _caseinsensitivealphabetrankhash.Keys
            ' Each letter becomes the two-digit decimal code of its upper-case form ("A" and "a"
            ' both give "65"). Other characters are left for the parse below.
            frompatternstr = frompatternstr.Replace(c.ToString(), _asciicharscaseinsensitivehash.Item(c).ToString())
            topatternpstr = topatternpstr.Replace(c.ToString(), _asciicharscaseinsensitivehash.Item(c).ToString())
            tmpstr = tmpstr.Replace(c.ToString(), _asciicharscaseinsensitivehash.Item(c).ToString())
        Next

        ' Letters widen to two digits, so the mapped upper bound can be longer than the mapped
        ' tocheck even after the earlier length check. That case returns False here rather than
        ' reaching the Substring call with a length that is too large.
        If topatternpstr.Length > tmpstr.Length Then

            Return False

        End If

        ' Only the leading part of the code, as long as the mapped upper bound, is compared, which
        ' makes this a prefix test. Example: from "A?" gives "650", to "A?" gives "659", and
        ' "a5x" gives "65588", which is cut to "655"; 655 lies in 650 to 659.
        tmpstr = tmpstr.Substring(0, topatternpstr.Length)

        Dim tmpstrnumeric As UInt64 = 0
        Dim fromnumeric As UInt64 = 0
        Dim tonumeric As UInt64 = 0


        ' All three strings must parse, and the comparison is numeric, so leading zeros carry no
        ' weight: "007" is 7. Example: from "0?" gives "00", to "1?" gives "19", and "12abc" gives
        ' "12656667", which is cut to "12"; 12 lies in 0 to 19, so the result is True.
        If UInt64.TryParse(tmpstr, tmpstrnumeric) AndAlso UInt64.TryParse(frompatternstr, fromnumeric) AndAlso UInt64.TryParse(topatternpstr, tonumeric) Then

            ' Both ends are inclusive, so a prefix equal to either bound matches.
            If tmpstrnumeric >= fromnumeric AndAlso tmpstrnumeric <= tonumeric Then
                bMatch = True
            End If

        End If

        Return bMatch

    End Function

  
End Class
