Option Strict Off
Option Explicit On


Imports ADODB
Imports PLLIB.modMain
Imports PLLIB.modCommonExtensionsIII
Imports PLLIB.modCommonExtensionsII
Imports PLLIB.modCommonExtensions
Imports PLLIB.modQueryDBIII
Imports System.IO.File
Imports PLLIB.modPLGUI
Imports PLLIB.modBaseCache
Imports PLLIB.basePasteInto
Imports PLLIB.modExcel

Imports BICore.modMain
Imports PLLIB.modCommonExtensionsIV
Imports ObvoLor
Imports PLLIB
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

'//////////////////
' Class: CXLentRoot
'//////////////////
Partial Public Class CXLentRoot
	Implements IBrowsable, IAddChildren, IEditable, IDisplay, ICustomMethods, IPasteInto, IMessageBoard, IPermissionCheck, ISnapChooseIcon, ISignalUI, IDescribable

	Public Delegate Sub ProcessItemsEventEventHandler()

	Private Enum eIntAccessTypes As Integer
		eDirect = 1
		eProxy = 2
		eDefault = 3
	End Enum

	Public Enum eOutputMode As Integer
		eExcel = 1
		eListView = 2
		eExcelSQLDebug = 3
		eListViewSQLDebug = 4
		eETLNormalMode = 5
		eETLDebugMode = 6
	End Enum

	Private Sub AssertRealCompany(ByVal CompanyName As String)
		If IsIn(New Object() {UCase("Demonstration"), UCase("EXPRESS"), UCase("TRIAL")}, UCase(CompanyName)) Then
			GLOB.AXLentAdmin.Errors("NOT_A_REAL_COMPANY").RaiseMe(CompanyName)
		End If
	End Sub

#Region "User Prompting"

	Public Sub DateDimTool()
		Dim ConnectionID As Integer
		If modSolutionAutoConnect.ISEvolutionBICProduct Then
			ConnectionID = GetConnectionID("Pastel Evolution (Auto Connect)")
		Else
			ConnectionID = -1
		End If
		LaunchDateDimTool(ConnectionID, "")
	End Sub

	Public Sub SchedulerTool()
		LaunchSchedulerTool()
	End Sub

	Public Sub ConfigureDCSAddress()
		Dim o, SelObjects As Object
		Dim oSelFrom As IBrowsable
		Dim iLoopCount As Short
		Dim bCancelled As Boolean
		Dim iSelectMode, DefaultLaunchMode As Short
		Dim vMsg As String
		Dim vTitle, vDefault As String
		Dim frm As System.Windows.Forms.Form

		iSelectMode = modPLGUI.enumSelectMode.eLookupCombo
		vMsg = GLL("PROMPT_WEBSITE_ADDRESS")
		vTitle = "DCS"
		vDefault = GSesh("SAAS_SITE_URL")
		bCancelled = False
		o = Nothing

		frm = Nothing
		SelObjects = Nothing
		oSelFrom = Nothing

		SelObjects = UserSelectMultiple(oSelFrom, bCancelled, iSelectMode, vMsg, Nothing, Nothing, frm, 0, CStr(GSesh("SAAS_SITE_URL")), Nothing, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)

		If IsArray(SelObjects) Then
			SelObjects = SelObjects(0)
			'the Selection of Filter is a Conditional Element, so the Items returned are Objects
			GAPP.SaveSetting("SiteURL", CStr(SelObjects), "SAAS")

			GSesh("SAAS_SITE_URL") = CStr(SelObjects)
		Else
		End If

	End Sub
	Public Sub ManageReportScope()

		Dim SAAS As Boolean
		Dim sCmd, sConn As String

		modDotNetAddOns.AssertDotNet2OrGreaterInstalled()

		If RunningInIDE() Then
			sCmd = WrapPath("C:\SourceSafe\ALScopeManager\bin\Release") & "ALScopeManager.exe"
		Else
			sCmd = WrapPath(My.Application.Info.DirectoryPath) & "SC\ALScopeManager.exe"

		End If
		DoesFileExist(sCmd, True)

		If modSolutionAutoConnect.IsBICore() Then

			sConn = """-REPOS=" & modIxsaNixAdmin.SVDConn("") & """" & " " & """-CULTURE=" & GSesh("@LANGCODE@") & """"

		Else
			sConn = modIxsaNixAdmin.SVDConn("")

		End If

		Shell("""" & sCmd & """" & " " & sConn, AppWinStyle.NormalFocus)

	End Sub

	Public Sub ClearTenantConnectionCache()
		PurgetenantConnectionCache(-1)
	End Sub

	Public Sub ChangePassword()
		Dim vMsg, sNewPass, vDefault As String

		vMsg = GLL("PROMPT_NEW_PASSWORD")
		vDefault = ""
		sNewPass = UserInputBox(vMsg, vDefault)
		If sNewPass > "" Then
			ChangeLogonPassword(CInt(GSesh("LoginID")), sNewPass)
		End If

	End Sub

	Private Sub ChangeLogonPassword(ByVal LogonID As Integer, ByVal NewPassword As String)
		Dim sSQL As String

		NewPassword = CleanVarSQL(NewPassword)
		sSQL = "UPDATE [accesor] SET pswd = '" & NewPassword & "' WHERE id = " & LogonID
		GData.ExecTransaction((sSQL))

	End Sub

	Public Sub LaunchDirectQuery()
		LaunchDirectQueryModule()
	End Sub

	Public Sub LaunchRQManager()
		LaunchRQManagerModule()
	End Sub

	Public Sub SwitchToEnglish()
		Dim F As System.Windows.Forms.Form

		GSesh("@LANGCODE@") = "en"
		GResourceManager = Nothing
		GResourceManager = New CStringResfactory
		GResourceManager.LangaugeCode = "en"

		'Swap out for another language pack
		GLOB = Nothing
		GLOB = New CGlobals

		'refresh IxsaNix Admin so the language Change shows
		For Each F In My.Application.OpenForms
			If TypeOf F Is frmIxsaNixAdmin Then
				With CType(F, frmIxsaNixAdmin)
					goIxsaNixFactory.GetIxsaNixBrowser(.RootNode, .Mode, 2, -1, -1, "", "", False, -1, False)?.Show()
				End With
				Exit For
			End If
		Next

		For Each F In My.Application.OpenForms

			If TypeOf F Is frmIxsaNixAdmin Then
				F.Hide()
				F.Close()
				F = Nothing
				Exit For
			End If
		Next


	End Sub

	Public Sub LaunchSecurityManager()
		If GIntegrator IsNot Nothing Then
			GIntegrator.LaunchSecurityManager()
		End If
	End Sub

	Private Function ShowSecurityManager() As Boolean
		Return False

	End Function

	Public Sub LaunchTenantViewer()
		If modSolutionAutoConnect.IsBICore() Then
			GIntegrator.LaunchTenantViewer()
		ElseIf modSolutionAutoConnect.IsAllarixBI() Then
			Dim sCmd As String
			If RunningInIDE() Then
				sCmd = WrapPath("C:\SourceSafe\GarbeFen\bin\Release") & "GarbeFen.exe"
			Else
				sCmd = WrapPath(My.Application.Info.DirectoryPath) & "TV\GarbeFen.exe"
			End If
			If Not modSolutionAutoConnect.IsAllarixBI Then


				Shell("""" & sCmd & """", AppWinStyle.NormalFocus)

			Else
				'Get the Conn String from GIntegrator Script and Append 
				Shell("""" & sCmd & """" & " " & GSesh("Conn"), AppWinStyle.NormalFocus)


			End If
		End If
	End Sub

#End Region

End Class
