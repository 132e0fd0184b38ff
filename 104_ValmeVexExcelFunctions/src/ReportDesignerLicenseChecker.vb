''' <summary>
''' Checks a workbook's hidden defined names for a license marker. IsReportLicensedForWorkbook picks
''' a decoding path from whichever token name exists. For the newer formats,
''' GetUnicodeByteStringAsString first turns a semicolon-separated byte list into text, and Blowfish
''' then decrypts it. The result is True only when the decoded token equals XLGENIELICENSED. A
''' missing name returns False, and a decoding error shows a message box and also returns False.
''' </summary>
Friend Class ReportDesignerLicenseChecker

    Private Const LICTYPE_ENC_KEY_SUFFIX As String = "<LICTYPE_KEY_SUFFIX>"
    Private Const LICTYPE_ENC_KEY2_SUFFIX As String = "<LICTYPE_KEY2_SUFFIX>"

    ''' <summary>
    ''' See if the report is licensed. Expects the ENG_BI_LBI defined name and one of the ENG_BI_TLA3, ENG_BI_TLA2, ENG_BI_TLA or ENG_BI_TL defined names
    ''' </summary>
    Friend Shared Function IsReportLicensedForWorkbook(workBook As Object) As Boolean

        Dim sLicType As String
        Dim sLicType2 As String ' license type encryption key suffix
        Dim bThreeTypeScramble As Boolean
        Dim bOldUnicodeTypeScramble2 As Boolean
        Dim bOldUnicodeTypeScramble1 As Boolean
        Dim ssENGBIRT As String = ""
        Dim oBlowfish As New clsBlowfish

        'We need to test for ssENGBIRT against 'XLGENIELICENSED'

        'check hidden name object
        Dim bIsReportLicensed As Boolean = False
        bThreeTypeScramble = False
        bOldUnicodeTypeScramble2 = False
        bOldUnicodeTypeScramble1 = False
        Try
            ' Without the key name, Names throws and the report counts as unlicensed.
            sLicType = workBook.Names("ENG_BI_LBI").Value
        Catch e As Exception
            Return False
        End Try
        Try
            ' Names are tried newest first, and the first one found sets the flags and key suffix.
            ' TLA3 uses the second suffix and UTF-16 bytes, TLA2 uses code page 1252 bytes, TLA
            ' uses CAsciiScrambler, and TL uses Blowfish on the text directly.
            ssENGBIRT = workBook.Names("ENG_BI_TLA3").Value
            bThreeTypeScramble = False
            bOldUnicodeTypeScramble2 = True
            sLicType2 = LICTYPE_ENC_KEY2_SUFFIX
            bOldUnicodeTypeScramble1 = True
        Catch ex1 As Exception
            ' This is set before the nested tries so that every older format uses the first
            ' suffix.
            sLicType2 = LICTYPE_ENC_KEY_SUFFIX
            Try
                ssENGBIRT = workBook.Names("ENG_BI_TLA2").Value
                bThreeTypeScramble = False
                bOldUnicodeTypeScramble2 = True
            Catch
                Try
                    ssENGBIRT = workBook.Names("ENG_BI_TLA").Value
                    bThreeTypeScramble = True
                Catch
                    Try
                        ssENGBIRT = workBook.Names("ENG_BI_TL").Value
                    Catch
                        Return False
                    End Try
                End Try
            End Try
        End Try

        Try
            ' Drops the first two characters and the last one, so a value of ="ab" becomes ab. A
            ' value shorter than two characters makes the length negative, and the resulting error
            ' is caught below.
            sLicType = Mid(sLicType, 3)
            sLicType = Mid(sLicType, 1, Len(sLicType) - 1)
            ' The decryption key is the trimmed value followed by the suffix chosen above.
            sLicType = sLicType & sLicType2

            ssENGBIRT = Mid(ssENGBIRT, 3)
            ssENGBIRT = Mid(ssENGBIRT, 1, Len(ssENGBIRT) - 1)
            If bThreeTypeScramble = False Then
                If bOldUnicodeTypeScramble2 Then
                    ' For TLA3 the flag is True, so the bytes decode as UTF-16. For TLA2 it is
                    ' False, so they decode as code page 1252.
                    ssENGBIRT = GetUnicodeByteStringAsString(ssENGBIRT, bOldUnicodeTypeScramble1)
                    ssENGBIRT = oBlowfish.DecryptString(ssENGBIRT, sLicType, False)

                Else
                    ssENGBIRT = oBlowfish.DecryptString(ssENGBIRT, sLicType, False)
                End If
            Else
                Dim oCAsciiScrambler As New CAsciiScrambler
                ssENGBIRT = oCAsciiScrambler.Unscramble(ssENGBIRT, sLicType)
            End If

            ' The comparison is exact and case-sensitive.
            bIsReportLicensed = (ssENGBIRT = "XLGENIELICENSED")
        Catch ex As Exception
            ' A failure is shown to the user, and the result stays False.
            MsgBox(ex.Message)
        End Try

        Return bIsReportLicensed

    End Function

    ''' <summary>
    ''' Parses decimal byte values separated by semicolons. For example, "65;0;66;0" gives "AB" as
    ''' UTF-16 when IsV8OrLater is True, and four characters including two nulls as code page 1252
    ''' otherwise. Convert.ToByte throws on an empty item, a non-number or a value over 255, and the
    ''' caller catches it.
    ''' </summary>
    Private Shared Function GetUnicodeByteStringAsString(ByVal ByteString As String, ByVal IsV8OrLater As Boolean) As String
        Dim vAry() As String
        Dim numByteAry As List(Of Byte) = New List(Of Byte)
        Dim bAry() As Byte
        Dim i As Integer
        Dim sResult As String

        vAry = Split(ByteString, ";") '// convert the semicolon delimited string to an array of strings

        For i = LBound(vAry) To UBound(vAry) '// and then an array of bytes
            numByteAry.Add(Convert.ToByte(vAry(i)))
        Next i

        sResult = "" '// then a string from the array of bytes
        bAry = numByteAry.ToArray
        If IsV8OrLater = True Then '// use Unicode format
            sResult = System.Text.Encoding.Unicode.GetString(bAry)
        Else
            sResult = System.Text.Encoding.GetEncoding(1252).GetString(bAry)
        End If
        Return sResult
    End Function

End Class
