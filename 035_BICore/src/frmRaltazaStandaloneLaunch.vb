' Lets a user pick a database type and a company, checks that the typed user belongs to that
' company, then starts another copy of the running executable with a module code, the user and a
' packed database token on its command line. Connection strings per database type are pushed in
' through DBTypeConnStrings, and GetDBTypeSVDConnectionString resolves the selected type's string
' for both the company list and the user check. Changing the type reloads the companies. Each
' launch button goes through LaunchModule, whose raised validation errors surface in that button's
' message box.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmRaltazaStandaloneLaunch
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Values start at 1 because they are passed as the position argument to Choose in
	''' LaunchModule.
	''' </summary>
	Private Enum eSAIModule
		eAdmin = 1
		eRMNG = 2
		eOLAP = 3
	End Enum
	
	'current version of Raltaza for which SAI is released
	Private Const RALTAZAAppVersion As String = "55A"
	
	''' <summary>
	''' Two-dimensional array set through DBTypeConnStrings: row 0 holds a type id compared with the
	''' combo item data, row 1 the matching connection string, one column per type.
	''' </summary>
	Private mvntDBTypeConnStrings As Object

    Private Sub cboDBType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDBType.SelectedIndexChanged

        ' Items are cleared and refilled on every type change, so any chosen company is dropped.
        LoadDBTypeRaltazaCompanies()

    End Sub

    Private Sub cmdLaunchSAI_ADMIN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLaunchSAI_ADMIN.Click

        On Error GoTo PROC_ERR

        LaunchModule(eSAIModule.eAdmin)

        Exit Sub

PROC_ERR:
        MsgBox(Err.Description)

    End Sub

    Private Sub cmdLaunchSAI_RMNG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLaunchSAI_RMNG.Click

        On Error GoTo PROC_ERR

        LaunchModule(eSAIModule.eRMNG)

        Exit Sub

PROC_ERR:
        MsgBox(Err.Description)

    End Sub

    Private Sub cmdLaunchSAI_OLAP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLaunchSAI_OLAP.Click

        On Error GoTo PROC_ERR

        LaunchModule(eSAIModule.eOLAP)

        Exit Sub

PROC_ERR:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Both selections are checked before the database query, so the user check and the launch
    ''' always use a chosen type and company.
    ''' </summary>
    Private Sub LaunchModule(ByVal ModuleToLaunch As eSAIModule)

        Dim lstrModuleCode As String

        If cboDBType.SelectedIndex = -1 Then
            Err.Raise(vbObjectError, , GLOB.AXLentAdmin.GetLabel("SELECT_DB_TYPE", Nothing))
        End If

        If cboRaltazaCompany.SelectedIndex = -1 Then
            Err.Raise(vbObjectError, , GLOB.AXLentAdmin.GetLabel("SELECT_COMPANY", Nothing))
        End If

        AssertUserValidForCompany()

        ' Choose is 1-based, so eRMNG (2) yields "RMNG".
        lstrModuleCode = Choose(ModuleToLaunch, "ADMIN", "RMNG", "OLAP")

        ' The version constant "55A" is passed on as "55".
        LaunchAllaRixpacBI_Standalone(GetRaltazaNumericVersionFromAlphaNumeric(RALTAZAAppVersion), lstrModuleCode, cboRaltazaCompany.Text, txtRaltazaUser.Text, VB6.GetItemData(cboDBType, cboDBType.SelectedIndex), cboDBType.Text)

    End Sub
    Public Function GetRaltazaNumericVersionFromAlphaNumeric(ByVal RaltazaAlphaNumericVersion As String) As String

        ' Every "A" is removed, not only a trailing one: "55A" gives "55".
        GetRaltazaNumericVersionFromAlphaNumeric = Replace(RaltazaAlphaNumericVersion, "A", "")

    End Function

    Private Sub AssertUserValidForCompany()

        Dim lrecCustom As Recordset
        Dim lobjCDatabase As CData
        Dim lstrSQL As String

        lobjCDatabase = New CData
        lobjCDatabase.ConnectionString = GetDBTypeSVDConnectionString 'we're assuming the SVD is distributed to deliver a consistent application design
        ' Single quotes are doubled so a name such as O'Neil stays inside its SQL literal as
        ' O''Neil. Any row returned means the user is linked to that tenant code.
        lstrSQL = "select accesor.name from (tenant_accesors inner join accesor on tenant_accesors.accesor_id = accesor.id) inner join tenant on tenant.id = tenant_accesors.tenant_id where accesor.name = '" & Replace(txtRaltazaUser.Text, "'", "''") & "' and tenant.code = '" & Replace(cboRaltazaCompany.Text, "'", "''") & "'"

        lrecCustom = lobjCDatabase.GetDataRecordset(lstrSQL)

        ' An empty result means the user is not linked to the company, and the launch stops here.
        If lrecCustom.EOF Then
            Err.Raise(vbObjectError, , GLOB.AXLentAdmin.GetLabel("USER_INVALID_IN_CO", New Object() {cboRaltazaCompany.Text}))
        End If

        lrecCustom = Nothing
        lobjCDatabase = Nothing
    End Sub

    Private Function GetDBTypeSVDConnectionString() As String

        Dim lintIndex As Short

        If cboDBType.SelectedIndex <> -1 Then

            If IsArray(mvntDBTypeConnStrings) Then

                ' Columns are scanned along the second dimension and the first matching id wins.
                ' With no match or no array, nothing is assigned to the result.
                For lintIndex = LBound(mvntDBTypeConnStrings, 2) To UBound(mvntDBTypeConnStrings, 2)
                    If mvntDBTypeConnStrings(0, lintIndex) = VB6.GetItemData(cboDBType, cboDBType.SelectedIndex) Then
                        GetDBTypeSVDConnectionString = mvntDBTypeConnStrings(1, lintIndex)
                        Exit For
                    End If
                Next lintIndex

            End If
        End If

    End Function

    Private Sub LoadDBTypeRaltazaCompanies()

        Dim lrecCustom As Recordset
        Dim lobjCData As CData

        lobjCData = New CData
        lobjCData.ConnectionString = GetDBTypeSVDConnectionString 'we're assuming the SVD is distributed to deliver a consistent application design

        cboRaltazaCompany.Items.Clear()
        lrecCustom = lobjCData.GetDataRecordset("select * from tenant")

        Do While Not lrecCustom.EOF
            ' The tenant code is listed, which is what the user check compares and what the launch
            ' passes as the tenant.
            cboRaltazaCompany.Items.Add(lrecCustom.Fields("code").Value)
            lrecCustom.MoveNext()
        Loop

        lrecCustom = Nothing
        lobjCData = Nothing

    End Sub

    Public Sub LaunchAllaRixpacBI_Standalone(ByVal AllaRixpacVersion As String, ByVal ModuleCode As String, ByVal CompanyID As String, ByVal RaltazaUserID As String, ByVal EvdaviaRaltazaDBTypeID As Integer, ByVal EvdaviaRaltazaDBTypeCode As String)

        Dim lstrShellEXECommandLine As String
        Dim lstrPassThroughOptions As String
        Dim lstrDatabaseToken As String
        Dim lstrFileNamePath As String

        On Error GoTo PROC_ERR

        ' The variable starts empty, so the line begins with a space and then the module code.
        lstrShellEXECommandLine = lstrShellEXECommandLine & " " & ModuleCode

        If lstrPassThroughOptions > "" Then
            lstrShellEXECommandLine = lstrShellEXECommandLine & " " & lstrPassThroughOptions
        End If

        ' The user id follows -I with no space between.
        lstrShellEXECommandLine = lstrShellEXECommandLine & " -I" & RaltazaUserID

        ' With tenant C1, version 55, type code SQL and id 2 this gives
        ' {TENANT_CODE=C1}{REPOSCODE=BX55ASQL}{DBTYPE=2}{PSWDAUTOGET=1} followed by empty server,
        ' catalog, user and password fields.
        lstrDatabaseToken = "{TENANT_CODE=" & CompanyID & "}{REPOSCODE=BX" & AllaRixpacVersion & "A" & EvdaviaRaltazaDBTypeCode & "}{DBTYPE=" & EvdaviaRaltazaDBTypeID & "}{PSWDAUTOGET=1}{DBSERVER=" & "}{DBCATALOG=" & "}{DBUSER=" & "}{DBPASSWORD=" & "}"
        ' Every hyphen inside the token, e.g. in a tenant code A-1, becomes [__], giving A[__]1.
        lstrDatabaseToken = Replace(lstrDatabaseToken, "-", "[__]")
        lstrDatabaseToken = " -J" & lstrDatabaseToken

        lstrShellEXECommandLine = lstrShellEXECommandLine & lstrDatabaseToken

        ' Points at the executable of the running application, so the module starts as a new
        ' instance of the same program.
        lstrFileNamePath = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".exe"

        ' The path is quoted so folders with spaces survive, and Shell returns without waiting for
        ' the new process.
        Shell("""" & lstrFileNamePath & """" & lstrShellEXECommandLine, AppWinStyle.NormalFocus)

        Exit Sub
PROC_ERR:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, GLOB.AXLentAdmin.GetLabel("HEAD_LAUNCH_ERROR", Nothing))
    End Sub

    ''' <summary>
    ''' Must be set before a database type is chosen, or the lookup finds no array.
    ''' </summary>
    Public WriteOnly Property DBTypeConnStrings() As Object
        Set(ByVal Value As Object)

            mvntDBTypeConnStrings = Value

        End Set
    End Property

    Private Sub frmRaltazaStandaloneLaunch_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier key bits sit above the low 16 bits of KeyData, so dividing by &H10000 moves
        ' them down.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        On Error GoTo ProcError

        ActionKeyCode(KeyCode, Shift, Me, "")

        Exit Sub
ProcError:

        Dim ret As Integer = AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, (Err.HelpContext), False)
        ' A return value of 4 retries the failing statement through Resume.
        If ret = 4 Then Resume

    End Sub
End Class
