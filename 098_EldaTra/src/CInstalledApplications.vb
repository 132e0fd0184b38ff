Imports Microsoft.Win32
''' <summary>
''' Parallel lists: entry i of gListApplications and entry i of gListDetails describe the same
''' install, so both are always appended together and looked up by the same index.
''' </summary>
Public Class CInstalledApplications
#Region "Constants"
    ''' <summary>
    ''' The same section holds both the Path value and the Conn value.
    ''' </summary>
    Private Const Const_INISectionName As String = "Publisher"
    Private Const Const_INIConnSettingName As String = "Conn"
#End Region
#Region "Enumerations"
    ''' <summary>
    ''' Specifies the application names to search for
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum eInstallations As Integer
        Engine = 1
        RequestServer = 2
        WebReporting = 3
        SecurityManager = 4
    End Enum


    ''' <summary>
    ''' Specifies each column of the Details grid and array
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum eDetails As Integer
        DisplayName = 0
        DisplayVersion = 1
        InstallLocation = 2
        IniFileName = 3
    End Enum
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Collection of Application Ids that are loaded
    ''' </summary>
    ''' <remarks></remarks>
    Private gListApplications As List(Of Integer) = New List(Of Integer)

    ''' <summary>
    ''' Collection of Application Detail arrays
    ''' </summary>
    ''' <remarks></remarks>
    Private gListDetails As List(Of ArrayList) = New List(Of ArrayList)
#End Region

#Region "Constructors"
    Public Sub New()
        LoadInstalledApplicationsByName()
    End Sub
#End Region

#Region "Private Methods"
    Private Sub GetAndAddApplication(ByVal KeyName As String, ByVal ApplicationEnumId As eInstallations)
        ''gets the application details from the registry and then adds to list if found.
        Dim Details As ArrayList

        'get application details array from regisrtry
        Details = GetKeyDetailsArray(KeyName)

        If Not IsNothing(Details) Then
            'add application id
            gListApplications.Add(ApplicationEnumId)

            'add application detail array
            gListDetails.Add(Details)
        End If

    End Sub

    Private Function GetKeyDetailsArray(ByVal KeyName As String) As ArrayList
        ''gets application details from registry and rturns details as array.
        Dim Details As ArrayList = New ArrayList
        Dim Key As RegistryKey

        ' If the subkey does not exist, OpenSubKey returns Nothing and the first GetValue throws.
        ' Details then stays empty and Nothing is returned.
        Try
            'open sub key of applications registry area
            Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(My.Settings.InstalledApplicationsRegistryKeyLocation & "\" & KeyName)

            'get display name value
            Details.Add(Key.GetValue("DisplayName"))

            'get display version value
            Details.Add(Key.GetValue("DisplayVersion"))

            'get install location value
            Details.Add(Key.GetValue("InstallLocation"))

            'close and destroy key object
            Key.Close()
            Key = Nothing

        Catch ex As Exception
            'do not display error to user, just ignore application
        End Try

        ' A key without a DisplayName is treated as not installed.
        If Details.Count > 0 AndAlso Not String.IsNullOrEmpty(Details.Item(0)) Then
            'return ArrayList
            Return Details

        Else
            'return nothing
            Return Nothing
        End If

    End Function

    Private Sub LoadInstalledApplicationsByLooping()
        ''loops over every sub key of the registry key location and if the key is an app that this tool can build config for, it is added to the list.

        Dim Key As RegistryKey
        Dim Keys As String()
        Dim lngCount As Integer
        Dim ApplicationName As String
        Dim ApplicationId As Integer

        'open main applications registry area
        Key = Registry.LocalMachine.OpenSubKey(My.Settings.InstalledApplicationsRegistryKeyLocation)

        'get sub keys array
        Keys = Key.GetSubKeyNames

        'loop over sub keys
        For lngCount = 0 To Keys.Length - 1
            'open sub key
            With Key.OpenSubKey(Keys(lngCount), False) 'false indicates read only

                'get display name value
                ApplicationName = .GetValue("DisplayName")

                'chek if sub key is one that we want to handle
                If NameInApplicationList(ApplicationName, ApplicationId) Then
                    ' An empty file name is passed, so AddApplication reads its Conn value from
                    ' InstallLocation alone.
                    AddApplication(ApplicationId, ApplicationName, .GetValue("DisplayVersion"), .GetValue("InstallLocation"), "")
                End If

            End With
        Next

    End Sub

    ''' <summary>
    ''' ApplicationId is only set when True is returned. The security manager is never matched here.
    ''' </summary>
    Private Function NameInApplicationList(ByVal Name As String, ByRef ApplicationId As eInstallations) As Boolean
        'checks if the registry DisplayName is an application that we are to handle
        Select Case Name
            Case My.Settings.DisplayName_Engine
                ApplicationId = eInstallations.Engine
                Return True

            Case My.Settings.DisplayName_RequestServer
                ApplicationId = eInstallations.RequestServer
                Return True

            Case My.Settings.DisplayName_WebReporting
                ApplicationId = eInstallations.WebReporting
                Return True

            Case Else
                Return False
        End Select
    End Function

    Private Sub LoadInstalledApplicationsByName()
        ''searches for expected log files names and loads the details from there

        Dim FileName As String
        Dim oCOM As Object

        ' If CreateObject fails because the engine is not registered, the engine is simply left
        ' out of the lists.
        Try
            'create COM object for trax engine
            oCOM = CreateObject(My.Settings.COMName_Engine)


            'check if object created
            If Not IsNothing(oCOM) Then
                'add application details to lists
                AddApplication(eInstallations.Engine, My.Settings.DisplayName_Engine, "", oCOM.Path(), GetINIFileName(eInstallations.Engine))

                'release com object
                ReleaseCOMObject(oCOM)
            End If

        Catch ex As Exception
            'com object not registered, not installed or something else wrong with it...
            'just continue, better to allow to configure other installs than to exit app
            '...do not display an error
        End Try

        'check for request server install
        FileName = AppDomain.CurrentDomain.BaseDirectory() & "RequestServer.ini"

        If System.IO.File.Exists(FileName) Then
            Dim sPath As String = New CINIFile(FileName).ReadValue("Path", Const_INISectionName, "")

            AddApplication(eInstallations.RequestServer, My.Settings.DisplayName_RequestServer, "", sPath, GetINIFileName(eInstallations.RequestServer))
        End If

        'check for web reporting install
        FileName = AppDomain.CurrentDomain.BaseDirectory() & "WebReporting.ini"

        If System.IO.File.Exists(FileName) Then
            Dim sPath As String = New CINIFile(FileName).ReadValue("Path", Const_INISectionName, "")

            AddApplication(eInstallations.WebReporting, My.Settings.DisplayName_WebReporting, "", sPath, GetINIFileName(eInstallations.WebReporting))
        End If

        'add security manager install
        AddApplication(eInstallations.SecurityManager, My.Settings.DisplayName_SecurityManager, "", GetApplicationLocation, GetINIFileName(eInstallations.SecurityManager))

    End Sub

    Public Sub ReleaseCOMObject(ByRef objCOM As Object)
        If Not objCOM Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
            ' FinalReleaseComObject drops the remaining reference count to zero, so the engine
            ' object is freed now rather than at finalization.
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCOM)
            objCOM = Nothing
            GC.Collect()
        End If
    End Sub

    Private Sub AddApplication(ByVal ApplicationId As eInstallations, ByVal DisplayName As String, ByVal DisplayVersion As String, ByVal InstallLocation As String, ByVal IniFileName As String)

        Dim Details As ArrayList
        Dim SVD As String

        'add application id
        gListApplications.Add(ApplicationId)

        'add application detail array
        Details = New ArrayList
        Details.Add(DisplayName)
        Details.Add(DisplayVersion)
        Details.Add(InstallLocation)

        'read SVD location from ini file
        SVD = ""
        Try
            ' InstallLocation and IniFileName are joined with no separator, so the location must
            ' end with a backslash. The base directory does; a Path value read from a settings
            ' file must too. If the read fails, the Conn value stays "".
            SVD = New CINIFile(InstallLocation & IniFileName).ReadValue(Const_INIConnSettingName, Const_INISectionName, "")
        Catch ex As Exception
            'can happen if file is not present
        Finally

        End Try
        ' The fourth slot, indexed by eDetails.IniFileName, holds this Conn value rather than a
        ' file name. GetSVDLocation and LoadListbox read it from there.
        Details.Add(SVD)

        gListDetails.Add(Details)

        'release objects
        Details = Nothing
    End Sub

#End Region

#Region "Public Methods"
    Public Sub LoadListbox(ByRef List As ListBox, Optional SQLMode As Boolean = False)
        ''loads a listbox from the list of installed applications

        Dim lngCount As Integer

        'clear list
        List.Items.Clear()

        'loop over items
        For lngCount = 0 To gListApplications.Count - 1
            'add item to list, include location
            List.Items.Add(gListDetails(lngCount)(eDetails.DisplayName) & " (" & IIf(SQLMode, "SQL SVD", gListDetails(lngCount)(eDetails.IniFileName)) & ")")
        Next

        List.Refresh()

    End Sub

    Public Function IsApplicationInstalled(ByVal AppId As eInstallations) As Boolean
        Return gListApplications.Contains(AppId)
    End Function

    Public Function GetSVDLocation(ByVal AppId As eInstallations) As String
        ' IndexOf returns the first match, so if an id were added twice, only its first entry
        ' would be used.
        Dim Index As Integer = gListApplications.IndexOf(AppId)

        If Index >= 0 Then
            Return gListDetails(Index)(eDetails.IniFileName)
        Else
            Return ""
        End If
    End Function

    Public Function GetApplicationLocation() As Object
        'returns security manager application path
        Return AppDomain.CurrentDomain.BaseDirectory()
    End Function

    Public Function GetApplicationLocation(ByVal AppId As eInstallations) As String
        Dim Index As Integer = gListApplications.IndexOf(AppId)

        If Index >= 0 Then
            Return gListDetails(Index)(eDetails.InstallLocation)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Only negative indexes return "". An index at or above the number of loaded applications
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetApplicationLocation(ByVal Index As Integer) As String
        If Index >= 0 Then
            Return gListDetails(Index)(eDetails.InstallLocation)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The enum value is returned as text, for example "2" for RequestServer.
    ''' </summary>
    Public Function GetApplicationId(ByVal Index As Integer) As String
        Return Me.gListApplications(Index)
    End Function

    Public Function GetINIFullPath(ByVal AppId As eInstallations) As String
        Dim Index As Integer = gListApplications.IndexOf(AppId)

        If Index >= 0 Then
            Return gListDetails(Index)(eDetails.InstallLocation) & GetINIFileName(AppId)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' An id outside the enumeration returns "".
    ''' </summary>
    Public Function GetINIFileName(ByVal AppId As eInstallations) As String
        Dim FileName As String = ""

        'get ini file name constant
        Select Case AppId
            Case eInstallations.Engine
                FileName = My.Settings.INI_FileName_Engine

            Case eInstallations.RequestServer
                FileName = My.Settings.INI_FileName_RequestServer

            Case eInstallations.WebReporting
                FileName = My.Settings.INI_FileName_WebReporting

            Case eInstallations.SecurityManager
                FileName = My.Settings.INI_FileName_SecurityManager

        End Select

        Return FileName
    End Function

    Public Function GetDisplayName(ByVal AppId As eInstallations) As String
        Dim DisplayName As String = ""

        'get display name constant
        Select Case AppId
            Case eInstallations.Engine
                DisplayName = My.Settings.DisplayName_Engine

            Case eInstallations.RequestServer
                DisplayName = My.Settings.DisplayName_RequestServer

            Case eInstallations.WebReporting
                DisplayName = My.Settings.DisplayName_WebReporting

            Case eInstallations.SecurityManager
                DisplayName = My.Settings.DisplayName_SecurityManager

        End Select

        Return DisplayName
    End Function
#End Region

End Class
