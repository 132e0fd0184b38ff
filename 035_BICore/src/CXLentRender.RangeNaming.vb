Imports Evdavia.Core.Classes.XmlManifest
Imports EVDAVIA.Core.Objects

Partial Friend Class CXLentRender


    ' Events


    ' Properties

#Region "_____________________ Naming Of Ranges method ___________________"
    Private Sub AddNameRanges(ByVal DataColumnCounts As Object, ByRef TheBook As Object, ByVal arrXLFormulaCols As Object)
        Dim lCalculationOldSetting As Integer
        On Error GoTo Err_AddNameRanges
        Dim i As Integer
        Dim ColCntInt As Integer
        Dim SheetCntInt As Integer
        Dim DataColumnCountsLbound As Integer
        Dim SheetData As Object
        Dim ColName As String
        Dim strError As String
        Dim RowCnt As Integer
        Dim bRemovingNames As Boolean
        Dim bNamingColumns As Boolean
        Dim strLegalName As String
        Dim bOff As Boolean
        bOff = GSesh("ToggleCalcOffDuringRangeNaming")
        If bOff Then
            lCalculationOldSetting = TheBook.Application.Calculation
            Dim argappCalc = TheBook.Application
            TrySetAppCalcMethodNoFail(argappCalc, XLCalculationMode.xlCalculationManual)
            TheBook.Application = argappCalc
        End If
        Dim objNamedRanges As Collection
        objNamedRanges = New Collection
        DataColumnCountsLbound = LBound(DataColumnCounts)
        Dim strSrc As String
        For i = OutputSheetLBound To OutputSheetUBound
            SheetCntInt = OutPutRanges(i)
            SheetData = Me(SheetCntInt, False)
            If Not objNamedRanges.IsInCollection(SheetData.Name) Then
                objNamedRanges.Add(SheetData.Name, SheetData.Name)
                RowCnt = SheetData.UsedRange.Rows.count
                bRemovingNames = True
                RemoveNamesByLookup(TheBook, SheetData.Name)
                bRemovingNames = False
                With SheetData
                    bNamingColumns = True
                    For ColCntInt = 0 To DataColumnCounts(DataColumnCountsLbound) - 1
                        ColName = .Cells(1, ColCntInt + 1).Value
                        strSrc = .Name
                        strLegalName = LegitimiseNamedRange(ColName, strSrc)
                        .Name = strSrc
                        ColName = strLegalName
                        If ColName > "" Then
                            With .Columns(ColCntInt + 1)
                                .Name = "'" & .Parent.Name & "'!" & ColName
                            End With
                        End If
                        ColName = ""
                    Next
                    AddUsedDataRangeName(SheetData, "RawData", .UsedRange)
                    'Add Excel named range indicating columns that cannot be formatted as values
                    ColName = "RawDataCols"
                    Dim oRawDataCols As Object = SheetData.Range(.Columns(1), .Columns(.UsedRange.Columns.count))
                    With oRawDataCols
                        .Name = "'" & .Parent.Name & "'!" & ColName
                    End With
                    bNamingColumns = False
                End With
            End If
            DataColumnCountsLbound = DataColumnCountsLbound + 1
        Next

        If goIxsaNixFactory.ExcelVersion() >= 12 Then DeleteAllImportantEvdaviaNamedRanges(TheBook)
        On Error Resume Next
        If GSesh("@AUTO_CONN_CATALOG@") > "" Then
            AddBookDefinedNameScrambled(TheBook, "AUTO_CONN_CATALOG", GSesh("@AUTO_CONN_CATALOG@"), False, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "AUTO_CONN_SERVER", GSesh("@AUTO_CONN_SERVER@"), False, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "AUTO_CONN_USER", GSesh("@AUTO_CONN_USER@"), True, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "AUTO_CONN_PASSWORD", GSesh("@AUTO_CONN_PASSWORD@"), True, "SV", False, False, False)
        End If

        If GSesh("@EVOCOMMON_CATALOG@") > "" Then
            AddBookDefinedNameScrambled(TheBook, "EVOCOMMON_CATALOG", GSesh("@EVOCOMMON_CATALOG@"), False, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "EVOCOMMON_SERVER", GSesh("@EVOCOMMON_SERVER@"), False, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "EVOCOMMON_USER", GSesh("@EVOCOMMON_USER@"), True, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "EVOCOMMON_PASSWORD", GSesh("@EVOCOMMON_PASSWORD@"), True, "SV", False, False, False)
        End If

        If GSesh("PastelCompanyPath") > "" Then
            AddBookDefinedNameScrambled(TheBook, "PastelCompanyPath", GSesh("PastelCompanyPath"), False, "SV_PAS", False, False, False)
        End If

        If GSesh("PastelDatabase") > "" Then
            AddBookDefinedNameScrambled(TheBook, "PastelDatabase", GSesh("PastelDatabase"), False, "SV_PAS", False, False, False)
        End If

        ' VIP fields
        If GSesh("@VIP_DATA_PATH@") > "" Then
            AddBookDefinedNameScrambled(TheBook, "VIP_DATA_PATH", GSesh("@VIP_DATA_PATH@"), True, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "VIP_COMPANY_NUMBER", GSesh("@VIP_COMPANY_NUMBER@"), True, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "USER_ACCESS_LEVEL_ID", GSesh("@USER_ACCESS_LEVEL_ID@"), True, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "REPORT_MAINT_LEVEL", GSesh("@REPORT_MAINT_LEVEL@"), True, "SV", False, False, False)
        End If

        If GSesh("PervasiveServer") > "" Then
            AddBookDefinedNameScrambled(TheBook, "PervasiveServer", GSesh("PervasiveServer"), False, "SV_PAS", False, False, False)
        End If


        ' backoffice working sets

        If GSesh("@WORKINGSET@") > "" Then
            AddBookDefinedNameScrambled(TheBook, "WORKINGSET_ETL", GSesh("@WORKINGSET_ETL@"), False, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "WORKINGSET", GSesh("@WORKINGSET@"), False, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "TXS_IN_WS_WAREHOUSE", GSesh("@WS_LEDGER_TX_IN_WAREHOUSE@"), False, "SV", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "WS_LANG_ID", GSesh("@WS_LANG_ID@"), False, "SV", False, False, False)
        End If

        ' ticket #1068 
        AddBookDefinedNameScrambled(TheBook, "REPORT_ID", GetReportIDForParamSheet(), False, "SV", True, False, False)
        AddBookDefinedNameScrambled(TheBook, "REPORT_CODE", ReportCode, False, "SV", True, False, False)
        AddBookDefinedNameScrambled(TheBook, "REPORT_NAME", ReportName, False, "SV", True, False, False)

        AddBookDefinedNameScrambled(TheBook, "EXE_SERVER_PATH", WrapPath(PathToUNC(My.Application.Info.DirectoryPath)) & GetEvdaviaEXEPAth(), False, "INFO", False, False, False)
        AddBookDefinedNameScrambled(TheBook, "BI_EXE_NAME", GetEvdaviaEXEPAth(), False, "INFO", False, False, False)
        AddBookDefinedNameScrambled(TheBook, "REPORT_ID", GetReportIDForParamSheet(), False, "INFO", False, False, False)
        AddBookDefinedNameScrambled(TheBook, "REPORT_CODE", ReportCode, False, "INFO", False, False, False)
        AddBookDefinedNameScrambled(TheBook, "REPORT_NAME", ReportName, False, "INFO", False, False, False)
        AddBookDefinedNameScrambled(TheBook, "INSTANCE_NAME", ReportInstanceName, False, "INFO", False, False, False)
        AddBookDefinedNameScrambled(TheBook, "INSTANCE_ID", ReportInstanceID, False, "INFO", False, False, False)
        AddBookDefinedNameScrambled(TheBook, "RUN_WORKSTATION", GetWorkstationName(), False, "INFO", False, False, False)
        AddBookDefinedNameScrambled(TheBook, "RUN_USER", GSesh("LoginID"), False, "INFO", False, False, False)

        'Specific Logon information for data connection dynamics
        AddBookDefinedNameScrambled(TheBook, "LOGON_USER", GSesh("@LOGON_USER@"), True, "SV", False, True, False)
        AddBookDefinedNameScrambled(TheBook, "LOGON_PWD", GSesh("@LOGON_PASSWORD@"), True, "SV", False, True, False)

        '#Issue 638  add solution and repos code
        AddBookDefinedNameScrambled(TheBook, "SOLUTION_ID", GSesh("SolutionID"), False, "SV", True, True, False)
        AddBookDefinedNameScrambled(TheBook, "REPOSCODE", GSesh("@REPOSCODE@"), False, "SV", True, True, False)
        AddBookDefinedNameScrambled(TheBook, "TENANT_CODE", GSesh("@TENANT_CODE@"), False, "SV", True, True, False)
        AddBookDefinedNameScrambled(TheBook, "DBTYPE", GSesh("@DBTYPE@"), False, "SV", True, True, False)

        If IsBICore() Then ' Then bi-core Connection string settings
            AddBookDefinedNameScrambled(TheBook, "BI_REPOS_PATH", GIntegrator.SharedDataPath, False, "ENG", False, False, False)
            AddBookDefinedNameScrambled(TheBook, "BI_REPOS_FILE", GSesh("Conn"), False, "ENG", False, False, False) ' BUG 2041
            AddBookDefinedNameScrambled(TheBook, "BI_EXEC_CMD_ARGS", Scramble$(GetAllCommandLineParameters(True), "s-c-r-am", False), False, "ENG", False, False, True)
            AddBookDefinedNameScrambled(TheBook, "BI_EXE_NAME", GetEvdaviaEXEPAth(), False, "ENG", False, False, True)
            AddBookDefinedNameScrambled(TheBook, "BI_EXE_FULL_PATH", WrapPath(PathToUNC(My.Application.Info.DirectoryPath)) & GetEvdaviaEXEPAth(), False, "ENG", True, True, False)

            AddBookDefinedNameScrambled(TheBook, "BI_GEN_LIC", GIntegrator.Licensing.GeneratorLicenses, False, "ENG", False, True, False)
            AddBookDefinedNameScrambled(TheBook, "BI_GEN_LIC_WS", GIntegrator.Licensing.GeneratorLicensedForWorkstation, False, "ENG", False, True, False)
            AddBookDefinedNameScrambled(TheBook, "BI_LANG_CODE", GSesh("@LANGCODE@"), False, "ENG", False, False, False)


            If GSesh("ProfileExec") And Not GProfiler Is Nothing Then
                GProfiler.SetProfilePath()

                AddBookDefinedNameScrambled(TheBook, "BI_PROFILE_PATH", GProfiler.GetProfilePath(), False, "ENG", False, False, False)
            End If

        End If


        AddBookDefinedNameScrambled(TheBook, "BI_CORE_LOCATION", WrapPath(PathToUNC(My.Application.Info.DirectoryPath)), False, "ENG", True, True, False)

        Dim strLBIvalue As String = GetCurrentGenieLicenceStatusStringEncKeyPrefix()
        AddBookDefinedNameScrambled(TheBook, "BI_LBI", strLBIvalue, False, "ENG", False, True, False)
        AddBookDefinedNameScrambled(TheBook, "BI_TLA3", GetCurrentGenieLicenceStatusStringEncrypted(strLBIvalue & "ver_>=_8", False), False, "ENG", False, True, False)

#Region "ASAT-4606 GP-PERF-PROBLEMS Populate the REPORT_VARIABLE_"
        If Not GWSVariables Is Nothing Then
            Dim CurrentWorkingArrayOfWSKeys As Object = GWSVariables.GetKeyListArray
            If IsArray(CurrentWorkingArrayOfWSKeys) Then
                Dim TmpCollection As Collection = GWSVariables.GetCollection

                For ColCntInt = LBound(CurrentWorkingArrayOfWSKeys) To UBound(CurrentWorkingArrayOfWSKeys)
                    AddBookDefinedNameScrambled(TheBook, Replace(CurrentWorkingArrayOfWSKeys(ColCntInt), "@", ""), MapNull(TmpCollection.Item(CurrentWorkingArrayOfWSKeys(ColCntInt)), ""), False, "var", False, False, False)
                Next
                TmpCollection = Nothing
            End If
        End If
#End Region
        If bOff Then
            Dim argappCalc2 = TheBook.Application
            TrySetAppCalcMethodNoFail(argappCalc2, lCalculationOldSetting)
            TheBook.Application = argappCalc2
        End If
        Exit Sub
Err_AddNameRanges:
        If bRemovingNames Then
            strError = Err.Description
        Else
            If bNamingColumns Then
                strError = GLOB.AXLentAdmin.Errors.Item("ERROR_NAMING_RANGES_SPECIFIC").DDescription(New Object() {Err.Description, ColName})
            Else
                strError = GLOB.AXLentAdmin.Errors.Item("ERROR_NAMING_RANGES").DDescription(New Object() {Err.Description})
            End If
        End If
        RaiseEvent [Error](strError, GLOB.AXLentAdmin.Errors.Item("ERROR_NAMING_RANGES").Number, True)
        Resume Next
        If bOff Then
            If lCalculationOldSetting Then
                Dim argappCalc1 = TheBook.Application
                TrySetAppCalcMethodNoFail(argappCalc1, lCalculationOldSetting)
                TheBook.Application = argappCalc1
            End If
        End If
    End Sub

    Private Function GetCurrentGenieLicenceStatusStringEncKeyPrefix() As String
        Dim lint As Short

        Dim daKeySeedChars As Object
        daKeySeedChars = New Object() {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        Dim rndBytes(0) As Byte

        Using rng As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
            For lint = 1 To 10
                rng.GetBytes(rndBytes)
                GetCurrentGenieLicenceStatusStringEncKeyPrefix = GetCurrentGenieLicenceStatusStringEncKeyPrefix & daKeySeedChars(rndBytes(0) Mod (UBound(daKeySeedChars) + 1))     ' Roll the dice.
            Next lint
        End Using

    End Function
    Private Function GetCurrentGenieLicenceStatusStringEncrypted(ByVal EncryptionKey As String, Optional ByVal DoASCIIScramble As Boolean = False) As String
        Dim ad As Object
        Dim ftreNCROrNot As Integer

        GetCurrentGenieLicenceStatusStringEncrypted = "XLGENIENOTLICENSED"

        ftreNCROrNot = WSAccessLevel()

        If IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
            ad = GetPastelRegCheckObject(True) ' init the dongle etc too
            If ad.CheckExcelGenieRegistration Then
                GetCurrentGenieLicenceStatusStringEncrypted = "XLGENIELICENSED"
            End If
            ad = Nothing

        ElseIf ISEvolutionBICProduct() Then
            If GSesh("EvoGenieRegistered") Then
                GetCurrentGenieLicenceStatusStringEncrypted = "XLGENIELICENSED"
            End If
        ElseIf IsAllarixBI() Then

            Dim TSRA As CAllaRixBILicence = New CAllaRixBILicence
            If TSRA.IsGENIEOn() Then
                GetCurrentGenieLicenceStatusStringEncrypted = "XLGENIELICENSED"
            End If
            TSRA = Nothing
        Else
            ' MONEY4 V IMS bi-core 
            If GSesh("IsGENIEOn") = True Then
                GetCurrentGenieLicenceStatusStringEncrypted = "XLGENIELICENSED"
            ElseIf gblnTrialVer Then
                GetCurrentGenieLicenceStatusStringEncrypted = "XLGENIELICENSED"
            End If

        End If

        If DoASCIIScramble Then
            Dim gaAsciiScrambler As CAsciiScrambler = New CAsciiScrambler

            GetCurrentGenieLicenceStatusStringEncrypted = gaAsciiScrambler.Scramble(GetCurrentGenieLicenceStatusStringEncrypted, EncryptionKey)
            gaAsciiScrambler = Nothing
        Else

            Dim gaBlowfish As clsBlowfish = New clsBlowfish
            GetCurrentGenieLicenceStatusStringEncrypted = gaBlowfish.EncryptString(GetCurrentGenieLicenceStatusStringEncrypted, EncryptionKey, False, 10)
            GetCurrentGenieLicenceStatusStringEncrypted = GetStringAsUnicodeByteString(GetCurrentGenieLicenceStatusStringEncrypted)
            gaBlowfish = Nothing
        End If


    End Function

    Private Function GetStringAsUnicodeByteString(ByVal InString As String) As String
        Dim idx As Short
        Dim umStringArray As Byte()

        GetStringAsUnicodeByteString = ""

        umStringArray = System.Text.Encoding.Unicode.GetBytes(InString)
        For idx = LBound(umStringArray) To UBound(umStringArray)
            If GetStringAsUnicodeByteString > "" Then GetStringAsUnicodeByteString = GetStringAsUnicodeByteString & ";"
            GetStringAsUnicodeByteString = GetStringAsUnicodeByteString & umStringArray(idx)

        Next idx

        Return GetStringAsUnicodeByteString

    End Function

#End Region


End Class
