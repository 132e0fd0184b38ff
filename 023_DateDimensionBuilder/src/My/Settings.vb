Namespace My

    ''' <summary>
    ''' The user's start month and year of the financial year, which the from-date starts from.
    ''' </summary>
    Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Friend Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("January")>
        Public Property StartMonth As String
            Get
                Return CType(Me("StartMonth"), String)
            End Get
            Set(ByVal value As String)
                Me("StartMonth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("2010")>
        Public Property StartYear As Integer
            Get
                Return CType(Me("StartYear"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("StartYear") = value
            End Set
        End Property
    End Class

    <HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
