Imports System.Text

Public Class Encrypter
    Private mobjCaller As Object
    Private mstrPin As String  'Must be set to contain the usage pin.

    Public WriteOnly Property PinCode() As String
        Set(ByVal value As String)
            mstrPin = value
        End Set
    End Property
    Public WriteOnly Property Caller() As Object
        Set(ByVal value As Object)
            mobjCaller = value

        End Set
    End Property
    Public Function Encrypt(ByVal s As String, ByVal ReturnAscii As String) As String
        Dim yolo As String
        Dim MyEncText As String
        MyEncText = s
        Try
            AssertCallerAllowed()
            If Not (String.IsNullOrEmpty(s)) Then
                If Not CBool(ReturnAscii) Then
                    Dim BfEnc As New clsBlowfish
                    s = BfEnc.EncryptString(s, "P(*@&^", False, 10)
                    s = "ENCRYPT:" & s
                    MyEncText = s
                Else
                    'If it contains a Unicode character then use the NEW STUFF 

                    If ContainsNonAnsiCharacters(s, True, False) Then
                        'Encrypt the text.
                        Dim objMLSScrambler As New CAsciiUnicodeScrambler("P(*@&^")
                        MyEncText = objMLSScrambler.Scramble(s)
                        'Indicate that the Multi Language Scramble was performed.
                        MyEncText = "SCRAM:MLS:" & MyEncText
                    Else
                        'Encrypt the text.
                        Dim objScrambler As New CAsciiScrambler("P(*@&^")
                        MyEncText = objScrambler.Scramble(s)
                        Dim LL As String = MyEncText
                        MyEncText = "SCRAM:" & MyEncText

                        'Performthe Test.
                        If MyEncText.Contains("-") OrElse Not (CanDecryptSuccessfullyUsingBICoreLogic(s, LL, "P(*@&^")) Then
                            'Use the Multi Language Scramble instead.
                            Dim objMLSScrambler As New CAsciiUnicodeScrambler("P(*@&^")
                            MyEncText = objMLSScrambler.Scramble(s)
                            'Indicate that the Multi Language Scramble was performed.
                            MyEncText = "SCRAM:MLS:" & MyEncText
                        End If 'TEST.
                    End If

                End If
            End If
            yolo = MyEncText
        Catch ex As Exception
            Throw ex
        Finally

        End Try
        Return yolo
    End Function

    'This method is only for use in Encrypt Function here.
    Private Function CanDecryptSuccessfullyUsingBICoreLogic(ByVal original As String, ByVal scrambled As String, ByVal key As String) As Boolean
        Dim uns As String = BICoreLogic_Unscramble(scrambled, key)
        Return (original = uns)
    End Function
    Public Function BICoreLogic_Unscramble(ByVal value As String, ByVal Key As String) As String
        Dim myBL As New clsBlowfish
        If String.IsNullOrEmpty(value) Then
            BICoreLogic_Unscramble = ""
        Else
            BICoreLogic_Unscramble = myBL.DecryptString(BICoreLogic_ASCStreamStringToString(value), Key, False)
        End If
        myBL = Nothing
    End Function
    Private Function BICoreLogic_ASCStreamStringToString(ByVal DataString As String) As String
        'Turnes the ASCSTREAM String Back to Ascii Chars.
        Dim lngCounter As Long
        Dim lngPos As Long
        Dim strString As String = ""
        Dim datStream() As String
        datStream = Split(DataString, ";", , CompareMethod.Binary)
        lngCounter = 0
        For lngPos = LBound(datStream) To UBound(datStream)
            strString = strString & Chr(CInt(CDbl(datStream(CInt(lngPos))) - lngCounter))
            lngCounter = lngCounter + 1
        Next
        Return strString
    End Function

    Public Sub New()

    End Sub
    Public Sub New(ByRef Caller As Object, ByVal UsagePin As String)
        '-----------------------------------------------------------------------------------------------------------------------
        ' Purpose: If a constructor is called on Encrypter then make sure it is assign an object and a Pin
        '-----------------------------------------------------------------------------------------------------------------------

        mobjCaller = Caller
        mstrPin = UsagePin
    End Sub
    Private Sub AssertCallerAllowed()
        '------------------------------------------------------------------------------------------------------------------------
        ' Purpose: Assert that the calling object is indeed the Evdavia System.
        '------------------------------------------------------------------------------------------------------------------------

        If mobjCaller Is Nothing Then
            Throw New Exception("Invalid Encryption caller attempt.")
        Else
            If (mstrPin) <> (_part1() & _part3() & _part2()) Then
                Throw New Exception("Invalid Encryption call attempt.")
            End If

            'Check the caller.
            Dim Assm As Reflection.Assembly
            Assm = mobjCaller.GetType().Assembly
            If GetAssemblyCompany(Assm) <> "Evdavia (Pty) Ltd" Then
                Throw New Exception("Invalid Encryption Caller")
            End If
        End If

    End Sub

    Private Function GetAssemblyCompany(ByRef Assm As System.Reflection.Assembly) As Object
        'Get the assembly company.
        Try
            Return CType(Attribute.GetCustomAttribute(Assm, GetType(System.Reflection.AssemblyCompanyAttribute)), System.Reflection.AssemblyCompanyAttribute).Company
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function _part1() As String
        Return "p*!====1@ZSDa12*(@#$&*@#$"
    End Function

    Private Function _part2() As String
        Return "_+!@#%!@~!@~!@!~2"

    End Function
    Private Function _part3() As String
        Return "PSOEWSD__smxc"
    End Function


    Private Function ContainsNonAnsiCharacters(ByVal TheString As String, ByVal SinkErrors As Boolean, ByVal ValueToReturOnError As Boolean) As Boolean
        '----------------------------------------------------------------------------------------------------------------
        'Purpose: To Detect Non Ansi Characters based on BiDirectional unicode String Conversion.
        '-----------------------------------------------------------------------------------------------------------------
        'What it attempts to do is Encode an ansi string into a unicode Byte Array using unicode Coding.
        'Then it goes back and checks the High Values of the bytes in the Byte Array which are byte (1,3,5,7,9,11 .... etc)

        Try

            'using UnicodeEncoding so that we di actually get a 'true' value 
            'for each character in a string.
            Dim bytArray() As Byte = System.Text.Encoding.Unicode.GetBytes(TheString)
            Dim strResult As String = CStr(False)
            For intPos As Integer = LBound(bytArray) + 1 To UBound(bytArray) Step 2
                If bytArray(intPos) <> 0 Then
                    strResult = CStr(True)
                    Exit For
                End If
            Next
            Return CBool(strResult)

        Catch ex As Exception
            If SinkErrors Then Return ValueToReturOnError Else Throw ex
        End Try

    End Function
End Class
