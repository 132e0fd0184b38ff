' Enforces a per-workstation evaluation period by keeping one install record split between the
' Windows registry and a small file whose name is derived from the workstation. Timebomb is the
' entry point. It picks a trial length, works out the registry area and file path, and creates the
' record on first run. On later runs it rebuilds the key from both halves, unscrambles the record,
' checks it against its checksum, and returns the days left or raises expiry errors. Timebomb,
' DestroyTimebomb and the two migration routines must derive file names the same way through
' Scramble, GetCheckSum and GetTBSysFileExtension, or they will look at different files.
' DestroyTimebomb and DestroyTimebombOnceOff remove the record, so the next Timebomb call starts a
' fresh period.
Imports Microsoft.VisualBasic.Compatibility

Module modTimeBomb
    ''' <summary>
    ''' Trial lengths in days. Timebomb reads the Express value directly, the generic trial value is
    ''' read both there and in GetTimeBombLength, and the partner and payroll values are reached
    ''' only through GetTimeBombLength.
    ''' </summary>
    Private Const EVALUATION_PERIOD_EXPRESS As Integer = 90
    Private Const EVALUATION_PERIOD_PASTEL_PARTNER As Integer = 90
    Private Const EVALUATION_PERIOD_PASTEL_PAYROLL As Integer = 60
    Private Const EVALUATION_PERIOD_TRIAL As Integer = 30

    ''' <summary>
    ''' Timebomb returns this when the whole check is skipped. Every other result is 0 or a positive
    ''' day count, so callers can tell an unchecked run from a real answer.
    ''' </summary>
    Public Const TIME_BOMB_VALUE_TO_IGNORE As Integer = -1

    ''' <summary>
    ''' Fixed key used only to scramble workstation strings before they are reduced to a checksum
    ''' for the file name. The stored record itself is scrambled with its own GUID instead.
    ''' </summary>
    Private Const MB_SCRAMBLE_KEY As String = "T!V~S+Y*A^W%K"

    ''' <summary>
    ''' For each character at 1-based position p, adds its character code times p, plus p+67, so
    ''' both the content and the order change the sum. For "AB": 65*1+68 = 133, then 66*2+69 = 201,
    ''' total 334. An empty string gives 0. The same sum names the time-bomb file and validates the
    ''' unscrambled record, so changing the formula orphans every existing record.
    ''' </summary>
    Public Function GetCheckSum(ByRef strKey) As Integer

        Dim arr As Short


        ' The length is read once, and the accumulator is the function's own return variable,
        ' which starts at 0.
        Dim intCharLen As Short = Len(strKey)
        For arr = 1 To intCharLen
            GetCheckSum = GetCheckSum + (Asc(Mid(CStr(strKey), arr, 1)) * arr) + (arr + 67)
        Next arr

    End Function

    ''' <summary>
    ''' Returns the days left in the evaluation period, or TIME_BOMB_VALUE_TO_IGNORE when checks are
    ''' skipped. It returns 0 when bypassed, on a terminal server, or expired, as long as
    ''' ThrowErrorOnExpiry is not set. With ThrowErrorOnExpiry set, those cases raise a license
    ''' error chosen by RunMode for the listed run modes. ModuleTimeBombSuffix gives a module its
    ''' own registry area and file. ForceTrialExpire forces the trial length to 0. SpecifyTrialDays
    ''' overrides the length for eTrial only, and -1 means not given.
    ''' </summary>
    Public Function Timebomb(RunMode As modMetaData.eLicenseLevel, Optional ThrowErrorOnExpiry As Boolean = False, Optional ModuleTimeBombSuffix As String = "", Optional ForceTrialExpire As Boolean = False, Optional SpecifyTrialDays As Integer = -1) As Integer

        ' Holds the result that the final consistency check compares with TrialPeriod. It stays 0
        ' on every path that does not set a day count.
        Dim TimeBombValueToIgnore As Integer

        ' The test <= "" is true only for an empty suffix. A module with its own suffix is
        ' therefore still checked, even under IsAllarixBI() or back-office tools mode.
        If (IsAllarixBI() Or gblnBackofficeToolsMode) And ModuleTimeBombSuffix <= "" Then
            TimeBombValueToIgnore = TIME_BOMB_VALUE_TO_IGNORE
            Timebomb = TIME_BOMB_VALUE_TO_IGNORE
            Exit Function
        End If

' Restart point for the one-off jump further down, taken after the record has been destroyed.
' Re-arming the handler here sends every later error to TroubleShooter, including the license
' errors raised on purpose below.
ControlLoop:
        On Error GoTo TroubleShooter

        'Jump Back Here
        If CBool(GSesh("BypassTrial")) Then
            ' The BypassTrial session value short-circuits the check. Without ThrowErrorOnExpiry
            ' the result is 0. With it, a bypass error is raised for the listed run modes, and any
            ' other run mode falls through to the terminal-server test.
            If gblnTracing Then TraceLogMsg("Trial Period Bypassed - Manually", "CALL ROUTINE")
            If Not ThrowErrorOnExpiry Then
                Timebomb = 0
                TimeBombValueToIgnore = 0
                Exit Function
            Else

                ' eExpressUnRegistered, eTrial, eHighEnd and eLowEnd share one error key.
                ' ePastelHighEnd and ePastelLowEnd use a separate key. The same split is repeated
                ' in every error ladder below.
                If RunMode = modMetaData.eLicenseLevel.eExpressUnRegistered Then
                    If ThrowErrorOnExpiry Then _
                        GLOB.AXLentAdmin.Errors("EVAL_LICENSE_BYPASSED").RaiseMe()
                Else
                    If RunMode = modMetaData.eLicenseLevel.eTrial Then
                        If ThrowErrorOnExpiry Then _
                            GLOB.AXLentAdmin.Errors("EVAL_LICENSE_BYPASSED").RaiseMe()
                    Else
                        If IsIn(New Object() {modMetaData.eLicenseLevel.eHighEnd, modMetaData.eLicenseLevel.eLowEnd}, RunMode) Then
                            If ThrowErrorOnExpiry Then _
                                GLOB.AXLentAdmin.Errors("EVAL_LICENSE_BYPASSED").RaiseMe()
                        Else
                            If IsIn(New Object() {modMetaData.eLicenseLevel.ePastelHighEnd, modMetaData.eLicenseLevel.ePastelLowEnd}, RunMode) Then
                                If ThrowErrorOnExpiry Then _
                                    GLOB.AXLentAdmin.Errors("PASTEL_EVAL_LICENSE_BYPASSED").RaiseMe()
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Terminal servers follow the same pattern as the bypass. The result is 0 without
        ' ThrowErrorOnExpiry; otherwise the terminal-server error is raised for the listed run
        ' modes, and other run modes continue into the normal check.
        If IsThisTerminalServer() Then
            If gblnTracing Then TraceLogMsg("Terminal Server=1", "CALL ROUTINE")
            If gblnTracing Then TraceLogMsg("Trial Period Bypassed - Due to Terminal Server", "CALL ROUTINE")
            If Not ThrowErrorOnExpiry Then
                Timebomb = 0
                TimeBombValueToIgnore = 0
                Exit Function
            Else

                If RunMode = modMetaData.eLicenseLevel.eExpressUnRegistered Then
                    If ThrowErrorOnExpiry Then _
                        GLOB.AXLentAdmin.Errors("EVAL_LICENSE_TEMINAL_SERVER").RaiseMe()

                Else
                    If RunMode = modMetaData.eLicenseLevel.eTrial Then
                        If ThrowErrorOnExpiry Then _
                         GLOB.AXLentAdmin.Errors("EVAL_LICENSE_TEMINAL_SERVER").RaiseMe()
                    Else
                        If IsIn(New Object() {modMetaData.eLicenseLevel.eHighEnd, modMetaData.eLicenseLevel.eLowEnd}, RunMode) Then
                            If ThrowErrorOnExpiry Then _
                            GLOB.AXLentAdmin.Errors("EVAL_LICENSE_TEMINAL_SERVER").RaiseMe()
                        Else
                            If IsIn(New Object() {modMetaData.eLicenseLevel.ePastelHighEnd, modMetaData.eLicenseLevel.ePastelLowEnd}, RunMode) Then
                                If ThrowErrorOnExpiry Then _
                                 GLOB.AXLentAdmin.Errors("PASTEL_EVAL_LICENSE_TEMINAL_SERVER").RaiseMe()
                            End If
                        End If
                    End If
                End If
            End If
        Else
            If gblnTracing Then TraceLogMsg("Terminal Server=0", "CALL ROUTINE")
        End If

        ' This length is used only when a new record is created and in the final check, because an
        ' existing record keeps the length it was created with. With ForceTrialExpire the length
        ' is 0: a fresh record reports 0 days on its install day and is expired from the next day,
        ' because expiry needs more elapsed days than the stored length.
        Dim TrialPeriod As Integer
        If ForceTrialExpire = True Then
            TrialPeriod = 0
        Else
            If RunMode = modMetaData.eLicenseLevel.eExpressUnRegistered Then
                TrialPeriod = EVALUATION_PERIOD_EXPRESS
            Else
                ' The ePastel* levels and eHighEnd/eLowEnd take their length from
                ' GetTimeBombLength for the session's solution. For example, solution 4 gives 60
                ' days and solution 2 gives 90.
                If IsIn(New Object() {modMetaData.eLicenseLevel.ePastelHighEnd, modMetaData.eLicenseLevel.ePastelLowEnd}, RunMode) Then
                    TrialPeriod = CInt(GetTimeBombLength(CInt(GSesh("SolutionID"))))
                Else
                    If IsIn(New Object() {modMetaData.eLicenseLevel.eHighEnd, modMetaData.eLicenseLevel.eLowEnd}, RunMode) Then
                        TrialPeriod = CInt(GetTimeBombLength(CInt(GSesh("SolutionID"))))
                    Else
                        ' For eTrial, an explicit SpecifyTrialDays wins, then the integrator's
                        ' TrialMechanismDays under IsBICore(), else 30 days. Any run mode not
                        ' named falls back to the Express length.
                        If RunMode = modMetaData.eLicenseLevel.eTrial Then
                            If Not SpecifyTrialDays = -1 Then
                                TrialPeriod = SpecifyTrialDays
                            Else
                                If IsBICore() Then
                                    TrialPeriod = GIntegrator.Licensing.TrialMechanismDays
                                Else
                                    TrialPeriod = EVALUATION_PERIOD_TRIAL
                                End If
                            End If
                        Else
                            TrialPeriod = EVALUATION_PERIOD_EXPRESS
                        End If
                    End If
                End If
            End If
        End If

        Dim regarea As String
        ' The registry area under which the three InstallKey subkeys live. The module suffix keeps
        ' each module's record apart from the main one.
        regarea = Get_APP_SETTING_LOC(CInt(GSesh("SolutionID")), "", ModuleTimeBombSuffix)
        If gblnTracing Then TraceLogMsg("Registy Area : [" & regarea & "]", "SET")

        Dim sysdir As String
        ' Folder for the time-bomb file. Under IsBICore() and IsAllarixBI() it is per-user and
        ' created if missing. Otherwise it is the system directory with a trailing backslash
        ' forced, so the file name can be appended directly. DestroyTimebomb and both migrations
        ' repeat this choice.
        If IsBICore() Then
            sysdir = GIntegrator.GetUserLicKeyArea
            CreateFolderRecursive(sysdir, True)
        Else
            If IsAllarixBI() Then
                sysdir = GetUserLicKeyArea(ModuleTimeBombSuffix)
                CreateFolderRecursive(sysdir, True)
            Else
                sysdir = Trim$(GetSystemDir) & IIf(Right$(Trim$(GetSystemDir), 1) = "\", "", "\")
            End If
        End If

        ' The file name starts from the workstation identifier plus the solution and module
        ' suffixes. This string is also stored inside the record, and it is compared against that
        ' copy to detect a workstation rename.
        Dim strPrefixSuffix As String
        strPrefixSuffix = GetWorkstationIdentifier()
        strPrefixSuffix = strPrefixSuffix & GetTimebombWorkstationSuffix(CInt(GSesh("SolutionID")), "", ModuleTimeBombSuffix)

        Dim strBuf As Object
        ' The scrambled string is reduced to its checksum, so the file gets a decimal base name
        ' such as 12345. The name differs per workstation, solution and module, and changes if the
        ' workstation is renamed.
        strBuf = Scramble(strPrefixSuffix, MB_SCRAMBLE_KEY, False)
        Dim wName$
        wName$ = CStr(GetCheckSum(strBuf))


        If gblnTracing Then TraceLogMsg("TB Workstaion and System Identifier : [" & strPrefixSuffix & "]", "SET")
        If gblnTracing Then TraceLogMsg("TB WS Name : [" & wName$ & "]", "SET")

        ' Raises permission errors before any record is read or created, so a user who cannot
        ' write the file or registry gets a clear message instead of a later hack alert. Its
        ' extension lookup may be the first in the process, and it then fixes the cached .sys/.dat
        ' choice.
        TimeBombPreAssertions(TrialPeriod, regarea, sysdir & wName$ & GetTBSysFileExtension(sysdir & wName$), ModuleTimeBombSuffix)

        Dim GUID As String
        Dim GUIDPart1 As String
        Dim GUIDPart2 As String
        Dim GUIDScrambled As String
        Dim GUIDCheckSum As String

        Dim strGUIDListUnscrambled As String
        Dim OldMachineName As String
        Dim strWSNow As String
        Dim boolFileExists As Boolean
        Dim boolRegistryExists As Boolean

        Dim OldStyleRegistryEntries As Boolean
        OldStyleRegistryEntries = False

        Dim TimeBombRegistryBaseKey As Integer
        TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()

        ' OldStyleRegistryEntries becomes True only when all three values (InstallKey,
        ' InstallKeySocket and InstallKeyCheckSum) can be read. A partial set counts as no
        ' registry record at all.
        If GetKeyValue(TimeBombRegistryBaseKey, regarea & "\InstallKey", "", GUIDPart1, False) Then
            TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
            If GetKeyValue(TimeBombRegistryBaseKey, regarea & "\InstallKeySocket", "", GUIDScrambled, False) Then
                TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                If GetKeyValue(TimeBombRegistryBaseKey, regarea & "\InstallKeyCheckSum", "", GUIDCheckSum, False) Then
                    OldStyleRegistryEntries = True
                End If
            End If
        End If


        ' The loop runs once. It runs a second time only after FindAndCopyFileFromWSName has
        ' copied a file from an earlier workstation name, so the existence test is repeated
        ' against the copied file.
        Do
            boolFileExists = DoesFileExist(sysdir & wName$ & GetTBSysFileExtension(sysdir & wName$), False)
            If gblnTracing Then TraceLogMsg("TB WS FileExists : " & boolFileExists, "SET")

            'If registry exists but file does not then check to see if we transfered to a
            'new workstation name, avoid recursive workstation name change checks by destroying
            'the timebomb completely if the registry says it is at least 2 days since timebomb
            'install.


            If Not boolFileExists And OldStyleRegistryEntries Then
                ' A registry record with no file for the current name means either a renamed
                ' workstation or a file that was removed.
                If gblnTracing Then TraceLogMsg("TB Registry Exists but File Not Exists", "SET")

                Dim boolTerminalServer As Boolean
                boolTerminalServer = IsThisWinVista()
                If gblnTracing Then TraceLogMsg("IsWindowsVista=" & boolTerminalServer, "SET")
                ' When IsThisWinVista() is true, the record is destroyed through
                ' DestroyTimebombOnceOff and the whole check restarts at ControlLoop, where it
                ' then takes the create branch. The Static flag allows this jump only once per
                ' process, and DestroyTimebombOnceOff allows it only once per registry area.
                If boolTerminalServer Then
                    Static gblnWindowsXPWorkstationCloneProductKeyFix As Boolean
                    If Not gblnWindowsXPWorkstationCloneProductKeyFix Then
                        gblnWindowsXPWorkstationCloneProductKeyFix = True
                        If DestroyTimebombOnceOff(CInt(GSesh("SolutionID")), ModuleTimeBombSuffix) Then
                            GoTo ControlLoop        'RECURSIVE LOOP TO PRECENT INFINATE DEADLOCK
                        End If
                    End If
                End If

            End If

            ' The file holds the second 18-character half of the GUID. Line breaks are removed so
            ' that a trailing newline does not break the length check.
            If boolFileExists Then
                'get the GUID from the SYS file
                GUIDPart2 = CStr(modCommonExtensions.GetFileAsString(sysdir & wName$ & GetTBSysFileExtension(sysdir & wName$)))
                GUIDPart2 = Replace(GUIDPart2, vbNewLine, "")

            Else
                ' With a registry record but no file, the code looks for a file made under an
                ' earlier workstation name and copies it to the current name, then tests again. If
                ' none is found, only one half exists, and the flow ends in the hack alert further
                ' down.
                If OldStyleRegistryEntries Then

                    'If not sys file AND registry exists, then we transfered to a new workstation name, since the
                    'timebomb install last.

                    'get the GUID from the registry  KEY => workstation name
                    boolFileExists = FindAndCopyFileFromWSName(sysdir & wName$ & GetTBSysFileExtension(sysdir & wName$), sysdir, OldMachineName)
                    If boolFileExists Then
                        ' Continue Do repeats the existence test, which now finds the copied file
                        ' and reads its GUID half.
                        Continue Do
                    Else
                        boolRegistryExists = True
                        strWSNow = strPrefixSuffix
                    End If
                End If
            End If
            Exit Do
        Loop

        'HONOURS STUFF
        Dim BIHasLic As Boolean
        Dim strVal As String
        Dim DataRecordset As PLLIB.IBrowsable
        ' BIHasLic is true when an oth3_licenses value is found. It is read from SOURCE.DAT in the
        ' user data area under IsAllarixBI() or IsBICore(), and from the company record otherwise.
        ' A company object is created in both branches because SetInstallKey is called on it
        ' later.
        If IsAllarixBI() Then
            DataRecordset = New CXLentCompany

            strVal = GetINIString("MAIN", "oth3_licenses", GetUserFileDataArea(ModuleTimeBombSuffix) & "SOURCE.DAT")
            If strVal <> "" Then
                BIHasLic = True
            End If
        Else
            DataRecordset = New CXLentCompany 'instantiate early bind DAO recordset

            'IBrowsable interface of DL object reference early bind DAO recordset
            Dim IBrowsableInterface As PLLIB.IBrowsable
            IBrowsableInterface = DataRecordset ' Assign to IBrowsable interface

            ' Refresh loads the company data. When NoData is true, BIHasLic stays False and strVal
            ' stays empty.
            IBrowsableInterface.Refresh()

            If IBrowsableInterface.NoData Then
                'No data
            Else
                If IsBICore() Then
                    strVal = modCommonExtensionsIII.GetINIString("MAIN", "oth3_licenses", GIntegrator.GetUserFileDataArea & "SOURCE.DAT")
                Else
                    ' MapNull turns a database null into an empty string, so the <> "" test below
                    ' holds for both null and empty fields.
                    strVal = MapNull(IBrowsableInterface.RawData.Fields("oth3_licenses"), "")
                End If
                If strVal <> "" Then
                    BIHasLic = True
                End If

            End If

            IBrowsableInterface = Nothing
        End If

        Dim WorkStationAssigned As Boolean
        If IsAllarixBI() Then
            WorkStationAssigned = False     'This value is ignored for Sage
        Else
            ' Counts licence rows whose name is this workstation. Quotes are doubled so that a
            ' name with an apostrophe stays a valid SQL literal.
            WorkStationAssigned = CBool(GData.GetDataValue("SELECT COUNT(*) FROM licence WHERE name = '" & Replace(GetWorkstationIdentifier(), "'", "''") & "';"))
            If gblnTracing Then TraceLogMsg("TB WS WorkstaionAssigned : " & WorkStationAssigned, "SET")
        End If

        ' Both halves are present, so this is the normal check. Without a license value, strVal is
        ' forced to 1 and the company install key is set to 1. With one, strVal keeps the stored
        ' license text, which must convert to 1 below; a non-numeric value makes CDbl raise, and
        ' TroubleShooter handles that.
        If OldStyleRegistryEntries And boolFileExists Then
            If Not BIHasLic Then
                strVal = 1
                ' Cast the oDataLayer object reference to early bind ...
                ' DAO object in order to access the early bind members
                ' as the object reference is implicitely cast to the Iasset object
                ' interface in order to simulate interface member inheritance.
                XCast.CastXCompany(DataRecordset).SetInstallKey(1, "")
            End If

            ' The key is rebuilt only when both halves are exactly 18 characters, which matches
            ' how the create branch splits a new GUID with Mid at positions 1 and 19.
            If Len(GUIDPart1) = 18 And Len(GUIDPart2) = 18 And CDbl(strVal) = 1 Then
                GUID = GUIDPart1 & GUIDPart2
                If gblnTracing Then TraceLogMsg("TB WS GUID : " & GUID, "SET")

                ' The record is unscrambled with the rebuilt GUID as key. A half from a different
                ' record yields text that fails the checksum comparison below.
                strGUIDListUnscrambled = Unscramble(GUIDScrambled, GUID)
                If gblnTracing Then TraceLogMsg("TB WS Socket : " & strGUIDListUnscrambled, "SET")

                ' An expired record begins with "Expired", compared case-insensitively, and has no
                ' date fields, so it is recognised before any splitting. Without
                ' ThrowErrorOnExpiry nothing is raised and the result stays 0.
                If Left(UCase(strGUIDListUnscrambled), 7) = UCase("Expired") Then

                    If RunMode = modMetaData.eLicenseLevel.eExpressUnRegistered Then
                        If ThrowErrorOnExpiry Then _
                            GLOB.AXLentAdmin.Errors("EVAL_LICENSE_EXPIRED").RaiseMe()

                    Else
                        If RunMode = modMetaData.eLicenseLevel.eTrial Then
                            If ThrowErrorOnExpiry Then _
                            GLOB.AXLentAdmin.Errors("EVAL_LICENSE_EXPIRED").RaiseMe()
                        Else
                            If IsIn(New Object() {modMetaData.eLicenseLevel.eHighEnd, modMetaData.eLicenseLevel.eLowEnd}, RunMode) Then
                                If ThrowErrorOnExpiry Then _
                                GLOB.AXLentAdmin.Errors("EVAL_LICENSE_EXPIRED").RaiseMe()
                            Else
                                If IsIn(New Object() {modMetaData.eLicenseLevel.ePastelHighEnd, modMetaData.eLicenseLevel.ePastelLowEnd}, RunMode) Then
                                    If ThrowErrorOnExpiry Then _
                                    GLOB.AXLentAdmin.Errors("PASTEL_EVAL_LICENSE_EXPIRED").RaiseMe()
                                End If
                            End If
                        End If
                    End If
                Else
                    ' InstallKeyCheckSum was computed from the plain record text, so it is
                    ' compared with GetCheckSum of the unscrambled text. An edit to either
                    ' registry value or to the file half makes them differ.
                    If CDbl(GUIDCheckSum) = GetCheckSum(strGUIDListUnscrambled) Then
                        'unscrmbled timebomb details
                        '1. birth date
                        '2. life expectancy in days
                        '3. senior citizen - workstation name
                        '4. younger sibling - unique identifier connecting parent and child

                        Dim GUIDList() As String
                        Dim Unscrmbled_1_BirthDate As String
                        Dim Unscrmbled_2_TrialPeriod As Short
                        Dim Unscrmbled_3_WorkstationName As String
                        Dim Unscrmbled_4_UniqueTicket As String

                        ' Indexing raises if the record has fewer than four fields. CShort limits
                        ' the stored trial length to the Short range.
                        GUIDList = Split(strGUIDListUnscrambled, ",")
                        Unscrmbled_1_BirthDate = GUIDList(0)
                        Unscrmbled_2_TrialPeriod = CShort(GUIDList(1))
                        Unscrmbled_3_WorkstationName = GUIDList(2)
                        Unscrmbled_4_UniqueTicket = GUIDList(3)

                        ' The stored workstation string differs from the current one. The record
                        ' is rewritten with the new string, rescrambled with the same GUID, and
                        ' given a new checksum, so the next run sees a matching name and the birth
                        ' date is kept.
                        If Unscrmbled_3_WorkstationName <> strPrefixSuffix Then 'OLD MACHINE DETECTED - DO A COPY

                            If gblnTracing Then TraceLogMsg("TB WS Workstation Name Change Detected", "CALL ROUTINE")

                            ' Replace swaps every occurrence of the old workstation string in the
                            ' record text, not only the third field.
                            strGUIDListUnscrambled = Replace(strGUIDListUnscrambled, Unscrmbled_3_WorkstationName, strPrefixSuffix)
                            If gblnTracing Then TraceLogMsg("TB WS Socket : " & strGUIDListUnscrambled, "SET")

                            GUIDScrambled = Scramble(strGUIDListUnscrambled, GUID, False)
                            GUIDCheckSum = CStr(GetCheckSum(strGUIDListUnscrambled))

                            Dim bool1 As Boolean
                            Dim bool2 As Boolean
                            TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                            bool1 = SetKeyValue(TimeBombRegistryBaseKey, regarea & "\InstallKeySocket", GUIDScrambled, 1, "", False)
                            ' The first write result is inverted, so bool1 is True on failure.
                            ' Combined with Not bool2, the error is raised if either SetKeyValue
                            ' call returns False.
                            bool1 = Not bool1
                            TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                            bool2 = SetKeyValue(TimeBombRegistryBaseKey, regarea & "\InstallKeyCheckSum", GUIDCheckSum, 1, "", False)

                            If bool1 Or Not bool2 Then
                                GLOB.AXLentAdmin.Errors("TIMEBOMB_REG_ERR").RaiseMe()
                            End If

                            Unscrmbled_3_WorkstationName = strPrefixSuffix

                        Else  'make sure the file is the file that correct timebomb was copied, and protection that it is not an impostor (possible if the abive replace() above steps were implimented in a windows registy write hack attack)
                            ' When the name matches, the fourth field must equal the GUID rebuilt
                            ' from the registry and file halves. A mismatch means the two halves
                            ' come from different records.
                            If Unscrmbled_4_UniqueTicket <> GUID Then
                                RaiseHackAlert(ModuleTimeBombSuffix)
                            End If
                        End If

                        'GET DAYS SINCE ORIGINALLY INSTALLED (scramble for GWorksettion ID , check if in file.  if number of days still left , let pass)
                        'IF no files , then expired if installkeysocket is older than 60 days
                        'IF files , then use that number for installkeysocket and check number of days on installkeysocket
                        Dim lngDaysSinceOriginalInstallation As Integer
                        ' Whole days between the stored birth date and now. CDate parses the
                        ' dd-mmm-yyyy text written at creation, and the value goes negative if the
                        ' clock is set back past the birth date.
                        lngDaysSinceOriginalInstallation = CInt(DateDiff(DateInterval.Day, CDate(Unscrmbled_1_BirthDate), CDate(CStr(Now()))))
                        If gblnTracing Then TraceLogMsg("TB WS Days since original installation : " & lngDaysSinceOriginalInstallation, "SET")

                        '60 days since installation-time, so lets check... Save Days since installation time to get the last saved day count from the registry to test with to see who has fiddled the computers date(s).
                        If lngDaysSinceOriginalInstallation > Unscrmbled_2_TrialPeriod Then
                            '60 or more

                            strGUIDListUnscrambled = "Expired" & "," & strPrefixSuffix & "," & GUID

                            ' The expired text built above has only three fields. Storing it means
                            ' later runs take the Expired branch even if the clock is turned back.
                            ' For example, a 30-day record is still valid on day 30 with 0 days
                            ' left and expires on day 31.
                            GUIDScrambled = Scramble(strGUIDListUnscrambled, GUID, False)
                            GUIDCheckSum = CStr(GetCheckSum(strGUIDListUnscrambled))

                            Dim bool1 As Boolean
                            Dim bool2 As Boolean
                            TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                            bool1 = SetKeyValue(TimeBombRegistryBaseKey, regarea & "\InstallKeySocket", GUIDScrambled, 1, "", False)
                            bool1 = Not bool1
                            TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                            bool2 = SetKeyValue(TimeBombRegistryBaseKey, regarea & "\InstallKeyCheckSum", GUIDCheckSum, 1, "", False)

                            If bool1 Or Not bool2 Then
                                GLOB.AXLentAdmin.Errors("TIMEBOMB_REG_ERR").RaiseMe()
                            End If

                            ' After the expired record is stored, the same run-mode-specific
                            ' errors as in the Expired branch are raised when ThrowErrorOnExpiry
                            ' is set. Otherwise the result stays 0.
                            If RunMode = modMetaData.eLicenseLevel.eExpressUnRegistered Then
                                If ThrowErrorOnExpiry Then _
                                    GLOB.AXLentAdmin.Errors("EVAL_LICENSE_EXPIRED").RaiseMe()
                            Else
                                If RunMode = modMetaData.eLicenseLevel.eTrial Then
                                    If ThrowErrorOnExpiry Then _
                                    GLOB.AXLentAdmin.Errors("EVAL_LICENSE_EXPIRED").RaiseMe()
                                Else
                                    If IsIn(New Object() {modMetaData.eLicenseLevel.eHighEnd, modMetaData.eLicenseLevel.eLowEnd}, RunMode) Then
                                        If ThrowErrorOnExpiry Then _
                                        GLOB.AXLentAdmin.Errors("EVAL_LICENSE_EXPIRED").RaiseMe()
                                    Else
                                        If IsIn(New Object() {modMetaData.eLicenseLevel.ePastelHighEnd, modMetaData.eLicenseLevel.ePastelLowEnd}, RunMode) Then
                                            If ThrowErrorOnExpiry Then _
                                            GLOB.AXLentAdmin.Errors("PASTEL_EVAL_LICENSE_EXPIRED").RaiseMe()
                                        End If
                                    End If
                                End If
                            End If

                        Else    'less than Unscrmbled_2_TrialPeriod days since installation
                            ' Days left are the stored length minus the elapsed days; for example,
                            ' 30 - 20 = 10. The same number is also written to the TrialDays value
                            ' under HKEY_CURRENT_USER.
                            TimeBombValueToIgnore = Unscrmbled_2_TrialPeriod - lngDaysSinceOriginalInstallation
                            Timebomb = TimeBombValueToIgnore
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & regarea, "TrialDays", CStr(Unscrmbled_2_TrialPeriod - lngDaysSinceOriginalInstallation))
                        End If

                    Else    'scrambled GUID is not equal to its checksum , so there has been manual editing of our values - so HACKERS!

                        RaiseHackAlert(ModuleTimeBombSuffix)

                    End If
                End If
            Else                'len GUIDPart1 <>18 or GUIDPart2 <> 18, some fiddling has occurerd - HACKERS!
                RaiseHackAlert(ModuleTimeBombSuffix)
            End If

        Else
            'no registry entries or workstation entries - need to create one HONOURS
            If Not OldStyleRegistryEntries And Not BIHasLic And Not boolFileExists Or Not OldStyleRegistryEntries And Not boolFileExists And Not WorkStationAssigned Or Not OldStyleRegistryEntries And Not boolFileExists And WorkStationAssigned Then

                ' The condition above reduces to "no complete registry record and no file",
                ' whatever BIHasLic or WorkStationAssigned hold. Any other mix, where exactly one
                ' half is present, reaches the hack alert in the Else.
                GUID = GetGUID()
                GUIDPart1 = Mid(GUID, 1, 18)

                ' A new record holds today's date as dd-mmm-yyyy, the chosen TrialPeriod, the
                ' workstation string and the full GUID, separated by commas, and is scrambled with
                ' the GUID itself as key. The first 18 characters go to InstallKey and the next 18
                ' to the file, so neither store alone holds the key.
                strGUIDListUnscrambled = CStr(VB6.Format(Now(), "dd-mmm-yyyy")) & "," & CStr(TrialPeriod) & "," & strPrefixSuffix & "," & GUID
                GUIDScrambled = Scramble(strGUIDListUnscrambled, GUID, False)

                GUIDCheckSum = CStr(GetCheckSum(strGUIDListUnscrambled))
                ' Each value is written as the default value of its own subkey, which matches the
                ' GetKeyValue reads above that pass an empty value name.
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & regarea & "\InstallKey", "", GUIDPart1)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & regarea & "\InstallKeySocket", "", GUIDScrambled)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & regarea & "\InstallKeyCheckSum", "", GUIDCheckSum)


                'SAVE SECOND GUID PART in seperate file name!! : GUID Part 2
                GUIDPart2 = Mid(GUID, 19, 18)
                ' The file path uses the same wName$ and cached extension as the existence checks,
                ' so the next run finds it.
                SaveStringAsFile(GUIDPart2, sysdir & wName$ & GetTBSysFileExtension(sysdir & wName$), False)

                ' Cast the oDataLayer object reference to early bind ...
                ' DAO object in order to access the early bind members
                ' as the object reference is implicitely cast to the Iasset object
                ' interface in order to simulate interface member inheritance.
                XCast.CastXCompany(DataRecordset).SetInstallKey(1, ModuleTimeBombSuffix)

                ' A fresh record returns the full TrialPeriod and also stores it as TrialDays.
                TimeBombValueToIgnore = TrialPeriod
                Timebomb = TimeBombValueToIgnore
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & regarea, "TrialDays", CStr(TrialPeriod))

            Else ' NOTHING OF THIS EXISTS SO BOMB THE APPLICATION

                RaiseHackAlert(ModuleTimeBombSuffix)

            End If
        End If

        ' Days left may not exceed the current TrialPeriod. For example, a clock set back 5 days
        ' gives -5 elapsed days, and 30 - (-5) = 35 > 30 raises the error. So does an existing
        ' record with days left when ForceTrialExpire makes TrialPeriod 0. A result of 0 skips the
        ' check.
        If TimeBombValueToIgnore > 0 Then
            If TimeBombValueToIgnore > TrialPeriod Then
                Throw_Renamed("TRIAL_DAYS_LEFT_GREATERTHAN_ACTUAL_TRIAL_PERIOD", New Object() {TimeBombValueToIgnore, TrialPeriod})
            End If
        End If

        Exit Function
' Every error after ControlLoop lands here, including the license and hack errors raised on
' purpose above. Errors that GLOB.IsUSerError recognises are re-raised through PopError; any other
' error is wrapped in TIMEBOMB_UNEXPECTED_ERROR with its original description.
TroubleShooter:
        Dim lngErrNum As Integer
        Dim strErrSource As String
        Dim strErrDescription As String

        'Original Error Info
        lngErrNum = Err.Number
        strErrDescription = Err.Description
        strErrSource = Err.Source

        ' The error is pushed before On Error GoTo 0, so that PopError can re-raise it with its
        ' original number, source and description.
        PushError(lngErrNum, strErrSource, strErrDescription, "", "") 'This module

        If GLOB.IsUSerError(lngErrNum) Then
            On Error GoTo 0
            PopError(CError.RaiseActions.eRaiseAndClear)
        Else
            GLOB.AXLentAdmin.Errors("TIMEBOMB_UNEXPECTED_ERROR").RaiseMe(New Object() {strErrDescription})
        End If

    End Function

    ''' <summary>
    ''' Removes the record for the session's solution and the given module. It deletes the three
    ''' registry subkeys, clears the license marker (oth3_licenses in SOURCE.DAT under
    ''' IsAllarixBI(), otherwise the company install key) and deletes the time-bomb file. The next
    ''' Timebomb call then finds neither half and creates a fresh period. No return value is set.
    ''' </summary>
    Public Function DestroyTimebomb(Optional ModuleTimeBombSuffix As String = "")

        Dim sysdir As String
        Dim regarea As String

        Dim boolFileExists As Boolean
        regarea = Get_APP_SETTING_LOC(CInt(GSesh("SolutionID")), "", ModuleTimeBombSuffix)
        If gblnTracing Then TraceLogMsg("RegArea: " & regarea, "CALL ROUTINE")

        Dim TimeBombRegistryBaseKey As Integer
        TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
        ' Each subkey is deleted on its own, and the return values of RegDeleteKey are ignored.
        RegDeleteKey(TimeBombRegistryBaseKey, regarea & "\InstallKey")

        TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
        RegDeleteKey(TimeBombRegistryBaseKey, regarea & "\InstallKeySocket")

        TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
        RegDeleteKey(TimeBombRegistryBaseKey, regarea & "\InstallKeyCheckSum")

        'DEL GUID FILE - SO NO ONE CAN HACK THAT
        If gblnTracing Then TraceLogMsg("RegDeleted", "CALL ROUTINE")

        If IsAllarixBI() Then
            CreateFolderRecursive(GetUserFileDataArea(ModuleTimeBombSuffix), True)  'make sure file path exists, so can write my file to it

            ' Blanking oth3_licenses leaves BIHasLic False on the next Timebomb run.
            SaveINISetting("MAIN", "oth3_licenses", "", GetUserFileDataArea(ModuleTimeBombSuffix) & "SOURCE.DAT")
        Else
            Dim DataRecordset As PLLIB.IBrowsable
            DataRecordset = New CXLentCompany
            'Cast to IBrowsable interface to access IBrowsable members
            With DataRecordset
                .Refresh()
                ' The install key is reset to the text "Null" only when a company record exists.
                If Not .NoData Then
                    ' Cast the oDataLayer object reference to early bind ...
                    ' DAO object in order to access the early bind members
                    ' as the object reference is implicitely cast to the Iasset object
                    ' interface in order to simulate interface member inheritance.
                    XCast.CastXCompany(DataRecordset).SetInstallKey("Null", "")
                End If
            End With
            DataRecordset = Nothing
        End If

        If gblnTracing Then TraceLogMsg("Install Key Set", "CALL ROUTINE")

        ' The folder choice and file name here must match Timebomb exactly, including the
        ' extension cached by GetTBSysFileExtension; otherwise a different file, or none, is
        ' deleted.
        If IsBICore() Then
            sysdir = GIntegrator.GetUserLicKeyArea
        Else
            If IsAllarixBI() Then
                sysdir = GetUserLicKeyArea(ModuleTimeBombSuffix)
            Else
                sysdir = Trim$(GetSystemDir) & IIf(Right$(Trim$(GetSystemDir), 1) = "\", "", "\")
            End If
        End If


        Dim wName$
        Dim strEvalName As String
        Dim strBuf As Object

        ' Same derivation as in Timebomb: identifier plus suffixes, scrambled with
        ' MB_SCRAMBLE_KEY, then reduced to its checksum.
        strEvalName = GetWorkstationIdentifier() & GetTimebombWorkstationSuffix(CInt(GSesh("SolutionID")), "", ModuleTimeBombSuffix)
        strBuf = Scramble(strEvalName, MB_SCRAMBLE_KEY, False)
        wName$ = CStr(GetCheckSum(strBuf))

        boolFileExists = DoesFileExist(sysdir & wName$ & GetTBSysFileExtension(sysdir & wName$), False)
        If gblnTracing Then TraceLogMsg("Del: " & sysdir & wName$ & GetTBSysFileExtension(sysdir & wName$), "CALL ROUTINE")
        ' Kill runs only after the existence test, so a missing file simply leaves nothing to
        ' delete.
        If boolFileExists Then Kill(sysdir & wName$ & GetTBSysFileExtension(sysdir & wName$))

    End Function

    ''' <summary>
    ''' Destroys the record at most once per registry area, using a value named SizingOption under
    ''' the solution's area as a done-marker. If that value cannot be read, it is written and
    ''' DestroyTimebomb runs, and the function returns True. If the value exists or the write fails,
    ''' nothing is destroyed and it returns False. Timebomb restarts its check only on True.
    ''' </summary>
    Public Function DestroyTimebombOnceOff(Optional SolutionID As Integer = 0, Optional ModuleTimeBombSuffix As String = "") As Boolean
        Dim boolHasDoneOnce As Boolean
        Dim StrVal As String
        Dim strRegArea As String
        ' The area is built without the module suffix, so one marker covers every module of the
        ' solution, while DestroyTimebomb still receives the suffix.
        strRegArea = Get_APP_SETTING_LOC(SolutionID, "", "")
        boolHasDoneOnce = GetKeyValue(ROOTKEY_USER.HKEY_CURRENT_USER, strRegArea, "SizingOption", StrVal, False)
        If Not boolHasDoneOnce Then
            If SetKeyValue(ROOTKEY_USER.HKEY_CURRENT_USER, strRegArea, 1, 4, "SizingOption", False) Then
                DestroyTimebomb(ModuleTimeBombSuffix)
                DestroyTimebombOnceOff = True
            Else
                DestroyTimebombOnceOff = False
            End If
        Else
            DestroyTimebombOnceOff = False
        End If
    End Function

    ''' <summary>
    ''' Builds a code from the last character and the first two characters of the workstation
    ''' identifier, plus today's day and month numbers, scrambled with a fixed key, so it changes
    ''' daily. For example, identifier "PC01" on day 5 of month 3 gives "1PC53" before scrambling.
    ''' Day and month are not zero-padded.
    ''' </summary>
    Public Function TimebombDestroyPin() As String
        TimebombDestroyPin = Scramble(Right(GetWorkstationIdentifier, 1) & Left(GetWorkstationIdentifier, 2) & Microsoft.VisualBasic.DateAndTime.Day(Now) & Month(Now), "!@~", False)
    End Function

    ''' <summary>
    ''' Looks for a time-bomb file created under an earlier workstation name and copies the first
    ''' one found to File. On a hit it returns True and sets OldMachineName. It returns False and
    ''' leaves OldMachineName unchanged when nothing is found or the name list is not an array.
    ''' </summary>
    Private Function FindAndCopyFileFromWSName(File As String, strSysDir As String, ByRef OldMachineName As String) As Boolean

        Dim intArr As Integer
        Dim ArrFiles As Object
        Dim strFile As String


        'HONOURS
        ArrFiles = GetWorkstationNames() 'modMetaData

        If IsArray(ArrFiles) Then

            ' Walks the list from its upper bound down, so the last listed name is tried first.
            For intArr = UBound(ArrFiles) To LBound(ArrFiles) Step -1
                strFile = ArrFiles(intArr)
                ' A candidate path is derived as in Timebomb, but with only the solution suffix,
                ' with no module suffix, and from the listed name instead of
                ' GetWorkstationIdentifier().
                strFile = strFile & GetTimebombWorkstationSuffix(CInt(GSesh("SolutionID")), "", "")
                Dim strBuf As Object
                strBuf = Scramble(strFile, MB_SCRAMBLE_KEY, False)
                strFile = CStr(GetCheckSum(strBuf))
                strFile = strSysDir & strFile & GetTBSysFileExtension(strSysDir & strFile)
                If DoesFileExist(strFile, False) Then
                    FileCopy(strFile, File)
                    FindAndCopyFileFromWSName = True
                    OldMachineName = CStr(ArrFiles(intArr))
                    Exit For
                End If
            Next intArr

        End If

    End Function

    ''' <summary>
    ''' Maps a solution ID to the suffix used in the workstation string, wrapped in LocPrefix and
    ''' LocSuffix. IDs 0, 1 and any unlisted ID, such as 29 to 32, give an empty suffix and so share
    ''' one file name per workstation. Changing a suffix changes the file name for every existing
    ''' record of that solution.
    ''' </summary>
    Private Function GetTimebombWorkstationSuffix(SolutionID As Integer, Optional LocPrefix As String = "", Optional LocSuffix As String = "") As String
        Dim SolutionSuffix As String
        Select Case SolutionID

            Case 0
                SolutionSuffix = ""

            Case 1
                SolutionSuffix = ""

            Case 2
                SolutionSuffix = "_BICEvolution"

            Case 3
                SolutionSuffix = "_EvdaviaSG"

            Case 4
                SolutionSuffix = "_BICPayroll"

            Case 5
                SolutionSuffix = "_EvdaviaACP"

            Case 6
                SolutionSuffix = "_EvdaviaSBO"

            Case 7
                SolutionSuffix = "_EvdaviaVIP"

            Case 8
                SolutionSuffix = "_EvdaviaSYP"

            Case 9
                SolutionSuffix = "_EvdaviaSBZ"

            Case 10
                SolutionSuffix = "_BICPartner2007"

            Case 11
                SolutionSuffix = "_EvdaviaCICS"

            Case 12
                SolutionSuffix = "_EvdaviaGM"

            Case 13
                SolutionSuffix = "_BICXpress2007"

            Case 14
                SolutionSuffix = "_EvdaviaVIPC"

            Case 15
                SolutionSuffix = "_EvdaviaVIPE"

            Case 16
                SolutionSuffix = "_EvdaviaSVP"

            Case 17
                SolutionSuffix = "_BICAuditor"

            Case 18
                SolutionSuffix = "_BICPartner2009"

            Case 19
                SolutionSuffix = "_BICXpress2009"

            Case 20
                SolutionSuffix = "_BICEngine"

            Case 21
                SolutionSuffix = "_EvdaviaMYP"

            Case 22
                SolutionSuffix = "_EvdaviaMYE"

            Case 23
                SolutionSuffix = "_EvdaviaBSM"

            Case 24
                SolutionSuffix = "_EvdaviaWGE"

            Case 25
                SolutionSuffix = "_EvdaviaHDS"

            Case 26
                SolutionSuffix = "_BICEvoPayroll"

            Case 27
                SolutionSuffix = "_EvdaviaDCS"

            Case 28
                SolutionSuffix = "_EvdaviaSIM"

            Case 33
                SolutionSuffix = "_BICORE"

            Case 34
                SolutionSuffix = "_BICPartnerV11"

            Case 35
                SolutionSuffix = "_BICXpressV11"

            Case Else
                SolutionSuffix = ""

        End Select

        GetTimebombWorkstationSuffix = LocPrefix & SolutionSuffix & LocSuffix

    End Function

    ''' <summary>
    ''' Returns 90 days for the listed IDs, or when either V11 product check is true. It returns 60
    ''' for ID 4 and 30 otherwise. The product checks sit in the first branch, so they win over ID
    ''' 4. The return type is not declared, and callers wrap the result in CInt.
    ''' </summary>
    Private Function GetTimeBombLength(SolutionID As Integer)

        If IsIn(New Object() {0, 1, 2, 26, 10, 18, 17, 13, 19}, SolutionID) Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then 'Pastel Partner Edition
            GetTimeBombLength = EVALUATION_PERIOD_PASTEL_PARTNER
        ElseIf SolutionID = 4 Then 'Pastel Line of Business Edition (AKA Payroll)
            GetTimeBombLength = EVALUATION_PERIOD_PASTEL_PAYROLL
        Else
            GetTimeBombLength = EVALUATION_PERIOD_TRIAL
        End If

    End Function

    ''' <summary>
    ''' Copies a record from solution 1 to solution 2 when solution 2 has no InstallKey yet and
    ''' solution 1 does. The three registry values and the file are copied only if the solution 1
    ''' file exists and the solution 2 file does not. Copying both halves unchanged keeps the
    ''' original birth date, and the first Timebomb run for solution 2 then rewrites the workstation
    ''' string through the rename branch. Errors go to a message box unless gblnUnattendedExec is
    ''' set, and are not re-raised.
    ''' </summary>
    Public Sub MigrateIxmerixTimeBombToEvoTimebomb()
        On Error GoTo TroubleShooter

        Dim EVOboolFileExists As Boolean
        Dim boolOldKeyExists As Boolean
        Dim boolNowKeyExists As Boolean
        Dim strOldRegArea As String
        Dim strNewRegArea As String
        Dim strOldTBSysFile As String
        Dim strNewTBSysFile As String
        Dim sysdir As String

        ' z only receives values; only the Boolean result of each read is used.
        Dim z As String

        strOldRegArea = Get_APP_SETTING_LOC(1, "", "")
        strNewRegArea = Get_APP_SETTING_LOC(2, "", "")


        Dim TimeBombRegistryBaseKey As Integer

        TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
        If GetKeyValue(TimeBombRegistryBaseKey, strNewRegArea & "\InstallKey", "", z, False) Then
            boolNowKeyExists = True
        End If

        TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
        If GetKeyValue(TimeBombRegistryBaseKey, strOldRegArea & "\InstallKey", "", z, False) Then
            boolOldKeyExists = True
        End If

        ' Migration runs only in the single case of old record present and new record absent, so
        ' running it again after a migration does nothing.
        If Not boolNowKeyExists And boolOldKeyExists Then

            ' WILL AUTO-MIGRATE

            If IsBICore() Then
                sysdir = GIntegrator.GetUserLicKeyArea
                CreateFolderRecursive(sysdir, True)
            Else
                If IsAllarixBI() Then
                    sysdir = GetUserLicKeyArea("")
                    CreateFolderRecursive(sysdir, True)
                Else
                    sysdir = Trim$(GetSystemDir) & IIf(Right$(Trim$(GetSystemDir), 1) = "\", "", "\")
                End If
            End If

            Dim strEvalName As String
            Dim strBuf As Object

            strEvalName = GetWorkstationIdentifier()
            strEvalName = strEvalName & GetTimebombWorkstationSuffix(1, "", "")
            strBuf = Scramble(strEvalName, MB_SCRAMBLE_KEY, False)
            strEvalName = CStr(GetCheckSum(strBuf))
            ' Old file name derived as in Timebomb with solution 1's suffix and no module suffix;
            ' the new one below uses solution 2's suffix.
            strOldTBSysFile = sysdir & strEvalName & GetTBSysFileExtension(sysdir & strEvalName)

            Dim strEvoEvalName As String
            Dim strBuf2 As Object

            strEvoEvalName = GetWorkstationIdentifier()
            strEvoEvalName = strEvoEvalName & GetTimebombWorkstationSuffix(2, "", "")
            strBuf2 = Scramble(strEvoEvalName, MB_SCRAMBLE_KEY, False)
            strEvoEvalName = CStr(GetCheckSum(strBuf2))
            strNewTBSysFile = sysdir & strEvoEvalName & GetTBSysFileExtension(sysdir & strEvoEvalName)

            EVOboolFileExists = DoesFileExist(strOldTBSysFile, False)

            ' Nothing is copied unless the old file exists and the new one does not, so an
            ' existing solution 2 file is never overwritten.
            If EVOboolFileExists And Not DoesFileExist(strNewTBSysFile, False) Then
                Dim LicenseData As String

                TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                ' Each value is copied only if it can be read; a failed read leaves the matching
                ' new value unset.
                If GetKeyValue(TimeBombRegistryBaseKey, strOldRegArea & "\InstallKey", "", LicenseData, False) Then
                    TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                    SetKeyValue(TimeBombRegistryBaseKey, strNewRegArea & "\InstallKey", LicenseData, 1, "", False)
                End If

                TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                If GetKeyValue(TimeBombRegistryBaseKey, strOldRegArea & "\InstallKeyCheckSum", "", LicenseData, False) Then
                    TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                    SetKeyValue(TimeBombRegistryBaseKey, strNewRegArea & "\InstallKeyCheckSum", LicenseData, 1, "", False)
                End If

                TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                If GetKeyValue(TimeBombRegistryBaseKey, strOldRegArea & "\InstallKeySocket", "", LicenseData, False) Then
                    TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                    SetKeyValue(TimeBombRegistryBaseKey, strNewRegArea & "\InstallKeySocket", LicenseData, 1, "", False)
                End If

                FileCopy(strOldTBSysFile, strNewTBSysFile)
            End If
        End If
        Exit Sub
TroubleShooter:
        If Not gblnUnattendedExec Then
            MsgBox(GLOB.AXLentAdmin.Errors("MIGRATE_EVO_TIME_BOMB").DDescription(New Object() {Err.Description}), MsgBoxStyle.Exclamation, MsgHeadErrorsOccurred(), "", 0)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as MigrateIxmerixTimeBombToEvoTimebomb, but with solution 26 as the target. The
    ''' error handler is armed after the declarations.
    ''' </summary>
    Public Sub MigrateIxmerixTimeBombToEvoPayrollTimebomb()
        Dim EVOboolFileExists As Boolean
        Dim boolOldKeyExists As Boolean
        Dim boolNowKeyExists As Boolean
        Dim strOldRegArea As String
        Dim strNewRegArea As String
        Dim strOldTBSysFile As String
        Dim strNewTBSysFile As String
        Dim sysdir As String
        Dim z As String = String.Empty

        On Error GoTo TroubleShooter

        strOldRegArea = Get_APP_SETTING_LOC(1, "", "")
        ' Source area is solution 1 and target area is solution 26; the file names below use the
        ' matching suffixes.
        strNewRegArea = Get_APP_SETTING_LOC(26, "", "")

        Dim TimeBombRegistryBaseKey As Integer

        TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
        If GetKeyValue(TimeBombRegistryBaseKey, strNewRegArea & "\InstallKey", "", z, False) Then
            boolNowKeyExists = True
        End If

        TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
        If GetKeyValue(TimeBombRegistryBaseKey, strOldRegArea & "\InstallKey", "", z, False) Then
            boolOldKeyExists = True
        End If

        If Not boolNowKeyExists And boolOldKeyExists Then

            ' WILL AUTO-MIGRATE
            If IsBICore() Then
                sysdir = GIntegrator.GetUserLicKeyArea
                CreateFolderRecursive(sysdir, True)
            Else
                If IsAllarixBI() Then
                    sysdir = GetUserLicKeyArea("")
                    CreateFolderRecursive(sysdir, True)
                Else
                    sysdir = Trim$(GetSystemDir) & IIf(Right$(Trim$(GetSystemDir), 1) = "\", "", "\")
                End If
            End If

            Dim strEvalName As String
            Dim strBuf As Object

            strEvalName = GetWorkstationIdentifier()
            strEvalName = strEvalName & GetTimebombWorkstationSuffix(1, "", "")
            strBuf = Scramble(strEvalName, MB_SCRAMBLE_KEY, False)
            strEvalName = CStr(GetCheckSum(strBuf))
            strOldTBSysFile = sysdir & strEvalName & GetTBSysFileExtension(sysdir & strEvalName)

            Dim strEvoPayrollEvalName As String
            Dim strBuf2 As Object

            strEvoPayrollEvalName = GetWorkstationIdentifier()
            strEvoPayrollEvalName = strEvoPayrollEvalName & GetTimebombWorkstationSuffix(26, "", "")
            strBuf2 = Scramble(strEvoPayrollEvalName, MB_SCRAMBLE_KEY, False)
            strEvoPayrollEvalName = CStr(GetCheckSum(strBuf2))
            strNewTBSysFile = sysdir & strEvoPayrollEvalName & GetTBSysFileExtension(sysdir & strEvoPayrollEvalName)

            EVOboolFileExists = DoesFileExist(strOldTBSysFile, False)

            ' As in the other migration, copying happens only when the source file exists and the
            ' target file does not.
            If EVOboolFileExists And Not DoesFileExist(strNewTBSysFile, False) Then
                Dim LicenseData As String

                TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                If GetKeyValue(TimeBombRegistryBaseKey, strOldRegArea & "\InstallKey", "", LicenseData, False) Then
                    TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                    SetKeyValue(TimeBombRegistryBaseKey, strNewRegArea & "\InstallKey", LicenseData, 1, "", False)
                End If

                TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                If GetKeyValue(TimeBombRegistryBaseKey, strOldRegArea & "\InstallKeyCheckSum", "", LicenseData, False) Then
                    TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                    SetKeyValue(TimeBombRegistryBaseKey, strNewRegArea & "\InstallKeyCheckSum", LicenseData, 1, "", False)
                End If

                TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                If GetKeyValue(TimeBombRegistryBaseKey, strOldRegArea & "\InstallKeySocket", "", LicenseData, False) Then
                    TimeBombRegistryBaseKey = GetTimeBombRegistryBaseKey()
                    SetKeyValue(TimeBombRegistryBaseKey, strNewRegArea & "\InstallKeySocket", LicenseData, 1, "", False)
                End If

                FileCopy(strOldTBSysFile, strNewTBSysFile)
            End If
        End If
        Exit Sub
TroubleShooter:
        If Not gblnUnattendedExec Then
            MsgBox(GLOB.AXLentAdmin.Errors("MIGRATE_EVO_TIME_BOMB").DDescription(New Object() {Err.Description}), MsgBoxStyle.Exclamation, MsgHeadErrorsOccurred(), "", 0)
        End If
    End Sub

    ''' <summary>
    ''' Checks permissions before Timebomb touches its record. When the file does not exist yet, it
    ''' writes and deletes a temporary file in the same kind of folder Timebomb uses, tests a
    ''' registry read of RegistryKey, and tests a registry write if no InstallKey exists. When the
    ''' file exists, only a failed registry read matters and raises TIMEBOMB_PERMISSION_ERROR.
    ''' Otherwise any failed test raises TIMEBOMB_CREATE_PERMISSION_ERROR.
    ''' </summary>
    Private Sub TimeBombPreAssertions(TrialPeriod As Integer, RegistryKey As String, TimeBombSysFile As String, ModuleTimeBombSuffix As String)

        On Error Resume Next

        Dim sysdir As String

        Dim TestWritesFailedForFile As Boolean
        Dim TestWritesFailedForRegistry As Boolean
        Dim TestRegistryPermissionsFailed As Boolean
        Dim FileExists As Boolean = DoesFileExist(TimeBombSysFile, False)
        Dim testfile As String
        Dim z As String
        Dim strDesc As String

        If Not FileExists Then
            If IsBICore() Then
                sysdir = GIntegrator.GetUserLicKeyArea
                CreateFolderRecursive(sysdir, True)
            Else
                If IsAllarixBI() Then
                    sysdir = GetUserLicKeyArea(ModuleTimeBombSuffix)
                    CreateFolderRecursive(sysdir, True)
                Else
                    sysdir = WrapPath(GetSystemDir)
                End If
            End If
            ' A GUID-based name avoids clashing with an existing file, and the file is deleted
            ' again when the write succeeds.
            testfile = sysdir & GetGUID() & ".tmp"
            On Error Resume Next
            ' try to save a test file
            SaveStringAsFile("", testfile, False)
            If Err.Number <> 0 Then
                Err.Clear()
                TestWritesFailedForFile = True 'lack of permission to write to the windows system directory
            Else
                TestWritesFailedForFile = False
                Kill(testfile) 'remove the (check for) success file
            End If
            On Error GoTo 0
        End If


        On Error Resume Next

        ' Only Err.Number 5 counts as a failed read. Error 2 and any other error are treated as a
        ' successful read.
        GetKeyValue(GetTimeBombRegistryBaseKey, RegistryKey, "", z, True)
        If Err.Number = 5 Then        'lack of permission to read the subject registry directory
            Err.Clear()
            TestRegistryPermissionsFailed = True
        Else
            If Err.Number = 2 Then
                Err.Clear()
                TestRegistryPermissionsFailed = False
            Else
                TestRegistryPermissionsFailed = False
            End If
        End If

        On Error GoTo 0
        If Not FileExists Then
            If Not TestRegistryPermissionsFailed Then
                ' The write test runs only when no InstallKey exists, that is, when Timebomb would
                ' have to create one.
                If Not GetKeyValue(GetTimeBombRegistryBaseKey, RegistryKey & "\InstallKey", "", z, False) Then
                    On Error Resume Next
                    'Enter into the root folder of the product to test reg permissions to write and fail an alert
                    SetKeyValue(GetTimeBombRegistryBaseKey, RegistryKey, "Test Write Value", 1, "RegPermitTest", False)
                    ' As with the read test, only Err.Number 5 counts as a failed write.
                    If Err.Number = 5 Then        'lack of permission to write to the subject registry directory
                        Err.Clear()
                        TestWritesFailedForRegistry = True
                    Else
                        If Err.Number = 2 Then
                            Err.Clear()
                            TestWritesFailedForRegistry = False
                        Else
                            TestWritesFailedForRegistry = False
                        End If
                    End If
                    On Error GoTo 0
                End If
            End If
        End If

        ' With the file present, the message names the hive chosen by GetTimeBombRegistryBaseKey
        ' plus RegistryKey, so the user knows exactly which key needs read access.
        If FileExists Then
            If TestRegistryPermissionsFailed Then
                If GetTimeBombRegistryBaseKey = ROOTKEY_USER.HKEY_CURRENT_USER Then
                    strDesc = "You do not have sufficient Registry windows permissions to utilise the Free Trial period for " & My.Application.Info.AssemblyName & ". The missing permissions are: " & vbNewLine & vbNewLine & "Read from Registry Key HKEY_CURRENT_USER\" & RegistryKey & vbNewLine & vbNewLine & "Please use a logon account with sufficient permissions or grant the necessary permissions in the registry."
                Else
                    strDesc = "You do not have sufficient Registry windows permissions to utilise the Free Trial period for " & My.Application.Info.AssemblyName & ". The missing permissions are: " & vbNewLine & vbNewLine & "Read from Registry Key HKEY_LOCAL_MACHINE\" & RegistryKey & vbNewLine & vbNewLine & "Please use a logon account with sufficient permissions or grant the necessary permissions in the registry."
                End If
                GLOB.AXLentAdmin.Errors("TIMEBOMB_PERMISSION_ERROR").RaiseMe(New Object() {strDesc})
            End If
        Else
            ' For a new record, any of the three failures gives one combined message that explains
            ' the BypassTrial setting.
            If TestWritesFailedForFile Or TestRegistryPermissionsFailed Or TestWritesFailedForRegistry Then
                strDesc = "You do not have sufficient priveledges on this workstation to configure the Free Trial period license for " & My.Application.Info.AssemblyName & ". Please logon to the workstation with full Administrative rights and re-launch the application to create the free license." & vbNewLine & vbNewLine & _
                "Alternatively you can decline the Free Trial period to avoid this message in the future. If you do this however then you will not be able to trial the application." & vbNewLine & vbNewLine & _
                "To do this please add/change this setting in the [Publisher] section of the evdavia.ini file : " & vbNewLine & vbNewLine & _
                "BypassTrial=1"

                GLOB.AXLentAdmin.Errors("TIMEBOMB_CREATE_PERMISSION_ERROR").RaiseMe(New Object() {strDesc})
            End If
        End If

    End Sub

    ''' <summary>
    ''' Starts an Excel application through interop and reads EvaluationDaysRemaining through a
    ''' late-bound call on CObj, so the member is resolved at run time. The value is then saved as
    ''' text to FileName.
    ''' </summary>
    Public Sub WriteDemoDaysFile(FileName As String)
        Dim oEvalEngine As Microsoft.Office.Interop.Excel.Application
        oEvalEngine = New Microsoft.Office.Interop.Excel.Application()
        Dim strDaysLeft As String
        strDaysLeft = CObj(oEvalEngine).EvaluationDaysRemaining
        oEvalEngine = Nothing
        SaveStringAsFile(strDaysLeft, FileName, False)
    End Sub

    ''' <summary>
    ''' Only the "SR" code has a description. Any other code returns Nothing, which RaiseHackAlert
    ''' treats as empty.
    ''' </summary>
    Private Function GetModuleDescription(ModCode As String) As String
        If ModCode = "SR" Then
            GetModuleDescription = "Accountants Pack"
        End If
    End Function

    ''' <summary>
    ''' Raises TIMEBOMB_HACK_ALERT, passing "for the " plus the description for the SR module and an
    ''' empty string otherwise, because Nothing &gt; "" is False in VB string comparison.
    ''' </summary>
    Private Sub RaiseHackAlert(ModuleTimeBombSuffix As String)
        Dim ModuleDescription As String = GetModuleDescription(ModuleTimeBombSuffix)
        If ModuleDescription > "" Then
            ModuleDescription = "for the " & ModuleDescription
        End If
        GLOB.AXLentAdmin.Errors("TIMEBOMB_HACK_ALERT").RaiseMe(New Object() {ModuleDescription})
    End Sub

    ''' <summary>
    ''' Chooses the extension once per process and caches it in a Static. The first call picks "sys"
    ''' if FileName.sys exists, else "dat", and every later call returns that choice whatever
    ''' FileName it gets. For example, if the first path checked has no .sys file, all later paths
    ''' use .dat, including other solutions' files in the migrations.
    ''' </summary>
    Private Function GetTBSysFileExtension(FileName As String) As String
        Static Extension As String
        If Extension = "" Then
            If DoesFileExist(FileName & ".sys", False) Then
                Extension = "sys"
            Else
                Extension = "dat"
            End If
        End If
        GetTBSysFileExtension = "." & Extension
    End Function

    ''' <summary>
    ''' Chooses HKEY_CURRENT_USER for IsBICore() or IsAllarixBI() and HKEY_LOCAL_MACHINE otherwise.
    ''' The GetKeyValue, SetKeyValue and RegDeleteKey calls on the record use it.
    ''' </summary>
    Private Function GetTimeBombRegistryBaseKey() As Integer
        If IsBICore() Then
            Return ROOTKEY_USER.HKEY_CURRENT_USER
        Else
            If IsAllarixBI() Then
                Return ROOTKEY_USER.HKEY_CURRENT_USER
            Else
                Return ROOTKEY_USER.HKEY_LOCAL_MACHINE
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the integrator's MachineIdentifier under IsBICore(), else the workstation name. This
    ''' string feeds the file name, the stored record and the licence-table lookup, so changing it
    ''' acts like a workstation rename.
    ''' </summary>
    Private Function GetWorkstationIdentifier() As String
        If IsBICore() Then
            Return GIntegrator.MachineIdentifier
        Else
            Return GetWorkstationName()
        End If
    End Function

    ''' <summary>
    ''' True only when both serial_number and name read from company equal "TRIAL". Nulls become
    ''' empty strings and therefore give False.
    ''' </summary>
    Public Function TrialCompanySVDRecord() As Boolean

        Dim SerialNumber As Object
        SerialNumber = MapNull(GData.GetDataValue("SELECT serial_number FROM company;"), "")
        Dim CoName As Object
        CoName = MapNull(GData.GetDataValue("SELECT name FROM company;"), "")

        If SerialNumber = "TRIAL" And CoName = "TRIAL" Then
            TrialCompanySVDRecord = True
        Else
            TrialCompanySVDRecord = False
        End If

    End Function

    ''' <summary>
    ''' Prefixes "_" to a non-empty suffix, then builds a version-specific folder name from
    ''' whichever of IsAllarixBI55, IsAllarixBI56 or IsAllarixBI60 is true, checked in that order.
    ''' When none is true the result is Nothing.
    ''' </summary>
    Private ReadOnly Property GetRegistryAreaSuffix(TimebombSuffix As String) As String
        Get
            If TimebombSuffix > "" Then
                TimebombSuffix = "_" & TimebombSuffix
            End If

            If IsAllarixBI55() Then
                GetRegistryAreaSuffix = "Sage Raltaza\Sage Raltaza Intelligence 5.5" & TimebombSuffix
            Else
                If IsAllarixBI56() Then
                    GetRegistryAreaSuffix = "Sage Raltaza\Sage Raltaza Intelligence 5.6" & TimebombSuffix
                Else
                    If IsAllarixBI60() Then
                        GetRegistryAreaSuffix = "Sage Raltaza\Sage Raltaza Intelligence 6.0" & TimebombSuffix
                    End If
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' The per-user data folder plus that folder name. Callers append SOURCE.DAT directly to the
    ''' result.
    ''' </summary>
    Public ReadOnly Property GetUserFileDataArea(TimebombSuffix As String) As String
        Get
            GetUserFileDataArea = WrapPath(WrapPath(GetUserDataFolder()) & GetRegistryAreaSuffix(TimebombSuffix))
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as GetRegistryAreaSuffix, except that each version uses a fixed folder name
    ''' under the user data folder with "_" plus the suffix appended. When no version check is true
    ''' the result is Nothing.
    ''' </summary>
    Private Function GetUserLicKeyArea(TimebombSuffix As String) As String

        If TimebombSuffix > "" Then
            TimebombSuffix = "_" & TimebombSuffix
        End If

        If IsAllarixBI55() Then
            GetUserLicKeyArea = WrapPath(WrapPath(GetUserDataFolder()) & Trim("1af876e8-c949-4754-adab-e698b97d885c") & TimebombSuffix)
        Else
            If IsAllarixBI56() Then
                GetUserLicKeyArea = WrapPath(WrapPath(GetUserDataFolder()) & Trim("399bc82f-d8d3-4c2a-8214-96a538273988") & TimebombSuffix)
            Else
                If IsAllarixBI60() Then
                    GetUserLicKeyArea = WrapPath(WrapPath(GetUserDataFolder()) & Trim("b9c1cb15-ce8d-451b-a46d-aeb170489f81") & TimebombSuffix)
                End If
            End If
        End If
    End Function
End Module
