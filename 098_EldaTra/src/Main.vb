''' <summary>
''' Start of the security manager. The launcher passes its settings as quoted "-NAME=value"
''' arguments: -REPOS (the repository file), -APP (the calling product), -TENANTCODE, -CULTURE,
''' -BYPASSLOGON, -ADDUSERS, -CHNGPSWD and -TITLE.
''' </summary>
Public Module Main

    Public gStrRepository As String = ""
    Public gStrTenantCode As String = ""
    Public gStrAppCore As String = "BICORE"
    Public gStrUICulture As String = ""
    Public gStrByPassLogonFlag As String = ""
    Public gStrShowAddUSers As String = ""
    Public gStrShowChangePassword As String = ""
    Public gStrTitleOverride As String = ""

    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New FmMain())
    End Sub

    Public Sub ParseCommandLine()
        For Each strArg As String In Environment.GetCommandLineArgs().Skip(1)
            Dim intPos As Integer = strArg.IndexOf("=")
            If strArg.StartsWith("-") AndAlso intPos > 0 Then
                Dim strValue As String = strArg.Substring(intPos + 1)
                Select Case strArg.Substring(1, intPos - 1).ToUpper
                    Case "REPOS" : gStrRepository = strValue
                    Case "APP" : gStrAppCore = strValue
                    Case "TENANTCODE" : gStrTenantCode = strValue
                    Case "CULTURE" : gStrUICulture = strValue
                    Case "BYPASSLOGON" : gStrByPassLogonFlag = strValue
                    Case "ADDUSERS" : gStrShowAddUSers = strValue
                    Case "CHNGPSWD" : gStrShowChangePassword = strValue
                    Case "TITLE" : gStrTitleOverride = strValue
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' The repository given by -REPOS: the Jet file on Windows, elsewhere a SQLite file reached
    ''' through the SQLite ODBC driver.
    ''' </summary>
    Public Function GetConfigSVDConnectionString() As String
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Return "Driver=SQLite3;Database=" & gStrRepository.Replace("\", "/")
        End If
        Return ("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gStrRepository & ";" &
            "Jet OLEDB:Database Password=@@SVD_PASSWORD@@;").Replace("@@SVD_PASSWORD@@", "<SVD_PASSWORD>")
    End Function

    ' The calling product, from -APP.
    Public Function IsBIC() As Boolean
        Return gStrAppCore = "BIC"
    End Function

    Public Function IsMAS90200() As Boolean
        Return gStrAppCore = "MAS90" Or gStrAppCore = "MAS200"
    End Function

    Public Function IsDCSStartMode() As Boolean
        Return gStrAppCore = "DCS"
    End Function

    Public Function IsAllaRixBI() As Boolean
        Return IsAllaRixBI55() Or IsAllaRixBI56() Or IsAllaRixBI60()
    End Function

    Public Function IsAllaRixBI55() As Boolean
        Return gStrAppCore = "ALLARIXBI55"
    End Function

    Public Function IsAllaRixBI56() As Boolean
        Return gStrAppCore = "ALLARIXBI56"
    End Function

    Public Function IsAllaRixBI60() As Boolean
        Return gStrAppCore = "ALLARIXBI60"
    End Function

    ''' <summary>
    ''' The folder of this program, without a closing separator.
    ''' </summary>
    Public Function getExecutingPath() As String
        Return IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ''' <summary>
    ''' The core sits in the folder above the SM folder of this program.
    ''' </summary>
    Public Function GetBICorePath() As String
        Return StripPathFromFile(getExecutingPath())
    End Function

    Public Function WrapPath(ByVal Path As String) As String
        If Path.EndsWith("\") Or Path.EndsWith(IO.Path.DirectorySeparatorChar) Then Return Path
        Return Path & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Keeps everything up to and including the last separator: "C:\a\b.txt" gives "C:\a\". A
    ''' path with no separator gives "".
    ''' </summary>
    Public Function StripPathFromFile(ByVal FullPath As String) As String
        Return FullPath.Substring(0, FullPath.LastIndexOfAny({"\"c, IO.Path.DirectorySeparatorChar}) + 1)
    End Function

    ''' <summary>
    ''' With security on, the master password must be given before the manager opens. A wrong or
    ''' empty one asks again; cancelling ends the program.
    ''' </summary>
    Public Sub CheckSecurityMasterPassword()
        Dim objMaster As New clsMaster(GetConfigSVDConnectionString())
        If Not objMaster.GetByID(1) OrElse objMaster.SecurityOn = 0 Then Exit Sub

        Dim strPrompt As String = IIf(IsMAS90200(), My.Resources.ENTER_PASSWORD_MAS90, My.Resources.ENTER_PASSWORD)
        Do
            Dim blnCancelled As Boolean
            Dim strPassword As String = ALInputBox(strPrompt, "", True, False, True, blnCancelled, True)
            If blnCancelled Then End
            If strPassword = "" Then
                MessageBox.Show(My.Resources.NO_PASSWORD_TRY_AGAIN, My.Resources.APPLICATION_HEADING, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf strPassword <> objMaster.Password Then
                MessageBox.Show(My.Resources.INCORRECT_PASSWORD_TRY_AGAIN, My.Resources.APPLICATION_HEADING, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Asks for one line of text. Cancel (shown when Cancel is True) gives "" and sets Cancelled;
    ''' TrimEntry trims the answer; without AllowEmpty an empty answer is not accepted.
    ''' </summary>
    Public Function ALInputBox(ByVal Message As String, ByVal DefaultValue As String, ByVal Cancel As Boolean, ByVal TrimEntry As Boolean, ByVal AllowEmpty As Boolean, ByRef Cancelled As Boolean, Optional ByVal Masked As Boolean = False) As String
        Using frm As New Form, lbl As New Label, txt As New TextBox, btnOK As New Button, btnCancel As New Button
            frm.Text = My.Resources.APPLICATION_HEADING
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.MinimizeBox = False
            frm.MaximizeBox = False
            frm.ClientSize = New Size(360, 110)
            lbl.SetBounds(10, 10, 340, 30)
            lbl.Text = Message
            txt.SetBounds(10, 45, 340, 20)
            txt.Text = DefaultValue
            If Masked Then txt.PasswordChar = "*"c
            btnOK.SetBounds(190, 78, 75, 23)
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            btnCancel.SetBounds(275, 78, 75, 23)
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.Visible = Cancel
            frm.Controls.AddRange(New Control() {lbl, txt, btnOK, btnCancel})
            frm.AcceptButton = btnOK
            frm.CancelButton = btnCancel
            Do
                If frm.ShowDialog() <> DialogResult.OK Then
                    Cancelled = True
                    Return ""
                End If
                Dim strValue As String = IIf(TrimEntry, txt.Text.Trim, txt.Text)
                If strValue <> "" Or AllowEmpty Then
                    Cancelled = False
                    Return strValue
                End If
            Loop
        End Using
    End Function

End Module
