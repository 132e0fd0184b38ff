' Holds integration settings as plain public fields: feature switches, licensing values, metabase
' update details, and white-labelling links, menu text, labels and an image. Only
' CIntWhiteLabelling has logic. Its LoadOverriders reads three override arrays (labels, error
' messages, prompts) from a late-bound integration object and turns each into a keyed Collection,
' which the read-only properties expose. The UseResourceOverriders flag is never set by that load,
' so callers set it themselves.
Option Strict Off
Option Explicit On
Imports PLLIB5.modGeneral

Friend Class CIntFeatureSupport

	Public Tenanting As Boolean
	Public TenantCodeTiedToDatabaseCatalog As Boolean
	Public ETL As Boolean
	Public OLAP As Boolean
	Public DirectQuery As Boolean

	Public RequestServer As Boolean

	Public SchedulerTool As Boolean
	Public ExcelGenerator As Boolean

	Public Community As Boolean
	Public CommunityPagesURL As String
	Public CommunityServer As String

	Public ReportProtection As Boolean
	Public SecurityManager As Boolean
	Public ConnectionCaching As Boolean
	Public ReportViewer As Boolean
	Public DeskTopViewer As Boolean

	Public ChangeRepositoryFolder As Boolean

	Public ImportingReports As Boolean
	Public ExportingReports As Boolean
	Public SchedulingReports As Boolean

	Public UsesIntegratedDatabaseConnection As Boolean
	Public ShowHideReportsWhenInConsolidatedMode As Boolean
	Public ShowProgressScreenOnReportStartUp As Boolean
    Public ConnectionIsolationLevels As Boolean

	''' <summary>
	''' Each trial switch has its own day count, and nothing here ties the two together; an unset
	''' count stays 0.
	''' </summary>
	Public TrialingOfImport As Boolean
	Public TrialDaysForImport As Integer
	Public TrialingOfExport As Boolean
	Public TrialDaysForExport As Integer

	Public TrialingOfScheduling As Boolean
	Public TrialDaysForScheduling As Integer

    Public CustomFolderToUseForBulkImport As String

	Public UseUserLevelSecurityMode As Boolean
    Public UseReportMaintenanceLevels As Boolean

    Public MakePostRunEventOptionalOnReports As Boolean
End Class

''' <summary>
''' Licence counts are plain Integers with no range checks, so an unset count reads as 0.
''' </summary>
Friend Class CIntegrationLicensing

    Public ReportManagerLicenses As Integer
    Public AdministratorToolLicensed As Boolean
    Public OLAPManagerLicensed As Boolean
    Public ETLManagerLicensed As Boolean
    Public ViewerLicenses As Integer
    Public RequestServerLicensed As Boolean
    Public IntegrationKey As String
    Public IntegrationPartner As String
    Public UsesEvdaviaLicensing As Boolean
    Public RegisteredCompanyName As String
    Public TrialMechanismDays As Integer
    Public GeneratorLicenses As Integer
    Public GeneratorLicensedForWorkstation As Boolean
    Public UseERPDatabaseToCentrliseLicensing As Boolean

    Public LicenseTableNameInERPDatabase As String
    Public CompanyTableNameInERPDatabase As String

    Public EvdaviaLicensingProcessAlias As String
    Public EvdaviaLicensingVerbPresentTenseAlias As String
    Public EvdaviaLicensingVerbPastTenseAlias As String
    Public EvdaviaLicensingCompanyNameAlias As String

    Public FreeLicenseMode As Boolean
    Public AutomaticallyMigrateWorkstationLicenses As String
End Class

Friend Class CIntMetabaseUpdate
    Public Version As String
    Public UpdateScript As String
    Public RelevantOEMKey As String
End Class

Friend Class CIntWhiteLabelling
    Public WebSiteHomeURL As String
    Public KnowledgbaseURL As String
    Public AcademyURL As String
    Public OnlineForrumURL As String
    Public DownloadCommunityURL As String
    Public HelpPageURL As String

    Public WebSiteHomeMenu As String
    Public KnowledgbaseMenu As String
    Public AcademyMenu As String
    Public OnlineForrumMenu As String
    Public DownloadCommunityMenu As String
    Public HelpPageMenu As String
    Public IncludePoweredByEvdavia As Boolean
    Public PoweredByEvdaviaWebPage As String
    Public DataDictionaryLink As String

    Public CommunityIDisp As System.Drawing.Image
	
	Public HelpAboutEnabled As Boolean
    Public TelephonicRegistrationGetDongleFrom As String
    Public TelephonicRegistrationStep1Label As String
    Public TelephonicRegistrationStep2Label As String
    Public TelephonicRegistrationStep2RedLabel As String
    Public TelephonicRegistrationStep3Label As String
    Public TelephonicRegistrationStep4Label As String
    Public TelephonicRegistrationStep5Label As String

    Public PostRunEventOptionalOnReportsAlias As String

    ''' <summary>
    ''' These values decide which property of the integration object GetOverriders reads.
    ''' </summary>
    Private Enum eResoureOverriderTypes
        eResLabels = 1
        eResErrors = 2
        eResPrompts = 3
    End Enum

	'---create a collection to store values
	Private mclnErrorMessagesResourceOverriders As Collection
	Private mclnLabelResourceOverriders As Collection
	Private mclnPromptResourceOverriders As Collection
	
	'---flag to only populate collection once during a recycle
	Dim mblnUseResourceOverriders As Boolean
	
	'---returns the overriding resource error messages
	Public ReadOnly Property ErrorMessagesResourceOverriders() As Collection
		Get
			' Stays Nothing until LoadOverriders runs, and is reset to Nothing by any load that
			' finds no array.
			ErrorMessagesResourceOverriders = mclnErrorMessagesResourceOverriders
		End Get
	End Property
	
	'---returns the overriding resource labels
	Public ReadOnly Property LabelResourceOverriders() As Collection
		Get
			LabelResourceOverriders = mclnLabelResourceOverriders
		End Get
	End Property
	
	'---returns the overriding resource prompts
	Public ReadOnly Property PromptResourceOverriders() As Collection
		Get
			PromptResourceOverriders = mclnPromptResourceOverriders
		End Get
	End Property
	
	Public Property UseResourceOverriders() As Boolean
		Get
			UseResourceOverriders = mblnUseResourceOverriders
		End Get
		Set(ByVal Value As Boolean)
			mblnUseResourceOverriders = Value
		End Set
	End Property
	
	'---gets the overriders from the integration object
    Public Sub LoadOverriders(ByRef IntegrationObject As Object)
		'---load the overriders
		mclnLabelResourceOverriders = GetOverriders(eResoureOverriderTypes.eResLabels, IntegrationObject)
		' Each call replaces all three collections outright, so a later load can clear overrides
		' that an earlier one found.
		mclnErrorMessagesResourceOverriders = GetOverriders(eResoureOverriderTypes.eResErrors, IntegrationObject)
		mclnPromptResourceOverriders = GetOverriders(eResoureOverriderTypes.eResPrompts, IntegrationObject)
		
	End Sub
	
    ''' <summary>
    ''' Expects a two-dimensional array with keys in row 0 and values in row 1; the second dimension
    ''' indexes the entries.
    ''' </summary>
    Private Function GetOverriders(ByVal OverriderType As eResoureOverriderTypes, ByRef IntegrationObject As Object) As Collection
		
		Dim vntOverrides As Object
		Dim intCount As Integer
		Dim colOverrides As Collection
		
        ' Exit Function leaves the result at its default of Nothing, so a missing integration
        ' object clears the collection instead of keeping the old one.
        If IntegrationObject Is Nothing = True Then Exit Function
		
		' The enum is logged as its number, for example "Loading LoadOverriders : 2" for error
		' messages.
		If gblnTracing Then TraceLogMsg("Loading LoadOverriders : " & OverriderType, "CALL ROUTINE")
		If OverriderType = eResoureOverriderTypes.eResLabels Then
			' With Option Strict Off and IntegrationObject typed as Object, this property is
			' resolved at run time, so an object without it fails only when this line runs.
			vntOverrides = IntegrationObject.LabelResourceOverriders
			If gblnTracing Then TraceLogMsg("objClnOverrides = IntegrationObject.LabelResourceOverriders", "CALL ROUTINE")
		ElseIf OverriderType = eResoureOverriderTypes.eResErrors Then 
            vntOverrides = IntegrationObject.ErrorMessagesResourceOverriders
			If gblnTracing Then TraceLogMsg("objClnOverrides = IntegrationObject.ErrorMessagesResourceOverriders", "CALL ROUTINE")
		ElseIf OverriderType = eResoureOverriderTypes.eResPrompts Then 
            vntOverrides = IntegrationObject.PromptResourceOverriders
			If gblnTracing Then TraceLogMsg("objClnOverrides = IntegrationObject.PromptResourceOverriders", "CALL ROUTINE")
		End If
		
        If IsNothing(vntOverrides) Then Exit Function
		' A scalar or any other non-array result also gives Nothing, never an empty collection.
		If Not IsArray(vntOverrides) Then Exit Function
		
		colOverrides = New Collection

		' Uses the upper bound of the second dimension, so an array sized (1, 2) gives the three
		' entries 0, 1 and 2.
		For intCount = 0 To UBound(vntOverrides, 2) Step 1
            ' Entries whose key is blank or only spaces are skipped. The untrimmed key is the one
            ' stored, so " lblName " keeps its spaces.
            If Trim(vntOverrides(0, intCount)) > "" Then
                ' Collection keys ignore case, so keys differing only by case count as duplicates,
                ' and adding a duplicate key raises an error that ends the load with nothing
                ' returned.
                colOverrides.Add(vntOverrides(1, intCount), vntOverrides(0, intCount))
                If gblnTracing = True Then TraceLogMsg("Loading LoadOverrider : " & vntOverrides(1, intCount) & vntOverrides(0, intCount), "CALL ROUTINE")
            End If
		Next 
		
        ' Returns the collection even if every entry was skipped, so an all-blank array gives an
        ' empty collection rather than Nothing.
        GetOverriders = colOverrides

	End Function
	
End Class
