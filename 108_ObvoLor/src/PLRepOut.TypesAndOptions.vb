' Declares private enumerations for operators, licence levels, entity groups and report types,
' plus structures for report info and export options. It also supplies the defaults and helper
' routines used for report import and export. The initializer sets the prompt flags, resource
' holder and empty lookup-file paths that later helpers read, and UserSetMandatoryProperty depends
' on a lookup path being assigned before it is called. A report's internal version is kept as text
' in report.extra_2 and is shared by the get, initialise and increment routines. Progress calls
' pass through to modSimpleStatus unless suppression is set.
Partial Public Class PLRepOut
#Region "Begin Private Enums"

    Private Enum eOperators
        eEqualTo = 1
        eGreaterThan = 2
        eLessThan = 3
        eLessThanOrEqualTo = 4
        eGreaterThanOrEqualTo = 5
        eIsLike = 6
        eNotEqualTo = 7
        eBeginsWith = 8
        eEndsWith = 9
        eContains = 10
        eDoesNotBeginWith = 11
        eDoesNotEndWith = 12
        eDoesNotContain = 13
        eIsNull = 14
        eIsNotNull = 15
        eIsNotLike = 16
        eIn = 17
        eNotIn = 18
        eInSubQuery = 19
        eNotInSubQuery = 20
        eInParallelQuery = 21
        eNotInParallelQuery = 22
    End Enum

    Private Enum eLicenseLevel
        eMaster = 0
        eHighEnd = 1
        eLowEnd = 2
        eDeveloper = 3
    End Enum

    ''' <summary>
    ''' Members after the first take consecutive values, so eDisplay is 2 and eCubePageDimension is
    ''' 16.
    ''' </summary>
    Private Enum enumRptEntityGroups
        eSourceContainer = 1
        eDisplay
        eFilter
        eParameter
        eSort
        eOutputTo
        eAggFilter
        eAggParameter
        eUnionChildReport
        eCubeColDimension
        eCubeRowDimension
        eCubeMeasure
        eCubeDefDimension
        eCubeDefMeasure
        eCubeDefLevel
        eCubePageDimension
    End Enum

    ''' <summary>
    ''' eNormalReport gets 0 implicitly and eConsolidationReport is -1. Members after
    ''' eSubQueryReport count on from 2, so eUnionReport is 3 and eFusionHTML is 12, and no member
    ''' has the value 1.
    ''' </summary>
    Public Enum enumReportTypes
        eNormalReport
        eConsolidationReport = -1
        eSubQueryReport = 2
        eUnionReport
        eCubeReport
        eCubeDef
        eExcelLinkReport
        eETLDataPump
        eETLScript
        eETLDBCloner
        eETLPackage
        eFusionXML
        eFusionHTML
    End Enum

#End Region

#Region "Begin Variable Declarations"

    Private Structure udtRepInfo
        Dim Name As String
        Dim Source As String
        Dim Company As String
        Dim CreatedAt As String
        Dim TemplateName As String
        Dim TemplateSize As Integer
        Dim CheckSum As Integer
        Dim OriginalConnection As String
        Dim OriginalConnectionType As String
        Dim ExportLibVersion As String
    End Structure

    Private Structure udtExportOptions
        Dim UseExportOptions As Boolean

        Dim UseAnyoneImport As Boolean
        Dim UseAnyoneImportAndStamp As Boolean
        Dim UseNamedCompany As Boolean
        Dim UseNamedCompanyName As String

        Dim CreatorOwnerShipRetainCurrent As Boolean
        Dim CreatorOwnerShipRemove As Boolean
        Dim CreatorOwnerShipChangeToNamed As Boolean
        Dim CreatorOwnerShipChangeName As String
        Dim CreatorOwnerShipChangeToDestination As Boolean

        Dim HipeIPContainer As Boolean
        Dim HipeIPExpression As Boolean
    End Structure

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Builds the version list offered in the selectors, newest first. A caller-supplied
    ''' MetabaseVersionOptions is returned as is. Otherwise the current version leads, followed by
    ''' the fixed releases below it. Comparisons are on strings with a strict greater-than, so a
    ''' current version equal to a fixed release is not listed twice.
    ''' </summary>
    Private Function GetMetabaseVerOptions() As String()
        Dim lstrVersion As String
        Dim lstrReturn() As String

        'Return an array of string to pupulate the listbox selectors
        If IsNothing(MetabaseVersionOptions) Then
            lstrVersion = GetMetabaseVersion()

            If lstrVersion > "5.0.0" Then
                lstrReturn = AddToStringArray(lstrReturn, lstrVersion)

                ' For example, current "6.9.0" in a solution outside the excluded ones yields
                ' 6.9.0, 6.8.1, 6.8.0, 6.5.7, 6.4.0, 6.0.2, 6.0.0 and 5.0.0, while Health and
                ' Safety or Condition Monitoring stop after 6.8.1.
                If lstrVersion > "6.8.1" Then lstrReturn = AddToStringArray(lstrReturn, "6.8.1")

                If Not IsIn(New Object() {eSolutions.HealthAndSafety, eSolutions.ConditionMonitoring}, mlngSolutionID) Then
                    If lstrVersion > "6.8.0" Then lstrReturn = AddToStringArray(lstrReturn, "6.8.0")
                    If lstrVersion > "6.5.7" Then lstrReturn = AddToStringArray(lstrReturn, "6.5.7")
                    If lstrVersion > "6.4.0" Then lstrReturn = AddToStringArray(lstrReturn, "6.4.0")
                    If lstrVersion > "6.0.2" Then lstrReturn = AddToStringArray(lstrReturn, "6.0.2")
                    If lstrVersion > "6.0.0" Then lstrReturn = AddToStringArray(lstrReturn, "6.0.0")

                    If Not (mlngSolutionID = eSolutions.ProceedsManagement) And Not (mlngSolutionID = eSolutions.LoanManagement) Then
                        lstrReturn = AddToStringArray(lstrReturn, "5.0.0")
                    Else
                        'We don't show ether options to PML or PLM as they will
                        'only ever deal with the current version.
                    End If
                End If
            Else
                'There is only one option ...5.0.0
                lstrReturn = AddToStringArray(lstrReturn, lstrVersion)
            End If
        Else
            'version options have been provided, use these.
            lstrReturn = MetabaseVersionOptions
        End If
        Return lstrReturn

    End Function
    'Note : May not be the same as the physical sequence
    Private Function GetFieldListWithMBOmmisions(ByVal TableName As String, ByVal IncludeFieldsUpToForReport As String)
        ' Returns the table's column names as a comma-separated bracketed list in recordset field
        ' order. The list stops after the column named IncludeFieldsUpToForReport, which is
        ' included, and lists every column if no name matches. For example, columns id, name and
        ' code with "name" give "[id], [name]".
        Dim rsTemp As ADOR.Recordset
        Dim fldCurr As ADOR.Field
        Dim strSQL As String

        Dim strList As String   'Var ListOfFieldsToWrite as string
        ' SQL Server Compact needs the parenthesised TOP(1) form. In both forms a ] in the table
        ' name is doubled so the bracketed identifier stays intact, and only one row is requested
        ' because only the field metadata is read.
        If Not GData.IsConnectionForSQLCE() Then
            strSQL = "SELECT TOP 1 * FROM [" & Replace(TableName, "]", "]]") & "]"
        Else
            strSQL = "SELECT TOP(1) * FROM [" & Replace(TableName, "]", "]]") & "]"
        End If

        rsTemp = GData.GetDataRecordset(strSQL)
        For Each fldCurr In rsTemp.Fields
            ' strList starts empty, so the separator goes before every column except the first.
            If strList > vbNullString Then strList = strList & ", "
            strList = strList & "[" & fldCurr.Name & "]"
            If fldCurr.Name = IncludeFieldsUpToForReport Then Exit For
        Next
        If rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        rsTemp = Nothing

        Return strList

    End Function

#End Region

    ''' <summary>
    ''' Sets the defaults each new instance starts from: all prompts on, containers attached,
    ''' template files not replaced and no solution. The lookup and specifier file paths start
    ''' empty, which makes UserSetMandatoryProperty cancel with IMPORT_CANCELLED until a path is
    ''' assigned.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Me.OLAPMode = False
        Me.ETLMode = False

        mlngSolutionID = 0

        mblnAttacheContainers = True
        mblnReplaceXLTFiles = False

        mblnPromptAttacheContainers = True
        mblnPromptReplaceXLTFiles = True
        mblnPromptImportSucceed = True
        mblnPromptImportWindow = True
        mblnSameFolderForAllReportsInBundle = True

        mblnPromptExportSucceed = True
        mblnPromptExportMetabaseVersion = True

        ' Creates the resource holder used for localised error text such as the ClearBookRanges
        ' message; Class_Terminate_Renamed releases it.
        GRES = New CResxImp
        GRES.ResourcesCollection = New Collection

        mstrAdminToolAlias = "Administrator Tool"
        mstrReportManagerAlias = "Report Manager"

        mblnSuppressProgressWindow = False

        mblnIncrementVersionOnExport = False

        mblnRequireSystemType = False
        mblnRequirereportFunctionalType = False
        mstrSystemTypeLookpFile = ""
        mstrReportFunctionalTypeLookupFile = ""

        mblnRequireTargetConnectionSpecifier = False
        mstrTargetConnectionSpecifierFile = ""

        mblnRequireTargetFolderSpecifier = False
        mstrTargetFolderSpecifierFile = ""

        mblnExportInNewVersionedFormat = False

        mblnCreateTextFileForVersionControl = False

    End Sub
    Public Sub New()           'Class_Initialize
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Resolves a connection name to its id in connection_info, doubling quotes for the SQL
    ''' literal. An empty name, or a name with no matching row, is returned unchanged. For example,
    ''' "Sales" stored with id 12 returns "12".
    ''' </summary>
    Private Function GetParseDataPumpConnection(ByVal ConnName As String) As String

        If ConnName > vbNullString Then

            Dim lstrData As String
            lstrData = MapNull(GData.GetDataValue("SELECT id FROM connection_info WHERE name = '" & Replace(ConnName, "'", "''") & "'"), vbNullString)

            If lstrData > vbNullString Then Return lstrData
            Return ConnName
        Else
            Return ConnName
        End If

    End Function

    ''' <summary>
    ''' Works on a copy: the workbook is copied to the temp folder with a "~tmp" prefix and each
    ''' semicolon-separated range name is removed from it in Excel. The saved copy's path is
    ''' returned and BookName stays unchanged. Any error closes the workbook, quits Excel, deletes
    ''' the copy and re-raises the original error number.
    ''' </summary>
    Private Function ClearBookRanges(ByVal BookName As String, ByVal RangeClearing As String) As String

        On Error GoTo BAD_CLEARBOOKRANGES

        Dim CurWorkBook As Object
        Dim strRangeName As String
        Dim blnTempCopyMade As Boolean
        Dim oXL As Object

        oXL = TryGetObject("Excel.Application", True, "CANT_GET_OBJECT")

        Dim TempName As String
        TempName = WrapPath(WinTempPath()) & "~tmp" & StripFileFromPath(BookName)
        ' A copy left by an earlier call is deleted first so the copy starts from the current
        ' source.
        If DoesFileExist(TempName, False) Then Kill(TempName)
        FileCopy(BookName, TempName)

        ' Set only after the copy exists, so the handler deletes nothing it did not create.
        blnTempCopyMade = True

        CurWorkBook = oXL.Workbooks.Open(TempName, 0, , , , , , , , Editable:=True)

        'set loop control variables 
        Dim Ranges As Object
        Dim I As Integer
        ' Names are split on ";" and then trimmed, so "Total; Header" clears Total and Header.
        Ranges = Split(RangeClearing, ";")

        'loop through all the available variables in the rangesstring
        'remove all the named ranges assoc with a spec. variable
        For I = LBound(Ranges) To UBound(Ranges)
            strRangeName = Trim(Ranges(I))
            'removes single name.
            ClearBookRangeName(CurWorkBook, strRangeName, False, False)
        Next

        ' Cleared after the loop so a failure while saving or closing is not reported against the
        ' last range name.
        strRangeName = vbNullString

        If Not (CurWorkBook Is Nothing) Then
            CurWorkBook.Application.Visible = True
            CurWorkBook.Application.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized
            CurWorkBook.Application.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized
        End If

        CurWorkBook.Save()
        CurWorkBook.Close()

        If oXL IsNot Nothing Then
            oXL.QUIT()
            oXL = Nothing
        End If
        oXL = Nothing

        ' Returning here keeps the success path out of the error handler below.
        Return TempName

BAD_CLEARBOOKRANGES:

        Dim lstrErr As String   'Var lstrErr as string
        Dim llngERR As Integer  'Var llngErr as integer

        lstrErr = Err.Description
        llngERR = Err.Number

        'removes oXL from memory

        If CurWorkBook IsNot Nothing Then CurWorkBook.Close()

        If oXL IsNot Nothing Then
            oXL.QUIT()
            oXL = Nothing
        End If

        If blnTempCopyMade Then
            Kill(TempName)
        End If

        ' The localised range-name prefix is added only when the failure happened while a name was
        ' being cleared.
        Err.Raise(llngERR, , IIf(strRangeName > vbNullString, GRES.ERROR_OBVOLOR_CLEARBOOKRANGES(strRangeName), "") & lstrErr)

    End Function

    Private Sub Class_Terminate_Renamed()

        GRES = Nothing

    End Sub

#Region " Extension Options"


    ''' <summary>
    ''' Reads the stored version, adds one and writes it back to report.extra_2 as quoted text. A
    ''' null or non-numeric value reads as 0 and so becomes 1, while a stored 4 becomes 5.
    ''' </summary>
    Private Sub IncrementReportInternalVersion(ByVal ReportID As Integer)

        Dim mintVersion As Integer = GetReportInternalVersion(ReportID)

        mintVersion = mintVersion + 1

        GData.ExecTransaction("UPDATE report SET extra_2 = '" & mintVersion & "' WHERE id = " & ReportID)

    End Sub
    ''' <summary>
    ''' Seeds extra_2 with 1 only when it is null or empty, leaving any existing version untouched.
    ''' </summary>
    Private Sub InitialisReportInternalVersionIfRequired(ByVal ReportID As Integer)

        GData.ExecTransaction("UPDATE report SET extra_2 = '1' WHERE id = " & ReportID & " AND (extra_2 IS NULL OR extra_2 = '')")

    End Sub

    ''' <summary>
    ''' Null maps to "0", and any other non-numeric text also yields 0.
    ''' </summary>
    Private Function GetReportInternalVersion(ByVal ReportID As Integer) As Integer

        Dim mstrVersion As String = MapNull(GData.GetDataValue("SELECT extra_2 FROM report WHERE id = " & ReportID), "0")

        If IsNumeric(mstrVersion) Then
            Return CInt(mstrVersion)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Makes sure a report column holds a value listed in the lookup file. A missing path or file
    ''' stops with IMPORT_CANCELLED. Otherwise a blank value, or one absent from the list, is
    ''' replaced by the user's choice from a popup, and a cancelled or empty choice raises
    ''' EXPORT_CANCELLED. FieldName is placed into the SQL as is, so it must be a column name.
    ''' </summary>
    Private Sub UserSetMandatoryProperty(ByVal ReportID As Integer, ByVal FieldName As String, ByVal Descriptive As String, ByVal LookupFile As String)


        If Not LookupFile > vbNullString Then

            MsgBox("The Lookupf file for [" & Descriptive & "] has not been set", vbOKOnly + vbExclamation, "Missing File")
            GLOB.ObvoLor.Errors("IMPORT_CANCELLED").RaiseMe()
        End If

        If Not DoesFileExist(LookupFile, False) Then

            MsgBox("The required file of Types [" & LookupFile & "] does not exist", vbOKOnly + vbExclamation, "Missing File")
            GLOB.ObvoLor.Errors("IMPORT_CANCELLED").RaiseMe()

        End If

        Dim mstrEntry As String = MapNull(GData.GetDataValue("SELECT " & FieldName & " FROM report WHERE id = " & ReportID), "")

        Dim mvarTypes As Object

        mvarTypes = GetLookupTextFileEntries(LookupFile)

        If IsArray(mvarTypes) Then

            ' The warning shows only for a non-empty value outside the list; a blank value goes
            ' straight to the popup.
            If Not IsIn(mvarTypes, mstrEntry) And mstrEntry <> vbNullString Then MsgBox(mstrEntry & " is not in the list of allowed " & Descriptive & ". Please choose another " & Descriptive, vbOKOnly + vbInformation, "Type not allowed")

            If Not IsIn(mvarTypes, mstrEntry) Or Trim(mstrEntry) = "" Then
                Dim mvarUserChoice As Object

                mvarUserChoice = GetSelectedPopup(mvarTypes, False, Descriptive, Nothing, 0, False, -1)

                If IsArray(mvarUserChoice) Then

                    ' Only the first selected entry is used.
                    mvarUserChoice = mvarUserChoice(0)

                    If IsNothing(mvarUserChoice) Then
                        GLOB.ObvoLor.Errors("EXPORT_CANCELLED").RaiseMe()
                    Else
                        ' Quotes in the chosen text are doubled for the SQL literal.
                        GData.ExecTransaction("UPDATE report SET " & FieldName & "  = '" & Replace(CStr(mvarUserChoice), "'", "''") & "' WHERE id = " & ReportID)
                    End If
                Else
                    GLOB.ObvoLor.Errors("EXPORT_CANCELLED").RaiseMe()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each of these four wrappers pairs a report column with its label and lookup file:
    ''' system_code, extra_3, extra_4 and extra_5.
    ''' </summary>
    Private Sub UserSetSystemType(ByVal ReportID As Integer)

        UserSetMandatoryProperty(ReportID, "system_code", "System Type", mstrSystemTypeLookpFile)

    End Sub

    Private Sub UserSetReportType(ByVal ReportID As Integer)

        UserSetMandatoryProperty(ReportID, "extra_3", "Report Functional Type", mstrReportFunctionalTypeLookupFile)

    End Sub

    Private Sub UserSetTargetConnectionName(ByVal ReportID As Integer)

        UserSetMandatoryProperty(ReportID, "extra_4", "Target Connection Name", mstrTargetConnectionSpecifierFile)

    End Sub

    Private Sub UserSetTargetFolderName(ByVal ReportID As Integer)

        UserSetMandatoryProperty(ReportID, "extra_5", "Target folder Name", mstrTargetFolderSpecifierFile)

    End Sub


    ''' <summary>
    ''' Returns the file's lines, split on CRLF after trimming surrounding spaces, so "A" CRLF "B"
    ''' gives {"A","B"}. A missing file returns Nothing, which the IsArray check in
    ''' UserSetMandatoryProperty skips.
    ''' </summary>
    Private Function GetLookupTextFileEntries(ByVal File As String)

        Dim Data As String

        If DoesFileExist(File, False) Then
            Data = GetFileAsString(File)
            Return Split(Trim(Data), vbCrLf)
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Forwards to the shared status form unless mblnSuppressProgressWindow is set; a Value of -1
    ''' closes that form.
    ''' </summary>
    Private Sub ShowSimpleProgress(ByVal Value As Integer, ByVal Max As Integer, ByVal Min As Integer, ByVal Title As String)

        If Not mblnSuppressProgressWindow Then modSimpleStatus.ShowSimpleProgress(Value, Max, Min, Title)

    End Sub

    ''' <summary>
    ''' Writes Data to filename, first deleting an existing file when DeleteFileIFExist converts to
    ''' True, for example "True". A failed delete or write is re-raised as vbObjectError with a
    ''' message naming the file.
    ''' </summary>
    Private Sub msubCreateTextFileForVersionControl(ByVal Data As String, ByVal filename As String, ByVal DeleteFileIFExist As String)

        Dim lngErr As Integer   'Var lngErr as integer
        Dim strErr As String    'Var strErr as string

        If DeleteFileIFExist Then
            If DoesFileExist(filename, False) Then

                On Error GoTo BAD_CHECKOUT
                Kill(filename)
                ' Handling is reset after each guarded step so errors elsewhere are not reported
                ' as delete or write failures.
                On Error GoTo 0
            End If
        End If

        On Error GoTo BAD_WRITE_FILE
        SaveStringAsFile(Data, filename, True)
        On Error GoTo 0

        Exit Sub

BAD_CHECKOUT:

        Err.Raise(vbObjectError, "", "Could not overwrite the file " & filename & ". Please make sure it is checked out.")
        Exit Sub

BAD_WRITE_FILE:

        Err.Raise(vbObjectError, "", "Could not create or write to the the file " & filename & ". Please make sure it is checked out.")
        Exit Sub

    End Sub
#End Region

End Class
