Namespace My

    ''' <summary>
    ''' The report sort the user chose is kept per user; the rest are the program's settings.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ReportSortField() As Integer
            Get
                Return CType(Me("ReportSortField"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ReportSortField") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ReportSortDesc() As Integer
            Get
                Return CType(Me("ReportSortDesc"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ReportSortDesc") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public ReadOnly Property ShowChangePassword() As Boolean
            Get
                Return CType(Me("ShowChangePassword"), Boolean)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public ReadOnly Property ShowManagerUsers() As Boolean
            Get
                Return CType(Me("ShowManagerUsers"), Boolean)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property DisplayName_Engine() As String
            Get
                Return CType(Me("DisplayName_Engine"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property DisplayName_RequestServer() As String
            Get
                Return CType(Me("DisplayName_RequestServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property DisplayName_WebReporting() As String
            Get
                Return CType(Me("DisplayName_WebReporting"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property DisplayName_SecurityManager() As String
            Get
                Return CType(Me("DisplayName_SecurityManager"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property INI_FileName_Engine() As String
            Get
                Return CType(Me("INI_FileName_Engine"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property INI_FileName_RequestServer() As String
            Get
                Return CType(Me("INI_FileName_RequestServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property INI_FileName_WebReporting() As String
            Get
                Return CType(Me("INI_FileName_WebReporting"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property INI_FileName_SecurityManager() As String
            Get
                Return CType(Me("INI_FileName_SecurityManager"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property COMName_Engine() As String
            Get
                Return CType(Me("COMName_Engine"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall")>
        Public ReadOnly Property InstalledApplicationsRegistryKeyLocation() As String
            Get
                Return CType(Me("InstalledApplicationsRegistryKeyLocation"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.EldaTra.My.MySettings
            Get
                Return Global.EldaTra.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
