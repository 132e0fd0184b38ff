Module modRegional

    Private Declare Function GetProfileString Lib "kernel32" Alias "GetProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Reads sShortDate from the Intl profile section. The return value is the number of characters
    ''' copied without the null, so Left trims the buffer. The 25-character buffer holds at most 24
    ''' characters, and a missing key gives "".
    ''' </summary>
    Public Function GetRegionalDateFormat() As String

        'This Variable contains the returned string/ number.
        Dim strBuffer As String
        Dim intX As Integer

        'Always use strings, never integers, in function given that you are getting the string.
        strBuffer = New String(Chr(0), 25)

        'Call the function.
        intX = GetProfileString("Intl", "sShortDate", "", strBuffer, Len(strBuffer))

        'Remove the End null, so if you get the results you want .
        strBuffer = Left(strBuffer, intX)
        GetRegionalDateFormat = strBuffer

    End Function


    ''' <summary>
    ''' Reads the sDate separator into a 5-character buffer, so it holds at most 4 characters, e.g.
    ''' "/" gives intX = 1.
    ''' </summary>
    Public Function GetRegionalDateSeperator() As String

        'This Variable contains the returned string/ number.
        Dim strBuffer As String
        Dim intX As Integer

        'Always use strings, never integers, in function given that you are getting the string.
        strBuffer = New String(Chr(0), 5)

        'Call the function.
        intX = GetProfileString("Intl", "sDate", "", strBuffer, Len(strBuffer))

        'Remove the End null, so if you get the results you want .
        strBuffer = Left(strBuffer, intX)
        GetRegionalDateSeperator = strBuffer

    End Function

End Module
