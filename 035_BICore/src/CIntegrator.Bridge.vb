' Loads the integration settings from an external bridge component and holds them for the rest of
' the application. The settings cover branding aliases, icons, the repository location, feature
' flags and licensing. Construction creates the settings holders and restores one cached flag from
' the registry. Load then checks LOAD.INI through SetLoader and either fills fixed values (when
' running in the IDE) or copies them from the component. After that it loads the form icons, saves
' the cached flag and checks the licence method. Later calls such as splash handling, launchers,
' MetabaseUpdates, ResourceStrings and AccessERPDatabase each get a fresh component through
' GetIntegratorComponent or use the bridge object directly. The formatted detail strings and the
' registry paths read the state that Load filled.
Imports BICore.modTracing

Partial Friend Class CIntegrator

    ''' <summary>
    ''' Registry root under HKEY_CURRENT_USER for the last-run cache. The loader DLL name from
    ''' LOAD.INI is appended to it, so each integration assembly gets its own subkey.
    ''' </summary>
    Private Const BRIDGE_COMPONENT_CACHE_AREA = "SOFTWARE\BICORE\CACHE\"

    Private mstrProductName As String
    Private mstrReportManagerAlias As String
    Private mstrAdministratorAlias As String
    Private mstrOLAPManagerAlias As String
    Private mstrViewerAlias As String
    Private mstrETLManagerAlias As String
    Private mstrCommunityAlias As String
    Private mstrSplashScreen As String
    Private mstrGeneratorAlias As String
    Private mstrIntegratedProductName As String
    Private mstrIntegratedProductVersion As String
    Private mstrHelpAboutSolutionAlias As String
    Private mobjWhiteLaeblling As CIntWhiteLabelling
    Private mobjAppIconIDisp As Image
    Private mobjReportManagerIconIDisp As Image
    Private mobjAdminToolIDisp As Image
    Private mobjOLAPIDisp As Image
    Private mobjViewerIDisp As Image
    Private mobjETLManagerIDisp As Image
    Private mobjLicenseManagerIDisp As Image
    Private mstrSharedDataPath As String
    Private mstrMetaDataCab As String
    Private mstrTemplatesCab As String
    Private mobjFeatureSupport As CIntFeatureSupport
    Private mobjLicensing As CIntegrationLicensing
    Private mobjEventHandling As CIntegrationAppEvents
    ''' <summary>
    ''' Loader assembly file name read from LOAD.INI by SetLoader. It is used as the registry cache
    ''' subkey and is passed into the INTEGRATION_ERROR message raised by Load.
    ''' </summary>
    Private mstrDLL As String
    Private mstrDLLClassName As String
    ''' <summary>
    ''' Late-bound splash object supplied by the component. It stays Nothing when the component
    ''' offers no splash or ShowSplashScreen has not run.
    ''' </summary>
    Private mobjSplash As Object
    ''' <summary>
    ''' Set by ShowSplashScreen even when the component returned no splash object. It is reset only
    ''' by CloseSplash, which does so only if a splash object exists.
    ''' </summary>
    Private mblnSpashLoaded As Boolean
    Private mblnReportInitialiseScreenLoaded As Boolean
    ''' <summary>
    ''' Connection string cached by AccessERPDatabase after its first successful build. It holds the
    ''' marker "BRIDGED" when the integrated product supplies the connection. An empty value makes
    ''' the next call try the build again.
    ''' </summary>
    Private mstrIntegratedAppDBConnectionString As String
    ''' <summary>
    ''' Value of ShowProgressScreenOnReportStartUp as read from the registry at construction.
    ''' SaveLastRunCacheSettings writes the registry only when the live flag differs from this
    ''' value.
    ''' </summary>
    Private mblnLastState_ShowProgressScreenOnReportStartUp As Boolean

    Public ReadOnly Property ReportManagerAlias() As String
        Get
            ReportManagerAlias = mstrReportManagerAlias
        End Get
    End Property

    Public ReadOnly Property AdministratorAlias() As String
        Get
            AdministratorAlias = mstrAdministratorAlias
        End Get
    End Property

    Public ReadOnly Property OLAPManagerAlias() As String
        Get
            OLAPManagerAlias = mstrOLAPManagerAlias
        End Get
    End Property

    Public ReadOnly Property GeneratorAlias() As String
        Get
            GeneratorAlias = mstrGeneratorAlias
        End Get
    End Property

    Public ReadOnly Property IntegratedProductName() As String
        Get
            IntegratedProductName = mstrIntegratedProductName
        End Get
    End Property

    Public ReadOnly Property IntegratedProductVersion() As String
        Get
            IntegratedProductVersion = mstrIntegratedProductVersion
        End Get
    End Property

    Public ReadOnly Property ViewerAlias() As String
        Get
            ViewerAlias = mstrViewerAlias
        End Get
    End Property

    Public ReadOnly Property ETLManagerAlias() As String
        Get
            ETLManagerAlias = mstrETLManagerAlias
        End Get
    End Property

    Public ReadOnly Property CommunityAlias() As String
        Get
            CommunityAlias = mstrCommunityAlias
        End Get
    End Property

    Public ReadOnly Property SplashScreen() As String
        Get
            SplashScreen = mstrSplashScreen
        End Get
    End Property

    Public ReadOnly Property AppIconIDisp() As Object
        Get
            AppIconIDisp = mobjAppIconIDisp
        End Get
    End Property

    Public ReadOnly Property ReportManagerIconIDisp() As Object
        Get
            ReportManagerIconIDisp = mobjReportManagerIconIDisp
        End Get
    End Property

    Public ReadOnly Property AdminToolIDisp() As Object
        Get
            AdminToolIDisp = mobjAdminToolIDisp
        End Get
    End Property

    Public ReadOnly Property OLAPIDisp() As Object
        Get
            OLAPIDisp = mobjOLAPIDisp
        End Get
    End Property

    Public ReadOnly Property ViewerIDisp() As Object
        Get
            ViewerIDisp = mobjViewerIDisp
        End Get
    End Property

    Public ReadOnly Property ETLManagerIDisp() As Object
        Get
            ETLManagerIDisp = mobjETLManagerIDisp
        End Get
    End Property

    Public ReadOnly Property LicenseManagerIDisp() As Object
        Get
            LicenseManagerIDisp = mobjLicenseManagerIDisp
        End Get
    End Property

    Public ReadOnly Property ProductName() As String
        Get
            ProductName = mstrProductName
        End Get
    End Property

    Public ReadOnly Property SharedDataPath() As String
        Get
            SharedDataPath = mstrSharedDataPath
        End Get
    End Property

    Public ReadOnly Property MetaDataCab() As String
        Get
            MetaDataCab = mstrMetaDataCab
        End Get
    End Property

    Public ReadOnly Property TemplatesCab() As String
        Get
            TemplatesCab = mstrTemplatesCab
        End Get
    End Property

    Public ReadOnly Property FeatureSupport() As CIntFeatureSupport
        Get
            FeatureSupport = mobjFeatureSupport
        End Get
    End Property

    Public ReadOnly Property WhiteLabelling() As CIntWhiteLabelling
        Get
            WhiteLabelling = mobjWhiteLaeblling
        End Get
    End Property

    Public ReadOnly Property Licensing() As CIntegrationLicensing
        Get
            Licensing = mobjLicensing
        End Get
    End Property

    Public ReadOnly Property EventHandling() As CIntegrationAppEvents
        Get
            ' Logs whether the events object exists. It is created in Class_Initialize, and its
            ' IntegrationAssemblyComponent is filled only by the non-IDE path of Load.
            If gblnTracing Then TraceLogMsg("EventHandling : mobjEventHandling is " & IIf(mobjEventHandling Is Nothing, "not set", "set"), "CALL ROUTINE")
            EventHandling = mobjEventHandling
        End Get
    End Property

    Public ReadOnly Property SplashLoaded() As Boolean
        Get
            SplashLoaded = mblnSpashLoaded
        End Get
    End Property

    Public Property ReportInitialiseScreenLoaded() As Boolean
        Get
            ReportInitialiseScreenLoaded = mblnReportInitialiseScreenLoaded
        End Get
        Set(ByVal blnValue As Boolean)
            mblnReportInitialiseScreenLoaded = blnValue
        End Set
    End Property

    Public ReadOnly Property IntegrationAppConnectionTypeID() As Integer
        Get
            On Error Resume Next
            ' Stays -1 when @DBTYPE@ is missing or cannot convert to Integer, because Resume Next
            ' skips the failed assignment. AccessERPDatabase treats -1 as "no connection type
            ' known".
            Dim intRet As Integer = -1
            intRet = gSesh("@DBTYPE@")
            IntegrationAppConnectionTypeID = intRet
        End Get
    End Property

    Public ReadOnly Property DrillDownMode() As Boolean
        Get
            On Error Resume Next
            ' True only for a numeric @ORDEREDPARAMS@ whose absolute value is 1. For example "1"
            ' or "-1" gives True, while "2", "" or "abc" gives False. Any lookup error also leaves
            ' the result False.
            If IsNumeric(gIntegrationSesh("@ORDEREDPARAMS@")) Then
                If Math.Abs(gIntegrationSesh("@ORDEREDPARAMS@")) = 1 Then
                    DrillDownMode = True
                Else
                    DrillDownMode = False
                End If
            Else
                DrillDownMode = False
            End If
        End Get
    End Property

    Private ReadOnly Property GetRegistryAreaSuffix() As String
        Get
            ' Builds partner\product\Version X. For example, partner P, product Q and integrated
            ' version 2.0 give "P\Q\Version 2.0". When the integrated version is empty, the
            ' assembly's major.minor version is used instead. Call this only after Load, because
            ' the partner and product name come from it.
            If String.IsNullOrEmpty(IntegratedProductVersion) Then
                GetRegistryAreaSuffix = Me.Licensing.IntegrationPartner & "\" & ProductName & "\" & _
                                        "Version " & GetMajorMinorAssemblyVersion()
            Else
                GetRegistryAreaSuffix = Me.Licensing.IntegrationPartner & "\" & ProductName & "\" & _
                                       "Version " & IntegratedProductVersion
            End If
        End Get
    End Property

    Public ReadOnly Property GetUserRegistryArea() As String
        Get
            ' With the suffix from the example above, this returns "SOFTWARE\P\Q\Version 2.0".
            GetUserRegistryArea = "SOFTWARE\" & GetRegistryAreaSuffix
        End Get
    End Property

    Public ReadOnly Property GetUserFileDataArea() As String
        Get
            ' Places the same partner\product\version suffix under the user data folder, so file
            ' data and registry data share one naming scheme.
            GetUserFileDataArea = WrapPath(WrapPath(GetUserDataFolder) & GetRegistryAreaSuffix)
        End Get
    End Property

    Public ReadOnly Property GetUserLicKeyArea() As String
        Get
            ' Per-user folder named after the trimmed integration key, so each key gets a separate
            ' licence folder under the user data folder.
            GetUserLicKeyArea = WrapPath(WrapPath(GetUserDataFolder) & Trim(Licensing.IntegrationKey))
        End Get
    End Property

    Public ReadOnly Property MachineIdentifier() As String
        Get
            ' A Static local in an instance property keeps the key for the life of this instance.
            ' The component is therefore asked only on the first call that finds the key empty.
            Static sstrMachKey As String
            If sstrMachKey = "" Then

                ' Errors while getting the component are ignored only inside the IDE. Outside it,
                ' a failure in GetIntegratorComponent is raised to the caller of this property.
                If RunningInIDE() Then On Error Resume Next
                Dim objMachStuff As Object = GetIntegratorComponent()
                On Error GoTo 0
                If Not objMachStuff Is Nothing Then
                    sstrMachKey = objMachStuff.MachineKey
                    objMachStuff = Nothing
                Else
                    sstrMachKey = GetWorkstationName()
                End If
                ' Second fallback: the component exists but returned an empty MachineKey. The
                ' workstation name is used in that case too, so the result is not empty unless the
                ' workstation name itself is empty.
                If sstrMachKey = "" Then
                    sstrMachKey = GetWorkstationName()
                End If
            End If
            MachineIdentifier = sstrMachKey
        End Get
    End Property

    Public ReadOnly Property NoLicense() As Boolean
        Get
            With Licensing
                ' Only report manager and viewer seats count. For example, 10 manager seats and 0
                ' viewer seats gives False, and 0 plus 0 gives True. Licences for the
                ' administrator, OLAP or ETL tools do not affect the result.
                If .ReportManagerLicenses + .ViewerLicenses <= 0 Then
                    NoLicense = True
                Else
                    NoLicense = False
                End If
            End With
        End Get
    End Property

    Public ReadOnly Property RepositoryDetailsString() As String
        Get
            With GLOB.AXLentAdmin
                ' Output layout: a heading label, a blank line, then one tab-indented "label :
                ' value" line for the repository path, the metadata cab and the templates cab.
                RepositoryDetailsString = .GetLabel("OBJ_LIC_DETAILS", Nothing) & vbCrLf & vbCrLf
                RepositoryDetailsString = RepositoryDetailsString & vbTab & _
                    .GetLabel("OBJ_REPOS_PATH", Nothing) & " : " & SharedDataPath & vbCrLf & vbTab & _
                    .GetLabel("OBJ_REPOS_CAB", Nothing) & " : " & MetaDataCab & vbCrLf & vbTab & _
                    .GetLabel("OBJ_TEMPLATES_CAB", Nothing) & " : " & TemplatesCab & vbCrLf
            End With
        End Get
    End Property

    Public ReadOnly Property FeatureDetailsString() As String
        Get
            With GLOB.AXLentAdmin
                ' The localised Yes and No labels are fetched once and reused for every feature
                ' line below.
                Dim stYes As String = .GetLabel("STATE_YES", Nothing)
                Dim stNo As String = .GetLabel("STATE_NO", Nothing)

                FeatureDetailsString = .GetLabel("OBJ_FEATURE_SUPPORT", Nothing) & vbCrLf & vbCrLf

                FeatureDetailsString = FeatureDetailsString & _
                vbTab & OLAPManagerAlias & " : " & _
                IIf(Me.FeatureSupport.OLAP, stYes, stNo) & vbCrLf & vbTab & _
                CommunityAlias & " : " & _
                IIf(Me.FeatureSupport.Community, stYes, stNo) & vbCrLf & vbTab & _
                .GetLabel("OBJ_DIRECT_QUERY", Nothing) & " : " & _
                IIf(Me.FeatureSupport.DirectQuery, stYes, stNo) & vbCrLf & vbTab & _
                .GetLabel("OBJ_REP_IP_PROTECTION", Nothing) & " : " & _
                IIf(Me.FeatureSupport.ReportProtection, stYes, stNo) & vbCrLf & vbTab & _
                GeneratorAlias & " : " & _
                IIf(Me.FeatureSupport.ExcelGenerator, stYes, stNo) & vbCrLf & vbTab & _
                ETLManagerAlias & " : " & _
                IIf(Me.FeatureSupport.ETL, stYes, stNo) & vbCrLf & vbTab & _
                .GetLabel("OBJ_CO_TENANTED_REPOS", Nothing) & " : " & _
                IIf(Me.FeatureSupport.Tenanting, stYes, stNo) & vbCrLf

            End With

        End Get
    End Property

    Public ReadOnly Property LicensingDetailsString() As String
        Get
            With GLOB.AXLentAdmin
                LicensingDetailsString = .GetLabel("OBJ_LIC_DETAILS", Nothing) & vbCrLf & vbCrLf
                ' Under Evdavia licensing only the licensing system is listed and seat counts are
                ' omitted.
                If Me.Licensing.UsesEvdaviaLicensing Then
                    LicensingDetailsString = LicensingDetailsString & vbTab & _
                        .GetLabel("OBJ_SERIALISATION_SYSTEM", New Object() {"Contoso Evdavia"}) & vbCrLf
                Else


                    ' Seat counts and the registered company are listed only in this branch. The
                    ' administrator line shows the Boolean AdministratorToolLicensed, converted to
                    ' text by concatenation.
                    LicensingDetailsString = LicensingDetailsString & vbTab & _
                            .GetLabel("OBJ_LICENSED_TO", Nothing) & " : " & _
                             Me.Licensing.RegisteredCompanyName & vbCrLf _
                             & vbTab & ReportManagerAlias & " : " & _
                             Me.Licensing.ReportManagerLicenses & vbCrLf & vbTab & AdministratorAlias & " : " & _
                             Me.Licensing.AdministratorToolLicensed & vbCrLf & vbTab & _
                             ViewerAlias & " : " & _
                             Me.Licensing.ViewerLicenses & vbCrLf
                    ' OLAP and ETL licence lines appear only when the matching feature is
                    ' supported. An unsupported module is left out rather than shown as
                    ' unlicensed.
                    If Me.FeatureSupport.OLAP Then
                        LicensingDetailsString = LicensingDetailsString & vbTab & OLAPManagerAlias & " : " & _
                             Me.Licensing.OLAPManagerLicensed & vbCrLf
                    End If
                    If Me.FeatureSupport.ETL Then
                        LicensingDetailsString = LicensingDetailsString & vbTab & ETLManagerAlias & " : " & _
                             Me.Licensing.ETLManagerLicensed & vbCrLf
                    End If

                    If Me.FeatureSupport.ExcelGenerator Then
                    End If
                End If

            End With
        End Get
    End Property

    Public ReadOnly Property PartnerDetailsString() As String
        Get
            With GLOB.AXLentAdmin
                PartnerDetailsString = .GetLabel("OBJ_PARTNER_DETAILS", Nothing) & vbCrLf & vbCrLf

                ' Only the first eight characters of the integration key are shown, followed by
                ' nine dots. For example, a key "ABCDEFGHIJKL" appears as "ABCDEFGH.........".
                PartnerDetailsString = PartnerDetailsString & vbTab & _
                    .GetLabel("OBJ_INTEGRATION_PARTNER", Nothing) & " : " & Me.Licensing.IntegrationPartner & vbCrLf & vbTab & _
                    .GetLabel("OBJ_INTEGRATION_DEV_KEY", Nothing) & " : " & Left(Me.Licensing.IntegrationKey, 8) & "........." & vbCrLf & vbTab & _
                    .GetLabel("OBJ_INTEGRATED_PRODUCT", Nothing) & " : " & IntegratedProductName & vbCrLf
            End With
        End Get
    End Property

    Public ReadOnly Property GetModuleIcon(ByVal LaunchMode As modIxsaNixAdmin.eRunMode) As Image
        Get

            ' Each branch assigns a result only when the stored icon for that mode exists.
            ' Otherwise the property returns Nothing, so callers must handle a missing icon.
            If LaunchMode = modIxsaNixAdmin.eRunMode.eAdmin Then

                If Not AdminToolIDisp Is Nothing Then

                    If gblnTracing Then TraceLogMsg("Set GetModuleIcon = Me.AdminToolIDisp", "CALL ROUTINE")

                    GetModuleIcon = AdminToolIDisp
                End If
            ElseIf LaunchMode = modIxsaNixAdmin.eRunMode.eClient Then
                If Not ReportManagerIconIDisp Is Nothing Then
                    If gblnTracing Then TraceLogMsg("Set GetModuleIcon = Me.ReportManagerIconIDisp", "CALL ROUTINE")

                    GetModuleIcon = ReportManagerIconIDisp
                End If

            ElseIf LaunchMode = modIxsaNixAdmin.eRunMode.eOLAP Then
                If Not OLAPIDisp Is Nothing Then
                    If gblnTracing Then TraceLogMsg("Set GetModuleIcon = Me.OLAPIDisp", "CALL ROUTINE")

                    GetModuleIcon = OLAPIDisp
                End If

            ElseIf LaunchMode = modIxsaNixAdmin.eRunMode.eETL Then
                If Not ETLManagerIDisp Is Nothing Then
                    If gblnTracing Then TraceLogMsg("Set GetModuleIcon = Me.ETLManagerIDisp", "CALL ROUTINE")

                    GetModuleIcon = ETLManagerIDisp
                End If

            ElseIf LaunchMode = modIxsaNixAdmin.eRunMode.eRaltazaLicenceManager Then
                ' This mode is gated on the stored licence manager image, but it returns an image
                ' taken straight from frmLicenseManager's current Icon.
                If Not LicenseManagerIDisp Is Nothing Then
                    If gblnTracing Then TraceLogMsg("Set GetModuleIcon = Me.LicenseManagerIDisp", "CALL ROUTINE")

                    GetModuleIcon = UpgradeHelpers.System_Drawing_Icon.ToImage(frmLicenseManager.Icon)
                End If
            ElseIf LaunchMode = modIxsaNixAdmin.eRunMode.eSerialise Then
                If gblnTracing Then TraceLogMsg("Set GetModuleIcon = Me.LicenseManagerIDisp", "CALL ROUTINE")

                ' Serialise mode has no gate: it always reads frmLicenseManager.Icon, even when
                ' Load has not loaded any icons.
                GetModuleIcon = UpgradeHelpers.System_Drawing_Icon.ToImage(frmLicenseManager.Icon)
            Else
                ' Every mode not matched above falls back to the application icon.
                If Not AppIconIDisp Is Nothing Then
                    If gblnTracing Then TraceLogMsg("Set GetModuleIcon = Me.AppIconIDisp", "CALL ROUTINE")

                    GetModuleIcon = AppIconIDisp
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property HelpAboutSolutionAlias() As String
        Get
            HelpAboutSolutionAlias = mstrHelpAboutSolutionAlias
        End Get
    End Property


    ''' <summary>
    ''' Maps an icon module to its form. Only the eLicenseManagerIcon branch assigns a result; it
    ''' returns that form's Icon and then closes the form.
    ''' </summary>
    Private Function GetIcon(ByVal IconType As eIconModule)

        Dim ifrm As Form

        Select Case IconType
            Case eIconModule.jalleLixCoreIcon
                ifrm = frmBICore
            Case eIconModule.eConnectorIcon
                ifrm = frmConnector
            Case eIconModule.eReportManagerIcon
                ifrm = frmReportManager
            Case eIconModule.eReportViewerIcon
                ifrm = frmReportViewer
            Case eIconModule.eCommunityIcon
                ifrm = frmCommunity
            Case eIconModule.eLicenseManagerIcon
                ifrm = frmLicenseManager
                GetIcon = ifrm.Icon
                ifrm.Close()
                ifrm = Nothing
        End Select

    End Function

    'configure the integration
    Public Sub Load()
        ' SetLoader runs before the error trap is installed, so its LOAD.INI errors reach the
        ' caller directly instead of being wrapped as INTEGRATION_ERROR.
        If gblnTracing Then TraceLogMsg("GIntegrator.SetLoader", "CALL ROUTINE")
        SetLoader()
        On Error GoTo ErrTrap

        ' In the IDE, fixed values stand in for the component's data, so no bridge or
        ' LOAD.INI-named assembly is contacted here apart from the SetLoader check above.
        If RunningInIDE() Then

            mstrProductName = "Contoso Intelligence"
            gstrSystemName = mstrProductName

            mstrReportManagerAlias = "MyReport Manager"
            mstrAdministratorAlias = "MyConnector"
            mstrOLAPManagerAlias = "MyAnalysis"
            mstrViewerAlias = "MyViewer"
            mstrETLManagerAlias = "MyETLTools"
            mstrCommunityAlias = "MyCommunity"
            mstrGeneratorAlias = "Report Designer"

            mstrIntegratedProductName = "Contoso Integration"
            mstrIntegratedProductVersion = "2.0"

            mstrSplashScreen = ""

            mstrHelpAboutSolutionAlias = "About This Solution"

            mstrSharedDataPath = "C:\ProgramData\Contoso\ContosoIntelligenceReporting\MetaData\"
            mstrMetaDataCab = "MetaData.cab"
            mstrTemplatesCab = "Templates.cab"

            ' When StripPathFromFile gives nothing for the configured cab name, the name is taken
            ' as relative to the application folder. For example, "MetaData.cab" becomes the
            ' application directory joined with "MetaData.cab".
            Dim stDef As String = Trim(StripPathFromFile(mstrMetaDataCab))
            If stDef <= "" Then
                mstrMetaDataCab = WrapPath(My.Application.Info.DirectoryPath) & mstrMetaDataCab
            End If

            stDef = Trim(StripPathFromFile(mstrTemplatesCab))
            If stDef <= "" Then
                mstrTemplatesCab = WrapPath(My.Application.Info.DirectoryPath) & mstrTemplatesCab
            End If

            ' The IDE path turns on almost every feature so that all screens can be exercised
            ' without a component.
            With mobjFeatureSupport
                .Community = True
                .DirectQuery = True
                .ETL = True
                .ExcelGenerator = True
                .OLAP = True
                .RequestServer = True
                .SchedulerTool = True
                .Tenanting = True
                .TenantCodeTiedToDatabaseCatalog = False
                .ReportProtection = True
                .ReportViewer = False
                .DeskTopViewer = True
                .SecurityManager = True
                .CommunityPagesURL = "http://www.bisuite.example/community"
                .CommunityServer = "www.bisuite.example"
                .ConnectionCaching = True
                .ChangeRepositoryFolder = False

                .ImportingReports = True
                .ExportingReports = True
                .SchedulingReports = True
                .UsesIntegratedDatabaseConnection = True

                .ShowHideReportsWhenInConsolidatedMode = False
                .ShowProgressScreenOnReportStartUp = True

                .ConnectionIsolationLevels = True

                .TrialingOfImport = False
                .TrialDaysForImport = 3

                .TrialingOfExport = False
                .TrialDaysForExport = 0

                .TrialingOfScheduling = True
                .TrialDaysForScheduling = 9

                .UseUserLevelSecurityMode = False
                .UseReportMaintenanceLevels = False
                .MakePostRunEventOptionalOnReports = True
            End With

            With mobjLicensing
                .AdministratorToolLicensed = True
                .ETLManagerLicensed = False
                .IntegrationKey = "<INTEGRATION_KEY_40>"
                .OLAPManagerLicensed = True
                .ReportManagerLicenses = 10
                .RequestServerLicensed = False
                .ViewerLicenses = 0
                .RegisteredCompanyName = "Debug Company (Pty) Ltd"
                .TrialMechanismDays = 15
                .IntegrationPartner = "Evdavia (Pty) Ltd"
                .UsesEvdaviaLicensing = False
                .GeneratorLicenses = 0
                .GeneratorLicensedForWorkstation = True
                .UseERPDatabaseToCentrliseLicensing = False
                .LicenseTableNameInERPDatabase = "bicore_integration_control"
                .CompanyTableNameInERPDatabase = "bicore_integration_company"
                .EvdaviaLicensingProcessAlias = "Registration"
                .EvdaviaLicensingVerbPresentTenseAlias = "register"
                .EvdaviaLicensingVerbPastTenseAlias = "registered"
                .EvdaviaLicensingCompanyNameAlias = "Account Type"
                .FreeLicenseMode = True
                .AutomaticallyMigrateWorkstationLicenses = "False"
            End With

            ' Only two icons are loaded in the IDE, so GetModuleIcon returns Nothing for the other
            ' stored-icon modes there.
            mobjAdminToolIDisp = UpgradeHelpers.System_Drawing_Icon.ToImage(frmConnector.Icon)
            frmConnector.Close()

            mobjReportManagerIconIDisp = UpgradeHelpers.System_Drawing_Icon.ToImage(frmReportManager.Icon)
            frmReportManager.Close()

            With mobjWhiteLaeblling

                .DataDictionaryLink = "file://c:\temp\1.xls"
                .IncludePoweredByEvdavia = True
                .PoweredByEvdaviaWebPage = "www.bisuite-home.example"
                .PostRunEventOptionalOnReportsAlias = "Run all Your custom code dude"
                .UseResourceOverriders = True
            End With

            gIntegrationSesh("@TESTER@") = "Big Test"
            gIntegrationSesh.SetPublic("@TESTER@")

            ' Publishing the maintenance level into the integration session means
            ' SetIntegrationVariables passes it to any component created later.
            gIntegrationSesh("@REPORT_MAINT_LEVEL@") = gSesh("@REPORT_MAINT_LEVEL@")
            gIntegrationSesh.SetPublic("@REPORT_MAINT_LEVEL@")
        Else

            If gblnTracing Then TraceLogMsg("Loading : GetIntegratorComponent", "CALL ROUTINE")

            ' With error handling off, an error raised inside GetIntegratorComponent goes straight
            ' to the caller and is not turned into INTEGRATION_ERROR. If the component comes back
            ' as Nothing, however, the next member access fails under ErrTrap.
            On Error GoTo 0

            Dim objBridge = GetIntegratorComponent()

            On Error GoTo ErrTrap
            If gblnTracing Then TraceLogMsg("Loading : white labelling details", "CALL ROUTINE")

            ' Branding values are copied one by one into the local CIntWhiteLabelling, so later
            ' reads do not depend on the component staying alive.
            With objBridge.Specifics.WhiteLabelling

                mstrProductName = .ProductName
                gstrSystemName = mstrProductName
                mstrReportManagerAlias = .ReportManagerAlias
                mstrAdministratorAlias = .AdministratorAlias
                mstrOLAPManagerAlias = .OLAPManagerAlias

                mstrViewerAlias = .ViewerAlias
                mstrETLManagerAlias = .ETLManagerAlias
                mstrCommunityAlias = .CommunityAlias
                mstrGeneratorAlias = .GeneratorAlias

                mstrIntegratedProductName = .IntegratedProductName
                mstrIntegratedProductVersion = .IntegratedProductVersion

                mstrHelpAboutSolutionAlias = .HelpAboutSolutionAlias

                mobjWhiteLaeblling.AcademyMenu = .AcademyMenu
                mobjWhiteLaeblling.AcademyURL = .AcademyURL
                mobjWhiteLaeblling.DownloadCommunityMenu = .DownloadCommunityMenu
                mobjWhiteLaeblling.DownloadCommunityURL = .DownloadCommunityURL
                mobjWhiteLaeblling.KnowledgbaseMenu = .KnowledgbaseMenu
                mobjWhiteLaeblling.KnowledgbaseURL = .KnowledgbaseURL
                mobjWhiteLaeblling.OnlineForrumMenu = .OnlineForrumMenu
                mobjWhiteLaeblling.OnlineForrumURL = .OnlineForrumURL
                mobjWhiteLaeblling.WebSiteHomeMenu = .WebSiteHomeMenu
                mobjWhiteLaeblling.WebSiteHomeURL = .WebSiteHomeURL

                mobjWhiteLaeblling.IncludePoweredByEvdavia = .IncludePoweredByEvdavia
                mobjWhiteLaeblling.PoweredByEvdaviaWebPage = .PoweredByEvdaviaWebPage
                mobjWhiteLaeblling.DataDictionaryLink = .DataDictionaryLink

                mobjWhiteLaeblling.HelpAboutEnabled = .HelpAboutEnabled
                mobjWhiteLaeblling.HelpPageMenu = .HelpPageMenu
                mobjWhiteLaeblling.HelpPageURL = .HelpPageURL

                ' The seven telephonic registration labels are copied only in this guarded branch.
                ' Otherwise they keep CIntWhiteLabelling's initial values. Each label is read
                ' through a helper that falls back to "" when the component lacks the member.
                If Not IsSimplyAccounting() Then
                    mobjWhiteLaeblling.TelephonicRegistrationGetDongleFrom = GetTelephonicRegistrationGetDongleFrom(objBridge.Specifics.WhiteLabelling)
                    mobjWhiteLaeblling.TelephonicRegistrationStep1Label = GetTelephonicRegistrationStep1Label(objBridge.Specifics.WhiteLabelling)
                    mobjWhiteLaeblling.TelephonicRegistrationStep2Label = GetTelephonicRegistrationStep2Label(objBridge.Specifics.WhiteLabelling)
                    mobjWhiteLaeblling.TelephonicRegistrationStep2RedLabel = GetTelephonicRegistrationStep2RedLabel(objBridge.Specifics.WhiteLabelling)
                    mobjWhiteLaeblling.TelephonicRegistrationStep3Label = GetTelephonicRegistrationStep3Label(objBridge.Specifics.WhiteLabelling)
                    mobjWhiteLaeblling.TelephonicRegistrationStep4Label = GetTelephonicRegistrationStep4Label(objBridge.Specifics.WhiteLabelling)
                    mobjWhiteLaeblling.TelephonicRegistrationStep5Label = GetTelephonicRegistrationStep5Label(objBridge.Specifics.WhiteLabelling)
                End If

                mobjWhiteLaeblling.PostRunEventOptionalOnReportsAlias = GetPostRunEventOptionalOnReportsAlias(objBridge.Specifics.WhiteLabelling)

            End With

            If gblnTracing Then TraceLogMsg("Loading : Integration Repository details", "CALL ROUTINE")

            ' The repository values come from the component, and the same relative-name rule as in
            ' the IDE branch is then applied to both cab names.
            With objBridge.Specifics.Repository
                mstrSharedDataPath = .Path
                mstrMetaDataCab = .MetaDataCab
                mstrTemplatesCab = .TemplatesCab

                Dim stDef As String = Trim(StripPathFromFile(mstrMetaDataCab))
                If stDef <= "" Then
                    mstrMetaDataCab = WrapPath(My.Application.Info.DirectoryPath) & mstrMetaDataCab
                End If

                stDef = Trim(StripPathFromFile(mstrTemplatesCab))
                If stDef <= "" Then
                    mstrTemplatesCab = WrapPath(My.Application.Info.DirectoryPath) & mstrTemplatesCab
                End If
            End With


            If gblnTracing Then TraceLogMsg("Loading : Integration feature support", "CALL ROUTINE")
            With objBridge.Specifics.FeautrueSupport
                mobjFeatureSupport.Community = .Community
                mobjFeatureSupport.DirectQuery = .DirectQuery
                mobjFeatureSupport.ETL = .ETL
                mobjFeatureSupport.ExcelGenerator = .ExcelGenerator
                mobjFeatureSupport.OLAP = .OLAP
                mobjFeatureSupport.RequestServer = .RequestServer
                mobjFeatureSupport.SchedulerTool = .SchedulerTool
                mobjFeatureSupport.Tenanting = .Tenanting
                mobjFeatureSupport.ReportProtection = .ReportProtection
                mobjFeatureSupport.ReportViewer = .ReportViewer
                mobjFeatureSupport.DeskTopViewer = .DeskTopViewer
                mobjFeatureSupport.SecurityManager = .SecurityManager
                mobjFeatureSupport.CommunityPagesURL = .CommunityPagesURL
                mobjFeatureSupport.CommunityServer = .CommunityServer
                mobjFeatureSupport.ConnectionCaching = .ConnectionCaching
                mobjFeatureSupport.ChangeRepositoryFolder = IsChangeRepositoryFolderSupported(objBridge.Specifics.FeautrueSupport)

                mobjFeatureSupport.ImportingReports = IsImportingReportsSupported(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.ExportingReports = IsExportingReportsSupported(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.SchedulingReports = IsSchedulingReportsSupported(objBridge.Specifics.FeautrueSupport)

                mobjFeatureSupport.UsesIntegratedDatabaseConnection = IsUsesIntegratedDatabaseConnection(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.TenantCodeTiedToDatabaseCatalog = IsTenantCodeTiedToDatabaseCatalog(objBridge.Specifics.FeautrueSupport)

                mobjFeatureSupport.ShowHideReportsWhenInConsolidatedMode = IsShowHideReportsWhenInConsolidatedMode(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.ShowProgressScreenOnReportStartUp = IsShowProgressScreenOnReportStartUp(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.ConnectionIsolationLevels = IsConnectionIsolationLevels(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.MakePostRunEventOptionalOnReports = IsMakePostRunEventOptionalOnReports(objBridge.Specifics.FeautrueSupport)

                mobjFeatureSupport.TrialingOfExport = IsTrialingOfExport(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.TrialingOfImport = IsTrialingOfImport(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.TrialingOfScheduling = IsTrialingOfScheduling(objBridge.Specifics.FeautrueSupport)

                mobjFeatureSupport.TrialDaysForExport = GetTrialDaysForExport(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.TrialDaysForImport = GetTrialDaysForImport(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.TrialDaysForScheduling = GetTrialDaysForScheduling(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.CustomFolderToUseForBulkImport = GetCustomFolderToUseForBulkImport(objBridge.Specifics.FeautrueSupport)

                mobjFeatureSupport.UseUserLevelSecurityMode = GetUseUserLevelSecurityMode(objBridge.Specifics.FeautrueSupport)
                mobjFeatureSupport.UseReportMaintenanceLevels = GetUseReportMaintenanceLevels(objBridge.Specifics.FeautrueSupport)

                ' Only when maintenance levels are used is the level published to the integration
                ' session, so the component created at EventHandling below receives it.
                If mobjFeatureSupport.UseReportMaintenanceLevels Then
                    gIntegrationSesh("@REPORT_MAINT_LEVEL@") = gSesh("@REPORT_MAINT_LEVEL@")
                    gIntegrationSesh.SetPublic("@REPORT_MAINT_LEVEL@")
                End If

            End With

            If gblnTracing Then TraceLogMsg("Loading : Integration Licensing details", "CALL ROUTINE")
            ' The four seat counts and the trial days are read from the component's top level
            ' (objBridge), not from Specifics.Licensing. The other licensing values come from
            ' Specifics.Licensing.
            With objBridge.Specifics.Licensing

                If gblnTracing Then TraceLogMsg("Loading : AdministratorToolLicensed", "CALL ROUTINE")
                mobjLicensing.AdministratorToolLicensed = .AdministratorToolLicensed

                If gblnTracing Then TraceLogMsg("Loading : ETLManagerLicensed", "CALL ROUTINE")
                mobjLicensing.ETLManagerLicensed = .ETLManagerLicensed

                If gblnTracing Then TraceLogMsg("Loading : IntegrationKey", "CALL ROUTINE")
                mobjLicensing.IntegrationKey = .IntegrationKey

                If gblnTracing Then TraceLogMsg("Loading : OLAPManagerLicensed", "CALL ROUTINE")
                mobjLicensing.OLAPManagerLicensed = .OLAPManagerLicensed

                If gblnTracing Then TraceLogMsg("Loading : ReportManagerLicenses", "CALL ROUTINE")
                mobjLicensing.ReportManagerLicenses = objBridge.ReportManagerLicenses

                If gblnTracing Then TraceLogMsg("Loading : RequestServerLicensed", "CALL ROUTINE")
                mobjLicensing.RequestServerLicensed = .RequestServerLicensed

                If gblnTracing Then TraceLogMsg("Loading : ViewerLicenses", "CALL ROUTINE")
                mobjLicensing.ViewerLicenses = objBridge.ViewerLicenses

                If gblnTracing Then TraceLogMsg("Loading : UsesEvdaviaLicensing", "CALL ROUTINE")
                mobjLicensing.UsesEvdaviaLicensing = .UsesEvdaviaLicensing

                If gblnTracing Then TraceLogMsg("Loading : RegisteredCompanyName", "CALL ROUTINE")
                mobjLicensing.RegisteredCompanyName = .RegisteredCompanyName

                If gblnTracing Then TraceLogMsg("Loading : TrialMechanismDays", "CALL ROUTINE")
                mobjLicensing.TrialMechanismDays = objBridge.TrialMechanismDays

                If gblnTracing Then TraceLogMsg("Loading : IntegrationPartner", "CALL ROUTINE")
                mobjLicensing.IntegrationPartner = .IntegrationPartner

                If gblnTracing Then TraceLogMsg("Loading : GeneratorLicenses", "CALL ROUTINE")
                mobjLicensing.GeneratorLicenses = objBridge.GeneratorLicenses

                If gblnTracing Then TraceLogMsg("Loading : GeneratorLicensedForWorkstation", "CALL ROUTINE")
                mobjLicensing.GeneratorLicensedForWorkstation = .GeneratorLicensedForWorkstation

                If gblnTracing Then TraceLogMsg("Loading : UseERPDatabaseToCentrliseLicensing ", "CALL ROUTINE")
                mobjLicensing.UseERPDatabaseToCentrliseLicensing = Is_UseERPDatabaseToCentrliseLicensing(objBridge.Specifics.Licensing)

                If gblnTracing Then TraceLogMsg("Loading : LicenseTableNameInERPDatabase ", "CALL ROUTINE")
                mobjLicensing.LicenseTableNameInERPDatabase = GetLicenseTableNameInERPDatabase(objBridge.Specifics.Licensing)


                If gblnTracing Then TraceLogMsg("Loading : CompanyTableNameInERPDatabase ", "CALL ROUTINE")
                mobjLicensing.CompanyTableNameInERPDatabase = GetCompanyTableNameInERPDatabase(objBridge.Specifics.Licensing)

                If gblnTracing Then TraceLogMsg("Loading : EvdaviaLicensingProcessAlias ", "CALL ROUTINE")
                mobjLicensing.EvdaviaLicensingProcessAlias = GetEvdaviaLicensingProcessAlias(objBridge.Specifics.Licensing)
                If gblnTracing Then TraceLogMsg("EvdaviaLicensingProcessAlias = " & mobjLicensing.EvdaviaLicensingProcessAlias, "CALL ROUTINE")


                If gblnTracing Then TraceLogMsg("Loading : EvdaviaLicensingVerbPresentTenseAlias ", "CALL ROUTINE")
                mobjLicensing.EvdaviaLicensingVerbPresentTenseAlias = GetEvdaviaLicensingVerbPresentTenseAlias(objBridge.Specifics.Licensing)
                If gblnTracing Then TraceLogMsg("EvdaviaLicensingVerbPresentTenseAlias = " & mobjLicensing.EvdaviaLicensingVerbPresentTenseAlias, "CALL ROUTINE")


                If gblnTracing Then TraceLogMsg("Loading : EvdaviaLicensingVerbPastTenseAlias ", "CALL ROUTINE")
                mobjLicensing.EvdaviaLicensingVerbPastTenseAlias = GetEvdaviaLicensingVerbPastTenseAlias(objBridge.Specifics.Licensing)
                If gblnTracing Then TraceLogMsg("EvdaviaLicensingVerbPastTenseAlias = " & mobjLicensing.EvdaviaLicensingVerbPastTenseAlias, "CALL ROUTINE")

                If gblnTracing Then TraceLogMsg("Loading : EvdaviaLicensingCompanyNameAlias ", "CALL ROUTINE")
                mobjLicensing.EvdaviaLicensingCompanyNameAlias = GetRegisteredCompanyNameAlias(objBridge.Specifics.Licensing)
                If gblnTracing Then TraceLogMsg("EvdaviaLicensingCompanyNameAlias = " & mobjLicensing.EvdaviaLicensingCompanyNameAlias, "CALL ROUTINE")


                If gblnTracing Then TraceLogMsg("Loading : FreeLicenseMode ", "CALL ROUTINE")
                mobjLicensing.FreeLicenseMode = GetFreeLicenseMode(objBridge.Specifics.Licensing)
                If gblnTracing Then TraceLogMsg("Loading : FreeLicenseMode ", "CALL ROUTINE")

                mobjLicensing.AutomaticallyMigrateWorkstationLicenses = GetAutomaticallyMigrateWorkstationLicenses(objBridge.Specifics.Licensing)

            End With


            If gblnTracing Then TraceLogMsg("Loading : mobjEventHandling.IntegrationAssemblyComponent", "CALL ROUTINE")
            ' This makes a second GetIntegratorComponent call, which creates, loads and validates
            ' another component instance. That instance is held by the events object for the rest
            ' of the session.
            mobjEventHandling.IntegrationAssemblyComponent = GetIntegratorComponent()

            ' Community addresses are also placed in the global session for code that reads them
            ' as HTTPServer and UpdateServerDomain.
            gSesh("HTTPServer") = mobjFeatureSupport.CommunityPagesURL
            gSesh("UpdateServerDomain") = mobjFeatureSupport.CommunityServer

            If gblnTracing Then TraceLogMsg("Loading : WhiteLabelling.UseResourceOverriders", "CALL ROUTINE")
            ' The resource-overrider flag is read from the top-level component object, not from
            ' its white labelling object. When the member is absent, the flag is False.
            WhiteLabelling.UseResourceOverriders = Is_UseResourceOverriders(objBridge)

            If WhiteLabelling.UseResourceOverriders Then
                If gblnTracing Then TraceLogMsg("Loading : WhiteLabelling.LoadOverriders", "CALL ROUTINE")

                TrySetOverriders(objBridge)
            End If

            ' From here on, icon failures do not stop Load. Each icon step is followed by
            ' TraceLogErrorAndClear, so one missing form only leaves its image unset.
            On Error Resume Next

            If gblnTracing Then TraceLogMsg("Loading : Integration Icons", "CALL ROUTINE")

            ' Each form icon is converted to an Image and the form is closed straight away, so
            ' referencing the default form instance does not leave it open.
            mobjAppIconIDisp = UpgradeHelpers.System_Drawing_Icon.ToImage(frmBICore.Icon)
            frmBICore.Close()
            TraceLogErrorAndClear("Load Icon : AppIcon")

            mobjAdminToolIDisp = UpgradeHelpers.System_Drawing_Icon.ToImage(frmConnector.Icon)
            frmConnector.Close()
            TraceLogErrorAndClear("Load Icon : AdminToolIcon")

            mobjReportManagerIconIDisp = UpgradeHelpers.System_Drawing_Icon.ToImage(frmReportManager.Icon)
            frmReportManager.Close()
            TraceLogErrorAndClear("Load Icon : ReportManagerIcon")

            mobjOLAPIDisp = UpgradeHelpers.System_Drawing_Icon.ToImage(frmOLAPManager.Icon)
            frmOLAPManager.Close()
            TraceLogErrorAndClear("Load Icon : OLAPIcon")

            mobjViewerIDisp = UpgradeHelpers.System_Drawing_Icon.ToImage(frmReportViewer.Icon)
            frmReportViewer.Close()
            TraceLogErrorAndClear("Load Icon : ViewerIcon")

            WhiteLabelling.CommunityIDisp = UpgradeHelpers.System_Drawing_Icon.ToImage(frmCommunity.Icon)
            frmCommunity.Close()
            TraceLogErrorAndClear("Load Icon : DownloadCommunityIcon")

            mobjLicenseManagerIDisp = UpgradeHelpers.System_Drawing_Icon.ToImage(frmLicenseManager.Icon)
            frmLicenseManager.Close()
            TraceLogErrorAndClear("Load Icon : LicenseManagerIcon")

            objBridge = Nothing
        End If

        ' This runs in both branches, after the feature flags are final, so the next construction
        ' starts with this run's progress-screen setting.
        SaveLastRunCacheSettings()

        On Error GoTo 0

        ' The licence-method check runs after error handling is turned off, so its error reaches
        ' the caller unchanged.
        Call AssertValidLicenceMethod()

        Exit Sub

ErrTrap:
        Dim serr As String
        serr = Err.Description
        If gblnTracing Then TraceLogMsg("Load : ErrTrap", "CALL ROUTINE")
        ' Any trapped failure becomes INTEGRATION_ERROR, carrying the original description and the
        ' loader DLL name that SetLoader read.
        GLOB.AXLentAdmin.Errors("INTEGRATION_ERROR").RaiseMe(New Object() {serr, mstrDLL})

    End Sub

    ''' <summary>
    ''' Err is cleared only when tracing is on. With tracing off, the last icon error stays in Err
    ''' after Load finishes.
    ''' </summary>
    Private Sub TraceLogErrorAndClear(ByVal message As String)
        If gblnTracing Then
            If Err.Number <> 0 Then
                TraceLogMsg(message & " : ERROR : " & Err.Description, "CALL ROUTINE")
                Err.Clear()
            Else
                TraceLogMsg(message, "CALL ROUTINE")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The settings holders must exist before LoadLastRunCacheSettings, because that step writes
    ''' into FeatureSupport.
    ''' </summary>
    Private Sub Class_Initialize()
        mobjFeatureSupport = New CIntFeatureSupport
        mobjWhiteLaeblling = New CIntWhiteLabelling
        mobjLicensing = New CIntegrationLicensing
        mobjEventHandling = New CIntegrationAppEvents
        ' This reads the cached progress-screen flag using the DLL name. Because the call runs
        ' under Resume Next, a missing or broken LOAD.INI does not stop construction.
        Call LoadLastRunCacheSettings()
    End Sub

    ''' <summary>
    ''' The constructor delegates to Class_Initialize, so every instance gets fresh holders and the
    ''' registry-cached flag.
    ''' </summary>
    Public Sub New()
        Class_Initialize()
    End Sub

    ''' <summary>
    ''' The component reference is released through mobjEventHandling before that object itself is
    ''' dropped. Reversing the order would leave no way to clear the component.
    ''' </summary>
    Private Sub Class_Terminate()
        mobjFeatureSupport = Nothing
        mobjWhiteLaeblling = Nothing
        mobjLicensing = Nothing
        mobjEventHandling.IntegrationAssemblyComponent = Nothing
        mobjEventHandling = Nothing
    End Sub


    ''' <summary>
    ''' Each level is checked for Nothing, so a component without Specifics or white labelling
    ''' silently shows nothing.
    ''' </summary>
    Public Sub ShowAboutScreen()

        If gblnTracing Then TraceLogMsg("Start CIntegrator.ShowAboutScreen", "CALL ROUTINE")

        Dim objIntegrator = GetIntegratorComponent()

        If Not objIntegrator Is Nothing Then
            If gblnTracing Then TraceLogMsg("Got objIntegrator Object", "CALL ROUTINE")
            If Not objIntegrator.Specifics Is Nothing Then
                If gblnTracing Then TraceLogMsg("Got objIntegrator.Specifics Object", "CALL ROUTINE")
                If Not objIntegrator.Specifics.WhiteLabelling Is Nothing Then
                    If gblnTracing Then TraceLogMsg("objIntegrator.Specifics.WhiteLabelling", "CALL ROUTINE")
                    objIntegrator.Specifics.WhiteLabelling.ShowHelpAbout()
                End If
            End If
        End If

        objIntegrator = Nothing

        If gblnTracing Then TraceLogMsg("End CIntegrator.ShowAboutScreen", "CALL ROUTINE")

    End Sub


    ''' <summary>
    ''' Each call builds a new component: it gets the bridge, loads the integrator from the
    ''' application folder, passes the language code and session variables, loads the licence
    ''' library and validates. Callers pay this cost every time.
    ''' </summary>
    Private Function GetIntegratorComponent()

        Dim objInt
        Dim objIntegrator

        'Load the Bridge 
        On Error GoTo ErrTrap

        If gblnTracing Then TraceLogMsg("Loading : SI.NET4.COM.Bridge", "CALL ROUTINE")

        ' A failure before the next line raises COM_INTEROP_BRIDGE_LOAD_ERROR. From the next line
        ' on, failures raise BRIDGE_COMPONENT_LOAD_ERROR instead.
        objInt = TryGetObject("SI.NET4.COM.Bridge", True, "CANT_GET_OBJECT")
        On Error GoTo ErrTrap1

        If Not objInt Is Nothing Then
            If gblnTracing Then TraceLogMsg("Set objIntegrator = objIntegrator.Integrator", "CALL ROUTINE")

            objIntegrator = DotNetIntegrator(objInt, My.Application.Info.DirectoryPath)

            ' The language code is passed only when the session has a non-empty @LANGCODE@.
            ' Otherwise the component keeps its own default.
            If gSesh("@LANGCODE@") > "" Then
                If gblnTracing Then TraceLogMsg("objIntegrator.LanguageCode = " & gSesh("@LANGCODE@"), "CALL ROUTINE")
                objIntegrator.languageCode = gSesh("@LANGCODE@")
            End If
            ' Session variables are added before the licence library loads and Validate runs, so
            ' both steps can see them.
            SetIntegrationVariables(objIntegrator)
            objIntegrator.LoadLicenseIntegrationLibrary()
            If gblnTracing Then TraceLogMsg("objIntegrator.Validate", "CALL ROUTINE")
            objIntegrator.Validate()

            If gblnTracing Then TraceLogMsg("Set GetIntegratorComponent = objIntegrator", "CALL ROUTINE")

            ' The return value keeps its own reference, so clearing objIntegrator below does not
            ' release the returned component.
            GetIntegratorComponent = objIntegrator

        Else
            ' When the bridge is Nothing, the function returns Nothing. Callers such as
            ' ShowAboutScreen check for that, while others fail when they access its members.
            If gblnTracing Then TraceLogMsg("objInteopBridgeObject Is Nothing ", "CALL ROUTINE")
        End If

        objIntegrator = Nothing
        objInt = Nothing
        Exit Function
' Bridge creation failed. The error is raised as COM_INTEROP_BRIDGE_LOAD_ERROR with the original
' description.
ErrTrap:

        Dim serr As String
        serr = Err.Description
        GLOB.AXLentAdmin.Errors("COM_INTEROP_BRIDGE_LOAD_ERROR").RaiseMe(serr)
        Exit Function

' The bridge existed, but loading, configuring or validating the integrator failed.
ErrTrap1:
        serr = Err.Description
        GLOB.AXLentAdmin.Errors("BRIDGE_COMPONENT_LOAD_ERROR").RaiseMe(serr)
        Exit Function
    End Function


    ''' <summary>
    ''' Asks the bridge to load the integration SDK assembly from the given folder and create its
    ''' Integrator type. The folder passed in is the application directory.
    ''' </summary>
    Private Function DotNetIntegrator(ByRef objInteopBridgeObject As Object, ByVal Path As String)

        Dim objIntegrator

        objIntegrator = objInteopBridgeObject.GetObject(Path & "\Evdavia.NET.Integration.SDK.dll", _
                "Evdavia.NET.Integration.SDK.Integrator")

        DotNetIntegrator = objIntegrator
        objIntegrator = Nothing

    End Function

    ''' <summary>
    ''' Reads the Loader and LoaderClass entries from LOAD.INI in the application folder. Missing
    ''' file, empty entries and a missing assembly file each raise their own error, checked in that
    ''' order. On success, mstrDLL and mstrDLLClassName are filled.
    ''' </summary>
    Private Sub SetLoader()

        Dim sstrLoaderIni As String
        Dim objIniControl As CControl

        sstrLoaderIni = WrapPath(My.Application.Info.DirectoryPath) & "LOAD.INI"

        If Not DoesFileExist(sstrLoaderIni, False) Then
            GLOB.AXLentAdmin.Errors("INT_LOADER_INI_FILE_NOT_EXIST").RaiseMe(New Object() {sstrLoaderIni})
        Else

            objIniControl = New CControl
            objIniControl.ININame = sstrLoaderIni

            mstrDLL = MapBlank(objIniControl.Item("Loader", "Main"), "")
            mstrDLLClassName = MapBlank(objIniControl.Item("LoaderClass", "Main"), "")

            objIniControl = Nothing

            ' An empty Loader entry is reported first. The class-name check and the file check run
            ' only when a loader name exists.
            If mstrDLL <= "" Then
                GLOB.AXLentAdmin.Errors("INT_LOADER_NOT_SPECIFIED_IN_INI").RaiseMe(New Object() {sstrLoaderIni})
            ElseIf mstrDLLClassName <= "" Then
                GLOB.AXLentAdmin.Errors("INT_LOADER_CLASS_NOT_SPECIFIED_IN_INI").RaiseMe(New Object() {sstrLoaderIni})

            Else

                ' The assembly named in LOAD.INI must sit in the application folder. A name that
                ' includes a subfolder is resolved relative to that folder.
                If Not DoesFileExist(WrapPath(My.Application.Info.DirectoryPath) & mstrDLL, False) Then
                    GLOB.AXLentAdmin.Errors("MISSING_INTEGRATION_ASSEMBLY").RaiseMe(New Object() {WrapPath(My.Application.Info.DirectoryPath) & mstrDLL, sstrLoaderIni})
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Skipped in the IDE. Any failure, including a component that comes back as Nothing, is
    ''' reported through AppEventErrorHandler as SPLASH_LOAD_ERROR and is not raised.
    ''' </summary>
    Public Sub ShowSplashScreen()
        On Error GoTo ErrTrap
        If Not RunningInIDE() Then
            If gblnTracing Then TraceLogMsg("Show Splash Screen", "CALL ROUTINE")

            Dim objIntegrator = GetIntegratorComponent()

            If gblnTracing Then TraceLogMsg("Set mobjSplash = objIntegrator.SplashScreen", "CALL ROUTINE")

            mobjSplash = objIntegrator.SplashScreen
            objIntegrator = Nothing

            ' The loaded flag is set before the splash is checked, so SplashLoaded is True even
            ' when the component supplies no splash.
            mblnSpashLoaded = True

            If mobjSplash Is Nothing Then
                If gblnTracing Then TraceLogMsg("No Splash Screen available", "CALL ROUTINE")
            Else
                If gblnTracing Then TraceLogMsg("mobjSplash.Show", "CALL ROUTINE")
                mobjSplash.Show()
            End If
        End If

        Exit Sub
ErrTrap:

        AppEventErrorHandler(vbObjectError, "Splash Screen", GetException("SPLASH_LOAD_ERROR", Err.Description), "", "", False)

    End Sub

    ''' <summary>
    ''' Does nothing when no splash object exists, so calling it twice is harmless.
    ''' </summary>
    Public Sub CloseSplash()
        If Not mobjSplash Is Nothing Then
            mblnSpashLoaded = False
            If gblnTracing Then TraceLogMsg("mobjSplash.Close", "CALL ROUTINE")
            mobjSplash.Close()
            mobjSplash = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Status text goes to the splash only while one is open. Otherwise the call does nothing.
    ''' </summary>
    Public Sub SplashStatus(ByVal status As String)
        If Not mobjSplash Is Nothing Then
            If gblnTracing Then TraceLogMsg("mobjSplash.Status = " & status, "CALL ROUTINE")
            mobjSplash.status(status)
        End If
    End Sub

    ''' <summary>
    ''' Creates a new component for every launch and does not check it for Nothing.
    ''' </summary>
    Public Sub ShowDataDictionary()
        Dim objIntegrator = GetIntegratorComponent()
        Call objIntegrator.Launcher.LaunchDataDictionary
        objIntegrator = Nothing
    End Sub

    ''' <summary>
    ''' Like ShowDataDictionary, this creates a new component on every call.
    ''' </summary>
    Public Sub LaunchTenantViewer()
        Dim objIntegrator = GetIntegratorComponent()
        Call objIntegrator.Launcher.LaunchTenantViewer
        objIntegrator = Nothing
    End Sub

    ''' <summary>
    ''' The sample key always gives demo mode. A key in the allowed list gives full mode, and any
    ''' other key, including an empty one, gives demo mode.
    ''' </summary>
    Public Function RunInDemoMode() As Boolean
        If IsIn(SampleUsageIntegrationKey(), mobjLicensing.IntegrationKey) Then
            Return True
        End If

        If IsIn(AllowedIntegrationKeys(), mobjLicensing.IntegrationKey) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Whitelist checked by RunInDemoMode. A key outside it runs in demo mode.
    ''' </summary>
    Private Function AllowedIntegrationKeys()
        AllowedIntegrationKeys = New Object() {"<INTEGRATION_KEY_01>", _
                                               "<INTEGRATION_KEY_02>", _
                                               "<INTEGRATION_KEY_03>", _
                                               "<INTEGRATION_KEY_04>", _
                                               "<INTEGRATION_KEY_05>", _
                                               "<INTEGRATION_KEY_06>", _
                                               "<INTEGRATION_KEY_07>", _
                                               "<INTEGRATION_KEY_08>", _
                                               "<INTEGRATION_KEY_09>", _
                                               "<INTEGRATION_KEY_10>", _
                                               "<INTEGRATION_KEY_11>", _
                                               "<INTEGRATION_KEY_12>", _
                                               "<INTEGRATION_KEY_13>", _
                                               "<INTEGRATION_KEY_14>", _
                                               "<INTEGRATION_KEY_15>", _
                                               "<INTEGRATION_KEY_16>", _
                                               "<INTEGRATION_KEY_17>", _
                                               "<INTEGRATION_KEY_18>", _
                                               "<INTEGRATION_KEY_19>", _
                                               "<INTEGRATION_KEY_20>", _
                                               "<INTEGRATION_KEY_21>", _
                                               "<INTEGRATION_KEY_22>", _
                                               "<INTEGRATION_KEY_23>", _
                                               "<INTEGRATION_KEY_24>", _
                                               "<INTEGRATION_KEY_25>", _
                                               "<INTEGRATION_KEY_26>", _
                                               "<INTEGRATION_KEY_27>", _
                                               "<INTEGRATION_KEY_28>", _
                                               "<INTEGRATION_KEY_29>", _
                                               "<INTEGRATION_KEY_30>", _
                                               "<INTEGRATION_KEY_31>", _
                                               "<INTEGRATION_KEY_32>", _
                                               "<INTEGRATION_KEY_33>", _
                                               "<INTEGRATION_KEY_34>", _
                                               "<INTEGRATION_KEY_35>", _
                                               "<INTEGRATION_KEY_36>", _
                                               "<INTEGRATION_KEY_37>", _
                                               "<INTEGRATION_KEY_38>", _
                                               "<INTEGRATION_KEY_39>", _
                                               "<INTEGRATION_KEY_40>", _
                                               "<INTEGRATION_KEY_41>", _
                                               "<INTEGRATION_KEY_42>", _
                                               "<INTEGRATION_KEY_43>", _
                                               "<INTEGRATION_KEY_44>", _
                                               "<INTEGRATION_KEY_45>", _
                                               "<INTEGRATION_KEY_46>", _
                                               "<INTEGRATION_KEY_47>", _
                                               "<INTEGRATION_KEY_48>", _
                                               "<INTEGRATION_KEY_49>", _
                                               "<INTEGRATION_KEY_50>"}
    End Function

    ''' <summary>
    ''' A subset of the allowed keys. AssertValidLicenceMethod requires these keys to use Evdavia
    ''' licensing.
    ''' </summary>
    Private Function LimitedLicensingIntegrationKeys()
        LimitedLicensingIntegrationKeys = New Object() {"<INTEGRATION_KEY_41>", _
                                       "<INTEGRATION_KEY_42>", _
                                       "<INTEGRATION_KEY_43>", _
                                       "<INTEGRATION_KEY_44>", _
                                       "<INTEGRATION_KEY_45>", _
                                       "<INTEGRATION_KEY_46>", _
                                       "<INTEGRATION_KEY_47>", _
                                       "<INTEGRATION_KEY_48>", _
                                       "<INTEGRATION_KEY_49>", _
                                       "<INTEGRATION_KEY_50>"}
    End Function

    ''' <summary>
    ''' A key in this list forces demo mode before the allowed list is consulted.
    ''' </summary>
    Private Function SampleUsageIntegrationKey()
        SampleUsageIntegrationKey = New Object() {"<SAMPLE_INTEGRATION_KEY>"}
    End Function

    ''' <summary>
    ''' Uses the bridge object directly, without creating an integrator. The update list is read
    ''' from the application folder and copied into local CIntMetabaseUpdate objects.
    ''' </summary>
    Public Function MetabaseUpdates() As Collection
        On Error GoTo ErrTrap

        If gblnTracing Then TraceLogMsg("Loading MetabaseUpdates: SI.NET4.COM.Bridge", "CALL ROUTINE")

        Dim Integrator = TryGetObject("SI.NET4.COM.Bridge", True, "CANT_GET_OBJECT")

        Dim ColMetabaseUpdates As New Collection
        Dim objUpd
        Dim newMetabaseUpdate As CIntMetabaseUpdate

        If Not Integrator Is Nothing Then

            If gblnTracing Then TraceLogMsg("For Each objUpd In objInteropBridge.MetabaseUpdates", "CALL ROUTINE")

            For Each objUpd In Integrator.MetabaseUpdates(GetDotNETDLLPath())
                newMetabaseUpdate = New CIntMetabaseUpdate

                If gblnTracing Then TraceLogMsg("objUpd.Version : " & objUpd.Version, "CALL ROUTINE")

                With newMetabaseUpdate
                    .Version = objUpd.Version
                    .UpdateScript = objUpd.UpdateScript
                    .RelevantOEMKey = objUpd.RelevantOEMKey
                End With
                ' Entries are keyed by Version, so two updates with the same version make Add
                ' fail. The whole call then goes to ErrTrap and the partial collection is
                ' discarded.
                ColMetabaseUpdates.Add(newMetabaseUpdate, newMetabaseUpdate.Version)

            Next
        End If

        MetabaseUpdates = ColMetabaseUpdates

        Integrator = Nothing
        ColMetabaseUpdates = Nothing

        Exit Function
' In the IDE, the error is swallowed and the function returns Nothing. Elsewhere it raises
' METABASE_UPDATE_LOAD_ERROR, so callers must handle both outcomes.
ErrTrap:

        Dim serr As String
        serr = Err.Description
        If Not RunningInIDE() Then
            GLOB.AXLentAdmin.Errors("METABASE_UPDATE_LOAD_ERROR").RaiseMe(serr)
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Copies the integration session into the component. A key is skipped when it is in the
    ''' exclusion list or its value is empty. Otherwise it is passed as public when it appears in
    ''' the public-scoped list, and as private when it does not.
    ''' </summary>
    Private Sub SetIntegrationVariables(ByRef objIntegrator)
        If gblnTracing Then TraceLogMsg("SetIntegrationVariables", "CALL ROUTINE")

        Dim aryKeyList, strPublicKeyList
        Dim intIndex As Integer
        aryKeyList = gIntegrationSesh.GetKeyListArray
        strPublicKeyList = gIntegrationSesh.GetPublicScopedList

        Dim blnScope As Boolean

        For intIndex = LBound(aryKeyList) To UBound(aryKeyList)
            ' Connection, tenant, database type, repository code and password auto-get keys are
            ' never passed to the component.
            If Not IsIn(New Object() {"LastActiveConnectionUsesPVSAutoConnect", _
                    "LastActiveConnectionID", "@TENANT_CODE@", "@DBTYPE@", "@REPOSCODE@", _
                    "@PSWDAUTOGET@"}, _
                    aryKeyList(intIndex)) Then
                ' Only non-empty values are sent, so a key set to "" looks absent to the
                ' component.
                If gIntegrationSesh(aryKeyList(intIndex)) > "" Then
                    If gblnTracing Then TraceLogMsg("SetIntegrationVariables : " & aryKeyList(intIndex), "CALL ROUTINE")
                    blnScope = IsIn(strPublicKeyList, aryKeyList(intIndex))
                    objIntegrator.AddSessionVariable(aryKeyList(intIndex), gIntegrationSesh(aryKeyList(intIndex)), blnScope)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads a resource string set for the given file through the bridge, from the application
    ''' folder. In the IDE, failures show a message box and return Nothing; elsewhere they raise
    ''' RESOURCESTRINGS_LOAD_ERROR.
    ''' </summary>
    Public Function ResourceStrings(ByVal File As String)

        On Error GoTo ErrTrap

        If gblnTracing Then TraceLogMsg("Loading MetabaseUpdates: SI.NET4.COM.Bridge", "CALL ROUTINE")

        Dim Integrator = TryGetObject("SI.NET4.COM.Bridge", True, "CANT_GET_OBJECT")
        ResourceStrings = Integrator.ResourceStrings(GetDotNETDLLPath(), File)

        Integrator = Nothing

        Exit Function
ErrTrap:

        Dim serr As String
        serr = Err.Description
        If RunningInIDE() Then
            MsgBox("DEBUG ERR: {ResourdceStrings} : " & serr, MsgBoxStyle.OkOnly, "", "", 0)
        Else
            GLOB.AXLentAdmin.Errors("RESOURCESTRINGS_LOAD_ERROR").RaiseMe(New Object() {serr, File})
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Like ShowAboutScreen, each level is checked for Nothing, so a component without a launcher
    ''' makes this a no-op.
    ''' </summary>
    Public Sub LaunchSecurityManager()

        If gblnTracing Then TraceLogMsg("Start CIntegrator.ShowAboutScreen", "CALL ROUTINE")

        Dim objIntegrator = GetIntegratorComponent()

        If Not objIntegrator Is Nothing Then
            If gblnTracing Then TraceLogMsg("Got objIntegrator Object", "CALL ROUTINE")
            If Not objIntegrator.Launcher Is Nothing Then
                If gblnTracing Then TraceLogMsg("Got objIntegrator.Launcher Object", "CALL ROUTINE")
                objIntegrator.Launcher.LaunchSecurityManager()
            End If
        End If

        objIntegrator = Nothing

        If gblnTracing Then TraceLogMsg("End CIntegrator.ShowAboutScreen", "CALL ROUTINE")

    End Sub

    ''' <summary>
    ''' Both branches return the application folder as passed through WrapPath.
    ''' </summary>
    Private Function GetDotNETDLLPath() As String
        If RunningInIDE() Then
            GetDotNETDLLPath = WrapPath(My.Application.Info.DirectoryPath)
        Else
            GetDotNETDLLPath = WrapPath(My.Application.Info.DirectoryPath)
        End If
    End Function

    ''' <summary>
    ''' Checks only the component for Nothing. A component without Specifics or FeautrueSupport
    ''' fails on the call.
    ''' </summary>
    Public Sub LaunchReposChanger()

        If gblnTracing Then TraceLogMsg("Start CIntegrator.LaunchReposChanger", "CALL ROUTINE")

        Dim objIntegrator = GetIntegratorComponent()

        If Not objIntegrator Is Nothing Then
            If gblnTracing Then TraceLogMsg("Got objIntegrator Object", "CALL ROUTINE")
            objIntegrator.Specifics.FeautrueSupport.ChangeRepository()
            If gblnTracing Then TraceLogMsg("objIntegrator.FeatureSupport.ChangeRepository executed", "CALL ROUTINE")
        End If

        objIntegrator = Nothing

        If gblnTracing Then TraceLogMsg("End CIntegrator.LaunchReposChanger", "CALL ROUTINE")

    End Sub

    ''' <summary>
    ''' With ERP-centralised licensing, the SQL is normalised and its table names are mapped. It
    ''' then runs on the integrated product's database through a new CData, and the connection is
    ''' closed afterwards. Without centralised licensing, the SQL runs unchanged on GData. The
    ''' function returns a value or array only for the two read modes.
    ''' </summary>
    Public Function AccessERPDatabase(ByVal SQL As String, ByVal DBAccessFunction As DBAccessFunctionType, Optional ByVal ExplicitTransaction As Boolean = False)
        On Error GoTo ErrTrap

        Dim blnIsIntegratedApplicationDatabase As Boolean

        If mobjLicensing.UseERPDatabaseToCentrliseLicensing Then

            ' Newlines become spaces, then four passes each halve runs of double spaces. For
            ' example, a run of 10 spaces becomes 5, then 3, 2 and 1. Runs of up to 16 spaces end
            ' as a single space.
            SQL = Replace(SQL, vbCrLf, " ")
            SQL = Replace(SQL, "  ", " ")
            SQL = Replace(SQL, "  ", " ")
            SQL = Replace(SQL, "  ", " ")
            SQL = Replace(SQL, "  ", " ")

            ' Replace here is case-sensitive and matches substrings, so every lowercase "licence"
            ' or "company", including inside longer identifiers, is rewritten to the configured
            ' table name.
            SQL = Replace(SQL, "licence", GIntegrator.Licensing.LicenseTableNameInERPDatabase)
            SQL = Replace(SQL, "company", GIntegrator.Licensing.CompanyTableNameInERPDatabase)

            'on Advisor 5 the absence of a FALSE condition is responded to with an ERROR  
            '(yes unlike other solutions they get a clean response - no spuriouns results or no records effected ;)
            SQL = Replace(SQL, "False", 0, , , vbTextCompare)

            ' The connection string is built once per instance. When the integrated product
            ' supplies the connection, the marker "BRIDGED" is stored instead of a real string.
            If mstrIntegratedAppDBConnectionString = "" Then
                If FeatureSupport.UsesIntegratedDatabaseConnection Then
                    mstrIntegratedAppDBConnectionString = "BRIDGED"
                    blnIsIntegratedApplicationDatabase = False
                Else
                    ' A type ID of -1 means @DBTYPE@ was unavailable. The string then stays empty,
                    ' and the Err.Raise below fires.
                    If IntegrationAppConnectionTypeID <> -1 Then
                        blnIsIntegratedApplicationDatabase = True
                        mstrIntegratedAppDBConnectionString = GetConnectionStringMask(CStr(IntegrationAppConnectionTypeID))

                        ' The mask's %SERVER%, %CAT%, %UID% and %PWD% tokens are filled from the
                        ' auto-connect session values.
                        mstrIntegratedAppDBConnectionString = Replace(mstrIntegratedAppDBConnectionString, "%SERVER%", gSesh("@AUTO_CONN_SERVER@"))
                        mstrIntegratedAppDBConnectionString = Replace(mstrIntegratedAppDBConnectionString, "%CAT%", gSesh("@AUTO_CONN_CATALOG@"))
                        mstrIntegratedAppDBConnectionString = Replace(mstrIntegratedAppDBConnectionString, "%UID%", gSesh("@AUTO_CONN_USER@"))
                        mstrIntegratedAppDBConnectionString = Replace(mstrIntegratedAppDBConnectionString, "%PWD%", gSesh("@AUTO_CONN_PASSWORD@"))

                    End If
                End If
            End If

            ' An empty string here means no mask or no type ID was found. This call raises, and
            ' the next call tries the build again.
            If mstrIntegratedAppDBConnectionString > "" Then
                Dim objData As New CData
                objData.ConnectionString = mstrIntegratedAppDBConnectionString

                If DBAccessFunction = DBAccessFunctionType.eGetDataValue Then
                    AccessERPDatabase = objData.GetDataValue(SQL)
                ElseIf DBAccessFunction = DBAccessFunctionType.eGetDataArray Then
                    AccessERPDatabase = objData.GetDataArray(SQL)
                ElseIf DBAccessFunction = DBAccessFunctionType.eExceTransaction Then
                    ' In an explicit transaction, the statement runs on the connection itself
                    ' between BeginTrans and CommitTrans. Otherwise CData's own ExecTransaction
                    ' runs it.
                    If ExplicitTransaction Then
                        objData.Connection.BeginTrans()
                        objData.Connection.Execute(SQL)
                        objData.Connection.CommitTrans()
                    Else
                        objData.ExecTransaction(SQL)
                    End If
                End If

                objData.DisConnect()

                objData = Nothing

            Else
                Err.Raise(vbObjectError, "", "Could not locate Connection type of integrated product")
            End If

        Else
            ' Without centralised licensing, ExplicitTransaction is ignored and the application's
            ' own connection is used.
            If DBAccessFunction = DBAccessFunctionType.eGetDataValue Then
                AccessERPDatabase = GData.GetDataValue(SQL)
            ElseIf DBAccessFunction = DBAccessFunctionType.eGetDataArray Then
                AccessERPDatabase = GData.GetDataArray(SQL)
            ElseIf DBAccessFunction = DBAccessFunctionType.eExceTransaction Then
                GData.ExecTransaction(SQL)
            End If
        End If
        Exit Function
ErrTrap:

        Dim serr As String
        serr = Err.Description
        ' The detailed message with server, catalog and user is used only when this call built the
        ' connection string. Calls that reuse the cached string get the shorter message.
        If blnIsIntegratedApplicationDatabase Then
            GLOB.AXLentAdmin.Errors("PROBLEM_ACCESSING_LICENSING_TABLE").RaiseMe(New Object() {GIntegrator.Licensing.LicenseTableNameInERPDatabase, serr, gSesh("@AUTO_CONN_SERVER@"), gSesh("@AUTO_CONN_CATALOG@"), gSesh("@AUTO_CONN_USER@")})

        Else
            GLOB.AXLentAdmin.Errors("PROBLEM_ACCESSING_LICENSING_TABLE_NOT_USING_CACHE").RaiseMe(New Object() {GIntegrator.Licensing.LicenseTableNameInERPDatabase, serr})

        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Looks up the connection-string format for a connection type. A NULL result gives "", which
    ''' AccessERPDatabase treats as "no connection".
    ''' </summary>
    Private Function GetConnectionStringMask(ByVal ConnectionTypeID As String) As String

        GetConnectionStringMask = MapNull(GData.GetDataValue("SELECT [format] FROM connection_type WHERE id = " & ConnectionTypeID), "")

        Exit Function
    End Function

    ''' <summary>
    ''' IDE-only helper that opens a fixed ADODB test connection through late-bound CallByName.
    ''' </summary>
    Private Function GetTestConnectionObject()
        GetTestConnectionObject = CreateObject("ADODB.Connection", "")
        CallByName(GetTestConnectionObject, "ConnectionString", CallType.Set, "Driver={SQL Server};Server=sqlhost.example;Database=mas500_app;Uid=;Pwd=;")
        CallByName(GetTestConnectionObject, "Open", CallType.Method)
    End Function

    ''' <summary>
    ''' Outside the IDE, each call creates a component and returns its IntegratedDatabaseConnection.
    ''' </summary>
    Public Function GetIntegratedDatabaseConnection()
        If RunningInIDE() Then
            GetIntegratedDatabaseConnection = GetTestConnectionObject()
        Else
            Dim oIntegrator = GetIntegratorComponent()
            GetIntegratedDatabaseConnection = oIntegrator.Specifics.FeautrueSupport.IntegratedDatabaseConnection
            oIntegrator = Nothing
        End If

    End Function

    ''' <summary>
    ''' Gives ShowProgressScreenOnReportStartUp the value cached by the previous run, until Load
    ''' replaces it with the component's value. The whole method runs under Resume Next.
    ''' </summary>
    Private Sub LoadLastRunCacheSettings()
        On Error Resume Next

        Call SetLoader()

        Dim stVal As String
        Dim boolVal As Boolean
        Dim blnGotKeyOK As Boolean
        ' The registry path is the cache root plus the loader DLL name. For example, a loader
        ' "X.dll" reads SOFTWARE\BICORE\CACHE\X.dll under HKEY_CURRENT_USER.
        blnGotKeyOK = GetKeyValue(HKEY_CURRENT_USER, BRIDGE_COMPONENT_CACHE_AREA & mstrDLL, "ShowProgressScreenOnReportStartUp", stVal, False)

        If blnGotKeyOK Then
            ' When the stored text is not a valid Boolean, CBool fails and boolVal keeps False.
            ' The following assignments still run, so False is applied.
            boolVal = CBool(stVal)
            FeatureSupport.ShowProgressScreenOnReportStartUp = boolVal
            mblnLastState_ShowProgressScreenOnReportStartUp = boolVal
        End If

    End Sub

    ''' <summary>
    ''' Writes the flag only when it differs from the value read at construction. When no key
    ''' existed, that remembered value is False, so only a True result is written.
    ''' </summary>
    Private Sub SaveLastRunCacheSettings()
        On Error Resume Next

        If mblnLastState_ShowProgressScreenOnReportStartUp <> mobjFeatureSupport.ShowProgressScreenOnReportStartUp Then
            Call SetKeyValue(HKEY_CURRENT_USER, BRIDGE_COMPONENT_CACHE_AREA & mstrDLL, CStr(mobjFeatureSupport.ShowProgressScreenOnReportStartUp), 1, "ShowProgressScreenOnReportStartUp", False)
        End If
    End Sub


    ''' <summary>
    ''' Shows the progress form and a wait cursor. DoEvents lets both paint before the caller starts
    ''' its long-running report load.
    ''' </summary>
    Public Sub ShowReportInitialisationScreen()
        On Error Resume Next

        ShowSimpleProgress(0, 100, 0, "Loading Report...", True)
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Me.ReportInitialiseScreenLoaded = True
    End Sub

    ''' <summary>
    ''' Acts only when frmProgress is loaded. Otherwise ReportInitialiseScreenLoaded keeps its
    ''' current value.
    ''' </summary>
    Public Sub HideReportInitialisationScreen()
        On Error Resume Next

        If IsFormLoaded("frmProgress") Then
            ShowSimpleProgress(-1, 100, 0, "Initialising...", True)
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            System.Windows.Forms.Application.DoEvents()
            Me.ReportInitialiseScreenLoaded = False

        End If
    End Sub

    ''' <summary>
    ''' Err.Clear resets any Err state left behind by LoadOverriders. An exception thrown by
    ''' LoadOverriders still reaches the error handler active in Load.
    ''' </summary>
    Private Sub TrySetOverriders(ByRef IntegrationObject)
        Call WhiteLabelling.LoadOverriders(IntegrationObject)
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Keys in the limited list must use Evdavia licensing. Otherwise Load raises once everything
    ''' else is loaded.
    ''' </summary>
    Private Sub AssertValidLicenceMethod()
        Dim strIntegratorKey As String = mobjLicensing.IntegrationKey

        ' Keys outside the limited list pass this check whatever licensing method is set.
        If IsIn(LimitedLicensingIntegrationKeys, strIntegratorKey) Then
            If Not mobjLicensing.UsesEvdaviaLicensing Then
                GLOB.AXLentAdmin.Errors("INTEGRATION_KEY_NOT_ALLOWED_TO_OVERRIDE_LICENSING").RaiseMe()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Icon selectors used by GetIcon.
    ''' </summary>
    Public Enum eIconModule
        jalleLixCoreIcon = 1
        eReportManagerIcon = 2
        eConnectorIcon = 3
        eOLAPManagerIcon = 4
        eReportViewerIcon = 5
        eCommunityIcon = 6
        eLicenseManagerIcon = 7
    End Enum

    ''' <summary>
    ''' Selects the CData or GData call in AccessERPDatabase. Any other value runs no SQL and
    ''' returns Nothing.
    ''' </summary>
    Public Enum DBAccessFunctionType
        eGetDataValue = 1
        eGetDataArray = 2
        eExceTransaction = 3
    End Enum


End Class
