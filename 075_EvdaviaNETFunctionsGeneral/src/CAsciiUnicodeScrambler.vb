Option Strict On
Imports System.Text

Public Class CAsciiUnicodeScrambler
    'Ciphers : Blowfish encrypts the value, then writes each character as its Unicode (2bytes UTF16)
    '          value shifted by its position, allowing for '\ or Nulls to be encrypted.
    '
    '              Char0 + 0   -> INT -> ; + Char1 +1   -> INT -> ; + Char2+2   ->
    '              INT ..... Echoing ASCII Stream Format to avoid SQL Issues. 
    'To decode : Reverse Operations of Scramble, see implementation of method.  

    Private mstrKey As String 'The Key to encode with.

    'Constructor
    Public Sub New(ByVal Key As String)
        mstrKey = Key
    End Sub

    Public Function Scramble(ByVal Value As String) As String
        Dim Bl As New clsBlowfish

        If String.IsNullOrEmpty(Value) Then
            Scramble = ""
        Else
            Scramble = StringToASCUnicodeStreamString(Bl.EncryptString(Value, mstrKey, False, 10))
        End If

        Bl = Nothing

    End Function
    Public Function UnScramble(ByVal Value As String) As String

        Dim Bl As New clsBlowfish

        If String.IsNullOrEmpty(Value) Then
            UnScramble = ""
        Else
            UnScramble = (Bl.DecryptString(ASCUnicodeStreamStringToString(Value), mstrKey, False))
        End If

        Bl = Nothing

    End Function

    Private Function StringToASCUnicodeStreamString(ByVal DataString As String) As String
        Dim I As Long
        Dim strAsStream As String
        Dim Number As Integer


        strAsStream = ""
        For I = 0 To DataString.Length - 1
            Number = AscW(DataString.Substring(CInt(I), 1))
            Number = CInt(Number + I)
            strAsStream = strAsStream & Number.ToString
            If I <> DataString.Length - 1 Then
                strAsStream = strAsStream & ";"
            End If
        Next I
        Return strAsStream
    End Function
    Private Function ASCUnicodeStreamStringToString(ByVal DataString As String) As String
        Dim lngCounter As Long
        Dim lngPos As Long
        Dim strString As String = ""
        Dim datStream() As String

        datStream = DataString.Split(";"c)
        lngCounter = 0
        For lngPos = datStream.GetLowerBound(0) To datStream.GetUpperBound(0)
            strString = strString & ChrW(CInt(CDbl(datStream(CInt(lngPos))) - lngCounter))
            lngCounter += 1
        Next
        Return strString
    End Function


End Class
