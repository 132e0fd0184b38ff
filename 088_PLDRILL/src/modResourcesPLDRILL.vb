''' <summary>
''' Finds a language-specific string resource file for the running Excel and reads strings from it
''' by ID. LanguageResourcesExistForExcelVersion must succeed first: it maps Excel's language pack
''' ID to a folder code and stores the file path in gstrLangResourceFile. GetResourceString then
''' reads that shared path and loads the file as a library on every call to fetch one string. Until
''' a path is stored it returns an empty string.
''' </summary>
Module modResourcesPLDRILL

    ''Current dat resource file for language resource files (strings)
    Public gstrLangResourceFile As String

    ''' <summary>
    ''' These are ANSI entry points; the .dat file is loaded as a module only so that its string
    ''' table can be read.
    ''' </summary>
    Private Declare Function LoadLibrary Lib "KERNEL32" Alias "LoadLibraryA" (ByVal strFilePath As String) As IntPtr

    Private Declare Function FreeLibrary Lib "KERNEL32" (ByVal hLib As IntPtr) As Integer

    Private Declare Function LoadString Lib "USER32" Alias "LoadStringA" (ByVal hLib As IntPtr, ByVal ResourceID As Integer, ByVal lpBuffer As String, ByVal nBufferSize As Integer) As Integer

    ''' <summary>
    ''' Members are matched against the number Excel reports as its language pack ID; several are
    ''' written in hex with the decimal value beside them.
    ''' </summary>
    Private Enum eXLLangCodeIDs
        Arabic = &H3C6 '966
        Czech = 42
        Danish = 45
        Dutch = &H1F '31
        English = 1
        Farsi = &H3D6 '982
        Finnish = &H166
        French = 33
        German = 49
        Greek = &H1E '30
        Hebrew = &H3CC '972
        Hungarian = 36
        Indian = &H5B '91
        Italian = 39
        Japanese = &H51 '81
        Korean = &H52 '82
        Norwegian = 47
        Polish = 48
        PortugueseBrazil = &H37 '55
        Portuguese = &H15F '351
        Russian = 7
        SimplifiedChinese = &H56 '86
        Spanish = 34
        Swedish = 46
        Thai = &H42 '66
        TraditionalChinese = &H376 '886
        Turkish = 90
        Urdu = &H5C '92
        Vietnamese = &H54 '84
    End Enum


    Public Function LanguageResourcesExistForExcelVersion(ByRef AppEx As Object) As Boolean

        Dim strXLLangID As String
        Dim strDATFileName As String

        ' An ID not listed in the enum yields Nothing, which concatenates as an empty string, so
        ' the path ends up with a doubled backslash directly under the application folder.
        strXLLangID = GetLanguageCodeFromExcelLangId(modExcelExtensions.GetExcelLanguagePackID(AppEx))

        ' For German (49) this gives <app folder>\de\PLDRILL.dat; WrapPath makes sure a separator
        ' follows the folder.
        strDATFileName = WrapPath(My.Application.Info.DirectoryPath) & strXLLangID & "\" & "PLDRILL.dat"

        If DoesFileExist(strDATFileName) Then
            LanguageResourcesExistForExcelVersion = True
            gstrLangResourceFile = strDATFileName
        Else
            ' The global is not cleared here, so a path found by an earlier call stays in use.
            LanguageResourcesExistForExcelVersion = False
        End If

    End Function

    Public Function GetResourceString(ByVal ID As Integer) As String
        ' Comparing with > "" is true only for a non-empty path; an unset global that is Nothing
        ' compares as empty.
        If gstrLangResourceFile > "" Then
            GetResourceString = LoadResStringFromDLL(gstrLangResourceFile, ID)
        Else
            GetResourceString = ""
        End If
    End Function

    Private Function LoadResStringFromDLL(ByVal DLLFile As String, ByRef ResourceID As Integer) As String

        Dim sBuffer As String
        Dim lLen As Integer
        Dim lHwnd As IntPtr

        ' The library is loaded and freed again for each string, so no handle is kept between
        ' calls.
        lHwnd = LoadLibrary(DLLFile & Chr(0))

        If lHwnd <> IntPtr.Zero Then
            sBuffer = New String(Chr(0), 256)
            ' LoadString fills the 256-character buffer and returns the number of characters
            ' copied, so a return of 12 keeps the first 12 characters.
            lLen = LoadString(lHwnd, ResourceID, sBuffer, Len(sBuffer))

            ' When the ID is not found the count is zero and the function returns Nothing.
            If lLen Then LoadResStringFromDLL = Left(sBuffer, lLen)

            FreeLibrary(lHwnd)

        Else
            ' LastDllError carries the Windows error code from the failed LoadLibrary call.
            Err.Raise(vbObjectError, "", "Failed to load the specified library with error code " & CStr(Err.LastDllError))
        End If

    End Function

    Public Function GetLanguageCodeFromExcelLangId(ByVal XLLangID As Integer) As String

        Select Case XLLangID

            Case eXLLangCodeIDs.Arabic
                GetLanguageCodeFromExcelLangId = "ar"

            Case eXLLangCodeIDs.Czech
                GetLanguageCodeFromExcelLangId = "cs"

            Case eXLLangCodeIDs.Danish
                GetLanguageCodeFromExcelLangId = "da"

            Case eXLLangCodeIDs.Dutch
                GetLanguageCodeFromExcelLangId = "nl"

            Case eXLLangCodeIDs.English
                GetLanguageCodeFromExcelLangId = "en"

            Case eXLLangCodeIDs.Farsi
                GetLanguageCodeFromExcelLangId = "fa"

            Case eXLLangCodeIDs.Finnish
                GetLanguageCodeFromExcelLangId = "fi"

            Case eXLLangCodeIDs.French
                GetLanguageCodeFromExcelLangId = "fr"

            Case eXLLangCodeIDs.German
                GetLanguageCodeFromExcelLangId = "de"

            Case eXLLangCodeIDs.Greek
                GetLanguageCodeFromExcelLangId = "el"

            Case eXLLangCodeIDs.Hebrew
                GetLanguageCodeFromExcelLangId = "he"

            Case eXLLangCodeIDs.Hungarian
                GetLanguageCodeFromExcelLangId = "hu"

            Case eXLLangCodeIDs.Indian
                GetLanguageCodeFromExcelLangId = "in"

            Case eXLLangCodeIDs.Italian
                GetLanguageCodeFromExcelLangId = "it"

            Case eXLLangCodeIDs.Japanese
                GetLanguageCodeFromExcelLangId = "ja"

            Case eXLLangCodeIDs.Korean
                GetLanguageCodeFromExcelLangId = "ko"

            Case eXLLangCodeIDs.Norwegian
                GetLanguageCodeFromExcelLangId = "no"

            Case eXLLangCodeIDs.Polish
                GetLanguageCodeFromExcelLangId = "pl"

            Case eXLLangCodeIDs.PortugueseBrazil
                GetLanguageCodeFromExcelLangId = "pt-br"

            Case eXLLangCodeIDs.Portuguese
                GetLanguageCodeFromExcelLangId = "pt"

            Case eXLLangCodeIDs.Russian
                GetLanguageCodeFromExcelLangId = "ru"

            Case eXLLangCodeIDs.SimplifiedChinese
                GetLanguageCodeFromExcelLangId = "zh"

            Case eXLLangCodeIDs.Spanish
                GetLanguageCodeFromExcelLangId = "es"

            Case eXLLangCodeIDs.Swedish
                GetLanguageCodeFromExcelLangId = "sv"

            Case eXLLangCodeIDs.Thai
                GetLanguageCodeFromExcelLangId = "th"

            ' Traditional and Simplified Chinese share the zh folder; any unlisted ID falls
            ' through and returns Nothing.
            Case eXLLangCodeIDs.TraditionalChinese
                GetLanguageCodeFromExcelLangId = "zh"

            Case eXLLangCodeIDs.Turkish
                GetLanguageCodeFromExcelLangId = "tr"

            Case eXLLangCodeIDs.Urdu
                GetLanguageCodeFromExcelLangId = "ur"

            Case eXLLangCodeIDs.Vietnamese
                GetLanguageCodeFromExcelLangId = "vi"

        End Select

    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object; "C:\App" becomes "C:\App\", while a
    ''' path that already ends in a backslash comes back unchanged.
    ''' </summary>
    Public Function WrapPath(ByVal Path As String)

        WrapPath = Path & IIf(Right(Path, 1) = "\", "", "\")

    End Function

    ''' <summary>
    ''' Dir returns the first matching file name, or an empty string when nothing matches; the
    ''' length check also rejects an empty name.
    ''' </summary>
    Public Function DoesFileExist(ByVal strName As String) As Boolean

        ''Returns Boolean statement based on whether file with strName full path is populated (true) or non-existent (false)
        If Dir(strName, FileAttribute.Normal) <> "" _
        And (Len(strName) > 0) Then

            DoesFileExist = True

        Else

            DoesFileExist = False

        End If
        
    End Function

End Module
