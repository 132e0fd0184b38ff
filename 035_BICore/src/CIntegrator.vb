' Reads optional members from the late-bound objects the integration component supplies, for Load
' to copy into the local settings. Each reader starts from a fixed default, tries the member under
' Resume Next and clears Err. A missing member, a failing getter or a value that will not convert
' therefore leaves the default in place and does not stop Load. Most flags default to False, text
' values to "" or a fixed alias, and day counts to 0. AutomaticallyMigrateWorkstationLicenses is
' the one public reader and reads the local Licensing object instead.
Imports BICore.modTracing
Partial Class CIntegrator

    ''' <summary>
    ''' The component's member is ChangeRepositoryLocation, and its value is stored as
    ''' ChangeRepositoryFolder. When the member is absent, folder changing is off.
    ''' </summary>
    Private Function IsChangeRepositoryFolderSupported(ByRef FeatureSupportObject) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = FeatureSupportObject.ChangeRepositoryLocation
        IsChangeRepositoryFolderSupported = blnRet
        Err.Clear()
    End Function


    ''' <summary>
    ''' Unlike most readers here, importing, exporting and scheduling default to True. A component
    ''' without these members therefore keeps those functions enabled.
    ''' </summary>
    Private Function IsImportingReportsSupported(ByRef FeatureSupportObject) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = True
        blnRet = FeatureSupportObject.ImportingReports
        IsImportingReportsSupported = blnRet
        Err.Clear()
    End Function

    Private Function IsExportingReportsSupported(ByRef FeatureSupportObject) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = True
        blnRet = FeatureSupportObject.ExportingReports
        IsExportingReportsSupported = blnRet
        Err.Clear()
    End Function

    Private Function IsSchedulingReportsSupported(ByRef FeatureSupportObject) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = True
        blnRet = FeatureSupportObject.SchedulingReports
        IsSchedulingReportsSupported = blnRet
        Err.Clear()
    End Function


    ''' <summary>
    ''' Defaults to False, so AccessERPDatabase uses the application's own data connection unless
    ''' the component opts in.
    ''' </summary>
    Private Function Is_UseERPDatabaseToCentrliseLicensing(ByRef Licensor) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = Licensor.UseERPDatabaseToCentrliseLicensing
        Is_UseERPDatabaseToCentrliseLicensing = blnRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' Load passes the component's feature support object here, despite the parameter name.
    ''' </summary>
    Private Function IsUsesIntegratedDatabaseConnection(ByRef Licensor) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = Licensor.UsesIntegratedDatabaseConnection
        IsUsesIntegratedDatabaseConnection = blnRet
        Err.Clear()
    End Function

    Private Function IsTenantCodeTiedToDatabaseCatalog(ByRef Licensor) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = Licensor.TenantCodeTiedToDatabaseCatalog
        IsTenantCodeTiedToDatabaseCatalog = blnRet
        Err.Clear()
    End Function


    Private Function IsShowHideReportsWhenInConsolidatedMode(ByRef FeatureSupport) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = FeatureSupport.ShowHideReportsWhenInConsolidatedMode
        IsShowHideReportsWhenInConsolidatedMode = blnRet
        Err.Clear()
    End Function

    Private Function IsShowProgressScreenOnReportStartUp(ByRef FeatureSupport) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        ' The member is called with parentheses, so it can be either a method or a parameterless
        ' property on the component.
        blnRet = FeatureSupport.ShowProgressScreenOnReportStartUp()
        IsShowProgressScreenOnReportStartUp = blnRet
        Err.Clear()
    End Function

    Private Function IsConnectionIsolationLevels(ByRef FeatureSupport) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = FeatureSupport.ConnectionIsolationLevels()
        IsConnectionIsolationLevels = blnRet
        Err.Clear()
    End Function

    Private Function IsMakePostRunEventOptionalOnReports(ByRef FeatureSupport) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = FeatureSupport.MakePostRunEventOptionalOnReports()
        IsMakePostRunEventOptionalOnReports = blnRet
        Err.Clear()
    End Function
    ''' <summary>
    ''' When the component has no such member, the ERP licence table keeps its fixed default name,
    ''' which AccessERPDatabase substitutes for "licence" in its SQL.
    ''' </summary>
    Private Function GetLicenseTableNameInERPDatabase(ByRef Licensor) As String
        On Error Resume Next
        Dim strRet As String = "bicore_integration_control"
        strRet = Licensor.LicenseTableNameInERPDatabase
        GetLicenseTableNameInERPDatabase = strRet
        Err.Clear()
    End Function
    ''' <summary>
    ''' The Boolean is converted to its text form, "True" or "False", before it is returned. An
    ''' absent member gives "False".
    ''' </summary>
    Private Function GetFreeLicenseMode(ByRef Licensor) As String
        On Error Resume Next
        Dim strRet As String
        Dim blnRet As Boolean = False
        blnRet = Licensor.FreeLicenseMode
        strRet = blnRet
        GetFreeLicenseMode = strRet
        Err.Clear()
    End Function

    Private Function GetCompanyTableNameInERPDatabase(ByRef Licensor) As String
        On Error Resume Next
        Dim strRet As String = "bicore_integration_company"
        strRet = Licensor.LicenseTableNameInERPDatabase
        GetCompanyTableNameInERPDatabase = strRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' The three wording aliases default to the serialization wording when the component does not
    ''' supply its own.
    ''' </summary>
    Private Function GetEvdaviaLicensingProcessAlias(ByRef Licensor) As String
        On Error Resume Next
        Dim strRet As String = "Serialization"
        strRet = Licensor.EvdaviaLicensingProcessAlias
        GetEvdaviaLicensingProcessAlias = strRet
        Err.Clear()
    End Function

    Private Function GetEvdaviaLicensingVerbPresentTenseAlias(ByRef Licensor) As String
        On Error Resume Next
        Dim strRet As String = "serialize"
        strRet = Licensor.EvdaviaLicensingVerbPresentTenseAlias
        GetEvdaviaLicensingVerbPresentTenseAlias = strRet
        Err.Clear()
    End Function

    Private Function GetEvdaviaLicensingVerbPastTenseAlias(ByRef Licensor) As String
        On Error Resume Next
        Dim strRet As String = "serialized"
        strRet = Licensor.EvdaviaLicensingVerbPastTenseAlias
        GetEvdaviaLicensingVerbPastTenseAlias = strRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' Defaults to "Name" when the component has no company-name alias.
    ''' </summary>
    Private Function GetRegisteredCompanyNameAlias(ByRef Licensor) As String
        On Error Resume Next
        Dim strRet As String = "Name"
        strRet = Licensor.EvdaviaLicensingCompanyNameAlias
        GetRegisteredCompanyNameAlias = strRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' Each telephonic registration reader returns "" when its member is missing, so the
    ''' registration screens get blank labels rather than an error.
    ''' </summary>
    Private Function GetTelephonicRegistrationGetDongleFrom(ByRef WhiteLabeller) As String
        On Error Resume Next
        Dim strRet As String = ""
        strRet = WhiteLabeller.TelephonicRegistrationGetDongleFrom
        GetTelephonicRegistrationGetDongleFrom = strRet
        Err.Clear()
    End Function

    Private Function GetTelephonicRegistrationStep1Label(ByRef WhiteLabeller) As String
        On Error Resume Next
        Dim strRet As String = ""
        strRet = WhiteLabeller.TelephonicRegistrationStep1Label
        GetTelephonicRegistrationStep1Label = strRet
        Err.Clear()
    End Function

    Private Function GetTelephonicRegistrationStep2Label(ByRef WhiteLabeller) As String
        On Error Resume Next
        Dim strRet As String = ""
        strRet = WhiteLabeller.TelephonicRegistrationStep2Label
        GetTelephonicRegistrationStep2Label = strRet
        Err.Clear()
    End Function

    Private Function GetTelephonicRegistrationStep2RedLabel(ByRef WhiteLabeller) As String
        On Error Resume Next
        Dim strRet As String = ""
        strRet = WhiteLabeller.TelephonicRegistrationStep2RedLabel
        GetTelephonicRegistrationStep2RedLabel = strRet
        Err.Clear()
    End Function

    Private Function GetTelephonicRegistrationStep3Label(ByRef WhiteLabeller) As String
        On Error Resume Next
        Dim strRet As String = ""
        strRet = WhiteLabeller.TelephonicRegistrationStep3Label
        GetTelephonicRegistrationStep3Label = strRet
        Err.Clear()
    End Function

    Private Function GetTelephonicRegistrationStep4Label(ByRef WhiteLabeller) As String
        On Error Resume Next
        Dim strRet As String = ""
        strRet = WhiteLabeller.TelephonicRegistrationStep4Label
        GetTelephonicRegistrationStep4Label = strRet
        Err.Clear()
    End Function

    Private Function GetTelephonicRegistrationStep5Label(ByRef WhiteLabeller) As String
        On Error Resume Next
        Dim strRet As String = ""
        strRet = WhiteLabeller.TelephonicRegistrationStep5Label
        GetTelephonicRegistrationStep5Label = strRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' Defaults to "", so no alias is set unless the component provides one.
    ''' </summary>
    Private Function GetPostRunEventOptionalOnReportsAlias(ByRef WhiteLabeller) As String
        On Error Resume Next
        Dim strRet As String = ""
        strRet = WhiteLabeller.PostRunEventOptionalOnReportsAlias
        GetPostRunEventOptionalOnReportsAlias = strRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' Load passes the top-level component object here, not its white labelling object.
    ''' </summary>
    Private Function Is_UseResourceOverriders(ByRef WhiteLabelling) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = WhiteLabelling.UseResourceOverriders
        Is_UseResourceOverriders = blnRet
        Err.Clear()
    End Function


    ''' <summary>
    ''' All three trial flags default to False, so trialling is off unless the component turns it
    ''' on.
    ''' </summary>
    Private Function IsTrialingOfExport(ByRef FeatureSupport) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = FeatureSupport.TrialingOfExport
        IsTrialingOfExport = blnRet
        Err.Clear()
    End Function

    Private Function IsTrialingOfImport(ByRef FeatureSupport) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = FeatureSupport.TrialingOfImport
        IsTrialingOfImport = blnRet
        Err.Clear()
    End Function

    Private Function IsTrialingOfScheduling(ByRef FeatureSupport) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = FeatureSupport.TrialingOfScheduling
        IsTrialingOfScheduling = blnRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' Trial day counts default to 0. A value that does not convert to Integer also leaves 0.
    ''' </summary>
    Private Function GetTrialDaysForExport(ByRef FeatureSupport) As Integer
        On Error Resume Next
        Dim intRet As Integer = 0
        intRet = FeatureSupport.TrialDaysForExport
        GetTrialDaysForExport = intRet
        Err.Clear()
    End Function

    Private Function GetTrialDaysForImport(ByRef FeatureSupport) As Integer
        On Error Resume Next
        Dim intRet As Integer = 0
        intRet = FeatureSupport.TrialDaysForImport
        GetTrialDaysForImport = intRet
        Err.Clear()
    End Function

    Private Function GetTrialDaysForScheduling(ByRef FeatureSupport) As Integer
        On Error Resume Next
        Dim intRet As Integer = 0
        intRet = FeatureSupport.TrialDaysForScheduling
        GetTrialDaysForScheduling = intRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' An empty string is returned when the component names no bulk import folder.
    ''' </summary>
    Private Function GetCustomFolderToUseForBulkImport(ByRef FeatureSupport) As String
        On Error Resume Next
        Dim strRet As String = ""
        strRet = FeatureSupport.CustomFolderToUseForBulkImport
        GetCustomFolderToUseForBulkImport = strRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' User-level security mode and report maintenance levels default to off. When maintenance
    ''' levels are on, Load also publishes the session's maintenance level.
    ''' </summary>
    Private Function GetUseUserLevelSecurityMode(ByRef FeatureSupport) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = FeatureSupport.UseUserLevelSecurityMode
        GetUseUserLevelSecurityMode = blnRet
        Err.Clear()
    End Function

    Private Function GetUseReportMaintenanceLevels(ByRef FeatureSupport) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = FeatureSupport.UseReportMaintenanceLevels
        GetUseReportMaintenanceLevels = blnRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' The component's value is converted to Boolean. A missing member or a failed conversion
    ''' leaves False.
    ''' </summary>
    Private Function GetAutomaticallyMigrateWorkstationLicenses(ByRef Licensor) As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = Licensor.AutomaticallyMigrateWorkstationLicenses
        GetAutomaticallyMigrateWorkstationLicenses = blnRet
        Err.Clear()
    End Function

    ''' <summary>
    ''' Reads the value Load stored in Licensing, converting it to Boolean. When the value is
    ''' missing or cannot convert, the result is False.
    ''' </summary>
    Public Function AutomaticallyMigrateWorkstationLicenses() As Boolean
        On Error Resume Next
        Dim blnRet As Boolean = False
        blnRet = Me.Licensing.AutomaticallyMigrateWorkstationLicenses
        AutomaticallyMigrateWorkstationLicenses = blnRet
        Err.Clear()
    End Function


End Class
