' Checks that the running installation is licensed and reports the result through global flags and
' named errors raised via GLOB.AXLentAdmin. Verify compares an execution key and, once ExpiresOn
' has passed, lets only a set of recognised editions continue. VerifyCompanySerialHash sorts the
' installation using the Rev* predicates and product checks. It then either grants a fixed licence
' count or decrypts the stored company hash and compares it with the company row and the licence
' table. Most predicates build a new CXLentCompany and call Refresh, so each check re-reads the
' company record.
Imports PLLIB

Friend Class CDonglePort
    ''' <summary>
    ''' Holds the fields DecryptCoDetails recovers from a company hash, which are then compared
    ''' against the company row's name, serial_number and licences.
    ''' </summary>
    Private Structure PLLic
        Dim Company As String
        Dim Serial As String
        Dim LicCount As Integer
    End Structure

    ''' <summary>
    ''' Reports only by raising errors. A key mismatch raises DONGLE_HACK_ALERT, and the expiry
    ''' branch runs only when the current time is later than ExpiresOn.
    ''' </summary>
    Public Sub Verify(ByVal EXEC_KEY As String, ByVal ExpiresOn As Date)

        If EXEC_KEY = "<EXEC_KEY_PLACEHOLDER>" Then
        Else
            GLOB.AXLentAdmin.Errors("DONGLE_HACK_ALERT").RaiseMe()
        End If
        If Now > ExpiresOn Then
            ' Each ElseIf with an empty body acts as an exemption, and the first true predicate
            ' ends the chain, so only an installation matching none of them raises DONGLE_EXPIRED.
            If RevOmedSi() Then
            ElseIf RevLaveSserpxeSi() Then
            ElseIf RevLairtSi() Then
            ElseIf RevLetsapSi() Then
            ElseIf IsSybizVisionBIProduct() Then
            ElseIf IsVIPBIProduct() Then
            ElseIf Is_CICS_Build() Then
            ElseIf IsEvdaviaWGE() Then

            Else
                GLOB.AXLentAdmin.Errors("DONGLE_EXPIRED").RaiseMe(New Object() {GetSeialisationPastTenseVerbAlias(), GetSeialisationPresentTenseVerbAlias(), GetSeialisationProcessAlias()})
            End If
        End If

        ' This runs whether or not ExpiresOn has passed, so the RevLairtSi case always gets its
        ' own expiry assertion as well.
        If RevLairtSi() Then
            AssertRaltazaBIFreeModeNotExpired()
        End If

    End Sub

    ''' <summary>
    ''' Returns True when licensing is accepted and sets glngLicences. Failures raise a named error.
    ''' For example, an installation where RevLetsapSi is true skips the hash entirely and gets
    ''' 10000 licences.
    ''' </summary>
    Public Overloads Function VerifyCompanySerialHash(ByVal HashKey As String) As Boolean
        Dim oData As IBrowsable, oComp As IBrowsable, verifyCompanySerialHash_temp As Boolean
        Dim plLic As PLLic

        ' This matches one specific company name and serial pair, grants a single licence and sets
        ' gblnDemoVer.
        If RevOmedSi() Then
            verifyCompanySerialHash_temp = True
            glngLicences = 1
            gblnDemoVer = True

        Else
            ' In BICore, demo mode returns at once, and the trial branches below also return, so
            ' BICore reaches the edition checks further down only under the alternate licensing
            ' flag.
            If IsBICore() Then
                If GIntegrator.RunInDemoMode Then
                    verifyCompanySerialHash_temp = True
                    glngLicences = 100 'For just say one or two companies (db's).
                    gblnDemoVer = True
                    gblnUnregisteredOEMVer = True
                    Return verifyCompanySerialHash_temp
                Else

                    ' With Evdavia licensing this branch sets nothing and falls through to the
                    ' edition checks below.
                    If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                    Else
                        ' Both branches set the same state, so any non-Evdavia BICore run returns
                        ' True with 100 licences.
                        If GIntegrator.NoLicense And GIntegrator.Licensing.TrialMechanismDays > 0 Then
                            verifyCompanySerialHash_temp = True
                            glngLicences = 100 'For just say one or two companies (db's).
                            gblnTrialVer = True
                            GSesh.Item("IsOLAPOn") = IsOLAPModuleLicensed()
                            GSesh.Item("IsETLOn") = IsETLModuleLicensed()
                            GSesh.Item("IsETLOn") = IsETLModuleLicensed()
                            Return verifyCompanySerialHash_temp
                        Else
                            verifyCompanySerialHash_temp = True
                            glngLicences = 100 'For just say one or two companies (db's.)
                            gblnTrialVer = True
                            GSesh.Item("IsOLAPOn") = IsOLAPModuleLicensed()
                            GSesh.Item("IsETLOn") = IsETLModuleLicensed()
                            GSesh.Item("IsETLOn") = IsETLModuleLicensed()
                            Return verifyCompanySerialHash_temp
                        End If
                    End If

                End If
            End If

            ' Edition checks run in priority order, and only the final Else reads and validates
            ' the stored hash.
            If RevLaveSserpxeSi() Then
                verifyCompanySerialHash_temp = True
                glngLicences = 1
            ElseIf RevLairtSi() Then
                verifyCompanySerialHash_temp = True
                glngLicences = 100
                gblnTrialVer = True
                GSesh.Item("IsOLAPOn") = IsOLAPModuleLicensed()
                GSesh.Item("IsETLOn") = IsETLModuleLicensed()
                GSesh.Item("IsETLOn") = IsETLModuleLicensed()
            ElseIf RevLetsapSi() Or IsSybizVisionBIProduct() Or IsVIPBIProduct() Or IsEvdaviaWGE() Then
                verifyCompanySerialHash_temp = True
                glngLicences = 10000
            Else
                'This also deals with the first run and initial setup of the data, before any profile company is created.
                oComp = New CXLentCompany()
                ' oData and oComp refer to the same object: oData gives the IBrowsable view, while
                ' oComp is kept for the later DeSerialise cast.
                oData = oComp
                oData.Refresh()
                ' With no company row, NOT_SERIALISED is raised before any field of the empty
                ' recordset is read below.
                If oData.NoData Then
                    verifyCompanySerialHash_temp = False
                    GLOB.AXLentAdmin.Errors("NOT_SERIALISED").RaiseMe(New Object() {gstrSystemName, GetSeialisationPastTenseVerbAlias(),
                                   GetSeialisationPresentTenseVerbAlias()})
                End If
                ' Installations matching RevSCICSi take the licence count straight from the
                ' licences field, defaulting to 1 when it is null, with no hash check.
                If RevSCICSi() Then
                    verifyCompanySerialHash_temp = True
                    glngLicences = CInt(MapNull(DirectCast(oData.RawData, ADOR._Recordset).Fields("licences"), 1))
                Else
                    ' The name of the licence row with the lowest id becomes the Unscramble key.
                    ' An empty name is replaced by "_NONE_" so the key is never blank.
                    Dim strComp As String = CStr(MapNull(GData.GetDataValue("SELECT TOP 1 name FROM licence ORDER BY id ASC"), ""))
                    If strComp = "" Then strComp = "_NONE_"
                    ' Resume Next covers only the Unscramble call. Err.Number is checked
                    ' immediately afterwards, and On Error GoTo 0 restores normal raising on both
                    ' paths before any error is thrown.
                    On Error Resume Next
                    Dim strSerial As String = Unscramble(CStr(MapNull(GetSQLCESafeValue(oData.RawData, "hash"), "")), strComp)
                    If Err.Number <> 0 Then
                        verifyCompanySerialHash_temp = False
                        On Error GoTo 0
                        GLOB.AXLentAdmin.Errors("INVALID_SERIAL_HASH").RaiseMe()
                    Else
                        On Error GoTo 0
                    End If

                    ' The comparison with "" is true only for an empty string, so a blank
                    ' unscrambled serial raises NOT_SERIALISED instead of being decrypted.
                    If strSerial <= "" Then
                        GLOB.AXLentAdmin.Errors("NOT_SERIALISED").RaiseMe(New Object() {gstrSystemName, GetSeialisationPastTenseVerbAlias(),
                                   GetSeialisationPresentTenseVerbAlias()})
                    Else
                        plLic = DecryptCoDetails(strSerial, HashKey)
                    End If

                    ' The decrypted company and serial must both equal the stored row, and then
                    ' the decrypted count must equal the licences field exactly. For example, a
                    ' hash count of 12 against a row value of 15 raises INVALID_LIC_COUNT.
                    If plLic.Company <> oData.Name Or
                            plLic.Serial <> GetSQLCESafeValue(oData.RawData, "serial_number") Then
                        verifyCompanySerialHash_temp = False
                        GLOB.AXLentAdmin.Errors("INVALID_SERIAL_HASH").RaiseMe()

                    ElseIf plLic.LicCount <> GetSQLCESafeValue(oData.RawData, "licences") Then
                        verifyCompanySerialHash_temp = False
                        GLOB.AXLentAdmin.Errors("INVALID_LIC_COUNT").RaiseMe(New Object() {gstrSystemName, GetSeialisationProcessAlias(), GetSeialisationPastTenseVerbAlias()})

                    Else
                        ' This counts licence rows whose barred value is not -1. For example, 13
                        ' such rows against LicCount 12 raises TOO_MANY_WS_LICENCES with (13, 12),
                        ' while 12 rows pass and glngLicences becomes 12.
                        Dim lngActualCount As Integer = CType(GData.GetDataValue("SELECT COUNT(*) FROM licence WHERE barred <> -1;"), Integer)
                        If lngActualCount > plLic.LicCount Then
                            verifyCompanySerialHash_temp = False
                            GLOB.AXLentAdmin.Errors("TOO_MANY_WS_LICENCES").RaiseMe(New Object() {lngActualCount, plLic.LicCount})
                        Else
                            glngLicences = CInt(plLic.LicCount)
                            verifyCompanySerialHash_temp = True
                        End If
                    End If

                    ' When the metabase supports this feature, the current time is checked against
                    ' the stored last_accessed values. Otherwise METABASE_UPD_REQUIRED is raised
                    ' with "3.5".
                    Dim blnSupportsTimeMvdBkLock As Boolean = FeatureSupported(KUFeature.MACHINE_TIME_MVD_BK_LCK)
                    If blnSupportsTimeMvdBkLock Then
                        Dim strWorkstation As String = GetWorkstationName()
                        Dim dLastAccessed As Date = Now
                        ' A null maximum falls back to the current time, so a workstation or
                        ' company with no history compares Now with Now, which is false and raises
                        ' nothing. Single quotes in the workstation name are doubled for the SQL
                        ' literal.
                        Dim strMLastWrkStnLogin As String = CStr(MapNull(GData.GetDataValue("SELECT MAX(last_accessed) FROM licence WHERE name = '" & Replace(strWorkstation, "'", "''") & "';"), dLastAccessed))
                        Dim strMLastCOLogin As String = CStr(MapNull(GData.GetDataValue("SELECT MAX(last_accessed) FROM company"), dLastAccessed))

                        ' The clock counts as moved back only when it is earlier than both latest
                        ' timestamps. For example, at 10:00 with a workstation maximum of 11:00
                        ' and a company maximum of 09:00, the check passes. On a match the company
                        ' is deserialised before the error is raised.
                        If dLastAccessed < CDate(strMLastWrkStnLogin) And dLastAccessed < CDate(strMLastCOLogin) Then
                            XCast.CastXCompany(oComp).DeSerialise()
                            GLOB.AXLentAdmin.Errors("MACHINE_TIME_MOVED_BACK").RaiseMe(New Object() {gstrSystemName, GetSeialisationProcessAlias(), GetSeialisationPresentTenseVerbAlias()})
                        End If
                    Else
                        GLOB.AXLentAdmin.Errors("METABASE_UPD_REQUIRED").RaiseMe(New Object() {"3.5"})
                    End If
                End If

                oData = Nothing
                oComp = Nothing
            End If
        End If
        Return verifyCompanySerialHash_temp
    End Function

    Private Function HashValues(ByVal Value As String, ByVal HashKey As String) As String
    End Function

    ''' <summary>
    ''' Decrypts with clsBlowfish using GUIDKey, then splits the text on "_^_" into company, serial
    ''' and count. A decryption failure, fewer than three parts or a non-numeric count jumps to
    ''' PLLErrOcc, which raises a BICore-specific or a general decrypt error.
    ''' </summary>
    Private Function DecryptCoDetails(ByVal CompanyHash As String, ByVal GUIDKey As String) As PLLic
        Dim pllic As New PLLic, strUnsrmbld As String
        On Error GoTo PLLErrOcc
        Dim objBF As New clsBlowfish

        strUnsrmbld = objBF.DecryptString(CompanyHash, GUIDKey, False)
        With pllic
            ' This matches the layout PLEncrtyptionKey builds, company_^_serial_^_count_^_. The
            ' trailing separator yields an empty fourth element that is not read.
            Dim arrInfo As Object = Split(strUnsrmbld, "_^_")
            .Company = CStr(arrInfo(0))
            .Serial = CStr(arrInfo(1))
            .LicCount = CInt(arrInfo(2))
        End With
        DecryptCoDetails = pllic
        objBF = Nothing
        Exit Function

PLLErrOcc:
        Err.Clear()
        If IsBICore() Then
            GLOB.AXLentAdmin.Errors("DECRYPT_FAIL_BICORE").RaiseMe(New Object() {gstrSystemName, GetSeialisationProcessAlias(),
                                   GetSeialisationPastTenseVerbAlias(), GetSeialisationPresentTenseVerbAlias()})
        Else
            GLOB.AXLentAdmin.Errors("DECRYPT_FAIL").RaiseMe(New Object() {gstrSystemName, GetSeialisationProcessAlias(),
                                   GetSeialisationPastTenseVerbAlias(), GetSeialisationPresentTenseVerbAlias()})
        End If
    End Function

    ''' <summary>
    ''' Builds a sample payload in the same separator layout that DecryptCoDetails splits, encrypts
    ''' it with EncryptString, saves it to a file and returns the encrypted text.
    ''' </summary>
    Private Function PLEncrtyptionKey() As String
        Dim objBF As New clsBlowfish, strData As String, strEncrypted As String
        Dim strCompanyName As String = "Example Company"
        Dim strSerial As String = "1232-3435-2232-675443"
        Dim strLicnces As String = "12"

        Dim strKey As String = "<ENCRYPTION_KEY_PLACEHOLDER>"
        strData = strCompanyName & "_^_" & strSerial & "_^_" & strLicnces & "_^_"
        strEncrypted = objBF.EncryptString(strData, strKey, False, 10)        'Returns in BASE64
        PLEncrtyptionKey = strEncrypted
        SaveStringAsFile(strEncrypted, "C:\temp\k1.txt", False)
        strEncrypted = objBF.DecryptString(strEncrypted, strKey, False)
        objBF = Nothing
    End Function

    ''' <summary>
    ''' Returns True only for one specific name and serial pair, and only when the session
    ''' SolutionID is outside the listed set and neither product check holds. Every other case
    ''' returns False.
    ''' </summary>
    Private Function RevOmedSi() As Boolean '07 March 2018
        Dim oData As IBrowsable, oComp As IBrowsable = New CXLentCompany(), strSerial As String

        oData = oComp
        oData.Refresh()
        If Not oData.NoData Then

            ' When SQLCESVD is not set, the serial is read directly from the ADO recordset.
            ' Otherwise it goes through GetSQLCESafeValue.
            If Not GSesh.Item("SQLCESVD") Then 'Save on conn string modification times.
                strSerial = CStr(DirectCast(oData.RawData, ADOR._Recordset).Fields("serial_number").Value)
            Else
                strSerial = CStr(GetSQLCESafeValue(oData.RawData, "serial_number"))
            End If
        End If
        ' strSerial is never assigned when there is no data, and this return stops it from being
        ' compared.
        If oData.NoData Then Return False

        If oData.Name = "Demonstration" And strSerial = "1234-ABCD" Then
            If GSesh.Item("SolutionID") = 1 Or
                    GSesh.Item("SolutionID") = 10 Or
                    GSesh.Item("SolutionID") = 18 Or
                    GSesh.Item("SolutionID") = 13 Or
                    GSesh.Item("SolutionID") = 19 Or
                    GSesh.Item("SolutionID") = 17 Or
                    GSesh.Item("SolutionID") = 4 Or
                    GSesh.Item("SolutionID") = 2 Or
                    GSesh.Item("SolutionID") = 26 Or
                    IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then Return False
            Return True
        End If

        oData = Nothing
        oComp = Nothing
        Return False
    End Function


    ''' <summary>
    ''' Follows the same pattern as RevOmedSi with a different name and serial pair, and it has no
    ''' SolutionID exclusions.
    ''' </summary>
    Private Function RevLaveSserpxeSi() As Boolean '07 March 2018
        Dim oData As IBrowsable, oComp As IBrowsable = New CXLentCompany(), strSerial As String
        oData = oComp
        oData.Refresh()
        If Not oData.NoData Then

            If Not GSesh.Item("SQLCESVD") Then 'Save on conn string modification times.
                strSerial = CStr(DirectCast(oData.RawData, ADOR._Recordset).Fields("serial_number").Value)
            Else
                strSerial = CStr(GetSQLCESafeValue(oData.RawData, "serial_number"))
            End If
        End If
        If oData.NoData Then Return False

        If oData.Name = "EXPRESS" And strSerial = "DEMO" Then Return True
        oData = Nothing
        oComp = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Depends on the product check alone and does not read the company row.
    ''' </summary>
    Private Function RevLetsapSi() As Boolean  '08 May 2016
        Return IsSoftlinePastelBICProduct()
    End Function

    ''' <summary>
    ''' All four conditions must hold: a name matching CICS* under Like, serial CICS, an OEM
    ''' solution ID of 11 and a CICS build.
    ''' </summary>
    Private Function RevSCICSi() As Boolean    'Dec 14, 2015
        Dim oData As IBrowsable, oComp As IBrowsable = New CXLentCompany(), strSerial As String

        oData = oComp
        oData.Refresh()
        If Not oData.NoData Then
            If Not GSesh.Item("SQLCESVD") Then 'Save on conn string modification times.
                strSerial = CStr(DirectCast(oData.RawData, ADOR._Recordset).Fields("serial_number").Value)
            Else
                strSerial = CStr(GetSQLCESafeValue(oData.RawData, "serial_number"))
            End If
        End If
        If oData.NoData Then
            Return False
        End If

        If oData.Name Like "CICS*" And strSerial = "CICS" And GetOEMSolutionID() = 11 And Is_CICS_Build() Then Return True
        oData = Nothing
        oComp = Nothing
        Return False
    End Function

    ''' <summary>
    ''' In BICore under the alternate licensing flag, the result depends only on the session
    ''' CompanyName. Otherwise both the company name and serial_number must equal TRIAL.
    ''' </summary>
    Private Function RevLairtSi() As Boolean
        Dim oData As IBrowsable, oComp As IBrowsable, blnIsCoreBIProduct As Boolean
        Dim RevLairtSi_temp As Boolean
        If IsBICore() Then
            If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                blnIsCoreBIProduct = True
            End If
        End If

        ' Under Evdavia licensing the session CompanyName decides, and the company row is not
        ' read.
        If blnIsCoreBIProduct = True Then
            If GSesh.Item("CompanyName") = "TRIAL" Then
                RevLairtSi_temp = True
            Else
                RevLairtSi_temp = False
            End If
        Else
            oComp = New CXLentCompany()
            oData = oComp
            oData.Refresh()
            If oData.NoData Then
                RevLairtSi_temp = False
            Else
                If Not GSesh.Item("SQLCESVD") Then  'Save on conn string modification times.
                    If oData.Name = "TRIAL" And DirectCast(oData.RawData, ADOR._Recordset).Fields("serial_number").Value = "TRIAL" Then
                        RevLairtSi_temp = True
                    Else
                        RevLairtSi_temp = False
                    End If
                Else
                    If oData.Name = "TRIAL" And GetSQLCESafeValue(oData.RawData, "serial_number") = "TRIAL" Then
                        RevLairtSi_temp = True
                    Else
                        RevLairtSi_temp = False
                    End If
                End If
            End If
            oData = Nothing
            oComp = Nothing
        End If

        Return RevLairtSi_temp
    End Function


    ''' <summary>
    ''' Raises NOT_SERIALISED when no company row exists and otherwise returns without effect. The
    ''' second check used elsewhere is not needed here.
    ''' </summary>
    Public Sub VerifyCompanyExists()
        Dim oData As IBrowsable, oComp As IBrowsable = New CXLentCompany

        oData = oComp
        oData.Refresh()
        If oData.NoData Then
            oComp = Nothing

            GLOB.AXLentAdmin.Errors("NOT_SERIALISED").RaiseMe(New Object() {gstrSystemName, GetSeialisationPastTenseVerbAlias(), GetSeialisationPresentTenseVerbAlias()})
        End If

        oData = Nothing
        oComp = Nothing
    End Sub

End Class
