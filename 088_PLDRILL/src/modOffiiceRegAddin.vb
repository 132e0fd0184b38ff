' Writes and removes the per-machine registry entry that lets Excel find and load the
' PLDRILL.Connect add-in. RegisterAll and UnregisterAll are the entry points, and they only target
' Excel.
Imports Microsoft.Win32

Module modOffiiceRegAddin

#Region " Windows API "

	Const HKEY_CURRENT_USER As Integer = &H80000001
	Const HKEY_CLASSES_ROOT As Integer = &H80000000
	Const HKEY_LOCAL_MACHINE As Integer = &H80000002
	Const HKEY_USERS As Integer = &H80000003

	Const KEY_ALL_ACCESS As Integer = &H1F0037
	Const REG_CREATED_NEW_KEY As Integer = &H1

	Const REG_SZ As Short = 1
	Const REG_DWORD As Short = 4

#End Region

#Region " Registry Replacement Constants "

	Const PROGID As String = "PLDRILL.Connect"
	Const DESCRIPTION As String = "Drill Down Add-In"
	Const LOADBEHAVIOR As Integer = 3
	Const SAFEFORCOMMANDLINE As Integer = 0

#End Region

	Public Sub RegisterAll()
		RegisterOfficeAddin("Excel")
	End Sub

	Public Sub UnregisterAll()
		UnRegisterOfficeAddin("Excel")
	End Sub

	Public Sub RegisterOfficeAddin(ByRef sTargetApp As String)
		Dim regKey As String = "Software\Microsoft\Office\" + sTargetApp + "\Addins\" + PROGID
		' The key lives under HKEY_LOCAL_MACHINE, so writing it needs rights to that hive;
		' CreateSubKey opens the key if it already exists rather than failing.
		Using sampleKey As RegistryKey = My.Computer.Registry.LocalMachine.CreateSubKey(regKey, True)

		If sampleKey IsNot Nothing Then
			'Set values if keys were "just created"
			If sampleKey.GetValueNames().Length = 0 Then
				sampleKey.SetValue("FriendlyName", PROGID)
				sampleKey.SetValue("Description", DESCRIPTION)
				sampleKey.SetValue("LoadBehavior", LOADBEHAVIOR)
				sampleKey.SetValue("CommandLineSafe", 0)
			End If

			'Make sure everything is updated
			sampleKey.Flush()
		End If
		End Using

	End Sub

	Public Sub UnRegisterOfficeAddin(ByRef sTargetApp As String)

		Dim regKey As String = "Software\Microsoft\Office\" + sTargetApp + "\Addins\" + PROGID

		' Passing False means no exception is raised when the key is already absent.
		My.Computer.Registry.LocalMachine.DeleteSubKey(regKey, False)

	End Sub

End Module
