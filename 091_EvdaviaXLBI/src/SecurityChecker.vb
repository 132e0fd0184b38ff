''' <summary>
''' A class to help check if an XLBI item can be used in a given workbook.
''' </summary>
''' <remarks></remarks>
Public Class SecurityChecker
    ''' <summary>
    ''' Appended to the stripped ENG_BI_LBI value to form the decryption key when ENG_BI_TLA3 is
    ''' absent; the second suffix is used when it is present.
    ''' </summary>
    Private Const LICTYPE_ENC_KEY_SUFFIX As String = "&!dk(JDF"
    Private Const LICTYPE_ENC_KEY2_SUFFIX As String = "ver_>=_8"

    ''' <summary>
    ''' Turns a False result from IsGenieAllowedForWorkbook into GenieWorkbookNotLicensedException
    ''' with a localised message.
    ''' </summary>
    Public Shared Sub AssertGenieAllowedForWorkbook(workBook As Object)
        If Not IsGenieAllowedForWorkbook(workBook) Then
            Throw New GenieWorkbookNotLicensedException(LangResource.GetResValue("ALXLBISDK_SECURITYCHECKER_ASSERTGENIEALLOWEDFORWORKBOOK_NOT_LICENSED", "Workbook not licensed for Report Designer/Excel Genie"))
        End If
    End Sub

    ''' <summary>
    ''' Returns True if the report created in XLBI is allowed to be used in the given workbook
    ''' </summary>
    ''' <param name="workBook"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsGenieAllowedForWorkbook(ByVal workBook As Object) As Boolean
        ' Reads the licence values from workbook defined names; a missing name, a decode failure
        ' or a wrong result all give False rather than an exception.
        Dim strTLA As String
        Dim strPassword As String = ""
        Dim bFullGenieLic As Boolean = False
        Dim bASCII As Boolean = False
        Dim bFromV8 As Boolean = False
        Dim bIsV8OrLater As Boolean = False
        Dim strSuffix As String
        Dim objCrypt As New clsBlowfish

        'Use BI_LBI Lic type
        Try
            ' Without ENG_BI_LBI the workbook is treated as unlicensed; its value later forms the
            ' key.
            strTLA = workBook.Names("ENG_BI_LBI").Value
        Catch ex As Exception
            'Not Licensed for Report Designer
            Return False
        End Try

        'Try the latest password first
        Try
            ' Names are tried newest first: ENG_BI_TLA3 gives UTF-16 bytes with the second suffix,
            ' ENG_BI_TLA2 gives code page 1252 bytes, ENG_BI_TLA uses the ASCII scrambler, and
            ' ENG_BI_TL is decrypted directly.
            strPassword = workBook.Names("ENG_BI_TLA3").Value
            bASCII = False
            bFromV8 = True
            strSuffix = LICTYPE_ENC_KEY2_SUFFIX
            bIsV8OrLater = True
        Catch ex3 As Exception
            strSuffix = LICTYPE_ENC_KEY_SUFFIX
            'Register for Report Writer on V7
            Try
                strPassword = workBook.Names("ENG_BI_TLA2").Value
                bASCII = False
                bFromV8 = True
            Catch ex2 As Exception
                'Check older workbooks
                'Register for Report Writer on V6
                Try
                    strPassword = workBook.Names("ENG_BI_TLA").Value
                    bASCII = True
                Catch ex6 As Exception
                    Try
                        strPassword = workBook.Names("ENG_BI_TL").Value
                    Catch ex As Exception
                        'Workbook doesn't seem to be licenced for Report Designer
                        Return False
                    End Try
                End Try
            End Try
        End Try

        Try
            ' Mid is 1-based, so this drops the first two characters and the last one, e.g. ="ABC"
            ' becomes ABC; a value shorter than three characters makes Mid throw, which the Catch
            ' turns into False.
            strTLA = Mid(strTLA, 3)
            strTLA = Mid(strTLA, 1, Len(strTLA) - 1)
            strTLA = strTLA & strSuffix

            strPassword = Mid(strPassword, 3)
            strPassword = Mid(strPassword, 1, Len(strPassword) - 1)

            If Not bASCII Then
                If bFromV8 Then
                    strPassword = GetUnicodeByteStringAsString(strPassword, bIsV8OrLater)
                    strPassword = objCrypt.DecryptString(strPassword, strTLA, False)
                Else
                    strPassword = objCrypt.DecryptString(strPassword, strTLA, False)
                End If
            Else
                Dim objScrambler As New CAsciiScrambler
                strPassword = objScrambler.Unscramble(strPassword, strTLA)
            End If

            ' Only an exact, case-sensitive match with the expected plain text grants the licence.
            bFullGenieLic = (strPassword = "XLGENIELICENSED")
        Catch ex As Exception
        End Try

        Return bFullGenieLic

    End Function

    ''' <summary>
    ''' Parses ';'-separated decimal bytes, e.g. "65;0;66;0" decodes as UTF-16LE to "AB"; an empty,
    ''' non-numeric or above-255 token makes Convert.ToByte throw, which the caller's Try turns into
    ''' False.
    ''' </summary>
    Private Shared Function GetUnicodeByteStringAsString(ByVal ByteString As String, ByVal IsV8OrLater As Boolean) As String
        Dim ByteList As New List(Of Byte)

        Dim ByteStringArray() As String = Split(ByteString, ";")

        For ByteCount = LBound(ByteStringArray) To UBound(ByteStringArray)
            ByteList.Add(Convert.ToByte(ByteStringArray(ByteCount)))
        Next

        Dim strUnicode As String = ""
        Dim abytByteArray() As Byte = ByteList.ToArray

        If IsV8OrLater Then
            strUnicode = System.Text.Encoding.Unicode.GetString(abytByteArray)
        Else
            strUnicode = System.Text.Encoding.GetEncoding(1252).GetString(abytByteArray)

        End If

        Return strUnicode
    End Function
    Private Shared Function IsValidDomainOrMachine() As Boolean
        Dim bytret As Boolean = False

        Dim domains() As String = {"CORPDOMAIN"}
        Dim machineNames() As String = {"DEVBOX-01", "DEVBOX-02"}

        For Each dom In domains
            If dom.ToUpper = System.Environment.UserDomainName.ToUpper Then
                bytret = True
                Exit For
            End If
        Next
        If Not bytret Then
            For Each machineName In machineNames
                If machineName.ToUpper = System.Environment.MachineName.ToUpper Then
                    bytret = True
                    Exit For
                End If
            Next
        End If

        Return bytret

    End Function


End Class
