#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing.Image
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

#End Region

Partial Public Class FmMain
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region

#Region "Global Variables"

    'DEPRECATED (GLOBALS)
    Public gStrCompanyName As String = "BIC"
    ''' <summary>
    ''' Read when the form closes. True brings up the prompt to set the master password.
    ''' </summary>
    Public gBlnSecurityEnabledPasswordNotSet As Boolean = False
    Public gFmLoadingPanel As New FmLoadingPanel ' globalised the loading panel treatment
    Public gArrUserIds As New ArrayList      ' global arraylist to capture user ids
    Public gArrUserAssignIds As New ArrayList    ' user assign ids
    Public gArrReportIds As New ArrayList    ' report control type entity id
    Public gArrReportUseControlDefinitionIds As New ArrayList    ' report ids for use
    Public gArrReportUseControlEntityIds As New ArrayList        ' report entity ids for use
    Public gArrReportEditControlDefinitionIds As New ArrayList   ' report ids for edit
    Public gArrReportEditControlEntityIds As New ArrayList       ' report entity ids for edit
    Public gArrReportEditTemplateControlDefinitionIds As New ArrayList   ' report ids for edit template
    Public gArrReportEditTemplateControlEntityIds As New ArrayList       ' report entity ids for edit template
    Public gArrReportContainerControlDefinitionIds As New ArrayList      ' report ids for container control (report manager)
    Public gArrReportContainerControlEntityIds As New ArrayList          ' report entity ids for container control

#End Region

#Region "Constructor"

    Sub New()

        ' this call is required by the class designer
        InitializeComponent()

        ' Any failure while parsing the command line or setting edition captions ends the whole
        ' process, so the form is never shown.
        Try

            ParseCommandLine()

            ' The final branch hides Help for every edition except these two, not only the two
            ' named in its comment.
            If IsAllaRixBI() Then
                ' update form header with valmevex specific details
                Me.Text = gStrTenantCode & " - " & My.Resources.FORM_HEADER_TEXT1
                ExitToolStripMenuItem.Text = My.Resources.CLOSE_BUTTON_CAPTION
            ElseIf IsMAS90200() Then
                AboutToolStripMenuItem.Visible = False
                ToolStripSeparator1.Visible = False
            Else
                ' BIC and BI CORE
                HelpToolStripMenuItem.Visible = False
            End If

        Catch ex As Exception

            ' handle error
            AppErrorHandler(ex.Message)
            ' exit
            Application.Exit()
            ' end app
            End

        End Try

        ' Add any initialization after the 'InitializeComponent()' call.
        Me.Icon = My.Resources.Security

        ' reset user menu bound in the application settings
        If Not My.Settings.ShowChangePassword Then
            ' Later edition checks may set this label visible again, so this line must stay ahead
            ' of them.
            lblChangePassword.Visible = False
        End If

        ' hide 'add users' link for BI Core and MAS90/200.
        If IsBICore() Or IsMAS90200() Then
            ' Hidden for BI Core and MAS90/200 whatever the settings say.
            btnManageUsers.Visible = False
            ' When add-users is "1", the advanced panel is hidden and the change-password label is
            ' shown. A "1" at the check below shows the label even when this flag is not "1".
            If gStrShowAddUSers = "1" Then
                panelAdvancedHider.Visible = False
                lblChangePassword.Visible = True 'show change password
            Else
                lblChangePassword.Visible = False
            End If

            If gStrShowChangePassword = "1" Then
                lblChangePassword.Visible = True
            End If

            ' Raises the delete button to the top of its container's z-order.
            btnDeleteUser.BringToFront()

        Else
            ' Only editions outside BI Core and MAS90/200 honour this setting. Load also hides the
            ' button for IsAllaRixBI.
            If Not My.Settings.ShowManagerUsers Then
                btnManageUsers.Visible = False
            End If
        End If

        ' hide password options when logon is bypassed
        If gStrByPassLogonFlag = "1" Then
            ' With logon bypassed, the password controls stay hidden. The close prompt and the log
            ' save are skipped as well.
            lblPassword.Visible = False
            btnSetPassword.Visible = False
            txtPassword.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Exact, case-sensitive match on "BICORE".
    ''' </summary>
    Private Function IsBICore() As Boolean
        If gStrAppCore = "BICORE" Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Events"

    '----------------------------------------------------------------------------------------------------'
    '   Event:            [Form_FormClosing]                                          
    '                                                                                                   
    '   Date:             June 2009                                                                
    '                                                                                                   
    '   Inputs:           FormClosingEventArgs                                 
    '                                                                                                   
    '   Description:      This routine handles any checks required before the form closes.                            
    '                     FormClosing is needed (as you can cancel out of it).                                           
    '----------------------------------------------------------------------------------------------------'
    Private Sub FmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Errors while closing are reported but do not cancel the close.
        Try

            ' do not show if sage acc or bypass logon flag Is On.
            If Not IsAllaRixBI() And gStrByPassLogonFlag <> "1" Then
                ' check if the security flag is on and if the password has not been changed from default. if so, prompt the user to set the password and cancel the closing.
                If gBlnSecurityEnabledPasswordNotSet Then
                    ' Yes cancels the close and returns to the password box; No lets the close go
                    ' on but first checks for the default password.
                    If MsgBox(My.Resources.SECURITY_ENABLED_PASSWORD_NOT_SET _
                    .Replace("\n\l", vbNewLine),
                    vbQuestion + vbYesNo, My.Resources.SECURITY_ENABLED_PASSWORD_NOT_SET_HEADER) = MsgBoxResult.Yes Then
                        e.Cancel = True
                        txtPassword.Focus()
                        Exit Sub
                    Else
                        ' With no Tag at all, security stays on and no message is shown.
                        If txtPassword.Tag IsNot Nothing Then
                            ' Tag is read late-bound and lower-cased, so "pswd" matches in any
                            ' case. Only "pswd" or an empty tag count as the default password;
                            ' then security is switched off (0 is Unchecked) before the form
                            ' closes.
                            If txtPassword.Tag.ToLower = "pswd" Or txtPassword.Tag.ToLower = "" Then
                                chkSecurityOn.CheckState = CheckState.Unchecked
                                MsgBox(My.Resources.DEFAULT_PASSWORD_DETECTED_SECURITY_DISABLED, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation,
                                       My.Resources.DEFAULT_PASSWORD_DETECTED_SECURITY_DISABLED_HEADER)
                            End If
                        End If
                    End If
                End If
                ' save user output, text parsed by the user on textbox in FmMain to log file.
                If Not String.IsNullOrEmpty(rtfOutput.Text) Then
                    ' get local application data path using environment special folder for local application data.
                    Dim strLogFileName As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\"
                    ' save output text as plain text file in local app data folder,
                    rtfOutput.SaveFile(strLogFileName & CONST_LogFileName,
                                       RichTextBoxStreamType.PlainText)
                End If
            End If

        Catch ex As Exception

            ' handle error
            AppErrorHandler(ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Returns Nothing when the bridge or integrator is Nothing, because the function value is
    ''' never assigned on those paths.
    ''' </summary>
    Private Function GetIntegratorComponent() As Object

        Dim oBridge As Object
        Dim objIntegrator As Object
        oBridge = CreateObject("SI.NET4.COM.Bridge")
        If Not oBridge Is Nothing Then
            objIntegrator = oBridge.Integrator(GetBICorePath())
            If Not objIntegrator Is Nothing Then
                ' Set before LoadLicenseIntegrationLibrary so later screens use this language. A
                ' Nothing culture compares as "" and is skipped.
                If gStrUICulture > "" Then objIntegrator.languageCode = gStrUICulture 'This is need so that when login screen is called, can performed in the correct language 
                objIntegrator.LoadLicenseIntegrationLibrary()
                GetIntegratorComponent = objIntegrator
            End If

        End If
        ' Clearing the locals does not affect the reference already stored as the return value.
        objIntegrator = Nothing
        oBridge = Nothing

    End Function
    ''' <summary>
    ''' Replaces the form icon with the integrator's icon only when an integrator exists and is not
    ''' excluded. Otherwise the icon from the constructor remains.
    ''' </summary>
    Private Sub ApplyWhiteLabelling()

        Dim objIntegrator As Object = GetIntegratorComponent()
        If Not objIntegrator Is Nothing Then
            If Not ExcludeThisIntegrationPartnerFromWhiteLabelling(objIntegrator) Then
                Dim oPicture = objIntegrator.AppIconsCOM.SecurityManagerIcon
                If oPicture IsNot Nothing Then
                    Dim oImage As Image = VB6.IPictureDispToImage(oPicture)
                    Dim oBmp As Bitmap = New Bitmap(oImage)
                    Dim hIcon As IntPtr = oBmp.GetHicon
                    Using oTempIcon As Icon = Icon.FromHandle(hIcon)
                        Me.Icon = CType(oTempIcon.Clone(), Icon)
                    End Using
                    DestroyIcon(hIcon)
                    oBmp.Dispose()
                    oImage.Dispose()
                End If
            End If
            objIntegrator = Nothing
        End If
        ' Runs whether or not an integrator was found.
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Returns True, meaning keep the built-in icon, unless the SDK library sits beside the
    ''' executable, Specifics and Licensing are both present and the key is not one of the three
    ''' listed. Any exception also gives True.
    ''' </summary>
    Private Function ExcludeThisIntegrationPartnerFromWhiteLabelling(ByRef objIntegrator As Object) As Boolean

        Try
            Dim strFileName As String = WrapPath(StripPathFromFile(getExecutingPath())) & "Evdavia.NET.Integration.SDK.dll"
            If IO.File.Exists(strFileName) Then
                If objIntegrator.Specifics IsNot Nothing Then
                    If objIntegrator.Specifics.Licensing IsNot Nothing Then
                        ' The key comparison is exact and case-sensitive.
                        Dim sIntegrationKey As String = objIntegrator.Specifics.Licensing.IntegrationKey
                        If sIntegrationKey = "<integration-key-1>" Or sIntegrationKey = "<integration-key-2>" Or sIntegrationKey = "<integration-key-3>" Then
                            ExcludeThisIntegrationPartnerFromWhiteLabelling = True
                        Else
                            ExcludeThisIntegrationPartnerFromWhiteLabelling = False
                        End If
                    Else
                        ExcludeThisIntegrationPartnerFromWhiteLabelling = True
                    End If
                Else
                    ExcludeThisIntegrationPartnerFromWhiteLabelling = True
                End If
            Else
                ExcludeThisIntegrationPartnerFromWhiteLabelling = True
            End If
        Catch ex As Exception
            ExcludeThisIntegrationPartnerFromWhiteLabelling = True
        End Try

    End Function

    ''' <summary>
    ''' Fits img into a size x size bitmap. The margins stay transparent because a new Bitmap starts
    ''' with all pixels at zero. Example: 300x200 at size 32 gives scale 1.5, width 32, height
    ''' Fix(21.33) = 21, top (32 - 21) \ 2 = 5.
    ''' </summary>
    Private Function MakeIcon(img As Image, size As Integer, keepAspectRatio As Boolean) As System.Drawing.Icon
        Dim newBmp = New Bitmap(size, size)
        Dim g = Graphics.FromImage(newBmp)
        Dim scale As Single
        ' Figure out the size
        Dim width, height, left, top As Integer
        ' When the image is square or the aspect ratio is not kept, the image fills the whole
        ' square with no margin.
        If keepAspectRatio = False OrElse img.Height = img.Width Then
            ' straightforward resize to square
            left = InlineAssignHelper(top, 0) : width = InlineAssignHelper(height, size)
        Else
            ' Portrait example: 100x200 at size 32 gives scale 0.5, width 16, height 32, left 8.
            scale = CSng(img.Width) / CSng(img.Height)
            If scale > 1 Then
                ' landscape, width is biggest
                width = size : height = CInt(Fix(size / scale)) : left = 0 : top = (size - height) \ 2
            Else
                ' portrait, height is biggest
                width = CInt(Fix(size * scale)) : height = size : top = 0 : left = (size - width) \ 2
            End If
        End If
        ' Now draw the image
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(img, left, top, width, height)
        g.Flush()
        g.Dispose()
        Dim hIcon As IntPtr = newBmp.GetHicon
        newBmp.Dispose()
        Dim newIcon As System.Drawing.Icon
        Using tempIcon As System.Drawing.Icon = Icon.FromHandle(hIcon)
            newIcon = CType(tempIcon.Clone(), System.Drawing.Icon)
        End Using
        DestroyIcon(hIcon)
        Return newIcon
    End Function

    ''' <summary>
    ''' Lets one statement assign two variables, as in left = top = 0 above.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function

    ''' <summary>
    ''' Releases an icon handle created by Bitmap.GetHicon.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    '----------------------------------------------------------------------------------------------------'
    '   Event:            [Form_Load]                                          
    '                                                                                                   
    '   Date:             August 2009                                                                
    '                                                                                                   
    '   Inputs:           EventArgs                                 
    '                                                                                                   
    '   Description:      This form initialisation routine handles any setup required on load.                                                       
    '----------------------------------------------------------------------------------------------------'
    Private Sub FmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strTenantHeader As String = ""

        ' Any failure while setting captions is ignored. Captions after the failing one keep their
        ' designer text, and loading goes on to the second block.
        Try

            If Not String.IsNullOrEmpty(gStrTenantCode) Then
                strTenantHeader = " - " & gStrTenantCode
            End If

            FileToolStripMenuItem.Text = My.Resources.FILE_MENU_TEXT
            ExitToolStripMenuItem.Text = My.Resources.FILE_EXIT

            HelpToolStripMenuItem.Text = My.Resources.HELP_MENU_TEXT
            OpenHelpFileToolStripMenuItem.Text = My.Resources.HELP_CONTENTS
            AboutToolStripMenuItem.Text = My.Resources.HELP_ABOUT

            GroupBox1.Text = My.Resources.GROUP_BOX_GENERAL
            chkSecurityOn.Text = My.Resources.CHKSECURITYON
            chkSecurityParadigm.Text = My.Resources.CHKSECURITYPARADIGM
            lblPassword.Text = My.Resources.LBL_PASSWORD
            btnSetPassword.Text = My.Resources.BTNSETPASSWORD

            boxRoles.Text = My.Resources.GROUP_BOX_ROLES
            btnAddRole.Text = My.Resources.BTNADDROLE
            btnDeleteRole.Text = My.Resources.BTNDELETEROLE

            btnDeleteUser.Text = My.Resources.BTNDELETEUSER
            btnAddUser.Text = My.Resources.BTNADDUSER

            'tabUsers
            TabControlMain.TabPages("tabUsers").Text = My.Resources.TABUSERS

            'tabReports
            TabControlMain.TabPages("tabReports").Text = My.Resources.TABREPORTS

            'tabFunctions
            TabControlMain.TabPages("tabFunctions").Text = My.Resources.TABFUNCTIONS

            chkAllReports.Text = My.Resources.SELECT_ALL_CHECKBOX_CAPTION2
            lblOCSReports.Text = My.Resources.LBLONECLICKSELECT

            gbSortBy.Text = My.Resources.GROUP_BOX_SORTBY
            rbSortId.Text = My.Resources.RBSORTID

            rbSortName.Text = My.Resources.RBSORTNAME

            rbSortAsc.Text = My.Resources.RBSORTASC
            rbSortDesc.Text = My.Resources.RBSORTDESC

            chkAllowEdit.Text = My.Resources.CHKALLOWEDIT

            ' Always replaces the title set in the constructor.
            If gStrTitleOverride.Length > 0 Then
                Me.Text = gStrTitleOverride
            Else
                Me.Text = My.Resources.APPLICATION_HEADING & strTenantHeader
            End If
            Label1.Text = My.Resources.LBLSEARCH
            txtSearch.Text = My.Resources.SEARCH_TEXTBOX_CAPTION
            tipRoles.ToolTipTitle = My.Resources.LBLHELPHEADING
            tipInfoUsers.ToolTipTitle = My.Resources.TOOLTIP_HEADING_USERS
            tipInfoReports.ToolTipTitle = My.Resources.TOOLTIP_HEADING_REPORTS
            tipInfoGeneral.SetToolTip(txtSearch, My.Resources.SEARCH_TEXTBOX_CAPTION)
            tipInfoGeneral.SetToolTip(treeRoles, My.Resources.TOOLTIP_SELECT_ROLE)
            tipRoles.SetToolTip(lblHelp, My.Resources.LBLHELP.Replace("\n\l", vbNewLine))
            tipInfoGeneral.SetToolTip(btnAddRole, My.Resources.TOOLTIP_ADD_ROLE)
            tipInfoGeneral.SetToolTip(btnDeleteRole, My.Resources.TOOLTIP_DELETE_ROLE)
            tipInfoUsers.SetToolTip(lstUsers, My.Resources.TOOLTIP_USERS)
            tipInfoReports.SetToolTip(lstReports, My.Resources.TOOLTIP_REPORTS)
            tipInfoGeneral.SetToolTip(btnAddUser, My.Resources.TOOLTIP_ADD_USER)
            tipInfoGeneral.SetToolTip(btnDeleteUser, My.Resources.TOOLTIP_DELETE_USER)
            tipInfoGeneral.SetToolTip(btnRenameUser, My.Resources.TOOLTIP_RENAME_USER)

        Catch

        End Try

        Try
            ' The master password check runs only when logon is not bypassed.
            If gStrByPassLogonFlag <> "1" Then
                CheckSecurityMasterPassword()
            End If

            ' now to create a record in SEC_TENANTS, if not exists
            If gStrTenantCode IsNot Nothing Then
                ' An empty tenant code still reaches this call, unlike the title check above,
                ' which needs a non-empty code.
                CreateTenantRecordIfNotExists()
            End If

            ' Every edition branch except the last hides the paradigm box and shifts the security
            ' checkbox by (6, 4). gStrCompanyName becomes the prefix of the loaded message below.
            If IsBIC() Then
                chkSecurityParadigm.Visible = False
                chkSecurityOn.Location = New Point(chkSecurityOn.Location.X + 6, chkSecurityOn.Location.Y + 4)
                gStrCompanyName = "BIC"
            ElseIf IsAllaRixBI() Then
                btnManageUsers.Visible = False
                lblChangePassword.Left = 390
                lblChangePassword.BringToFront()
                chkSecurityParadigm.Visible = False
                lblPassword.Visible = False
                txtPassword.Visible = False
                btnSetPassword.Visible = False

                ' The roles box moves up 15 and grows 15, so its bottom edge stays where it was.
                GroupBox1.Height = 65
                boxRoles.Height = boxRoles.Height + 15
                boxRoles.Top = boxRoles.Top - 15
                chkSecurityOn.Location = New Point(chkSecurityOn.Location.X + 6, chkSecurityOn.Location.Y + 4)
                gStrCompanyName = "Sage Raltaza Intelligence"

            ElseIf IsBICore() Then
                ' A single space, so the output prefix stays blank for this edition.
                gStrCompanyName = " "
                chkSecurityParadigm.Visible = False
                chkSecurityOn.Location = New Point(chkSecurityOn.Location.X + 6, chkSecurityOn.Location.Y + 4)
            ElseIf IsMAS90200() Then
                gStrCompanyName = " "
                chkSecurityParadigm.Visible = False
                chkSecurityOn.Location = New Point(chkSecurityOn.Location.X + 6, chkSecurityOn.Location.Y + 4)
                chkUserOneClickSelect.Visible = True
                chkUserOneClickSelect.Checked = True
                ' Drops the all-users box to make room for the one-click checkbox shown above.
                chkAllUsers.Top = 215
            Else
                gStrCompanyName = "Evdavia"
            End If

            If IsDCSStartMode() Then

                ' Removes the tab by position, not by name, so reordering the tabs changes which
                ' one is removed.
                TabControlMain.TabPages.Remove(Me.TabControlMain.TabPages(1))

            End If

            ' cleanup
            gStrReportSortField = "ID"
            gBlnReportSortDesc = False
            rbSortAsc.Tag = "X"
            rbSortDesc.Tag = "X"
            rbSortId.Tag = "X"
            rbSortName.Tag = "X"

            ' Report store, sorting by id, ascending.
            If My.Settings.ReportSortField = 0 Then
                ' A settings value of 0 means sort by id. Any other value means sort by name.
                rbSortId.Checked = True
            Else
                rbSortName.Checked = True
            End If
            ' A settings value of 0 means ascending. Any other value means descending.
            If My.Settings.ReportSortDesc = 0 Then
                rbSortAsc.Checked = True
            Else
                rbSortDesc.Checked = True
            End If

            ' kind bring the change password label in focus
            lblChangePassword.BringToFront()

            ' Disable minimising of the form
            Me.MinimizeBox = False

            ' show the form
            Me.Show()

            ' dock loading panel to clientarea
            Me.DockLoadingPanel()

            ' set loading panel
            gFmLoadingPanel.Show(Me)

            ' checks that security manager is fully loaded
            gBlnLoadingThreadComplete = False

            ' Instantiate the thread to the procedure
            gThreadLoading = New System.Threading.Thread(AddressOf Me.RunTimelyTasks)

            ' Set before Start so resources loaded by RunTimelyTasks use this culture. An unknown
            ' culture name throws here, and the thread is then never started.
            If Not String.IsNullOrEmpty(gStrUICulture) Then
                gThreadLoading.CurrentUICulture = New System.Globalization.CultureInfo(gStrUICulture)
            End If

            ' Run the thread
            gThreadLoading.Start()
            ' start timer main
            TimerMain.Enabled = True

            ' hide panel
            panelLoading.Visible = False
            ' refresh form
            Me.Refresh()
            ' For BI Core and MAS90/200 the prefix is a single space.
            ToOutput(gStrCompanyName, My.Resources.SECURITY_MANAGER_LOADED)

        Catch ex As Exception

            ' handle error
            AppErrorHandler(ex.Message)

        End Try

    End Sub

    '----------------------------------------------------------------------------------------------------'
    '   Event:            [Form_Move]                                          
    '                                                                                                   
    '   Date:             March 2010                                                                
    '                                                                                                   
    '   Inputs:           EventArgs                                 
    '                                                                                                   
    '   Description:      Docks the loading panel when the form moves.                                                        
    '----------------------------------------------------------------------------------------------------'
    Private Sub FmMain_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Move

        ' dock loading panel
        Me.DockLoadingPanel()

    End Sub

    '----------------------------------------------------------------------------------------------------'
    '   Event:            [FmMain_Paint]                                          
    '                                                                                                   
    '   Date:             Nov 2018                                                                
    '                                                                                                   
    '   Inputs:           EventArgs                                 
    '                                                                                                   
    '   Description:      This event fires a refresh on the users tab, only when a repaint is triggered
    '                     It prevents the grid from appearing while dragging window                  
    '----------------------------------------------------------------------------------------------------'
    Private Sub FmMain_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ' refresh form as it messes with the grid control when dragging main
        tabUsers.Refresh()

    End Sub

    '----------------------------------------------------------------------------------------------------'
    '   Event:            [Form_Resize]                                          
    '                                                                                                   
    '   Date:             Nov 2009                                                                
    '                                                                                                   
    '   Inputs:           EventArgs                                 
    '                                                                                                   
    '   Description:      Docks the loading panel when the form is resized.                                                        
    '----------------------------------------------------------------------------------------------------'
    Private Sub FmMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' dock loading panel
        Me.DockLoadingPanel()

    End Sub

#End Region

#Region "Methods"

    '----------------------------------------------------------------------------------------------------'
    '   Routine:          [DockLoadingPanel]
    '                                                                                                   
    '   Date:             March 2010
    '                                                                                                   
    '   Inputs:                                 
    '                                                                                                   
    '   Description:      This method docks the loading panel on screen                                                                      
    '----------------------------------------------------------------------------------------------------'
    Private Sub DockLoadingPanel()

        ' Also called from Move and Resize, so the panel follows the form.
        gFmLoadingPanel.DockLoadingPanel(Me)

    End Sub

#End Region

End Class
