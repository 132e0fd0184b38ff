''' <summary>
''' Converts between Excel file-format codes, file extensions and localized format descriptions, and
''' checks whether an Excel version can handle a given file. Each extension is built from a stem,
''' "xls" for workbooks or "xlt" for templates, plus one suffix letter: none, b, m or x.
''' GetExcelFileFormatFromExtension reverses that mapping and returns 0 when the extension is not
''' recognised. The two by-version checks parse a file name into a code and pass it to
''' IsExcelFileTypeSupported, which looks it up in SupportedExcelFormatIDsAll and can raise a named
''' error. WorkbookOpen and IsSheetDeleted probe live Excel objects by catching the errors they
''' raise.
''' </summary>
Module modExcelFunctions
    'ANY VALUES LESS THAN 12 IS OK FOR EXCEL 2003 OR OLDER:
    Public Const xlOpenXMLWorkbook As Integer = 51
    Public Const xlOpenXMLWorkbookMacroEnabled As Integer = 52
    Public Const xlExcel12 As Integer = 50
    Public Const xlExcel8 As Integer = 56
    Public Const xlOpenXMLTemplateMacroEnabled As Integer = 53
    Public Const xlOpenXMLTemplate As Integer = 54

    ''' <summary>
    ''' Looks up the workbook by name in the late-bound Workbooks collection. A missing name raises
    ''' an error, which the handler turns into False, so any other COM failure also reads as not
    ''' open.
    ''' </summary>
    Public Function WorkbookOpen(ByRef ExcelApp As Object, ByVal WorkBookName As String) As Boolean
        Dim bkListing As Object
        WorkbookOpen = False
        On Error GoTo ErrHandler
        bkListing = ExcelApp.Workbooks(WorkBookName)
        If Len(bkListing.Name) > 0 Then
            WorkbookOpen = True
        End If
        Exit Function
ErrHandler:
        WorkbookOpen = False
    End Function

    ''' <summary>
    ''' For version 12 and above it returns four codes: xlExcel8 and xlExcel12, which have no
    ''' separate template code, plus either the template or the workbook Open XML pair. Below
    ''' version 12 it returns only xlExcel8.
    ''' </summary>
    Public Function SupportedExcelFormatIDs(ByVal Version As Integer, ByVal Templates As Boolean) As Integer()
        If Version >= 12 And Not Templates = True Then
            SupportedExcelFormatIDs = New Integer() {modExcelFunctions.xlExcel8, modExcelFunctions.xlExcel12, _
                                                     modExcelFunctions.xlOpenXMLWorkbookMacroEnabled, modExcelFunctions.xlOpenXMLWorkbook}
        ElseIf Version >= 12 And Templates = True Then
            SupportedExcelFormatIDs = New Integer() {modExcelFunctions.xlExcel8, modExcelFunctions.xlExcel12, _
                                         modExcelFunctions.xlOpenXMLTemplateMacroEnabled, modExcelFunctions.xlOpenXMLTemplate}
        Else
            SupportedExcelFormatIDs = New Integer() {modExcelFunctions.xlExcel8}
        End If
    End Function

    ''' <summary>
    ''' Returns the union of both lists, so IsExcelFileTypeSupported accepts a template code even
    ''' when the file is treated as a workbook.
    ''' </summary>
    Public Function SupportedExcelFormatIDsAll(ByVal Version As Integer) As Integer()
        If Version >= 12 Then
            SupportedExcelFormatIDsAll = New Integer() {modExcelFunctions.xlExcel8, modExcelFunctions.xlExcel12, _
                                     modExcelFunctions.xlOpenXMLWorkbookMacroEnabled, modExcelFunctions.xlOpenXMLWorkbook, _
                                     modExcelFunctions.xlOpenXMLTemplateMacroEnabled, modExcelFunctions.xlOpenXMLTemplate}
        Else
            SupportedExcelFormatIDsAll = New Integer() {modExcelFunctions.xlExcel8}
        End If
    End Function

    ''' <summary>
    ''' Always passes workbook codes, yet the text still follows Templates, because
    ''' GetExcelFormatDescription takes its stem and noun from Templates. Index i therefore
    ''' describes the same format as index i of SupportedExcelFormatIDs.
    ''' </summary>
    Public Function SupportedExcelFormatDescriptions(ByVal Version As Integer, ByVal Templates As Boolean) As String()
        If Version >= 12 Then
            SupportedExcelFormatDescriptions = New String() {GetExcelFormatDescription(modExcelFunctions.xlExcel8, Templates), GetExcelFormatDescription(modExcelFunctions.xlExcel12, Templates), _
                                     GetExcelFormatDescription(modExcelFunctions.xlOpenXMLWorkbookMacroEnabled, Templates), GetExcelFormatDescription(modExcelFunctions.xlOpenXMLWorkbook, Templates)}
        Else
            SupportedExcelFormatDescriptions = New String() {GetExcelFormatDescription(modExcelFunctions.xlExcel8, Templates)}
        End If
    End Function

    ''' <summary>
    ''' For example, 52 with Templates False gives "xls" &amp; "m" = "xlsm", and 54 with Templates
    ''' True gives "xltx". Any unrecognised code returns the bare stem.
    ''' </summary>
    Public Function GetExcelFormatExtension(ByVal FileFormat As Integer, ByVal Templates As Boolean) As String
        If Templates Then
            GetExcelFormatExtension = "xlt"
        Else
            GetExcelFormatExtension = "xls"
        End If
        If FileFormat = modExcelFunctions.xlExcel8 Then
            GetExcelFormatExtension = GetExcelFormatExtension
        ElseIf FileFormat = modExcelFunctions.xlExcel12 Then
            GetExcelFormatExtension = GetExcelFormatExtension & "b"
        ElseIf FileFormat = modExcelFunctions.xlOpenXMLWorkbookMacroEnabled Or FileFormat = modExcelFunctions.xlOpenXMLTemplateMacroEnabled Then
            GetExcelFormatExtension = GetExcelFormatExtension & "m"
        ElseIf FileFormat = modExcelFunctions.xlOpenXMLWorkbook Or FileFormat = modExcelFunctions.xlOpenXMLTemplate Then
            GetExcelFormatExtension = GetExcelFormatExtension & "x"
        End If
    End Function

    ''' <summary>
    ''' The return variable first holds the stem, so the extension shown in brackets matches
    ''' GetExcelFormatExtension. For example, 51 gives the XL_2007 label, the workbook noun and "
    ''' (*.xlsx)". An unknown code returns only "xls" or "xlt".
    ''' </summary>
    Public Function GetExcelFormatDescription(ByVal FileFormat As Integer, ByVal Templates As Boolean) As String
        Dim fnd As String
        If Templates Then
            GetExcelFormatDescription = "xlt"
            fnd = GLOB.AXLentAdmin.GetLabel("XL_TEMPLATE_NAME")
        Else
            GetExcelFormatDescription = "xls"
            fnd = GLOB.AXLentAdmin.GetLabel("XL_WORKBOOK_NAME")
        End If
        If FileFormat = modExcelFunctions.xlExcel8 Then
            GetExcelFormatDescription = GLOB.AXLentAdmin.GetLabel("XL_97_TO_2003") & " " & fnd & " (*." & GetExcelFormatDescription & ")"
        ElseIf FileFormat = modExcelFunctions.xlExcel12 Then
            GetExcelFormatDescription = GLOB.AXLentAdmin.GetLabel("XL_2007") & " " & GLOB.AXLentAdmin.GetLabel("OBJ_BINARY") & " " & fnd & " (*." & GetExcelFormatDescription & "b)"
        ElseIf FileFormat = modExcelFunctions.xlOpenXMLWorkbookMacroEnabled Or FileFormat = modExcelFunctions.xlOpenXMLTemplateMacroEnabled Then
            GetExcelFormatDescription = GLOB.AXLentAdmin.GetLabel("XL_2007") & " " & GLOB.AXLentAdmin.GetLabel("OBJ_MACRO_ENABLED") & " " & fnd & " (*." & GetExcelFormatDescription & "m)"
        ElseIf FileFormat = modExcelFunctions.xlOpenXMLWorkbook Or FileFormat = modExcelFunctions.xlOpenXMLTemplate Then
            GetExcelFormatDescription = GLOB.AXLentAdmin.GetLabel("XL_2007") & " " & fnd & " (*." & GetExcelFormatDescription & "x)"
        End If
    End Function

    ''' <summary>
    ''' Each candidate extension is compared through StrEqual against the stem chosen by Templates.
    ''' For example, "a.xltm" with Templates True yields 53, but with Templates False the stem is
    ''' "xls", so nothing matches and the result is 0.
    ''' </summary>
    Public Function GetExcelFileFormatFromExtension(ByVal FileName As String, ByVal Templates As Boolean) As Integer
        Dim fileExtension As String = GetFileExtension(FileName)
        Dim ft As String
        If Templates Then
            ft = "xlt"
        Else
            ft = "xls"
        End If
        If StrEqual(fileExtension, ft) Then
            GetExcelFileFormatFromExtension = modExcelFunctions.xlExcel8
        ElseIf StrEqual(fileExtension, ft & "b") Then
            GetExcelFileFormatFromExtension = modExcelFunctions.xlExcel12
        ElseIf StrEqual(fileExtension, ft & "m") Then
            GetExcelFileFormatFromExtension = IIf(Templates, modExcelFunctions.xlOpenXMLTemplateMacroEnabled, modExcelFunctions.xlOpenXMLWorkbookMacroEnabled)
        ElseIf StrEqual(fileExtension, ft & "x") Then
            GetExcelFileFormatFromExtension = IIf(Templates, modExcelFunctions.xlOpenXMLTemplate, modExcelFunctions.xlOpenXMLWorkbook)
        Else
            GetExcelFileFormatFromExtension = 0
        End If
    End Function

    ''' <summary>
    ''' Unlike GetExcelFormatExtension, the m and x branches match only the code that fits
    ''' Templates. For example, 52 with Templates True falls through and returns the bare "xlt".
    ''' </summary>
    Public Function GetExcelFileExtensionFromFormat(ByVal FileFormat As Integer, Optional ByVal Templates As Boolean = False) As String
        If Templates Then
            GetExcelFileExtensionFromFormat = "xlt"
        Else
            GetExcelFileExtensionFromFormat = "xls"
        End If
        If FileFormat = modExcelFunctions.xlExcel8 Then
            GetExcelFileExtensionFromFormat = GetExcelFileExtensionFromFormat
        ElseIf FileFormat = modExcelFunctions.xlExcel12 Then
            GetExcelFileExtensionFromFormat = GetExcelFileExtensionFromFormat & "b"
        ElseIf FileFormat = IIf(Templates, modExcelFunctions.xlOpenXMLTemplateMacroEnabled, modExcelFunctions.xlOpenXMLWorkbookMacroEnabled) Then
            GetExcelFileExtensionFromFormat = GetExcelFileExtensionFromFormat & "m"
        ElseIf FileFormat = IIf(Templates, modExcelFunctions.xlOpenXMLTemplate, modExcelFunctions.xlOpenXMLWorkbook) Then
            GetExcelFileExtensionFromFormat = GetExcelFileExtensionFromFormat & "x"
        End If
    End Function

    Public Function IsExcelFileTypeSupported(ByVal FileFormat As Integer, ByVal Templates As Boolean, ByVal ExcelVersion As Integer, Optional ByVal ThrowErrorIfNot As Boolean = False) As Boolean
        Dim allFormats As Object = SupportedExcelFormatIDsAll(ExcelVersion)
        ' 0 is the unknown-extension result of GetExcelFileFormatFromExtension. It gets its own
        ' error before the version list is consulted.
        If FileFormat = 0 Then
            IsExcelFileTypeSupported = False
            If ThrowErrorIfNot Then GLOB.AXLentAdmin.Errors("EXCEL_FILE_FORMAT_NOT_KNOWN").RaiseMe()
            Exit Function
        End If
        If IsIn(allFormats, FileFormat) Then
            IsExcelFileTypeSupported = True
        Else
            IsExcelFileTypeSupported = False
            ' The error is raised only when ThrowErrorIfNot is set. Its message arguments are the
            ' version number and the format description.
            If ThrowErrorIfNot Then GLOB.AXLentAdmin.Errors("EXCEL_VERSION_DOES_NOT_SUPPORT_FILE_TYPE").RaiseMe(New Object() {ExcelVersion, GetExcelFormatDescription(FileFormat, Templates)})
            Exit Function
        End If
    End Function

    Public Function IsExcelTemplateSupportedByVersion(ByVal FileName As String, ByVal ExcelVersion As Integer _
                                              , Optional ByVal ThrowErrorIfNot As Boolean = False) As Boolean
        Dim allFormats
        ' Parsing uses the template stem, so the code is non-zero only when the extension matches
        ' a variant built on "xlt".
        Dim ff As Integer = GetExcelFileFormatFromExtension(FileName, True)
        Return IsExcelFileTypeSupported(ff, True, ExcelVersion, ThrowErrorIfNot)
    End Function

    Public Function IsExcelFileSupportedByVersion(ByVal FileName As String, ByVal ExcelVersion As Integer _
                                              , Optional ByVal ThrowErrorIfNot As Boolean = False) As Boolean
        Dim allFormats
        Dim ff As Integer = GetExcelFileFormatFromExtension(FileName, False)
        Return IsExcelFileTypeSupported(ff, False, ExcelVersion, ThrowErrorIfNot)
    End Function

    ''' <summary>
    ''' Error 424 is the VB "Object required" error. It is treated as the sign of a deleted sheet,
    ''' while any other error, or none, gives False. As a side effect, a live hidden sheet becomes
    ''' visible.
    ''' </summary>
    Public Function IsSheetDeleted(ByRef TheSheet As Object) As Boolean
        On Error Resume Next
        TheSheet.Visible = True
        If Err.Number = 424 Then
            IsSheetDeleted = True
        Else
            IsSheetDeleted = False
        End If
    End Function


End Module
