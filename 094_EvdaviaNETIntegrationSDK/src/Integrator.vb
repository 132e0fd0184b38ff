' Connects a host to an integration library chosen at run time, and answers licensing, repository,
' user and branding questions through it. One of the LoadLicenseIntegrationLibrary overloads must
' run first. The two INI-based overloads read Loader and LoaderClass from LOAD.INI and hand off to
' the overload that loads the assembly, creates the IIntegrator instance and copies session
' variables, culture and database type onto it. Most later members read through Specifics, which
' pushes the current session-variable dictionary to that instance on each access. Several members,
' including _ConnectionString, depend on its Repository.Path, and user synchronisation and the SVD
' licence checks open the repository there through an ODBC or Jet OLEDB string.
Imports Evdavia.NET.Integration.Interfaces 
Imports Evdavia.NET.Types

<Serializable()>
Public Class Integrator
    Inherits MarshalByRefObject
    Implements ISDKIntegrator
    Implements ISyncUsers


    ''' <summary>
    ''' Role names handed to SecurityManager.CreateUser by _SyncUsers: a new user also found in
    ''' AdminList gets the first, and every other new user gets the second.
    ''' </summary>
    Private Const SECURITY_ADMIN_ROLE = "Administrators"
    Private Const SECURITY_USER_ROLE = "Users"

    ''' <summary>
    ''' Created in the constructor with Parent pointing back to this instance; exposed both as
    ''' ILauncher and as the concrete Launcher.
    ''' </summary>
    Private moLauncher As Launcher

    ''' <summary>
    ''' Assembly loaded by the two-argument LoadLicenseIntegrationLibrary; MetaDataExists treats a
    ''' non-Nothing value as the sign that a library has been loaded.
    ''' </summary>
    Private objLicensorAssembly As System.Reflection.Assembly
    ''' <summary>
    ''' Instance created from LoaderClass; the licensing members dereference it without a check, so
    ''' they need a library loaded first.
    ''' </summary>
    Private objLicensor As IIntegrator
    Private mstrTenantCode As String
    Private mstrRepositoryCode As String
    Private mstrLanguageCode As String

    ''' <summary>
    ''' Starts as a fresh DatabaseConnection; library loading overwrites its ConnectionType with the
    ''' library's DatabaseSystemType, which Validate2 then checks.
    ''' </summary>
    Private moDatabaseConnectionDetails As DatabaseConnection = New DatabaseConnection

    Private moSystemUser As SystemUser

    Private mlngUserLevel As Long = -1
    Private mstrReportMaintenanceLevel As String = ""

    Private moAppIcons As AppIconsCOMInterop

    Private moEventControl As EventControl
    ''' <summary>
    ''' Created lazily by AddSessionVariable, so SessionVariables returns Nothing until the first
    ''' variable is added.
    ''' </summary>
    Private mclnSessionVariables As Generic.Dictionary(Of String, ISessionVariable)
    ''' <summary>
    ''' Built on the first SplashScreen access while the splash is enabled, and reused afterwards.
    ''' </summary>
    Private mobjSplash As SplashScreen
    ''' <summary>
    ''' Folder set by whichever load overload ran last; see CorePath.
    ''' </summary>
    Private mstrCorePath As String

    Public Property TenantCode() As String Implements ISDKIntegrator.TenantCode
        Get
            Return mstrTenantCode
        End Get
        Set(ByVal Value As String)
            mstrTenantCode = Value
        End Set
    End Property

    Public Property RepositoryCode() As String Implements ISDKIntegrator.RepositoryCode
        Get
            Return mstrRepositoryCode
        End Get
        Set(ByVal Value As String)
            mstrRepositoryCode = Value
        End Set
    End Property

    Public Property LanguageCode() As String Implements ISDKIntegrator.LanguageCode
        Get
            Return mstrLanguageCode
        End Get
        Set(ByVal Value As String)
            mstrLanguageCode = Value
        End Set
    End Property

    Public Property ReportMaintenanceLevel() As String Implements ISDKIntegrator.ReportMaintenanceLevel
        Get
            Return mstrReportMaintenanceLevel
        End Get
        Set(ByVal Value As String)
            mstrReportMaintenanceLevel = Value
        End Set
    End Property

    Public Property UserLevel() As Long Implements ISDKIntegrator.UserLevel
        Get
            Return mlngUserLevel
        End Get
        Set(ByVal Value As Long)
            mlngUserLevel = Value
        End Set
    End Property

#Region " Setup "

    Private ReadOnly Property ISDKIntegrator_Launcher() As ILauncher Implements ISDKIntegrator.Launcher
        Get
            Return moLauncher
        End Get
    End Property

    Public ReadOnly Property Launcher() As Launcher
        Get
            Return moLauncher
        End Get
    End Property


    ''' <summary>
    ''' Reads LOAD.INI beside the running executable. Both Loader and LoaderClass must be non-empty
    ''' in [Main], and the Loader DLL, resolved against the same folder, must exist before the
    ''' assembly overload is called; any missing piece throws with the path in the message.
    ''' </summary>
    Public Sub LoadLicenseIntegrationLibrary() Implements ISDKIntegrator.LoadLicenseIntegrationLibrary

        Dim lstrLoadINIPath As String = AppPath.getExecutingPath
        Dim lstrLoaderDLL As String
        Dim lstrLoaderClass As String
        ' Set here to the executable folder, but the two-argument overload replaces it with a
        ' value taken from the DLL path once it runs.
        mstrCorePath = AppPath.getExecutingPath()
        lstrLoadINIPath &= "\LOAD.INI"

        If System.IO.File.Exists(lstrLoadINIPath) Then

            Dim lclsLoadINI As New CINIFile(lstrLoadINIPath)

            Dim lstrLoader As String = lclsLoadINI("Loader", "Main", "")
            lstrLoaderDLL = AppPath.getExecutingPath & "\" & lstrLoader
            lstrLoaderClass = lclsLoadINI("LoaderClass", "Main")

            ' A string compares <= "" only when it is empty or Nothing, so these tests reject a
            ' blank setting before the DLL's existence is checked.
            If lstrLoader <= "" Then
                Throw New System.Exception("The Loader setting  has not been set in the [Main] section of the file " & lstrLoadINIPath)
            ElseIf lstrLoaderClass <= "" Then
                Throw New System.Exception("The LoaderClass setting  has not been set in the [Main] section of the file " & lstrLoadINIPath)
            End If

            If System.IO.File.Exists(lstrLoaderDLL) Then
                LoadLicenseIntegrationLibrary(lstrLoaderDLL, lstrLoaderClass)
            Else
                Throw New System.Exception("The Integration Loader DLL file {1} is missing".Replace("{1}", lstrLoaderDLL))
            End If
        Else
            Throw New System.Exception("The file {1} is missing".Replace("{1}", lstrLoadINIPath))
        End If
    End Sub

    ''' <summary>
    ''' Loads the assembly from the given path and creates the named class as IIntegrator; both
    ''' INI-based overloads end here.
    ''' </summary>
    Public Sub LoadLicenseIntegrationLibrary(ByVal AssemblyName As String, ByVal IntegrationClassName As String) Implements ISDKIntegrator.LoadLicenseIntegrationLibrary

        objLicensorAssembly = System.Reflection.Assembly.LoadFrom(AssemblyName)
        mstrCorePath = AppPath.StripPathFromFile(AssemblyName)
        ' Assembly.CreateInstance returns Nothing when no type of that name exists, which the next
        ' check reports; a type that exists but does not implement IIntegrator fails in the CType
        ' instead.
        objLicensor = CType(objLicensorAssembly.CreateInstance(IntegrationClassName), IIntegrator)

        If objLicensor Is Nothing Then
            Throw New System.Exception("Could not load " & IntegrationClassName & " from the assembly " & AssemblyName & ". Please make sure the class exists in the assembly")
        End If

        ' Variables added with AddSessionVariable before loading reach the library here; the copy
        ' is skipped while the dictionary has not been created.
        If Not SessionVariables Is Nothing Then
            objLicensor.SessionVariables = SessionVariables
        End If

        objLicensor.CultureCode = LanguageCode

        ' The library decides the database type; Validate2 throws later if this leaves it at None.
        Me.DatabaseConnectionDetails.ConnectionType = objLicensor.DatabaseSystemType

        'Set up license database connecitons
        Try
            If Not objLicensor.Licensing Is Nothing AndAlso objLicensor.Licensing.UsesEvdaviaLicensing Then
                objLicensor.Licensing.RepositoryConnectionString = _ConnectionString()
                objLicensor.FeautrueSupport.RepositoryConnectionString = _ConnectionString()
            End If
        Catch ex As System.Exception
            'Do nothing?
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the parameterless overload but rooted at LoadPath; an empty LoadPath falls back
    ''' to the executable folder, while a Nothing LoadPath throws on the Length test.
    ''' </summary>
    Public Sub LoadLicenseIntegrationLibrary(ByVal LoadPath As String) Implements ISDKIntegrator.LoadLicenseIntegrationLibrary
        Dim lstrLoadINIPath As String
        Dim lstrLoaderDLL As String
        Dim lstrLoaderClass As String

        If LoadPath.Length <= 0 Then LoadPath = AppPath.getExecutingPath

        lstrLoadINIPath = LoadPath & "\LOAD.INI"
        mstrCorePath = LoadPath

        If System.IO.File.Exists(lstrLoadINIPath) Then

            Dim lclsLoadINI As New CINIFile(lstrLoadINIPath)

            Dim lstrLoader As String = lclsLoadINI("Loader", "Main", "")
            lstrLoaderDLL = LoadPath & "\" & lstrLoader
            lstrLoaderClass = lclsLoadINI("LoaderClass", "Main")

            If lstrLoader <= "" Then
                Throw New System.Exception("The Loader setting  has not been set in the [Main] section of the file " & lstrLoadINIPath)
            ElseIf lstrLoaderClass <= "" Then
                Throw New System.Exception("The LoaderClass setting  has not been set in the [Main] section of the file " & lstrLoadINIPath)
            End If

            If System.IO.File.Exists(lstrLoaderDLL) Then
                LoadLicenseIntegrationLibrary(lstrLoaderDLL, lstrLoaderClass)
            Else
                Throw New System.Exception("The Integration Loader DLL file {1} is missing".Replace("{1}", lstrLoaderDLL))
            End If
        Else
            Throw New System.Exception("The file {1} is missing".Replace("{1}", lstrLoadINIPath))
        End If

    End Sub

    ''' <summary>
    ''' After a completed load this holds the value the two-argument overload derived from
    ''' AssemblyName, replacing the folder the INI overloads set first.
    ''' </summary>
    Public ReadOnly Property CorePath() As String Implements ISDKIntegrator.CorePath
        Get
            Return mstrCorePath
        End Get
    End Property


    Public Property Modules() As IModule Implements ISDKIntegrator.Modules
        Get
        End Get

        Set(ByVal Value As IModule)
        End Set
    End Property
#End Region

#Region " Licensing Members "

    ''' <summary>
    ''' Each licence query pushes the current session variables to the library before reading its
    ''' Licensing object, so values added with AddSessionVariable are visible to it; all of them
    ''' need a loaded library.
    ''' </summary>
    Public Function ReportManagerLicenses() As Integer Implements ISDKIntegrator.ReportManagerLicenses
        SetSessionVariablesOnIntegrationComponent()
        Return objLicensor.Licensing.ReportManagerLicenses
    End Function

    Public Function GeneratorLicenses() As Integer Implements ISDKIntegrator.GeneratorLicenses
        SetSessionVariablesOnIntegrationComponent()
        Return objLicensor.Licensing.GeneratorLicenses
    End Function

    Public Function TrialMechanismDays() As Integer Implements ISDKIntegrator.TrialMechanismDays
        SetSessionVariablesOnIntegrationComponent()
        Return objLicensor.Licensing.TrialMechanismDays
    End Function


    ''' <summary>
    ''' If trial days are remaining in evaluation then ADMIN will be considered licensed
    ''' </summary>
    ''' <remarks></remarks>
    Public Function AdminToolLicense() As Boolean Implements ISDKIntegrator.AdministratorToolLicense
        ' With Evdavia licensing the answer comes from the repository's company table: a TRIAL
        ' company wins, otherwise any positive std_licenses count licenses the tool. Other
        ' libraries answer through AdministratorToolLicensed.
        SetSessionVariablesOnIntegrationComponent()
        If objLicensor.Licensing.UsesEvdaviaLicensing Then
            If GetTrialLicensedFromSVD() Then
                Return True
            End If

            Return GetAdministratorToolLicensedFromSVD()
        End If

        Return objLicensor.Licensing.AdministratorToolLicensed
    End Function


    ''' <summary>
    ''' Determine if the Admin Tool is licensed by checking the svd. This is only used when a component uses Evdavia's internal licensing 
    ''' infrastructure. 
    ''' </summary>
    ''' <returns></returns>
    Private Function GetAdministratorToolLicensedFromSVD() As Boolean
        Dim lclsData = New FENVELIN.CData(_ConnectionString())

        ' MAX over an empty table or an all-null column yields DBNull, which is mapped to 0 and
        ' gives False; values 0 and 3 give a maximum of 3 and so True.
        Return CType(MapDBNull(lclsData.ExecuteScalar("SELECT MAX([std_licenses]) FROM [company];"), 0), Long) > 0
    End Function


    Private Function GetTrialLicensedFromSVD() As Boolean
        Dim lclsData = New FENVELIN.CData(_ConnectionString())
        ' Only the first row's name is compared. A DBNull name is mapped to 0, which converts to
        ' the string "0" and so never equals TRIAL.
        Return CType(MapDBNull(lclsData.ExecuteScalar("SELECT TOP 1 [name] FROM [company];"), 0), String) = "TRIAL"
    End Function


    ''' <summary>
    ''' Returns MapValue only for DBNull; Nothing and every other value pass through unchanged.
    ''' </summary>
    Private Function MapDBNull(ByVal Value As Object, ByVal MapValue As Object) As Object
        If IsDBNull(Value) Then
            ' map db null to some value
            Return MapValue
        Else
            ' pass value through unchanged
            Return Value
        End If
    End Function

    Public Function OLAPLicense() As Boolean Implements ISDKIntegrator.OLAPLicense
        SetSessionVariablesOnIntegrationComponent()
        Return objLicensor.Licensing.OLAPManagerLicensed
    End Function

    Public Function ETLLicensed() As Boolean Implements ISDKIntegrator.ETLLicensed
        SetSessionVariablesOnIntegrationComponent()
        Return objLicensor.Licensing.ETLManagerLicensed
    End Function

    Public Function ViewerLicenses() As Integer Implements ISDKIntegrator.ViewerLicenses
        SetSessionVariablesOnIntegrationComponent()
        Return objLicensor.Licensing.ViewerLicenses
    End Function

#End Region

#Region " Initialization code "

    ''' <summary>
    ''' Field initialisers have run by now, so moLauncher and mobjDebugSettings are still Nothing
    ''' and both are created. The language defaults to en until LanguageCode is set, and that value
    ''' becomes the library's CultureCode at load time.
    ''' </summary>
    Public Sub New()
        If moLauncher Is Nothing Then
            moLauncher = New Launcher
            moLauncher.Parent = Me
        End If

        If mobjDebugSettings Is Nothing Then
            mobjDebugSettings = New Debug(Me)
        End If

        moSystemUser = New SystemUser
        mstrLanguageCode = "en"
    End Sub

    ''' <summary>
    ''' Every read pushes the session-variable dictionary again, so members that go through
    ''' Specifics several times push it each time; before a library is loaded this returns Nothing.
    ''' </summary>
    Public ReadOnly Property Specifics() As IIntegrator Implements ISDKIntegrator.Specifics
        Get
            SetSessionVariablesOnIntegrationComponent()
            Return objLicensor
        End Get
    End Property

    ''' <summary>
    ''' Requires the library to supply an integration key, and any MetaDataCAB or TemplatesCAB it
    ''' names to exist in the executable folder; empty CAB names are accepted.
    ''' </summary>
    Public Sub Validate() Implements ISDKIntegrator.Validate
        SetSessionVariablesOnIntegrationComponent()
        ' Same <= "" test as in loading: an empty or Nothing key throws.
        If Me.Specifics.Licensing.IntegrationKey <= "" Then

            Throw New System.Exception("No integration key was returned by the method Licensing.IntegrationKey. Please return the Integration Key as supplied to you in this property")

        End If

        If Me.Specifics.Repository.Path = "" Then

        End If

        If Me.Specifics.Repository.MetaDataCAB = "" Then

        ElseIf System.IO.File.Exists(AppPath.getExecutingPath & "\" & Me.Specifics.Repository.MetaDataCAB) = False Then

            Throw New System.Exception(Me.Specifics.Repository.MetaDataCAB & " returned by .Repository.MetaDataCAB does not exist in the folder " & AppPath.getExecutingPath)

        End If

        If Me.Specifics.Repository.TemplatesCAB = "" Then

        ElseIf System.IO.File.Exists(AppPath.getExecutingPath & "\" & Me.Specifics.Repository.TemplatesCAB) = False Then

            Throw New System.Exception(Me.Specifics.Repository.TemplatesCAB & " returned by .Repository.TemplatesCAB does not exist in the folder " & AppPath.getExecutingPath)

        End If

    End Sub

    ''' <summary>
    ''' Separate from Validate: it only checks that ConnectionType, normally copied from the library
    ''' during loading, is not None.
    ''' </summary>
    Public Sub Validate2()
        If DatabaseConnectionDetails.ConnectionType = eConnectionTypes.None Then

            Throw New System.Exception("Please set the properties of the DatabaseConnectionDetails object with the details of your database.")

        End If

    End Sub

    Public Property DatabaseConnectionDetails() As DatabaseConnection
        Get
            Return moDatabaseConnectionDetails
        End Get
        Set(ByVal Value As DatabaseConnection)
            moDatabaseConnectionDetails = Value
        End Set
    End Property

    ''' <summary>
    ''' The interface setter casts to the concrete DatabaseConnection, so another
    ''' IDatabaseConnection implementation throws InvalidCastException.
    ''' </summary>
    Private Property ISDKIntegrator_DatabaseConnectionDetails() As IDatabaseConnection Implements ISDKIntegrator.DatabaseConnectionDetails
        Get
            Return moDatabaseConnectionDetails
        End Get
        Set(ByVal Value As IDatabaseConnection)
            moDatabaseConnectionDetails = CType(Value, DatabaseConnection)
        End Set
    End Property

    ''' <summary>
    ''' As with the connection details, the setter accepts only the concrete SystemUser type.
    ''' </summary>
    Private Property ISDKIntegrator_SystemUser() As ISystemUser Implements ISDKIntegrator.SystemUser
        Get
            Return moSystemUser
        End Get
        Set(ByVal Value As ISystemUser)
            moSystemUser = CType(Value, SystemUser)
        End Set
    End Property

    Public Property SystemUser() As SystemUser
        Get
            Return CType(moSystemUser, SystemUser)
        End Get
        Set(ByVal Value As SystemUser)
            moSystemUser = Value
        End Set
    End Property


    ''' <summary>
    ''' Created on first access with this integrator as owner and reused afterwards; EventControl
    ''' below follows the same pattern.
    ''' </summary>
    Public ReadOnly Property AppIconsCOM() As AppIconsCOMInterop
        Get
            If moAppIcons Is Nothing Then
                moAppIcons = New AppIconsCOMInterop(Me)
            End If
            Return moAppIcons
        End Get
    End Property

    Public ReadOnly Property EventControl() As Interfaces.IEventControl Implements ISDKIntegrator.EventControl
        Get
            If moEventControl Is Nothing Then
                moEventControl = New EventControl(Me)
            End If
            Return moEventControl
        End Get
    End Property


#End Region

#Region " Usage "

    ''' <summary>
    ''' 2014 - March 20
    ''' </summary>
    ''' <param name="UserList"></param>
    ''' <param name="AdminList"></param>
    Public Function SyncUsers(UserList As String(), AdminList As String()) As Boolean
        ' The omitted password and tenant become empty strings before reaching _SyncUsers.
        Return _SyncUsers(UserList, AdminList, "", "")
    End Function

    Public Function SyncUsers(UserList As String(), AdminList As String(), PasswordDefault As String) As Boolean Implements ISyncUsers.SyncUsers
        Return _SyncUsers(UserList, AdminList, PasswordDefault, "")
    End Function

    Public Function SyncUsers(UserList As String(), AdminList As String(), PasswordDefault As String, TenantCode As String) As Boolean Implements ISyncUsers.SyncUsers
        Return _SyncUsers(UserList, AdminList, PasswordDefault, TenantCode)
    End Function

    ''' <summary>
    ''' Adds each user in UserList that the repository does not already hold. Existing users, and
    ''' names that appear only in AdminList, are left untouched. It returns True whenever it
    ''' completes; failures surface as exceptions.
    ''' </summary>
    Private Function _SyncUsers(UserList As String(), AdminList As String(), Optional ByVal PasswordDefault As String = "", Optional ByVal TenantCode As String = "") As Boolean
        Dim objSecurity As Evdavia.NET.Security.SecurityManager
        Dim strUserNameSvd As String()
        Dim lngIndex As Long

        ' Metadata must exist before the evdavia.svd file under Repository.Path is opened.
        Launcher.EnsureMetaDataExists()

        objSecurity = New Evdavia.NET.Security.SecurityManager(Me.Specifics.Repository.Path & "\evdavia.svd")
        ' A repository reached through ODBC is named to the security manager by its connection string.
        If _ConnectionString() Like "Driver=*" Then objSecurity.RepositoryPath = _ConnectionString()

        ' Only Nothing skips this; the public overloads pass an empty string, so EnsureTenant is
        ' called with "" when no tenant is given.
        If TenantCode IsNot Nothing Then
            objSecurity.EnsureTenant(TenantCode)
        End If

        '   Need to first find out what users are in the SVD.
        If Get1DArrayCount(UserList) > 0 Then

            strUserNameSvd = objSecurity.GetUserNames(TenantCode)

            '   At this point, we have the UserList, which are the ones we want to add to SVD.
            For lngIndex = LBound(UserList) To UBound(UserList)
                '   Is this new user already set up in the SVD?
                If IsIn(strUserNameSvd, UserList(lngIndex)) = False Then
                    '   This user does not exist, so we create him / her.
                    objSecurity.CreateUser(UserList(lngIndex), IIf(IsIn(AdminList, UserList(lngIndex)), SECURITY_ADMIN_ROLE, SECURITY_USER_ROLE), PasswordDefault, TenantCode)
                End If
            Next lngIndex
        End If

        objSecurity = Nothing

        Return True
    End Function

    ''' <summary>
    ''' retrieves the TrialDays registry value for the current product, between 0 and 10, and 0 if 10 days have elapsed
    ''' Returns -1 if TrialDays cannot be read or is not set
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TrialDaysRemaining() As Long
        ' Builds a registry key from the library's partner, product name and product version, and
        ' reads TrialDays there. The value is returned as stored, with no range check, or -1 when
        ' it is missing, unreadable or not numeric.
        Const lintHive As Long = -2147483647 '&H80000001

        ' Example: partner P, product Q and version 3 give SOFTWARE\P\Q\Version 3.
        Dim strKey As String = "SOFTWARE\" & Me.Specifics.Licensing.IntegrationPartner & "\" & Me.Specifics.WhiteLabelling.ProductName & "\Version " & Me.Specifics.WhiteLabelling.IntegratedProductVersion
        Dim strValueName As String = "TrialDays"
        Dim strValue As String
        Dim strErrInfo As String = ""

        ' RegValue converts the Long constant to RegistryHive and picks the matching root; ErrInfo
        ' receives the reason on failure but is not consulted here.
        strValue = RegValue(lintHive, strKey, strValueName, strErrInfo)

        If IsNumeric(strValue) Then
            Return CLng(strValue)
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Array.IndexOf returns one less than the lower bound when nothing matches, so the test holds
    ''' for arrays that are not zero-based. Matching uses Equals, which for strings is exact and
    ''' case-sensitive; a non-array, including Nothing, never matches.
    ''' </summary>
    Private Function IsIn(ByRef ArrayObject As Object, ByRef ElementObject As Object) As Boolean
        ' -----------------------------------------------------
        ' This method tests to see if the element object is 
        ' in the array object.
        ' -----------------------------------------------------
        Dim lngIndexOf As Long

        If IsArray(ArrayObject) = False Then
            ' The array object is not an array.
            IsIn = False
        Else
            lngIndexOf = Array.IndexOf(ArrayObject, ElementObject)
            If lngIndexOf = LBound(ArrayObject) - 1 Then
                ' The element object does not exist in the array.
                IsIn = False
            Else
                ' The element object exists in the array.
                IsIn = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Counts from the bounds, so 0 to 2 gives 3; Nothing or a non-array gives 0. Only the first
    ''' dimension is measured.
    ''' </summary>
    Private Function Get1DArrayCount(ByRef ArrayObject As Object) As Integer
        ' -----------------------------------------------------
        ' This method returns the number of elements in an
        ' array object.
        ' -----------------------------------------------------
        If IsArray(ArrayObject) = False Then
            Get1DArrayCount = 0
        Else
            Get1DArrayCount = UBound(ArrayObject) - LBound(ArrayObject) + 1
        End If
    End Function

    ''' <summary>
    ''' Adds or replaces a variable by name; an existing entry is removed first because
    ''' Dictionary.Add throws on a duplicate key. Keys compare case-sensitively, so Name and NAME
    ''' are two variables. The value reaches the library at the next Specifics read or licence call.
    ''' </summary>
    Public Sub AddSessionVariable(ByVal Name As String, ByVal Value As String, ByVal IncludeInSystemVariables As Boolean)
        Dim lobjSessionVariable As New SessionVariable(Name, Value, IncludeInSystemVariables)
        If mclnSessionVariables Is Nothing Then
            mclnSessionVariables = New Generic.Dictionary(Of String, ISessionVariable)
        End If
        Dim lobjExisting As SessionVariable = Nothing
        If mclnSessionVariables.TryGetValue(Name, lobjExisting) Then mclnSessionVariables.Remove(Name)
        mclnSessionVariables.Add(Name, lobjSessionVariable)
        lobjSessionVariable = Nothing
    End Sub

    Public ReadOnly Property SessionVariables() As Generic.Dictionary(Of String, ISessionVariable) Implements ISDKIntegrator.SessionVariables
        Get
            Return mclnSessionVariables
        End Get
    End Property

    ''' <summary>
    ''' Unlike the load path, this assigns the dictionary even when it is Nothing, and does nothing
    ''' before a library is loaded.
    ''' </summary>
    Private Sub SetSessionVariablesOnIntegrationComponent()
        If objLicensor IsNot Nothing Then objLicensor.SessionVariables = mclnSessionVariables
    End Sub

    ''' <summary>
    ''' Prefers the processor identifier and falls back to the computer name if that throws; only
    ''' when both fail does the second exception escape.
    ''' </summary>
    Public ReadOnly Property MachineKey() As String Implements ISDKIntegrator.MachineKey
        Get
            Try
                Return MachineIdentifier.GetProcessorID
            Catch ex As System.Exception
                Try
                    Return My.Computer.Name
                Catch exComputerName As Exception
                    Throw exComputerName
                End Try
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Without a loaded assembly the getter ends with no Return and so yields False; otherwise it
    ''' checks for evdavia.svd in Repository.Path.
    ''' </summary>
    Public ReadOnly Property MetaDataExists() As Boolean Implements ISDKIntegrator.MetaDataExists
        Get
            If objLicensorAssembly IsNot Nothing Then
                Return System.IO.File.Exists(Me.Specifics.Repository.Path & "\evdavia.svd")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Asks the launcher only when the repository file exists, so a missing repository counts as
    ''' security off.
    ''' </summary>
    Public ReadOnly Property IsSecurityOn() As Boolean Implements ISDKIntegrator.IsSecurityOn
        Get
            If Me.MetaDataExists Then
                Return Me.Launcher.IsSecurityOn
            Else
                Return False
            End If
        End Get
    End Property

    Private mobjDebugSettings As Debug
    ''' <summary>
    ''' Same object as DebugSettings1, cast from the interface back to Debug; it is created once in
    ''' the constructor.
    ''' </summary>
    Public ReadOnly Property DebugSettings() As Debug
        Get
            Return CType(DebugSettings1, Debug)
        End Get
    End Property


    Public ReadOnly Property DebugSettings1() As IDebugSettings Implements ISDKIntegrator.DebugSettings
        Get
            Return mobjDebugSettings
        End Get
    End Property

    ''' <summary>
    ''' The enabled flag is read on every access, but the image and colour are taken only when the
    ''' splash is first built. A disabled splash returns Nothing even if one was built earlier.
    ''' </summary>
    Public ReadOnly Property SplashScreen() As ISplashScreen Implements ISDKIntegrator.SplashScreen
        Get
            If Me.Specifics.WhiteLabelling.SplashScreenEnabled Then
                If mobjSplash Is Nothing Then
                    mobjSplash = New SplashScreen(Me.Specifics.WhiteLabelling.SplashScreenImage, Me.Specifics.WhiteLabelling.SplashScreenStatusForeColor)
                End If
                Return mobjSplash
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get a registry value
    ''' </summary>
    ''' <param name="Hive">registry hive to open</param>
    ''' <param name="Key">name of key within hive</param>
    ''' <param name="ValueName">name of the value to retrieve within the key</param>
    ''' <param name="ErrInfo">If the value cannot be retrieved the reason why.</param>
    ''' <returns>The value requested or an empty string if unable to retrieve it.</returns>
    ''' <remarks></remarks>
    Private Function RegValue(ByVal Hive As Microsoft.Win32.RegistryHive, _
        ByVal Key As String, _
        ByVal ValueName As String, _
        Optional ByRef ErrInfo As String = "") As String

        ' Opens the named subkey under the chosen hive and returns its value converted to String.
        ' A missing key or value leaves the result Nothing, which compares equal to "" in VB. A
        ' hive not listed leaves lobjHive Nothing, and the resulting exception is caught with its
        ' message placed in ErrInfo.
        Dim lobjHive As Microsoft.Win32.RegistryKey
        Dim lstrRetVal As String
        Dim lobjKey As Microsoft.Win32.RegistryKey

        '   Go to the specified hive
        Select Case Hive
            Case Microsoft.Win32.RegistryHive.ClassesRoot
                lobjHive = Microsoft.Win32.Registry.ClassesRoot
            Case Microsoft.Win32.RegistryHive.CurrentConfig
                lobjHive = Microsoft.Win32.Registry.CurrentConfig
            Case Microsoft.Win32.RegistryHive.CurrentUser
                lobjHive = Microsoft.Win32.Registry.CurrentUser
            Case Microsoft.Win32.RegistryHive.DynData
                lobjHive = Microsoft.Win32.Registry.DynData
            Case Microsoft.Win32.RegistryHive.LocalMachine
                lobjHive = Microsoft.Win32.Registry.LocalMachine
            Case Microsoft.Win32.RegistryHive.PerformanceData
                lobjHive = Microsoft.Win32.Registry.PerformanceData
            Case Microsoft.Win32.RegistryHive.Users
                lobjHive = Microsoft.Win32.Registry.Users
        End Select

        Try
            '   Go to the specified key
            lobjKey = lobjHive.OpenSubKey(Key)
            '   If the specified value name is in the given key ...
            If Not lobjKey Is Nothing Then

                ' get the value from the key

                lstrRetVal = lobjKey.GetValue(ValueName)

            End If


        Catch ex As Exception
            ErrInfo = ex.Message
        Finally
            ' Runs after success or failure: ErrInfo gets a generic message only when no exception
            ' filled it and the value came back empty.
            If ErrInfo = "" And lstrRetVal = "" Then
                ErrInfo = "No value found for requested registry key"
            End If
        End Try

        Return lstrRetVal


    End Function

    ''' <summary>
    ''' An ODBC string that AppPath returns for the repository folder takes priority over the Jet
    ''' string below; _SyncUsers recognises that case by its Driver= prefix.
    ''' </summary>
    Private Function _ConnectionString() As String
        Dim lstrConnectionString As String
        If AppPath.RepositoryODBCConnectionString(Me.Specifics.Repository.Path) IsNot Nothing Then Return AppPath.RepositoryODBCConnectionString(Me.Specifics.Repository.Path)
        ' The repository file evdavia.svd is opened from Repository.Path through the Jet OLEDB
        ' provider, so a library must be loaded first.
        lstrConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Me.Specifics.Repository.Path & "\evdavia.svd;Jet OLEDB:Database Password=@@SVD_PASSWORD@@;"
        lstrConnectionString = lstrConnectionString.Replace("@@SVD_PASSWORD@@", "YOUR_SVD_PASSWORD")
        Return lstrConnectionString
    End Function

    ''' <summary>
    ''' Errors
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessagesResourceOverriders() As Object
        Get
            ' These three properties return the String(,) built by GetResourceOverriders, typed as
            ' Object, one per overrider group.
            Return GetResourceOverriders("ERRORS")
        End Get
    End Property
    ''' <summary>
    ''' Labels
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property LabelResourceOverriders() As Object
        Get
            Return GetResourceOverriders("LABELS")
        End Get
    End Property
    ''' <summary>
    ''' Prompts
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property PromptResourceOverriders() As Object
        Get
            Return GetResourceOverriders("PROMPTS")
        End Get
    End Property
    ''' <summary>
    ''' Should we use the Resource overriders
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property UseResourceOverriders() As Boolean
        Get
            ' Read from the library on each access; GetResourceOverriders consults it before
            ' anything else.
            Return Me.Specifics.WhiteLabelling.UseResourceOverriders()
        End Get
    End Property
    ''' <summary>
    ''' Get the specified collection of resource overriders
    ''' </summary>
    ''' <param name="Type">_LABELS or ERRORS</param>
    ''' <returns>an array that can be assigned to a variable containing the resource overriders or an array containing an element with an empty string if resource overriders are not used</returns>
    ''' <remarks></remarks>
    Private Function GetResourceOverriders(ByVal Type As String) As String(,)
        ' -----------------------------------------------------
        ' This method returns the requested resource overriders
        ' -----------------------------------------------------
        Dim lobjResourceOverrider As ResourceOverrider

        ' Builds a 2-by-N array: row 0 holds resource keys and row 1 the matching strings, one
        ' column per overrider in collection order, so two overriders fill columns 0 and 1. When
        ' overriders are off, or the chosen collection is Nothing, a single column of empty
        ' strings is returned. An unknown Type throws only when overriders are on.
        Dim lstrEmptyArray(1, 0) As String
        Dim lstrRetArray(1, 0) As String
        Dim intLength As Integer
        Dim lcolResourceOverride As ResourceOverrideCollection = Nothing

        lstrEmptyArray(0, 0) = ""
        lstrEmptyArray(1, 0) = ""

        If UseResourceOverriders = True Then

            If Type = "LABELS" Then
                lcolResourceOverride = Me.Specifics.WhiteLabelling.LabelResourceOverriders
            ElseIf Type = "ERRORS" Then
                lcolResourceOverride = Me.Specifics.WhiteLabelling.ErrorMessagesResourceOverriders
            ElseIf Type = "PROMPTS" Then
                lcolResourceOverride = Me.Specifics.WhiteLabelling.PromptResourceOverriders
            Else
                Throw New Exception(String.Format("Invalid Resource Overrider requested : {0}", Type))
            End If


            If Not lcolResourceOverride Is Nothing Then
                If lcolResourceOverride.Count > 0 Then
                    ' Sizes the second dimension to Count so that each overrider gets one column.
                    ReDim lstrRetArray(1, lcolResourceOverride.Count - 1)
                    intLength = 0
                    For Each lobjResourceOverrider In lcolResourceOverride
                        lstrRetArray(0, intLength) = lobjResourceOverrider.ResourceKey
                        lstrRetArray(1, intLength) = lobjResourceOverrider.ResourceString
                        intLength = intLength + 1
                    Next
                End If
            End If
        End If

        ' A non-Nothing but empty collection skips the fill and returns lstrRetArray at its
        ' original single column, whose elements are Nothing rather than empty strings.
        If lcolResourceOverride Is Nothing Then
            Return lstrEmptyArray
        Else
            Return lstrRetArray
        End If

    End Function


#End Region

End Class
