Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Friend Class frmAboutIntegration
	Inherits System.Windows.Forms.Form

	Private Const READ_CONTROL As Integer = &H20000
	Private Const KEY_QUERY_VALUE As Integer = &H1
	Private Const KEY_SET_VALUE As Integer = &H2
	Private Const KEY_CREATE_SUB_KEY As Integer = &H4
	Private Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
	Private Const KEY_NOTIFY As Integer = &H10
	Private Const KEY_CREATE_LINK As Integer = &H20
	Private Const KEY_ALL_ACCESS As Double = &HF003F
	Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
	Private Const ERROR_SUCCESS As Short = 0
	Private Const REG_SZ As Short = 1 'Unicode nul terminated string
	Private Const REG_DWORD As Short = 4 '32-Bit number

	' Api Function Declaration
    Private Declare Function RegOpenKeyEx Lib "advapi32" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    Private Declare Function RegQueryValueEx Lib "advapi32" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegCloseKey Lib "advapi32" (ByVal hKey As Integer) As Integer

    'new sysinfo path, since alpha1 (Feb 98 Release)
    '*********************************************************
    Private Const gREGKEYSYSINFOLOC As String = "SOFTWARE\Microsoft\Shared Tools Location"
    Private Const gREGVALSYSINFOLOC As String = "MSINFO"

    'old path
    Private Const gREGKEYSYSINFO As String = "SOFTWARE\Microsoft\Shared Tools\MSINFO"
    Private Const gREGVALSYSINFO As String = "PATH"
    '*********************************************************

    Private Sub cmdSysInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSysInfo.Click
        StartSysInfo()

    End Sub

	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' cmdOK is both AcceptButton and CancelButton, so Enter and Esc also close the dialog.
		Me.Close()
	End Sub
	
	Private Sub frmAboutIntegration_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo 0
        Dim tmpImg As System.Drawing.Image

        Me.Text = "About " & GIntegrator.ProductName


        ' Build is skipped: the label gets Major, Minor and Revision, then the metadata version.
        lblVersion.Text = GLOB.AXLentAdmin.GetLabel("CORE_VERSION_INFO", New Object() {My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Revision, GetMetabaseVersion()})
        lblTitle.Text = GIntegrator.ProductName

		'
		txtIntegrationDetails.Top = RadPageViewHelper.GetContentAreaTop(tabDetails)
		txtIntegrationDetails.Left = RadPageViewHelper.GetContentAreaLeft(tabDetails)
		txtIntegrationDetails.Width = RadPageViewHelper.GetContentAreaWidth(tabDetails)
		txtIntegrationDetails.Height = RadPageViewHelper.GetContentAreaHeight(tabDetails)
		
		' This fills the text for the page selected at start (PARTNER), since the handler
		' otherwise runs only on a click.
		tabDetails_ClickEvent(tabDetails, New System.EventArgs())
		
		'-------------------------------------------
		' localize the tab labels
		'-------------------------------------------
		On Error Resume Next
		
		' Indexes 0 to 3 follow the order the pages are added in the designer.
		tabDetails.Pages(0).Text = GLOB.AXLentAdmin.GetLabel("TAB_DETAILS_INTEGRATION_PATRNER_LABEL", "Integration Partner Details")
		tabDetails.Pages(1).Text = GLOB.AXLentAdmin.GetLabel("TAB_DETAILS_REPOSITORY_DETAILS_LABEL", "Repository Details")
		tabDetails.Pages(2).Text = GLOB.AXLentAdmin.GetLabel("TAB_DETAILS_INTEGRATION_FEATURES_LABEL", "Features")
        tabDetails.Pages(3).Text = GLOB.AXLentAdmin.GetLabel("TAB_DETAILS_LICENSING_LABEL", "Licensing")
        '
        tmpImg = GIntegrator.GetModuleIcon(eLaunchMode)
        If Not (tmpImg Is Nothing) Then IPictureDispToFormIcon(tmpImg, Me)
    End Sub

	Public Sub StartSysInfo()
        Dim sFile As String = Nothing
		On Error GoTo L1
        ' The old key's PATH is used as the full program path as it stands. The newer key holds a
        ' folder, so MSINFO32.EXE is appended and must exist.
        If GetKeyValue(HKEY_LOCAL_MACHINE, gREGKEYSYSINFO, gREGVALSYSINFO, sFile) Then 'try sysinfo path
		ElseIf GetKeyValue(HKEY_LOCAL_MACHINE, gREGKEYSYSINFOLOC, gREGVALSYSINFOLOC, sFile) Then 'try sysinfo location
            If Dir(sFile & "\MSINFO32.EXE") <> "" Then
                sFile = sFile & "\MSINFO32.EXE"
            Else
                GoTo L1
            End If
        Else
            GoTo L1
        End If

        VB.Shell(sFile, AppWinStyle.NormalFocus)
        Exit Sub

L1:
        MsgBox(GLOB.AXLentAdmin.GetLabel("SYSINFO_UNAVAILABLE", Nothing), MsgBoxStyle.OkOnly, "", "", 0)
        '
	End Sub
	
	''' <summary>
	''' On failure KeyVal is set to "" and False is returned. A value that is neither REG_SZ nor
	''' REG_DWORD returns True but leaves KeyVal unchanged.
	''' </summary>
	Public Function GetKeyValue(ByRef KeyRoot As Integer, ByRef KeyName As String, ByRef SubKeyRef As String, ByRef KeyVal As String) As Boolean
		Dim i As Integer '          ' Loop Counter
		Dim rc As Integer '         ' Return Code
		Dim hKey As Integer '       ' Handle To An Open Registry Key
		Dim KeyValType As Integer '       ' Data Type Of A Registry Key
		Dim tmpVal As String '      ' Tempory Storage For A Registry Key Value
		Dim KeyValSize As Integer '       ' Size Of Registry Key Variable
		
		' Open RegKey Under KeyRoot {HKEY_LOCAL_MACHINE...} for reading
		rc = RegOpenKeyEx(KeyRoot, KeyName, 0, KEY_QUERY_VALUE, hKey) '
		' Open Registry Key
		
		If rc <> ERROR_SUCCESS Then GoTo GetKeyError ' Handle Error...

        ' A value longer than the 1024-byte buffer makes the query fail, and it is then treated
        ' like a missing value.
        tmpVal = New String(Chr(0), 1024) ' Allocate Variable Space
        KeyValSize = 1024 ' Mark Variable Size
		
		rc = RegQueryValueEx(hKey, SubKeyRef, 0, KeyValType, tmpVal, KeyValSize) ' Get Key Value
		
		If rc <> ERROR_SUCCESS Then GoTo GetKeyError ' Handle Errors
		
		' KeyValSize now holds the bytes written. If the last one is Chr(0) it is dropped. For
		' example, a stored "C:\Tools" plus terminator gives 9, so 8 characters are kept.
		If Asc(Mid(tmpVal, KeyValSize, 1)) = 0 Then ' Win95 Adds Null Terminated String...
			tmpVal = VB.Left(tmpVal, KeyValSize - 1) ' Null Found, Extract From String
        Else ' WinNT Does NOT Null Terminate String...
			tmpVal = VB.Left(tmpVal, KeyValSize) ' Null Not Found, Extract String Only
		End If
		'
		' Determine Key Value Type For Conversion...
		Select Case KeyValType ' Search Data Types...
            Case REG_SZ ' String Registry Key Data Type
                KeyVal = tmpVal ' Copy String Value

            Case REG_DWORD ' Double Word Registry Key Data Type
                ' The DWORD bytes come in low byte first, so they are read from last to first to
                ' put the high byte first in the hex string.
                For i = Len(tmpVal) To 1 Step -1 ' Convert Each Bit
                    KeyVal = KeyVal & VB.Right("0" & Hex(Asc(Mid(tmpVal, i, 1))), 2) ' Build Value Char. By Char.
                Next
                KeyVal = VB6.Format("&h" & KeyVal)

        End Select


		GetKeyValue = True ' Return Success
		rc = RegCloseKey(hKey) ' Close Registry Key
		Exit Function ' Exit
		'
GetKeyError: ' Cleanup After An Error Has Occured...
		KeyVal = "" '        ' Set Return Val To Empty String
		GetKeyValue = False ' Return Failure
		rc = RegCloseKey(hKey) ' Close Registry Key
		
	End Function
	
	Private Sub tabDetails_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tabDetails.Click
		On Error GoTo ErrorHandler
		
		Select Case (tabDetails.SelectedPage.Name)
			
			Case "PARTNER"
				txtIntegrationDetails.Text = GIntegrator.PartnerDetailsString
			Case "REPOSITORY"
                txtIntegrationDetails.Text = GIntegrator.RepositoryDetailsString
            Case "FEATURES"
                txtIntegrationDetails.Text = GIntegrator.FeatureDetailsString
			Case "LICENSE"
                txtIntegrationDetails.Text = GIntegrator.LicensingDetailsString

        End Select
        '
        Exit Sub
        '
ErrorHandler:
        ' The failed statement is retried only when the handler returns 4. Otherwise the text
        ' stays as before.
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then Resume
    End Sub
End Class
