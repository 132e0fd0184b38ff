''' <summary>
''' Exposes the Evdavia SDK to COM callers, who set the path and connection properties and then read
''' report and folder collections or call the launch and user methods. Every access goes through a
''' chain of lazily built, cached objects: the COM bridge, then either the application and its first
''' repository, or the integrator and its launcher. Each step calls AssertReady before creating
''' anything. Collections are rebuilt on each read through GetVB6CollectionFromEvdaviaCollection,
''' while the repository and integrator are configured only when first built.
''' </summary>
Public Class SDK

    ''' <summary>
    ''' The application's first repository, cached and set up once by StubEvdaviaRepository with the
    ''' tenant code current at that moment.
    ''' </summary>
    Private objReporistory As Object

    Private mstrSDKAssemblyPath As String = ""

    Private objAppBridge As Object
    Private objApp As Object
    Private objIntegrator As Object
    Private objLauncher As Object

    ''' <summary>
    ''' Holds SessionVariable items queued by AddSessionVariable; it is Nothing until the first call
    ''' and is read only while the integrator is first built.
    ''' </summary>
    Private mclnSessionVariables As Collection

    Private mstrTenantCode As String = ""
    Private mstrSystemUser As String = ""
    Private mstrDatabaseServer As String = ""
    Private mstrDatabaseCatalog As String = ""
    Private mstrDatabaseUser As String = ""
    Private mstrDatabasePassword As String = ""

    ''' <summary>
    ''' Typed As Object; the setter converts the value with CStr and adds a trailing backslash, so
    ''' C:\SDK becomes C:\SDK\ while C:\SDK\ stays unchanged, letting later code append file names
    ''' directly.
    ''' </summary>
    Public Property SDKAssemblyPath() As Object
        Get
            SDKAssemblyPath = mstrSDKAssemblyPath
        End Get
        Set(strSDKAssemblyPath As Object)
            mstrSDKAssemblyPath = CStr(strSDKAssemblyPath)
            If mstrSDKAssemblyPath.Length > 0 Then
                If Not mstrSDKAssemblyPath.Substring(mstrSDKAssemblyPath.Length - 1, 1) = "\" Then
                    mstrSDKAssemblyPath &= "\"
                End If
            End If
        End Set
    End Property

    Public Property TenantCode() As String
        Get
            TenantCode = mstrTenantCode
        End Get
        Set(pstrTenantCode As String)
            mstrTenantCode = pstrTenantCode
        End Set
    End Property

    Public Property SystemUser() As String
        Get
            SystemUser = mstrSystemUser
        End Get
        Set(pstrSystemUser As String)
            mstrSystemUser = pstrSystemUser
        End Set
    End Property

    Public Property DatabaseServer() As String
        Get
            DatabaseServer = mstrDatabaseServer
        End Get
        Set(pstrDatabaseServer As String)
            mstrDatabaseServer = pstrDatabaseServer
        End Set
    End Property

    Public Property DatabaseCatalog() As String
        Get
            DatabaseCatalog = mstrDatabaseCatalog
        End Get
        Set(pstrDatabaseCatalog As String)
            mstrDatabaseCatalog = pstrDatabaseCatalog
        End Set
    End Property

    Public Property DatabaseUser() As String
        Get
            DatabaseUser = mstrDatabaseUser
        End Get
        Set(pstrDatabaseUser As String)
            mstrDatabaseUser = pstrDatabaseUser
        End Set
    End Property

    Public Property DatabasePassword() As String
        Get
            DatabasePassword = mstrDatabasePassword
        End Get
        Set(pstrDatabasePassword As String)
            mstrDatabasePassword = pstrDatabasePassword
        End Set
    End Property

    ''' <summary>
    ''' Each read fetches the repository's list again and wraps it anew, so the returned Collection
    ''' is a snapshot of that moment.
    ''' </summary>
    Public ReadOnly Property PublishedReports() As Collection
        Get

            With StubEvdaviaRepository()
                PublishedReports = GetVB6CollectionFromEvdaviaCollection(.PublishedReports, eEvdaviaObjectType.eReport, True)
            End With

        End Get
    End Property

    Public ReadOnly Property Reports() As Collection
        Get

            With StubEvdaviaRepository()
                Reports = GetVB6CollectionFromEvdaviaCollection(.Reports, eEvdaviaObjectType.eReport, True)
            End With

        End Get
    End Property

    Public ReadOnly Property Folders() As Collection
        Get

            With StubEvdaviaRepository()
                Folders = GetVB6CollectionFromEvdaviaCollection(.Folders, eEvdaviaObjectType.eFolder)
            End With

        End Get
    End Property

    ''' <summary>
    ''' Throws on the first unmet requirement, in this order: path set, path exists, Evdavia.NET.dll
    ''' present, then TenantCode, SystemUser and DatabaseCatalog. The database server, user and
    ''' password are not checked here.
    ''' </summary>
    Private Sub AssertReady()

        If mstrSDKAssemblyPath.Length <= 0 Then Throw New Exception("The path where the Evdavia.Integration.SDK components are located has not been specified.")
        If IO.Directory.Exists(mstrSDKAssemblyPath) Then
            If Not IO.File.Exists(mstrSDKAssemblyPath & "Evdavia.NET.dll") Then
                Throw New Exception(String.Format("The path specified {0} for the Evdavia.Integration.SDK components does not contain the file Evdavia.NET.dll.", mstrSDKAssemblyPath))
            End If
        Else
            Throw New Exception(String.Format("The path specified {0} for the Evdavia.Integration.SDK components does not exist.", mstrSDKAssemblyPath))
        End If
        If mstrTenantCode.Length <= 0 Then Throw New Exception("Please set the Property TenantCode before using the object.")
        If mstrSystemUser.Length <= 0 Then Throw New Exception("Please set the Property SystemUser before using the object.")
        If mstrDatabaseCatalog.Length <= 0 Then Throw New Exception("Please set the Property DatabaseCatalog before using the object.")

    End Sub

    ''' <summary>
    ''' Creates the COM bridge by ProgID on first use and reuses it afterwards; every other Stub
    ''' method reaches the SDK through it, directly or through another Stub method.
    ''' </summary>
    Private Function StubEvdaviaCOMBridge() As Object

        Call AssertReady()

        If objAppBridge Is Nothing Then
            objAppBridge = CreateObject("SI.NET4.COM.Bridge")
        End If
        StubEvdaviaCOMBridge = objAppBridge

    End Function

    Private Function StubEvdaviaApplication() As Object

        Call AssertReady()

        If objApp Is Nothing Then
            ' Loads the application class from Evdavia.NET.dll in the configured folder, the same
            ' file AssertReady checks for.
            objApp = StubEvdaviaCOMBridge().GetObject(mstrSDKAssemblyPath & "Evdavia.NET.dll", "Evdavia.Net.Application")
        End If
        StubEvdaviaApplication = objApp

    End Function

    Private Function StubEvdaviaRepository() As Object

        Call AssertReady()

        If objReporistory Is Nothing Then
            ' Only the repository at index 0 is used, and its user is set to system rather than to
            ' SystemUser.
            objReporistory = StubEvdaviaApplication().Repositories(0)
            objReporistory.User = "system"
            objReporistory.TenantCode = mstrTenantCode
        End If
        StubEvdaviaRepository = objReporistory

    End Function

    ''' <summary>
    ''' Builds the integrator once: it sets the user, tenant and database details, replays the
    ''' queued session variables, then loads the license integration library. These values must
    ''' therefore be set before the first Launch or CreateUser call; later changes do not reach the
    ''' cached integrator.
    ''' </summary>
    Private Function StubEvdaviaIntegrator() As Object

        Call AssertReady()

        Dim colnSessionVariable As SessionVariable
        Dim objDatabaseConnectionDetails As Object

        If objIntegrator Is Nothing Then
            objIntegrator = StubEvdaviaCOMBridge().GetObject(mstrSDKAssemblyPath & "Evdavia.NET.Integration.SDK.dll", "Evdavia.NET.Integration.SDK.Integrator")
            objIntegrator.SystemUser.User = mstrSystemUser
            objIntegrator.TenantCode = mstrTenantCode
            objDatabaseConnectionDetails = objIntegrator.DatabaseConnectionDetails
            objDatabaseConnectionDetails.Server = mstrDatabaseServer
            objDatabaseConnectionDetails.Catalog = mstrDatabaseCatalog
            objDatabaseConnectionDetails.UserName = mstrDatabaseUser
            objDatabaseConnectionDetails.Password = mstrDatabasePassword
            objDatabaseConnectionDetails = Nothing
            If Not mclnSessionVariables Is Nothing Then
                For Each colnSessionVariable In mclnSessionVariables
                    objIntegrator.AddSessionVariable(colnSessionVariable.Name, colnSessionVariable.Value, True)
                Next
            End If
            objIntegrator.LoadLicenseIntegrationLibrary()
        End If
        StubEvdaviaIntegrator = objIntegrator

    End Function

    Private Function StubEvdaviaLauncher() As Object

        Call AssertReady()

        If objLauncher Is Nothing Then
            ' The launcher comes from the integrator, so the first launch call also builds and
            ' configures the integrator.
            objLauncher = StubEvdaviaIntegrator().Launcher
        End If
        StubEvdaviaLauncher = objLauncher

    End Function

    ''' <summary>
    ''' Returns the Integer the SDK launcher gives back; the other Launch methods follow the same
    ''' pattern.
    ''' </summary>
    Public Function LaunchReportManager() As Integer

        LaunchReportManager = StubEvdaviaLauncher().LaunchReportManager

    End Function

    Public Function LaunchAdministratorTool() As Integer

        LaunchAdministratorTool = StubEvdaviaLauncher().LaunchAdministratorTool

    End Function

    Public Function LaunchSecurityManager() As Integer

        LaunchSecurityManager = StubEvdaviaLauncher().LaunchSecurityManager

    End Function

    Public Function LaunchLicenseManager() As Integer

        LaunchLicenseManager = StubEvdaviaLauncher().LaunchLicenseManager

    End Function

    Public Function LaunchOLAPManager() As Integer

        LaunchOLAPManager = StubEvdaviaLauncher().LaunchOLAPManager

    End Function

    Public Function LaunchViewer() As Integer

        LaunchViewer = StubEvdaviaLauncher().LaunchViewer

    End Function

    Public Function LaunchCommunity() As Integer

        LaunchCommunity = StubEvdaviaLauncher().LaunchCommunity

    End Function

    Public Function LaunchReport(Id As Long) As Integer

        LaunchReport = StubEvdaviaLauncher().LaunchReport(Id)

    End Function

    ''' <summary>
    ''' UserName holds one or more names separated by |; for example, ann|bob gives the list {ann,
    ''' bob}. With AdminUser True, the same list is also passed as admins; otherwise, the admin list
    ''' comes from splitting an empty string. All names share one Password and the current
    ''' TenantCode.
    ''' </summary>
    Public Sub CreateUser(UserName As Object, Password As String, AdminUser As Boolean)

        StubEvdaviaIntegrator().SyncUsers(Split(UserName, "|"), IIf(AdminUser, Split(UserName, "|"), Split("", "|")), Password, TenantCode)

    End Sub

    Public Sub AddSessionVariable(Name As String, Value As String)

        ' The collection is created lazily. Variables added after the integrator exists are stored
        ' but never sent, since the integrator is built only once.
        If mclnSessionVariables Is Nothing Then mclnSessionVariables = New Collection
        mclnSessionVariables.Add(New SessionVariable(Name, Value))

    End Sub

End Class
