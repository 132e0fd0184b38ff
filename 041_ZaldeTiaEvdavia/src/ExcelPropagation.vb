Imports Microsoft.Win32

''' <summary>
''' Office copies the keys under HKLM\SOFTWARE\Microsoft\Office\[version]\User Settings\[name]\Create
''' into each user's HKCU when Excel starts, and deletes those under ...\Delete, whenever the Count
''' value there is new. This puts the machine-wide registration of the Excel generator add-in
''' (HKLM\Software\Microsoft\Office\Excel\Addins\SIGenerator) there, or takes it out again.
''' </summary>
Friend Module ExcelPropagation

    Private Const ADDIN_NAME As String = "SIGenerator"
    Private Const ADDIN_KEY As String = "Software\Microsoft\Office\Excel\Addins\" & ADDIN_NAME
    Private ReadOnly OfficeVersions As String() = {"14.0", "15.0", "16.0"}

    Public Sub InstallExcelPropagationEntries()
        Dim addIn As RegistryKey = Registry.LocalMachine.OpenSubKey(ADDIN_KEY)
        If addIn Is Nothing Then Throw New Exception("The Excel add-in " & ADDIN_NAME & " is not registered on this machine")
        For Each strVersion As String In OfficeVersions
            Dim userSettings As RegistryKey = Registry.LocalMachine.CreateSubKey(UserSettingsKey(strVersion))
            userSettings.DeleteSubKeyTree("Delete", False)
            Dim target As RegistryKey = userSettings.CreateSubKey("Create\" & ADDIN_KEY)
            For Each strName As String In addIn.GetValueNames
                target.SetValue(strName, addIn.GetValue(strName), addIn.GetValueKind(strName))
            Next
            target.Close()
            userSettings.SetValue("Count", NextCount(userSettings), RegistryValueKind.DWord)
            userSettings.Close()
        Next
        addIn.Close()
    End Sub

    Public Sub RemoveExcelPropagationEntries()
        For Each strVersion As String In OfficeVersions
            Dim userSettings As RegistryKey = Registry.LocalMachine.CreateSubKey(UserSettingsKey(strVersion))
            userSettings.DeleteSubKeyTree("Create", False)
            userSettings.CreateSubKey("Delete\" & ADDIN_KEY).Close()
            userSettings.SetValue("Count", NextCount(userSettings), RegistryValueKind.DWord)
            userSettings.Close()
        Next
    End Sub

    Private Function UserSettingsKey(ByVal Version As String) As String
        Return "SOFTWARE\Microsoft\Office\" & Version & "\User Settings\" & ADDIN_NAME
    End Function

    Private Function NextCount(ByVal UserSettings As RegistryKey) As Integer
        Return CInt(UserSettings.GetValue("Count", 0)) + 1
    End Function

End Module
