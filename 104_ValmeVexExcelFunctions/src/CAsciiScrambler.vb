''' <summary>
''' Scramble passes the value through clsBlowfish, then writes each character code of that
''' result as a decimal number joined by ';'. The output is several times longer than the input.
''' </summary>
Friend Class CAsciiScrambler
    ' Takes a normal textstring of stringData and turns it into a
    ' series of ascii values joined by semicolons, for example:
    ' 65;67;86;67;68
    ' ***** DON'T USE THIS FOR LARGE DATA - IT INCREASES SPACE
    Public Function Scramble(ByVal value As String, ByVal Key As String) As String

        Dim lobject As New clsBlowfish
        Dim lvalue As String

        ' Nothing, DBNull, empty or whitespace-only input returns "" without calling
        ' clsBlowfish.
        If Trim(MapNull(value, "")) = "" Then
            lvalue = ""
            Return lvalue
        Else

            lvalue = StringToASCStreamString(lobject.EncryptString(value, Key, False, 10))
            Return lvalue
        End If

    End Function

    Public Function Unscramble(ByVal value As String, ByVal Key As String) As String

        Dim lobject As New clsBlowfish
        Dim lvalue As String

        If Trim(MapNull(value, "")) = "" Then
            lvalue = ""
            Return lvalue
        Else

            lvalue = lobject.DecryptString(ASCStreamStringToString(value), Key, False)
            Return lvalue
        End If
    End Function

    Private Function StringToASCStreamString(ByVal DataString As String) As String

        Dim I As Integer
        Dim sTemp As String
        Dim shCode As Int16

        StringToASCStreamString = String.Empty
        For I = 1 To Len(DataString)
            shCode = CShort(Microsoft.VisualBasic.Asc(Mid(DataString, I, 1)))
            'Patch!!! to take care of first char with value of 0
            'add position number - 1 to character value
            shCode = CShort(shCode + I - 1)

            sTemp = CStr(shCode)
            StringToASCStreamString = StringToASCStreamString & sTemp
            If I <> Len(DataString) Then
                StringToASCStreamString = StringToASCStreamString & ";"
            End If
        Next
        Return StringToASCStreamString


    End Function


    ''' <summary>
    ''' Reverses StringToASCStreamString: "65;66" gives back "AA". The pieces must keep their
    ''' order, because the subtraction depends on position.
    ''' </summary>
    Private Function ASCStreamStringToString(ByVal DataString As String) As String
        Dim I, Counter As Integer
        Dim sTemp As String
        Dim ArrayTemp() As String

        ASCStreamStringToString = String.Empty
        Counter = 0

        ArrayTemp = Split(DataString, ";")

        For I = LBound(ArrayTemp) To UBound(ArrayTemp)
            ' Counter tracks I - 1 from the encoder, so it must be incremented after use, not
            ' before.
            sTemp = CStr(Chr(CInt(CDbl(ArrayTemp(I)) - Counter)))
            'Patch!!! Take off position number - 1 to get back to original char value
            'Counter holds this value
            Counter = Counter + 1
            ASCStreamStringToString = ASCStreamStringToString & sTemp


        Next


    End Function

    ''' <summary>
    ''' Only DBNull is mapped. Nothing passes through unchanged.
    ''' </summary>
    Private Function MapNull(ByVal Value As Object, ByVal MapTo As Object) As Object
        If IsDBNull(Value) Then
            MapNull = MapTo
        Else
            MapNull = Value
        End If
    End Function

End Class
