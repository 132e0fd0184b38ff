Imports BICore.Constants_Jets
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
'''Class used to determine the sage accounting intelligence licensing values
''' </summary>
Class CAllaRixBILicence

    Private Enum BXModulesEnum
        eAdmin = 1
        eOLAP = 2
        eReportViewer = 3
        eReportManager = 4
        eReportGenie = 5
    End Enum

    ''' <summary>
    ''' Builds a module's licence file name as a two-letter prefix plus
    ''' GetRaltazaAlphaNumericVersion. Admin and OLAP names end in "0.LIC" and the others end in
    ''' ".LIC". GetLicenceCountViaAPI reads characters 1 to 5 of this name, and
    ''' GetLicenceCountViaA4ACTV tests the "BF" and "BV" prefixes. Any change to the format must be
    ''' matched there.
    ''' </summary>
    Private Function GetBXModuleLICFileName(ByVal BXModule As BXModulesEnum) As String
        Select Case BXModule
            Case BXModulesEnum.eAdmin
                GetBXModuleLICFileName = "BJ" & GetRaltazaAlphaNumericVersion() & "0.LIC"
            Case BXModulesEnum.eOLAP
                GetBXModuleLICFileName = "BH" & GetRaltazaAlphaNumericVersion() & "0.LIC"
            Case BXModulesEnum.eReportManager
                GetBXModuleLICFileName = "BF" & GetRaltazaAlphaNumericVersion() & ".LIC"
            Case BXModulesEnum.eReportViewer
                GetBXModuleLICFileName = "BV" & GetRaltazaAlphaNumericVersion() & ".LIC"
            Case BXModulesEnum.eReportGenie
                GetBXModuleLICFileName = "BY" & GetRaltazaAlphaNumericVersion() & ".LIC"
        End Select
    End Function

    ''' <summary>
    ''' Set to True by ReplicateLicsToCustomFile only while it reads the module properties for the
    ''' replication file. It is reset to False before the file is saved and on the error path.
    ''' </summary>
    Private mblnForceNativeLICRecordChecking As Boolean

    ''' <summary>
    ''' Native count call. GetLicenceCountViaAPI treats a return of 0 as success and then reads
    ''' shCount. The program ID and version are passed as the first element of small byte arrays.
    ''' </summary>
    Private Declare Ansi Function LicenseCountSDD Lib "a4wapi.dll" (ByRef Directory As String, ByRef pcPgmID As Byte, ByRef pcPgmVersion As Byte, ByRef shCount As Short) As Short


    ''' <summary>
    ''' Checks if the user is licensed for the ADMIN module
    ''' </summary>
    Public ReadOnly Property IsADMINON() As Boolean
        Get
            ' blnChecked is an ordinary local, so it starts False on every read and the lookup
            ' below runs each time. The Static keeps the result between calls.
            Dim blnChecked As Boolean
            Static blnADMINON As Boolean

            If Not blnChecked Then

                ' In BICore mode the integrator's licensing object decides. A trial (no licence,
                ' not demo, trial days above zero) also counts as on. If neither condition holds,
                ' the Static keeps whatever value it held from an earlier read.
                If IsBICore() Then
                    If GIntegrator.Licensing.AdministratorToolLicensed Then
                        blnADMINON = True
                    ElseIf GIntegrator.NoLicense And Not GIntegrator.RunInDemoMode And GIntegrator.Licensing.TrialMechanismDays > 0 Then
                        blnADMINON = True
                    End If
                Else
                    ' Outside BICore the module is on when its licence file reports a count above
                    ' zero.
                    blnADMINON = (GetLicenceCount(GetBXModuleLICFileName(BXModulesEnum.eAdmin))) > 0
                End If


                blnChecked = True
            End If

            Return blnADMINON
        End Get
    End Property


    ''' <summary>
    ''' Checks if the user is licensed for the OLAP module
    ''' </summary>
    Public ReadOnly Property IsOLAPON() As Boolean
        Get
            ' As with IsADMINON, the local flag resets on each read, so the check runs every time
            ' and the Static holds the last result.
            Dim blnChecked As Boolean
            Static blnOLAPON As Boolean

            If Not blnChecked Then

                If IsBICore() Then
                    If GIntegrator.Licensing.OLAPManagerLicensed Then
                        blnOLAPON = True
                    ElseIf GIntegrator.NoLicense And Not GIntegrator.RunInDemoMode And GIntegrator.Licensing.TrialMechanismDays > 0 Then
                        blnOLAPON = False
                    End If
                Else
                    blnOLAPON = (GetLicenceCount(GetBXModuleLICFileName(BXModulesEnum.eOLAP))) > 0
                End If

                blnChecked = True
            End If

            Return blnOLAPON
        End Get
    End Property

    ''' <summary>
    '''Checks if the user is licensed for Report Genie
    ''' </summary>
    Public ReadOnly Property IsGENIEOn() As Boolean
        Get
            ' Same pattern as IsADMINON, but based on the workstation generator licence. A trial
            ' also turns it on.
            Dim blnChecked As Boolean
            Static blnGENIEON As Boolean

            If Not blnChecked Then
                If IsBICore() Then
                    If GIntegrator.Licensing.GeneratorLicensedForWorkstation Then
                        blnGENIEON = True
                    ElseIf GIntegrator.NoLicense And Not GIntegrator.RunInDemoMode And GIntegrator.Licensing.TrialMechanismDays > 0 Then
                        blnGENIEON = True
                    End If
                Else
                    blnGENIEON = (GetLicenceCount(GetBXModuleLICFileName(BXModulesEnum.eReportGenie))) > 0
                End If

                blnChecked = True
            End If

            Return blnGENIEON
        End Get
    End Property

    ''' <summary>
    '''Checks if the user has any type of licence
    ''' </summary>
    Public ReadOnly Property NotLicensed() As Boolean
        Get
            ' True only when admin is off, OLAP is off and the Report Manager and Report Viewer
            ' counts add up to zero or less. It uses RealReportManagerLicCount, without the extra
            ' seat that ReportManagerLicCount may add.
            NotLicensed = Not IsADMINON And Not IsOLAPON And Not (RealReportManagerLicCount + ReportViewerLicCount > 0)
        End Get
    End Property

    ''' <summary>
    ''' Total Report Viewer seats, from the integrator in BICore mode or from the BV licence file
    ''' otherwise. It is returned as Object so it can take part in late-bound arithmetic with the
    ''' database counts.
    ''' </summary>
    Public ReadOnly Property ReportViewerLicCount() As Object
        Get
            Dim blnChecked As Boolean
            Static varReportViewerLicCount As Object

            If Not blnChecked Then
                If IsBICore() Then
                    varReportViewerLicCount = GIntegrator.Licensing.ViewerLicenses
                Else
                    varReportViewerLicCount = GetLicenceCount(GetBXModuleLICFileName(BXModulesEnum.eReportViewer))
                End If

                blnChecked = True
            End If

            Return varReportViewerLicCount
        End Get
    End Property

    Public ReadOnly Property AvailableReportViewerLicCount() As Object
        Get
            ' Free viewer seats are the total minus the licence rows of the PR1 type. For example,
            ' 5 seats and 3 rows leave 2, and the result can go negative if more rows exist than
            ' seats.
            AvailableReportViewerLicCount = ReportViewerLicCount - GetLicensingValue("select count(*) from licence where lic_type = " & eLicenseType.ePR1License)
        End Get
    End Property

    ''' <summary>
    ''' Report Manager seats exactly as licensed. ReportManagerLicCount builds on this value.
    ''' </summary>
    Public ReadOnly Property RealReportManagerLicCount() As Object
        Get
            Dim blnChecked As Boolean
            Static varReportManagerLicCount As Object

            If Not blnChecked Then
                If IsBICore() Then
                    varReportManagerLicCount = GIntegrator.Licensing.ReportManagerLicenses
                Else
                    varReportManagerLicCount = GetLicenceCount(GetBXModuleLICFileName(BXModulesEnum.eReportManager))
                End If

                blnChecked = True
            End If

            Return varReportManagerLicCount
        End Get
    End Property

    Public ReadOnly Property ReportManagerLicCount() As Object
        Get
            If IsBICore() Then
                ReportManagerLicCount = RealReportManagerLicCount
            Else
                ' Outside BICore every version except "5.5" gets one seat more than the licence
                ' file holds. For example, 3 licensed seats are reported as 4.
                If GetRaltazaNumericVersion() = "5.5" Then
                    ReportManagerLicCount = RealReportManagerLicCount
                Else
                    ReportManagerLicCount = RealReportManagerLicCount + 1
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property AvailableReportManagerLicCount() As Object
        Get
            ' Free Report Manager seats are the adjusted total minus the RMNG licence rows. For
            ' example, a total of 4 with 3 rows gives 1, and CanUserBeLicensed and
            ' TryAutoLicenceUserForLaunchMode need this to be above zero.
            AvailableReportManagerLicCount = ReportManagerLicCount - GetLicensingValue("select count(*) from licence where lic_type = " & eLicenseType.eRMNGLicense)
        End Get
    End Property

    Public Function GetLicenceRecords() As Object
        ' Columns are fixed in this order. CheckForCountVSAssignedLicenseDiscrepancies reads index
        ' 2 as lic_type.
        Dim strSQL As String = "select id, name, lic_type, name2 from [licence]"
        GetLicenceRecords = GetLicensingDataArray(strSQL)
    End Function

    Public Function IsCurrentUserLimitedFreeLicenceMode() As Boolean
        ' True only when nothing is licensed and the licence row with the lowest id belongs to the
        ' current user. The result is always False on version "5.5".
        IsCurrentUserLimitedFreeLicenceMode = Me.NotLicensed
        Dim strCurrentActiveUser As String = MapNull(GetLicensingValue("select top 1 name from [licence] order by id asc"), "")
        IsCurrentUserLimitedFreeLicenceMode = IsCurrentUserLimitedFreeLicenceMode And (strCurrentActiveUser = GetCurrentRaltazaUser)
        If (GetRaltazaNumericVersion() = "5.5") Then IsCurrentUserLimitedFreeLicenceMode = False
    End Function

    Public Function IsUserUnlinkedToAnyWorkstation(ByVal RaltazaUser As String) As Boolean
        ' Returns True when the lookup of workstation rows for the user comes back as Nothing.
        Dim varWorkstationPermitted As Object = GetWorkstationsPermittedforUser(RaltazaUser)
        If IsNothing(varWorkstationPermitted) Then
            IsUserUnlinkedToAnyWorkstation = True
        Else
            IsUserUnlinkedToAnyWorkstation = False
        End If
    End Function

    Public Sub LinkUserToWorkstation(ByVal RaltazaUser As String, ByVal WorkstationName As String)
        ' The row must already exist because this runs an UPDATE, and an UPDATE on a missing name
        ' would change nothing. Quotes in names are doubled before they go into the SQL.
        If Not DoesUserLicenceRecordExist(RaltazaUser) Then
            Err.Raise(vbObjectError, "Raltaza Licensing", "Can't link user " & RaltazaUser & " to workstation because license record doesn't exist")
        End If
        Dim strSQL As String
        strSQL = GData.GetUpdateSQL("licence", New Object() {"name2"}, New Object() {"'" & Replace(WorkstationName, "'", "''") & "'"})
        strSQL = strSQL & " WHERE name = '" & Replace(RaltazaUser, "'", "''") & "'"
        LicensingExecTransaction(strSQL, False)
    End Sub

    Public Function IsCurrentUserPermittedOnCurrentWorkstation() As Boolean
        ' A user with no bound workstation row is never permitted. Otherwise the first column of
        ' the result is flattened and compared with this machine's name, ignoring case.
        Dim varWorkstationPermitted As Object = GetWorkstationsPermittedforUser(GetCurrentRaltazaUser)
        Dim strCurrentMachine As String = GetWorkstationName()
        If IsNothing(varWorkstationPermitted) Then
            IsCurrentUserPermittedOnCurrentWorkstation = False
            Exit Function
        End If

        varWorkstationPermitted = Array2DTo1D(varWorkstationPermitted, 0)

        If (IsInIgnoreStringCase(varWorkstationPermitted, strCurrentMachine)) Then
            IsCurrentUserPermittedOnCurrentWorkstation = True
        Else
            IsCurrentUserPermittedOnCurrentWorkstation = False
        End If
    End Function

    Public Function GetWorkstationPermittedforUser(ByVal RaltazaUser As String) As String
        ' Returns a single value as a string, with a null mapped to "".
        ' GetWorkstationsPermittedforUser returns every matching row as an array.
        GetWorkstationPermittedforUser = MapNull(GetLicensingValue("select name2 from [licence] where name='" & Replace(RaltazaUser, "'", "''") & "' AND NOT name2 Is Null"), "")
    End Function

    Public Function GetWorkstationsPermittedforUser(ByVal RaltazaUser As String) As Object
        GetWorkstationsPermittedforUser = GetLicensingDataArray("select name2 from [licence] where name='" & Replace(RaltazaUser, "'", "''") & "' AND NOT name2 Is Null")
    End Function

    ''' <summary>
    ''' Gets the Raltaza users that can potentially get licences assigned to them
    ''' </summary>
    Public Function GetLicensableUsers() As Object
        ' Selects each distinct accessor that has no licence row yet but belongs to at least one
        ' tenant.
        Dim strSQL As String = "select distinct name from accesor where " & _
            "(select count(*)        from licence        where licence.name = accesor.name) = 0 and  " & _
            " (select count(*)        from tenant_accesors        where tenant_accesors.accesor_id = accesor.id) > 0"

        GetLicensableUsers = GData.GetDataArray(strSQL)
    End Function

    ''' <summary>
    '''Gets the supported license tyoes in a given Jet
    ''' </summary>
    Public Function GetSupportedLicenceTypes() As Object
        ' Index i here matches index i in GetSupportedLicenceTypeDescs, and
        ' GetRaltazaLicenceTypeDesc relies on that pairing. In BICore mode the viewer type is
        ' offered only when the integrator supports the report viewer.
        If IsBICore() Then
            If GIntegrator.FeatureSupport.ReportViewer Then
                GetSupportedLicenceTypes = New Object() {eLicenseType.eRMNGLicense, eLicenseType.ePR1License}
            Else
                GetSupportedLicenceTypes = New Object() {eLicenseType.eRMNGLicense}
            End If
        Else
            GetSupportedLicenceTypes = New Object() {eLicenseType.eRMNGLicense, eLicenseType.ePR1License}
        End If

    End Function

    ''' <summary>
    '''Gets the supportcd license type descriptions
    ''' </summary>
    Public Function GetSupportedLicenceTypeDescs() As Object
        ' Must stay in the same order and length as GetSupportedLicenceTypes.
        If IsBICore() Then
            If GIntegrator.FeatureSupport.ReportViewer Then
                GetSupportedLicenceTypeDescs = New Object() {"Report Manager", "Report Viewer"}
            Else
                GetSupportedLicenceTypeDescs = New Object() {"Report Manager"}
            End If
        Else
            GetSupportedLicenceTypeDescs = New Object() {"Report Manager", "Report Viewer"}
        End If

    End Function

    Public Function GetRaltazaLicenceTypeDesc(ByVal LicenceType As eLicenseType) As String
        Dim nCounter As Short
        ' Looks up the type's position and returns the description at the same index. A type that
        ' is not in the list leaves the result unset. Both lists are rebuilt on every call inside
        ' the loop.
        For nCounter = LBound(GetSupportedLicenceTypes) To UBound(GetSupportedLicenceTypes)
            If GetSupportedLicenceTypes(nCounter) = LicenceType Then
                GetRaltazaLicenceTypeDesc = GetSupportedLicenceTypeDescs(nCounter)
                Exit For
            End If
        Next
    End Function

    Public Function SetUserLicence(ByVal UserName As String, ByVal LicenceType As eLicenseType, Optional ByVal ThrowErrors As Boolean = False) As Boolean
        ' Nothing is written unless a seat of the requested type is free. With ThrowErrors set,
        ' CanUserBeLicensed raises instead of just returning False.
        If Not CanUserBeLicensed(UserName, LicenceType, ThrowErrors) Then
            Exit Function
        End If
        Dim strSQL As String
        If DoesUserLicenceRecordExist(UserName) Then
            ' An existing row only has its lic_type changed. Both session branches build the same
            ' statement.
            If GSesh("SQLSVD") = 0 And GSesh("SQLCESVD") = 0 Then
                strSQL = GData.GetUpdateSQL("licence", New Object() {"lic_type"}, New Object() {LicenceType})
            Else
                strSQL = GData.GetUpdateSQL("licence", New Object() {"lic_type"}, New Object() {LicenceType})
            End If
            strSQL = strSQL & " WHERE name = '" & Replace(UserName, "'", "''") & "'"
        Else

            ' A new row starts unbarred, with last_accessed set to today in "dd mmmm yyyy" form,
            ' and without a workstation in name2.
            If GSesh("SQLSVD") = 0 And GSesh("SQLCESVD") = 0 Then
                strSQL = GData.GetInsertSQL("licence", New Object() {"name", "barred", "last_accessed", "lic_type"}, _
                                                 New Object() {"'" & Replace(UserName, "'", "''") & "'", False, _
                                                  "'" & VB6.Format(Now(), "dd mmmm yyyy") & "'", LicenceType})
            Else
                strSQL = GData.GetInsertSQL("licence", New Object() {"name", "barred", "last_accessed", "lic_type"}, _
                                                 New Object() {"'" & Replace(UserName, "'", "''") & "'", False, _
                                                  "'" & VB6.Format(Now(), "dd mmmm yyyy") & "'", LicenceType})
            End If

        End If
        LicensingExecTransaction(strSQL, False)
    End Function
    Public Function DeleteUserLicence(ByVal UserName As String, ByVal WorkstationName As String, Optional ByVal ThrowErrors As Boolean = False) As Boolean
        Dim strSQL As String
        ' Removes the user's rows that are bound to this workstation or not bound to any, so rows
        ' bound to other machines stay.
        strSQL = GData.GetDeleteSQL("licence")
        strSQL = strSQL & " WHERE name = '" & Replace(UserName, "'", "''") & "'"
        strSQL = strSQL & " AND (name2 = '" & Replace(WorkstationName, "'", "''") & "' OR name2 Is Null)"
        LicensingExecTransaction(strSQL, False)
    End Function

    Private Function CanUserBeLicensed(ByVal UserName As String, ByVal LicenceType As eLicenseType, Optional ByVal ThrowErrors As Boolean = False) As Boolean
        CanUserBeLicensed = False
        Dim strProductName As String
        ' The product name appears only in the error text raised when no seat is free.
        If IsBICore() Then
            strProductName = GIntegrator.ProductName
        Else
            strProductName = "Sage Intelligence"
        End If

        Select Case LicenceType
            Case eLicenseType.eRMNGLicense
                ' Only the RMNG and PR1 types can pass. Any other type falls through with False.
                If AvailableReportManagerLicCount > 0 Then
                    CanUserBeLicensed = True
                Else
                    If ThrowErrors Then
                        ' The error arguments are the type description, the total, the seats in
                        ' use (total minus available) and the product name. For example, a total
                        ' of 4 with 0 available reports 4 in use.
                        GLOB.AXLentAdmin.Errors("RALTAZA_LICM_UNABLE_TO_SET_USERLICENCE_NONE_AVAIL").RaiseMe(New Object() {GetRaltazaLicenceTypeDesc(LicenceType), ReportManagerLicCount, ReportManagerLicCount - AvailableReportManagerLicCount, strProductName})

                    End If
                End If
            Case eLicenseType.ePR1License
                If AvailableReportViewerLicCount > 0 Then
                    CanUserBeLicensed = True
                Else
                    If ThrowErrors Then
                        GLOB.AXLentAdmin.Errors("RALTAZA_LICM_UNABLE_TO_SET_USERLICENCE_NONE_AVAIL").RaiseMe(New Object() {GetRaltazaLicenceTypeDesc(LicenceType), ReportViewerLicCount, ReportViewerLicCount - AvailableReportViewerLicCount, strProductName})
                    End If
                End If
        End Select
    End Function

    ''' <summary>
    ''' Decides whether launching in CheckMode may give the user a seat automatically, and which
    ''' type. Each mode clears blnProceed when the seat is not allowed, none is free or the user
    ''' already holds an equal or higher licence.
    ''' </summary>
    Public Sub TryAutoLicenceUserForLaunchMode(ByVal UserName As String, ByVal CheckMode As eRunMode)
        Dim strSQL As String
        Dim enumLicType As eLicenseType
        Dim strCurrentMachine As String = GetWorkstationName()
        Dim blnProceed As Boolean
        blnProceed = True

        Select Case CheckMode
            Case eRunMode.eAdmin
                enumLicType = eLicenseType.eRMNGLicense
                ' Admin launch needs the admin module on, unless the user already holds a web
                ' licence. It then needs a free Report Manager seat and a user who does not
                ' already hold RMNG or web.
                If Not IsADMINON And GetUserLicence(UserName) <> eLicenseType.eWebLicense Then
                    blnProceed = False
                Else
                    If AvailableReportManagerLicCount <= 0 Then
                        blnProceed = False
                    Else
                        If IsIn(New Object() {eLicenseType.eRMNGLicense, eLicenseType.eWebLicense}, GetUserLicence(UserName)) Then
                            blnProceed = False
                        End If

                    End If
                End If
            Case eRunMode.eOLAP
                enumLicType = eLicenseType.eRMNGLicense
                ' OLAP launch follows the same rules as admin, using the OLAP module instead.
                If Not IsOLAPON And GetUserLicence(UserName) <> eLicenseType.eWebLicense Then
                    blnProceed = False
                Else

                    If AvailableReportManagerLicCount <= 0 Then
                        blnProceed = False
                    Else
                        If IsIn(New Object() {eLicenseType.eRMNGLicense, eLicenseType.eWebLicense}, GetUserLicence(UserName)) Then
                            blnProceed = False
                        End If
                    End If
                End If
            Case eRunMode.eClient
                ' Client launch has no module check. It needs only a free Report Manager seat and
                ' a user without RMNG or web.
                enumLicType = eLicenseType.eRMNGLicense
                If AvailableReportManagerLicCount <= 0 Then
                    blnProceed = False
                Else

                    If IsIn(New Object() {eLicenseType.eRMNGLicense, eLicenseType.eWebLicense}, GetUserLicence(UserName)) Then
                        blnProceed = False
                    End If
                End If
            Case eRunMode.eShortCut
                ' Shortcut launch prefers a viewer seat. When none is free, only BICore mode falls
                ' back to a Report Manager seat, and other modes stop.
                enumLicType = eLicenseType.ePR1License
                If AvailableReportViewerLicCount <= 0 Then

                    If IsBICore() Then
                        enumLicType = eLicenseType.eRMNGLicense
                        If AvailableReportManagerLicCount <= 0 Then
                            blnProceed = False
                        Else

                            If IsIn(New Object() {eLicenseType.eRMNGLicense, eLicenseType.eWebLicense}, GetUserLicence(UserName)) Then
                                blnProceed = False
                            End If
                        End If
                    Else
                        blnProceed = False
                    End If
                Else

                    ' With viewer seats free, a user who already holds RMNG, web or PR1 keeps that
                    ' licence.
                    If IsIn(New Object() {eLicenseType.eRMNGLicense, eLicenseType.eWebLicense, eLicenseType.ePR1License}, GetUserLicence(UserName)) Then
                        blnProceed = False
                    End If
                End If


            Case Else
                blnProceed = False
        End Select

        If blnProceed Then
            ' An existing row is rewritten with the name, unbarred, today's date and the chosen
            ' type. Its name2 is left as it is.
            If DoesUserLicenceRecordExist(UserName) Then
                If GSesh("SQLSVD") = 0 And GSesh("SQLCESVD") = 0 Then
                    strSQL = GData.GetUpdateSQL("licence", New Object() {"name", "barred", "last_accessed", "lic_type"}, _
                        New Object() { _
                            "'" & CleanSQLParam(UserName) & "'", _
                            False, _
                            "'" & VB6.Format(Now(), "dd mmmm yyyy") & "'", enumLicType})
                Else
                    strSQL = GData.GetUpdateSQL("licence", New Object() {"name", "barred", "last_accessed", "lic_type"}, _
                        New Object() { _
                            "'" & CleanSQLParam(UserName) & "'", _
                            False, _
                            "'" & VB6.Format(Now(), "dd mmmm yyyy") & "'", enumLicType})
                End If

                strSQL = strSQL & "WHERE name = '" & Replace(UserName, "'", "''") & "'"
            Else
                ' A new row is also bound to the current machine through name2. This is what
                ' IsCurrentUserPermittedOnCurrentWorkstation later checks.
                If GSesh("SQLSVD") = 0 And GSesh("SQLCESVD") = 0 Then
                    strSQL = GData.GetInsertSQL("licence", New Object() {"name", "barred", "last_accessed", "lic_type", "name2"}, New Object() { _
                            "'" & CleanSQLParam(UserName) & "'", _
                            False, _
                            "'" & VB6.Format(Now(), "dd mmmm yyyy") & "'", enumLicType, "'" & Replace(strCurrentMachine, "'", "''") & "'"})
                Else
                    strSQL = GData.GetInsertSQL("licence", New Object() {"name", "barred", "last_accessed", "lic_type", "name2"}, New Object() { _
                            "'" & CleanSQLParam(UserName) & "'", _
                            False, _
                            "'" & VB6.Format(Now(), "dd mmmm yyyy") & "'", enumLicType, "'" & Replace(strCurrentMachine, "'", "''") & "'"})
                End If

            End If
            LicensingExecTransaction(strSQL, True)
        End If
    End Sub

    Public Function DoesUserLicenceRecordExist(ByVal UserName As String) As Boolean
        ' True when at least one licence row carries this name.
        DoesUserLicenceRecordExist = GetLicensingValue("SELECT count(*) FROM licence WHERE name = '" & CleanSQLParam(UserName) & "';") > 0
    End Function

    Public Function GetUserLicence(ByVal UserName As String) As eLicenseType
        ' A user with no row reads as eDisabledLicense. If there are several rows, TOP 1 picks one
        ' of them.
        If Not DoesUserLicenceRecordExist(UserName) Then
            GetUserLicence = eLicenseType.eDisabledLicense
        Else
            GetUserLicence = CType(GetLicensingValue("SELECT TOP 1 lic_type FROM licence WHERE name = '" & CleanSQLParam(UserName) & "';"), eLicenseType)
        End If
    End Function

    Private Function GetA4WACTVFilePath() As String
        ' The assembly name decides where the activation executable lives. Two named builds use
        ' the programs root runtime folder, and every other build uses the install folder.
        If UCase(My.Application.Info.AssemblyName) = "ALLARIXBI56" Then
            GetA4WACTVFilePath = WrapPath(GetRaltazaProgramsRootFolder(False)) & "runtime\a4wactv.exe"
        ElseIf UCase(My.Application.Info.AssemblyName) = "ALLARIXBI60" Then
            GetA4WACTVFilePath = WrapPath(GetRaltazaProgramsRootFolder(False)) & "runtime\a4wactv.exe"
        Else
            GetA4WACTVFilePath = WrapPath(GetRaltazaBXInstallFolder(False)) & "a4wactv.exe"
        End If
    End Function

    ''' <summary>
    ''' Key passed to CAsciiScrambler for the whole replication file.
    ''' </summary>
    Private Const REPLICATION_LIC_FILE_ENCRPYT_KEY = "<REPLICATION_LIC_FILE_KEY>"
    ''' <summary>
    ''' Each record is a key, this delimiter, then a value. Records are separated by CRLF.
    ''' </summary>
    Private Const REPLICATION_LIC_VALUEPAIRDELIM = "<-|->"
    Private Const REPLICATION_LIC_RECDELIM = vbCrLf

    Private Function GetReplicationLicFilePath() As String
        GetReplicationLicFilePath = WrapPath(GetRaltazaBXSharedFolder) & "replbxlics.dat"
    End Function

    Private Sub DecryptLicInfoString(ByRef StringToDecrypt As String)
        Dim objScrambler As New CAsciiScrambler
        StringToDecrypt = objScrambler.Unscramble(StringToDecrypt, REPLICATION_LIC_FILE_ENCRPYT_KEY)
        objScrambler = Nothing
    End Sub

    Private Sub EncryptLicInfoString(ByRef StringToEncrypt As String)
        Dim objScrambler As New CAsciiScrambler
        StringToEncrypt = objScrambler.Scramble(StringToEncrypt, REPLICATION_LIC_FILE_ENCRPYT_KEY)
        objScrambler = Nothing
    End Sub

    ''' <summary>
    ''' Decrypts the whole file and scans for a key match, ignoring case. A missing file gives "".
    ''' Any error, such as file contention, is retried up to 10 times with a 100 ms pause before it
    ''' is logged.
    ''' </summary>
    Private Function GetReplicationLicFileValue(ByVal ForKey As String) As String
        On Error GoTo ErrHandler
        Dim nCount As Integer
        Dim strReplicationFilePath As String = GetReplicationLicFilePath()

        If Not DoesFileExist(strReplicationFilePath, False) Then
            GetReplicationLicFileValue = ""
            Exit Function
        End If

        Dim strRepLicFileContents As String = GetFileAsString(strReplicationFilePath)
        DecryptLicInfoString(strRepLicFileContents)

        Dim Rec
        Dim strKeyName As String
        ' A record without the delimiter makes index 1 fail and sends control to ErrHandler.
        For Each Rec In Split(strRepLicFileContents, REPLICATION_LIC_RECDELIM)
            strKeyName = Split(Rec, REPLICATION_LIC_VALUEPAIRDELIM)(0)
            GetReplicationLicFileValue = Split(Rec, REPLICATION_LIC_VALUEPAIRDELIM)(1)
            If UCase(strKeyName) = UCase(ForKey) Then Exit For
        Next
        Exit Function

ErrHandler:
        If nCount < 10 Then
            nCount = nCount + 1
            DelaySleep(100, True, 10)
            ' Resume runs the failing statement again. nCount persists across retries within this
            ' call, which bounds the loop at 10 tries.
            Resume
        End If

        GLOB.Logger.LogError(Err.Number, "[ReplicateLicsToCustomFile]" & Err.Source, Err.Description, CLogging.eLogErrorStyles.eSimple)
    End Function

    ''' <summary>
    ''' Rewrites the replication file at most once per day. The file is rewritten when it is missing
    ''' or its LASTUPDATE differs from today's date in YYYYMMDD form.
    ''' </summary>
    Private Sub ReplicateLicsToCustomFile()
        On Error GoTo ErrHandler
        Dim nCount As Integer
        Dim blnUpdateNeeded As Boolean
        Dim strReplicationFilePath As String = GetReplicationLicFilePath()

        If Not DoesFileExist(strReplicationFilePath, False) Then
            blnUpdateNeeded = True
        Else
            Dim strLastRepDate As String = GetReplicationLicFileValue("LASTUPDATE")
            If strLastRepDate <> VB6.Format(Now(), "YYYYMMDD") Then blnUpdateNeeded = True
        End If

        If Not blnUpdateNeeded Then Exit Sub

        mblnForceNativeLICRecordChecking = True

        Dim strRecordText As String = ""
        ' Writes LASTUPDATE first, then one record per module keyed by its licence file name.
        ' Admin and OLAP are stored as 1 or 0 and the two report types as counts. The last record
        ' has no trailing delimiter.
        strRecordText = strRecordText & "LASTUPDATE" & REPLICATION_LIC_VALUEPAIRDELIM & VB6.Format(Now(), "YYYYMMDD") & REPLICATION_LIC_RECDELIM
        strRecordText = strRecordText & GetBXModuleLICFileName(BXModulesEnum.eAdmin) & REPLICATION_LIC_VALUEPAIRDELIM & IIf(Me.IsADMINON, 1, 0) & REPLICATION_LIC_RECDELIM
        strRecordText = strRecordText & GetBXModuleLICFileName(BXModulesEnum.eOLAP) & REPLICATION_LIC_VALUEPAIRDELIM & IIf(Me.IsOLAPON, 1, 0) & REPLICATION_LIC_RECDELIM
        strRecordText = strRecordText & GetBXModuleLICFileName(BXModulesEnum.eReportManager) & REPLICATION_LIC_VALUEPAIRDELIM & Me.RealReportManagerLicCount & REPLICATION_LIC_RECDELIM
        strRecordText = strRecordText & GetBXModuleLICFileName(BXModulesEnum.eReportViewer) & REPLICATION_LIC_VALUEPAIRDELIM & Me.ReportViewerLicCount
        EncryptLicInfoString(strRecordText)

        mblnForceNativeLICRecordChecking = False
        SaveStringAsFile(strRecordText, strReplicationFilePath, False)
        Exit Sub

ErrHandler:
        ' Retries the failing statement up to 10 times, 100 ms apart. After that the force flag is
        ' cleared and the error is logged, not raised.
        If nCount < 10 Then
            nCount = nCount + 1
            DelaySleep(100, True, 10)
            Resume
        End If

        mblnForceNativeLICRecordChecking = False

        GLOB.Logger.LogError(Err.Number, "[ReplicateLicsToCustomFile]" & Err.Source, Err.Description, CLogging.eLogErrorStyles.eSimple)
    End Sub

    Private Function GetLicenceCountViaAPI(ByVal LICFileName As String) As Object
        On Error GoTo ErrHandler

        Dim nCount As Integer
        Dim bytPgm(1) As Byte
        Dim bytVersion(2) As Byte
        Dim shtLicCount As Short
        Dim strDirectory As String = ""
        ' Splits the file name into a two-byte program ID and a three-byte version. For example,
        ' "BFxyz.LIC" gives the program bytes B and F and the version bytes X, Y and Z, since each
        ' character is upper-cased.
        bytPgm(0) = Asc(UCase(Mid(LICFileName, 1, 1)))
        bytPgm(1) = Asc(UCase(Mid(LICFileName, 2, 1)))
        bytVersion(0) = Asc(UCase(Mid(LICFileName, 3, 1)))
        bytVersion(1) = Asc(UCase(Mid(LICFileName, 4, 1)))
        bytVersion(2) = Asc(UCase(Mid(LICFileName, 5, 1)))
        GetLicenceCountViaAPI = 0

        Dim intReturn As Integer = LicenseCountSDD(strDirectory, bytPgm(0), bytVersion(0), shtLicCount)

        ' A nonzero return from the native call leaves the count at 0.
        If intReturn = 0 Then GetLicenceCountViaAPI = shtLicCount
        Exit Function

ErrHandler:
        If nCount < 10 Then
            nCount = nCount + 1
            DelaySleep(100, True, 10)
            Resume
        End If
        ' After 10 failed retries the error is raised again with a licensing message, so callers
        ' see a failure rather than a count.
        Err.Raise(vbObjectError, , "Error checking licensing information " & vbCrLf & vbCrLf & Err.Description)
    End Function

    Private Function GetLicenceCountViaA4ACTV(ByVal LICFileName As String) As Integer
        Dim nCount As Integer
        Dim strLIC As String = WrapPath(GetRaltazaSharedDataLocation(True)) & LICFileName
        Dim strA4WACTVFilePath As String = GetA4WACTVFilePath()

        ' Raises the configured error before the retry handler is installed, so a missing
        ' executable is reported at once and not retried.
        If Not DoesFileExist(strA4WACTVFilePath, False) Then _
        GLOB.AXLentAdmin.Errors("RALTAZA_A4WACTV_FILE_NOT_FOUND").RaiseMe(New Object() {StripPathFromFile(strA4WACTVFilePath)})

        On Error GoTo ErrHandler
        Dim strRequestedLICMode As String
        Dim blnBJ0LIC As Boolean

        'For BJ050.LIC invoke a4wactv with the version 2 (don't check for maintenance stats because we
        'can have a case when our Jet base code needs maintenace, but the AIS has no issues
        If Left(UCase(LICFileName), 2) = "BF" Or Left(UCase(LICFileName), 2) = "BV" Then
            strRequestedLICMode = "7"
        Else
            blnBJ0LIC = True
            strRequestedLICMode = "2"
            LICFileName = Left(LICFileName, 5)
        End If

        ' The executable runs hidden and the call waits for it to finish. Its results are then
        ' read from the registry, not from the process.
        Dim strCmdLine As String = """" & strA4WACTVFilePath & """ 0 " & Replace(UCase(LICFileName), ".LIC", "") & " " & strRequestedLICMode & " somejunk 268548779"
        ShellAndWait(strCmdLine, AppWinStyle.Hide)

        Dim strLicenceCount As String
        Dim strMaintenanceStatus As String

        ' If the Status value cannot be read, the function returns 0. A nonzero status forces the
        ' count to 0, and for the mode 2 files a status of "0" forces it to 1.
        If GetKeyValue(HKEY_LOCAL_MACHINE, "SOFTWARE\RALTAZA International, Inc.\RALTAZA\Registration", "Status", strMaintenanceStatus, False) Then
            GetKeyValue(HKEY_LOCAL_MACHINE, "SOFTWARE\RALTAZA International, Inc.\RALTAZA\Registration", "UserLicCount", strLicenceCount, False)
            If strMaintenanceStatus <> "0" Then
                strLicenceCount = "0"
            End If
            If blnBJ0LIC And strMaintenanceStatus = "0" Then
                strLicenceCount = "1"
            End If
            GetLicenceCountViaA4ACTV = CInt(strLicenceCount)
        End If
        Exit Function

ErrHandler:
        If nCount < 10 Then
            nCount = nCount + 1
            DelaySleep(100, True, 10)
            Resume
        End If
        Err.Raise(vbObjectError, , "Error checking licensing information " & vbCrLf & vbCrLf & Err.Description)
    End Function

    ''' <summary>
    ''' Get the licence count on a given licence file
    ''' </summary>
    Private Function GetLicenceCount(ByVal LICFileName As String) As Integer
        Dim strProgramsRoot As String = GetRaltazaProgramsRootFolder(True)
        Dim varLicCount As String

        Dim strLIC As String = WrapPath(GetRaltazaSharedDataLocation(True)) & LICFileName
        Dim strFakeLicFile = WrapPath(GetRaltazaSharedDataLocation(True)) & "fakelics.txt"
        Dim strReplicatedLicFile = GetReplicationLicFilePath()

        ' A fakelics.txt file in the shared data folder overrides the real check. Its
        ' [LicenceCount] section gives the count per file name.
        If DoesFileExist(strFakeLicFile, False) Then
            varLicCount = GetINIString("LicenceCount", LICFileName, strFakeLicFile)

        Else

            ' Compares the version with its dots removed. For example, "5.6" becomes 56 and uses
            ' the native API, while "5.5" becomes 55 and runs the activation executable.
            If Val(Replace(GetRaltazaNumericVersion(), ".", "")) >= 56 Then
                varLicCount = GetLicenceCountViaAPI(LICFileName)
            Else
                varLicCount = GetLicenceCountViaA4ACTV(LICFileName)
            End If

        End If


        ' An empty or non-numeric result, such as a missing INI entry, counts as 0.
        If Not IsNumeric(varLicCount) Then
            GetLicenceCount = 0
        Else
            GetLicenceCount = CInt(varLicCount)
        End If
    End Function

    ''' <summary>
    ''' Checks for discrepancies between the count on the licence file and assigned licences
    ''' </summary>
    Public Sub CheckForCountVSAssignedLicenseDiscrepancies()
        On Error GoTo ErrHandler
        Dim varLicenceRecords As Object
        Dim varItr As Object
        Dim intRMLIC As Object = 0
        Dim shtR10LIC As Short = 0
        Dim blnClearRMNGRecords As Object = False
        Dim blnClearPR1Records As Boolean = False

        varLicenceRecords = GetLicenceRecords()

        ' Dimension 2 indexes the rows and column 2 holds lic_type. Rows of other types are
        ' ignored.
        For varItr = LBound(varLicenceRecords, 2) To UBound(varLicenceRecords, 2)
            If varLicenceRecords(2, varItr) = eLicenseType.eRMNGLicense Then
                intRMLIC += 1
            ElseIf varLicenceRecords(2, varItr) = eLicenseType.ePR1License Then
                shtR10LIC += 1
            End If
        Next

        ' If more rows are assigned than seats exist, every row of that type is deleted. For
        ' example, 5 RMNG rows against a total of 4 clears all 5.
        If intRMLIC > ReportManagerLicCount Then
            blnClearRMNGRecords = True
        End If

        If shtR10LIC > ReportViewerLicCount Then
            blnClearPR1Records = True
        End If

        If blnClearRMNGRecords Then ClearLicenseTable(eLicenseType.eRMNGLicense)

        If blnClearPR1Records Then ClearLicenseTable(eLicenseType.ePR1License)

        On Error GoTo 0
        Exit Sub

' Any error in the check ends the routine without logging or raising.
ErrHandler:

    End Sub

    Private Sub ClearLicenseTable(ByVal LicenseType As eLicenseType)
        Dim strSQL As String
        strSQL = GData.GetDeleteSQL("licence")
        ' Deletes all licence rows of the given type, whoever and wherever they are.
        strSQL = strSQL & " WHERE lic_type = " & LicenseType
        LicensingExecTransaction(strSQL, False)
    End Sub

    Private Sub Class_Initialize()

    End Sub

    Public Sub New()
        ' Runs the empty Class_Initialize. Construction sets no state, and the properties fetch
        ' their values on first read.
        Class_Initialize()
    End Sub
End Class
