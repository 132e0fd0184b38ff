''' <summary>
''' Copies engine options from the Config section of an INI-style file into GSesh session settings,
''' or resets those settings to fixed defaults. The fallbacks given to MapEmpty match the values the
''' defaults routine assigns.
''' </summary>
Module modConfig
    Public Sub SetEngineConfigOptions(Path As String)

        ' A missing file returns without touching GSesh, so any earlier values, such as those from
        ' SetEngineConfigOptionDefaults, stay in force.
        If Not DoesFileExist(Path, False) Then Exit Sub

        Dim MyProf As CControl
        MyProf = New CControl
        MyProf.ININame = Path

        GSesh("DisableAddConnections") = CBool(MapEmpty(MyProf("DisableAddConnections", "Config"), False))
        GSesh("DisableViewConnectionProps") = CBool(MapEmpty(MyProf("DisableViewConnectionProps", "Config"), False))
        GSesh("MaxCubeDimensions") = CInt(MapEmpty(MyProf("MaxCubeDimensions", "Config"), -1))

        GSesh("HideReportRepositoryPath") = CBool(MapEmpty(MyProf("HideReportRepositoryPath", "Config"), False))
        GSesh("HideTemplateStorageLocation") = CBool(MapEmpty(MyProf("HideTemplateStorageLocation", "Config"), False))

        MyProf = Nothing

    End Sub

    Public Sub SetEngineConfigOptionDefaults()
        GSesh("DisableAddConnections") = False
        GSesh("DisableViewConnectionProps") = False
        GSesh("MaxCubeDimensions") = -1

        GSesh("HideReportRepositoryPath") = False
        GSesh("HideTemplateStorageLocation") = False
    End Sub
End Module
