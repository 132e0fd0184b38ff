Option Strict Off
Option Explicit On
Namespace LORRITOR
Module modVerFileAttributes
' define API call to query information in the version resources
' define the information to obtain from aforementioned API
' define heap manipulation functions to allocate/release memory for the version resources

    Private Declare Function GetFileVersionInfo Lib "Version.dll" Alias "GetFileVersionInfoA" (ByVal lptstrFilename As String, ByVal dwhandle As Integer, ByVal dwlen As Integer, ByRef lpData As Byte) As Integer
    Private Declare Function GetFileVersionInfoSize Lib "Version.dll" Alias "GetFileVersionInfoSizeA" (ByVal lptstrFilename As String, ByRef lpdwHandle As Integer) As Integer
    Private Declare Function VerQueryValue Lib "Version.dll" Alias "VerQueryValueA" (ByRef pBlock As Byte, ByVal lpSubBlock As String, ByRef lplpBuffer As IntPtr, ByRef puLen As Integer) As Integer
    Private Declare Sub MoveMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef dest As Byte, ByVal Source As Integer, ByVal Length As Integer)
    Private Declare Function lstrcpy Lib "kernel32" Alias "lstrcpyA"(ByVal lpString1 As String, ByVal lpString2 As Integer) As Integer

    ''' <summary>
    ''' Returns the named field for the first language listed in the file, or empty text when the
    ''' file has no version resource, no translation list or no such field.
    ''' </summary>
    Function GetFileVersionAttribute(ByRef pstrFieName As String, ByVal strVersionInfoRequested As String) As String
        Dim lSuccess As Integer, bData() As Byte, lDataLen As Integer
        Dim lResult As Integer, lTemp As Integer, lLangHex As Integer
        Dim bTmp() As Byte, pOffsetSD As Integer, pBuffer As Integer
        Dim sTmp As String, sBuffer As String, lBufferLen As Integer
        lDataLen = GetFileVersionInfoSize(pstrFieName, lTemp)
        If lDataLen < 1 Then
            GetFileVersionAttribute = ""
            Exit Function
        End If  ' if we've an invalid file length, get out

        ' The upper bound makes the array one byte longer than the reported size.
        ReDim bData(lDataLen)
        lSuccess = GetFileVersionInfo(pstrFieName, 0, lDataLen, bData(0)) ' get resource
        If lSuccess = 0 Then
            'did not retrieve version resource, get out
            GetFileVersionAttribute = ""
            Exit Function
        End If  ' if we were unable to get the resource, bail
        ' Each translation entry is a 16-bit language then a 16-bit code page, low byte first;
        ' only the first entry is read.
        lSuccess = VerQueryValue(bData(0), "\VarFileInfo\Translation", pBuffer, lBufferLen) ' get first language
        If lSuccess = 0 Then
            ' if we didn't successfully find a language, then bail
            GetFileVersionAttribute = ""
            Exit Function
        End If
        ReDim bTmp(255) ' this returns hex - we need to convert it to ascii text
        MoveMemory(bTmp(0), pBuffer, lBufferLen) ' copy from pBuffer to our local buffer
        ' Language goes in the high word and code page in the low word, so bytes 09 04 E4 04 give
        ' 040904E4.
        pOffsetSD = bTmp(2) + (bTmp(3) * 256) + (bTmp(0) * 65536) + (bTmp(1) * 16777216) ' npw pOffsetsd equals the memory location of the string description
        sTmp = Hex(pOffsetSD) ' convert integer value of location to hex value
        ' The path needs eight digits, so 40904E4 from Hex becomes 040904E4.
        Do While Len(sTmp) < 8
            sTmp = "0" & sTmp
        Loop ' pad the non specified 0 pointers with leading zeroes
        sBuffer = New String(vbNullChar, 255)  ' set up our buffer space
        sTmp = "\StringFileInfo\" & sTmp & "\" & strVersionInfoRequested ' build path to value we woul dlike to retrieve
        lSuccess = VerQueryValue(bData(0), sTmp, pBuffer, lBufferLen)
        If lSuccess = 0 Then
            'Unable to retrieve specified descriptive info
            GetFileVersionAttribute = ""
            Exit Function
        End If

        lstrcpy(sBuffer, pBuffer) ' apparently it was retrieved, so let's copy from the pBuffer into our local sBuff
        ' The buffer starts as 255 nulls, so the copied text ends at the first one.
        sBuffer = Mid(sBuffer, 1, InStr(sBuffer, vbNullChar) - 1) ' we don't need everything - we need to strip out the null char

        GetFileVersionAttribute = sBuffer ' retrieve the results
    End Function

End Module
End Namespace
