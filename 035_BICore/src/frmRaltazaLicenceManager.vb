' Manages per-user licence assignments in a list view, with every licence read and write going
' through one CAllaRixBILicence object held in mobjRaltazaLicence. InitialiseScreen creates that
' object, then LoadLicences fills the list and the summary boxes. Add and Edit both build a
' frmRaltazaAddEditLicence through GetPreparedAddEditScreen, show it modally, and on OK save the
' chosen user and type before mirroring them into the list row. Each row keeps its licence type
' code in Tag, which Edit reads back to preselect the type. Register turns a chosen BXModulesEnum
' value into a module code and licence file path and launches an external program with them.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmRaltazaLicenceManager
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set in InitialiseScreen and set to Nothing in FormClosing; the load, add, edit and delete
    ''' code all read or write licences through it.
    ''' </summary>
    Private mobjRaltazaLicence As CAllaRixBILicence
    ''' <summary>
    ''' Members count up from 1 (eOLAP 2, eReportViewer 3, eReportManager 4, eReportGenie 5);
    ''' GetBXModuleName and GetBXModuleLICFileName return Nothing for any value their Select Case
    ''' blocks do not list.
    ''' </summary>
    Private Enum BXModulesEnum
        eAdmin = 1
        eOLAP
        eReportViewer
        eReportManager
        eReportGenie
    End Enum

    Private Sub cmdAddLicence_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddLicence.Click

        Dim objAddEditLicence As frmRaltazaAddEditLicence
        Dim blnOKSelected As Boolean
        Dim lvwItem As ListViewItem
        Dim strUserName As String
        Dim enuLicType As modSecure.eLicenseType
        Dim strLicType As String
        On Error GoTo cmdAddLicenceERR

        ' -1 is compared against each supported type, so unless one equals it no type is
        ' preselected; ADD mode fills the user combo with licensable users.
        objAddEditLicence = GetPreparedAddEditScreen("ADD", "", -1)

        objAddEditLicence.ShowDialog()
        ' GotResult is read while the dialog object still holds the user's choices; both branches
        ' below close it.
        blnOKSelected = objAddEditLicence.GotResult

        If blnOKSelected Then
            ' The type code comes from the item data stored by GetPreparedAddEditScreen, while the
            ' combo text is kept only for display in the list.
            enuLicType = VB6.GetItemData(objAddEditLicence.cboLicType, objAddEditLicence.cboLicType.SelectedIndex)
            strUserName = objAddEditLicence.cboUsers.Text
            strLicType = objAddEditLicence.cboLicType.Text

            ' Values are copied into locals first, so the list update below does not read from the
            ' dialog.
            objAddEditLicence.Close()
            objAddEditLicence = Nothing

            If blnOKSelected Then
                ' The licence is saved before the row is added, so if SetUserLicence raises, the
                ' handler jumps to the message box and the list is left unchanged.
                mobjRaltazaLicence.SetUserLicence(strUserName, enuLicType, True)
                lvwItem = Me.lvwLicences.Items.Add(strUserName)
                ' Tag holds the numeric type as text; cmdEdit_Click converts it back with CInt to
                ' preselect that type.
                lvwItem.Tag = CStr(enuLicType)
                ' A freshly added item has a single sub-item (its own text), so Count is 1 and
                ' both Insert branches run, giving the columns user, licence type, workstation.
                If lvwItem.SubItems.Count > 1 Then
                    lvwItem.SubItems.Item(1).Text = strLicType
                Else
                    lvwItem.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, strLicType))
                End If
                If lvwItem.SubItems.Count > 2 Then
                    ' The workstation column is set blank here, whereas LoadLicences fills it from
                    ' the third record field.
                    lvwItem.SubItems.Item(2).Text = ""
                Else
                    lvwItem.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, ""))
                End If


            End If

        Else
            'screen was cancelled
            objAddEditLicence.Close()
            objAddEditLicence = Nothing
        End If

        Exit Sub

' Any runtime error from the steps above is shown as an exclamation box titled Licensing, and the
' handler returns.
cmdAddLicenceERR:

        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Licensing")
    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim strUserName As String = String.Empty
        Dim strLicType As String = String.Empty
        On Error GoTo cmdDeleteERR

        If IsUserSelected() = False Then
            MsgBox("Please select a user")
            Exit Sub
        End If

        ' IsUserSelected has confirmed FocusedItem is not Nothing, so these reads have a row to
        ' work on.
        strUserName = lvwLicences.FocusedItem.Text
        strLicType = lvwLicences.FocusedItem.SubItems(2).Text

        mobjRaltazaLicence.DeleteUserLicence(strUserName, strLicType, False)
        ' The row is removed only after DeleteUserLicence returns; if that call raises, control
        ' goes to the handler and the row stays.
        lvwLicences.Items.RemoveAt((lvwLicences.FocusedItem.Index))

        Exit Sub

cmdDeleteERR:

        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Licensing")
    End Sub

    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click

        Dim objAddEditLicence As frmRaltazaAddEditLicence
        Dim blnOKSelected As Boolean
        Dim strUserName As String
        Dim enuLicType As modSecure.eLicenseType
        Dim strLicType As String
        On Error GoTo cmdEditERR

        If IsUserSelected() = False Then
            MsgBox("Please select a user")
            Exit Sub
        End If

        ' The focused row's text and Tag are passed so the dialog offers only that user with its
        ' current type preselected; CInt relies on the Tag set by LoadLicences or the add handler.
        objAddEditLicence = GetPreparedAddEditScreen("EDIT", CStr(lvwLicences.FocusedItem.Text), CInt(lvwLicences.FocusedItem.Tag))
        objAddEditLicence.ShowDialog()
        blnOKSelected = objAddEditLicence.GotResult

        If blnOKSelected Then
            enuLicType = VB6.GetItemData(objAddEditLicence.cboLicType, objAddEditLicence.cboLicType.SelectedIndex)
            strUserName = objAddEditLicence.cboUsers.Text
            strLicType = objAddEditLicence.cboLicType.Text

            objAddEditLicence.Close()
            objAddEditLicence = Nothing

            If blnOKSelected Then
                ' The same call as in add is used, and the existing row is updated in place rather
                ' than added again.
                mobjRaltazaLicence.SetUserLicence(strUserName, enuLicType, True)
                ' Rows built by this form already have three sub-items, so the Item branches run
                ' for them; the Insert branches cover a row with fewer columns.
                If lvwLicences.FocusedItem.SubItems.Count > 1 Then
                    lvwLicences.FocusedItem.SubItems.Item(1).Text = strLicType
                Else
                    lvwLicences.FocusedItem.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, strLicType))
                End If
                If lvwLicences.FocusedItem.SubItems.Count > 2 Then
                    lvwLicences.FocusedItem.SubItems.Item(2).Text = ""
                Else
                    lvwLicences.FocusedItem.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, ""))
                End If
            End If
        Else
            'screen was cancelled
            objAddEditLicence.Close()
            objAddEditLicence = Nothing
        End If

        Exit Sub

cmdEditERR:

        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Licensing")

    End Sub

    ''' <summary>
    ''' This must run before the form is used, because every handler relies on mobjRaltazaLicence.
    ''' The discrepancy check runs before LoadLicences so the counts shown reflect it.
    ''' </summary>
    Public Sub InitialiseScreen()
        ' A new licence object is made on each call, and LoadLicences adds rows without clearing
        ' the list, so this is meant to be called once per form.
        mobjRaltazaLicence = New CAllaRixBILicence
        'BICORE-2222 fix For discrepancies between the counters and assigned licenses
        mobjRaltazaLicence.CheckForCountVSAssignedLicenseDiscrepancies()
        LoadLicences()
    End Sub

    Private Sub LoadLicences()

        Dim LicenceRecords As Object

        ' Which summary rows are visible depends on feature support here, not on the licence
        ' counts read further down.
        If IsBICore() Then

            'only show the license counts if the feature is supported
            'we wont disable the feature even if the license counts are 0
            If GIntegrator.FeatureSupport.OLAP = False Then
                lblIsOLAPLicensed.Visible = False
                txtIsOLAPLicensed.Visible = False
            End If

            If GIntegrator.FeatureSupport.ReportViewer = False Then
                lblRVWRLics.Visible = False
                txtRVWRLics.Visible = False
            End If

            ' The generator row is hidden when the feature is unsupported or IsSimplyAccounting is
            ' true; otherwise its label takes GeneratorAlias plus " Licensed".
            If GIntegrator.FeatureSupport.ExcelGenerator = False Or IsSimplyAccounting() Then
                lblGENIELic.Visible = False
                txtGENIELic.Visible = False
            Else
                lblGENIELic.Text = GIntegrator.GeneratorAlias & " Licensed"
                lblGENIELic.Visible = True
                txtGENIELic.Visible = True
            End If

            'relocate layout based on invisible labels
            If lblRVWRLics.Visible = False Then
                lblGENIELic.Top = lblRVWRLics.Top
                txtGENIELic.Top = txtRVWRLics.Top
            End If
            If lblIsOLAPLicensed.Visible = False Then
                lblGENIELic.Top = lblIsOLAPLicensed.Top
                txtGENIELic.Top = txtIsOLAPLicensed.Top
            End If
        ElseIf modSolutionAutoConnect.IsAllarixBI() Then
            'POSTGRES-BI-271
            lblGENIELic.Text = "Designer Licensed"
            ' In this branch no feature-support checks run, and the generator row is shown with a
            ' fixed label.
            lblGENIELic.Visible = True
            txtGENIELic.Visible = True
        End If

        ' The records are treated as a two-dimensional array, fields in the first dimension and
        ' records in the second: index 1 is the user name, 2 the licence type code and 3 the
        ' workstation.
        LicenceRecords = mobjRaltazaLicence.GetLicenceRecords()

        If Not IsNothing(LicenceRecords) Then
            Dim intIndex As Short
            Dim lvwLicence As ListViewItem
            ' intIndex is a Short, so the loop can address records only up to index 32767; when
            ' GetLicenceRecords returns Nothing the loop is skipped and the list stays empty.
            For intIndex = LBound(LicenceRecords, 2) To UBound(LicenceRecords, 2)
                lvwLicence = lvwLicences.Items.Add(LicenceRecords(1, intIndex))
                If lvwLicence.SubItems.Count > 1 Then
                    lvwLicence.SubItems.Item(1).Text = mobjRaltazaLicence.GetRaltazaLicenceTypeDesc(LicenceRecords(2, intIndex))
                Else
                    lvwLicence.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, mobjRaltazaLicence.GetRaltazaLicenceTypeDesc(LicenceRecords(2, intIndex))))
                End If
                If lvwLicence.SubItems.Count > 2 Then
                    ' MapNull is given an empty string as the fallback for the workstation field.
                    lvwLicence.SubItems.Item(2).Text = MapNull(LicenceRecords(3, intIndex), "")
                Else
                    lvwLicence.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, MapNull(LicenceRecords(3, intIndex), "")))
                End If
                ' The raw type code goes into Tag, the value cmdEdit_Click passes back to
                ' preselect the type.
                lvwLicence.Tag = LicenceRecords(2, intIndex)
            Next
        End If

        ' The summary boxes are filled even when their rows were hidden above.
        txtIsAdminLicensed.Text = IIf(mobjRaltazaLicence.IsADMINON, MsgHeadYES, MsgHeadNO)
        txtIsOLAPLicensed.Text = IIf(mobjRaltazaLicence.IsOLAPON, MsgHeadYES, MsgHeadNO)
        txtRMNGLics.Text = CStr(mobjRaltazaLicence.ReportManagerLicCount())
        txtRVWRLics.Text = CStr(mobjRaltazaLicence.ReportViewerLicCount())
        txtGENIELic.Text = IIf(mobjRaltazaLicence.IsGENIEOn, MsgHeadYES, MsgHeadNO)

    End Sub

    Private Function GetPreparedAddEditScreen(ByVal Mode As String, Optional ByVal UserName As String = "", Optional ByVal LicenceType As Integer = -1) As frmRaltazaAddEditLicence
        Dim objAXLicence As frmRaltazaAddEditLicence
        Dim LicenceUsers
        Dim intIndex As Short
        Dim intNewIndex As Integer

        ' The dialog is built but not shown; callers call ShowDialog and then Close on it.
        objAXLicence = New frmRaltazaAddEditLicence()
        With objAXLicence
            ' GetSupportedLicenceTypes is called again for each bound and on each pass, so it has
            ' to return the same array every time.
            If Not IsNothing(mobjRaltazaLicence.GetSupportedLicenceTypes) Then
                For intIndex = LBound(mobjRaltazaLicence.GetSupportedLicenceTypes) To UBound(mobjRaltazaLicence.GetSupportedLicenceTypes)
                    ' Each combo item pairs the type description with the type code as item data,
                    ' which the handlers read back with VB6.GetItemData.
                    intNewIndex = .cboLicType.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(mobjRaltazaLicence.GetRaltazaLicenceTypeDesc(mobjRaltazaLicence.GetSupportedLicenceTypes(intIndex)), mobjRaltazaLicence.GetSupportedLicenceTypes(intIndex)))
                    ' In EDIT mode the row's Tag value is matched here; if no supported type
                    ' equals LicenceType, SelectedIndex stays at its default.
                    If LicenceType = mobjRaltazaLicence.GetSupportedLicenceTypes(intIndex) Then
                        .cboLicType.SelectedIndex = intNewIndex
                    End If
                Next
            End If
            ' Mode is compared exactly; any string other than "ADD" or "EDIT" leaves the title and
            ' user combo as built.
            If Mode = "ADD" Then
                .Text = GLOB.AXLentAdmin.GetLabel("MODE_ADD_LIC", Nothing)
                .cboUsers.Items.Clear()
                LicenceUsers = mobjRaltazaLicence.GetLicensableUsers()
                If Not IsNothing(LicenceUsers) Then
                    ' Licensable users take the name from index 0 of the first dimension, unlike
                    ' GetLicenceRecords, which uses index 1.
                    For intIndex = LBound(LicenceUsers, 2) To UBound(LicenceUsers, 2)
                        .cboUsers.Items.Add(LicenceUsers(0, intIndex))
                    Next
                End If
                ' No user is preselected, so the user text stays empty until one is chosen.
                .cboUsers.SelectedIndex = -1
            ElseIf Mode = "EDIT" Then
                .Text = GLOB.AXLentAdmin.GetLabel("MODE_CHANGE_LIC", Nothing)
                ' EDIT lists only the given user and disables the combo, so the name the handler
                ' reads back matches the row being edited.
                .cboUsers.Items.Add(UserName)
                .cboUsers.SelectedIndex = 0
                .cboUsers.Enabled = False
            End If
        End With

        GetPreparedAddEditScreen = objAXLicence

    End Function

    ''' <summary>
    ''' FocusedItem decides this, not the selection, so a focused row counts even when it is not
    ''' selected.
    ''' </summary>
    Private Function IsUserSelected() As Boolean
        If Not lvwLicences.FocusedItem Is Nothing Then
            IsUserSelected = True
        Else
            IsUserSelected = False
        End If
    End Function

    ''' <summary>
    ''' The module code is a two-letter prefix followed by GetRaltazaAlphaNumericVersion.
    ''' </summary>
    Private Function GetBXModuleName(ByVal BXModule As BXModulesEnum) As String
        Select Case BXModule
            Case BXModulesEnum.eAdmin
                GetBXModuleName = "BJ" & GetRaltazaAlphaNumericVersion()
            Case BXModulesEnum.eOLAP
                GetBXModuleName = "BH" & GetRaltazaAlphaNumericVersion()
            Case BXModulesEnum.eReportManager
                GetBXModuleName = "BF" & GetRaltazaAlphaNumericVersion()
            Case BXModulesEnum.eReportViewer
                GetBXModuleName = "BV" & GetRaltazaAlphaNumericVersion()
            Case BXModulesEnum.eReportGenie
                GetBXModuleName = "BY" & GetRaltazaAlphaNumericVersion()
        End Select
    End Function

    ''' <summary>
    ''' Admin and OLAP names put a 0 before the extension and the other three do not; eOLAP, for
    ''' example, gives "BH", the version string, then "0.LIC".
    ''' </summary>
    Private Function GetBXModuleLICFileName(ByVal BXModule As BXModulesEnum) As String
        Select Case BXModule
            Case BXModulesEnum.eAdmin
                GetBXModuleLICFileName = "BJ" & GetRaltazaAlphaNumericVersion() & "0.LIC"
            Case BXModulesEnum.eOLAP
                GetBXModuleLICFileName = "BH" & GetRaltazaAlphaNumericVersion() & "0.LIC"
            Case BXModulesEnum.eReportManager
                GetBXModuleLICFileName = "BF" & GetRaltazaAlphaNumericVersion() & ".LIC"
            Case BXModulesEnum.eReportViewer
                GetBXModuleLICFileName = "BV" & GetRaltazaAlphaNumericVersion() & ".LIC"
            Case BXModulesEnum.eReportGenie
                GetBXModuleLICFileName = "BY" & GetRaltazaAlphaNumericVersion() & ".LIC"
        End Select
    End Function

    Private Sub cmdRegister_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRegister.Click
        On Error GoTo cmdRegisterERR
        ' Dim with 3 makes four slots, indices 0 to 3; eReportGenie is not offered here.
        Dim EstrOpt(3) As Integer
        Dim DestrOpt(3) As String
        EstrOpt(0) = BXModulesEnum.eReportViewer
        EstrOpt(1) = BXModulesEnum.eReportManager
        EstrOpt(2) = BXModulesEnum.eAdmin
        EstrOpt(3) = BXModulesEnum.eOLAP
        DestrOpt(0) = GetBXModuleName(BXModulesEnum.eReportViewer) & " - Report Viewer"
        DestrOpt(1) = GetBXModuleName(BXModulesEnum.eReportManager) & " - Report Manager"
        DestrOpt(2) = GetBXModuleName(BXModulesEnum.eAdmin) & " - Connector"
        DestrOpt(3) = GetBXModuleName(BXModulesEnum.eOLAP) & " - Analysis"
        Dim SOpted As Integer
        Dim CLAUNCH As String
        Dim BXLicFilePath As String
        ' The result is passed straight to the name functions as a BXModulesEnum, so it is treated
        ' as one of the EstrOpt values, not as a list position; a value below zero skips the
        ' launch.
        SOpted = UserSelectOption(EstrOpt, DestrOpt, "Select License Type", "", "", "OK", "Cancel")
        If SOpted > -1 Then
            ' The folder from GetRaltazaSharedDataLocation is joined to the file name with no
            ' separator added, so it has to end with one already.
            BXLicFilePath = GetRaltazaSharedDataLocation(True) & GetBXModuleLICFileName(SOpted)
            ' The command line is the executable, 0, the module code, 0, the licence file path and
            ' a fixed number.
            CLAUNCH = "A4WACTV.exe 0 " & GetBXModuleName(SOpted) & " 0 " & BXLicFilePath & " 268548779"
            ' Shell is called without waiting, so this handler returns as soon as the process is
            ' started and does not reload the licence list.
            Call Shell(CLAUNCH, 1)
        End If
        Exit Sub
cmdRegisterERR:
        ' Errors are turned into a friendly message through GetLabel with the error number and
        ' description.
        Dim strDescription As String = GLOB.AXLentAdmin.GetLabel("FRIENDLY_ERROR", Err.Number, Err.Description)
        MsgBox(strDescription, MsgBoxStyle.OkOnly)
    End Sub

    Private Sub Form_Initialize()
        ' Failures in the session lookup or the hook call are ignored, then normal error handling
        ' is restored.
        On Error Resume Next

        If GSesh("DisableFormsToTaskBar") = False Then
            If IsThisWinXPOrLater Then
                Call HookAttach() 'Feb2007
            End If
        End If
        On Error GoTo 0

    End Sub

    Private Sub frmRaltazaLicenceManager_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        Dim lngWidthOfLabel As Integer
        Dim lngWidthOfLabel1 As Integer

        If GSesh("DisableFormsToTaskBar") = False Then
            If IsThisWinXPOrLater Then
                Call HookDetach() 'Feb2007
            End If
        End If
        On Error GoTo 0

        ' Register starts hidden and is shown only when IsAllarixBI55 is true.
        cmdRegister.Visible = False
        'only available for biadmin
        If IsAllarixBI55() Then
            cmdRegister.Visible = True
        End If

        'letterhead the screen
        If IsBICore() Then
            lblIsAdminLicensed.Text = String.Concat(GIntegrator.AdministratorAlias, " ", GLL("LICENSED", Nothing))
            lblRMNGLics.Text = GLL("REP_MAN_LICENCE_COUNT", Nothing)
            lblLicenceHeader.Text = GLL("ASSIGNED_LICENCE", Nothing)
            cmdAddLicence.Text = GLL("ADD", Nothing)
            cmdDelete.Text = GLL("DELETE", Nothing)
            cmdEdit.Text = GLL("CHANGE", Nothing)

            ToolTip1.SetToolTip(cmdAddLicence, GLL("ADD", Nothing))
            ToolTip1.SetToolTip(cmdDelete, GLL("DELETE", Nothing))
            ToolTip1.SetToolTip(cmdEdit, GLL("CHANGE", Nothing))

            Me.lvwLicences.Columns.Item(0).Text = GLL("USER", Nothing)
            Me.lvwLicences.Columns.Item(1).Text = GLL("LICENCE_TYPE", Nothing)
            Me.lvwLicences.Columns.Item(2).Text = GLL("WORKSTATION", Nothing)

            mnuFile.Text = GRR("BASEMENU", "&FILE", "&File", Nothing)
            mnuFileClose.Text = GRR("frmRaltazaLicenceManager", "MNUFILECLOSE", "Close", Nothing)
            mnuHelp.Text = GRR("MAINMENU", "HELP", "&Help", Nothing)
            mnuHelpContents.Text = GRR("MAINMENU", "HELP", "&Help", Nothing)
            mnuHelpAbout.Text = GRR("MAINMENU", "ABOUT", "&About", Nothing)
            mnuHelpAbout.Visible = GIntegrator.WhiteLabelling.HelpAboutEnabled

            ' Work is done in twips: when a label's right edge passes its value box's left edge,
            ' the overlap plus 100 twips is the shift needed, e.g. a label at 1000 twips, 2000
            ' wide, with its box at 2800 gives 1000 + 2000 - 2800 + 100 = 300.
            If VB6.PixelsToTwipsX(lblRMNGLics.Left) + VB6.PixelsToTwipsX(lblRMNGLics.Width) > VB6.PixelsToTwipsX(txtRMNGLics.Left) Then
                lngWidthOfLabel = VB6.PixelsToTwipsX(lblRMNGLics.Left) + VB6.PixelsToTwipsX(lblRMNGLics.Width) - VB6.PixelsToTwipsX(txtRMNGLics.Left) + 100
            End If
            If VB6.PixelsToTwipsX(lblIsAdminLicensed.Left) + VB6.PixelsToTwipsX(lblIsAdminLicensed.Width) > VB6.PixelsToTwipsX(txtIsAdminLicensed.Left) Then
                lngWidthOfLabel1 = VB6.PixelsToTwipsX(lblIsAdminLicensed.Left) + VB6.PixelsToTwipsX(lblIsAdminLicensed.Width) - VB6.PixelsToTwipsX(txtIsAdminLicensed.Left) + 100
            End If

            If lngWidthOfLabel > 0 Or lngWidthOfLabel1 > 0 Then

                Dim lngWidthToChangeInTwips As Integer

                ' The larger of the two overlaps is used so one shift clears both label and box
                ' pairs.
                If lngWidthOfLabel < lngWidthOfLabel1 Then
                    lngWidthToChangeInTwips = lngWidthOfLabel1
                Else
                    lngWidthToChangeInTwips = lngWidthOfLabel
                End If

                ' The admin and report manager boxes and the OLAP and viewer labels all move by
                ' the same amount, each converted to twips, shifted and converted back to pixels.
                txtIsAdminLicensed.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtIsAdminLicensed.Left) + lngWidthToChangeInTwips)
                txtRMNGLics.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtRMNGLics.Left) + lngWidthToChangeInTwips)
                lblIsOLAPLicensed.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblIsOLAPLicensed.Left) + lngWidthToChangeInTwips)
                lblRVWRLics.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblRVWRLics.Left) + lngWidthToChangeInTwips)

            End If

            ' Without report viewer support, Edit is hidden and Delete moves to 1275 twips,
            ' converted to pixels.
            If GIntegrator.FeatureSupport.ReportViewer = False Then
                cmdEdit.Visible = False
                cmdDelete.Left = VB6.TwipsToPixelsX(1275)
            End If

        End If

    End Sub

    Private Sub frmRaltazaLicenceManager_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason


        ' The licence object is released here, so any handler running after this point would find
        ' it Nothing.
        mobjRaltazaLicence = Nothing

        ' Cancel is written back unchanged, so this handler never blocks the close.
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmRaltazaLicenceManager_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Closing this form calls ExitApp with 0.
        Call ExitApp(0)
    End Sub


    Public Sub mnuFileClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileClose.Click
        Me.Close()
    End Sub

    Public Sub mnuHelpAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Click
        On Error GoTo mnuAboutERR

        ' IsBICore picks between the integrator's about screen and AboutEvdavia.
        If IsBICore Then
            GIntegrator.ShowAboutScreen()
        Else
            AboutEvdavia(Nothing)
        End If

        Exit Sub

mnuAboutERR:
        Dim strDescription As String = GLOB.AXLentAdmin.GetLabel("FRIENDLY_ERROR", Err.Number, Err.Description)
        MsgBox(strDescription, MsgBoxStyle.OkOnly)
    End Sub

    Public Sub mnuHelpContents_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpContents.Click
        On Error GoTo HelpContentsERR

        ' The help path and file name are joined directly, so GetHelpFilePath has to end with a
        ' separator.
        Dim strHelpFile As String = GetHelpFilePath() & GetHelpFileName()
        If DoesFileExist(strHelpFile, False) Then
            ShellFileByAssosciation(strHelpFile, "chm", "htm")
        Else
            ' A missing file raises a vbObjectError error, so the same friendly-message path below
            ' reports it.
            Err.Raise(vbObjectError, , GLOB.AXLentAdmin.GetLabel("HELP_FILE_NOT_EXIST", strHelpFile))
        End If

        Exit Sub

HelpContentsERR:
        Dim strDescription As String = GLOB.AXLentAdmin.GetLabel("FRIENDLY_ERROR", Err.Number, Err.Description)
        MsgBox(strDescription, MsgBoxStyle.OkOnly)
    End Sub

    Private Sub frmRaltazaLicenceManager_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData keeps modifiers above bit 16 (Shift &H10000, Control &H20000, Alt &H40000), so
        ' integer division by &H10000 gives the VB6-style flags 1, 2 and 4, e.g. Ctrl+Alt gives 6.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error GoTo FormKeyDownERR

        ' ActionKeyCode handles every key before the form's own checks below.
        ActionKeyCode(KeyCode, Shift, Me, "")

        ' Pressing Alt (Keys.Menu) adds the & mnemonic prefix to the button and menu captions so
        ' their access keys become usable.
        If KeyCode = System.Windows.Forms.Keys.Menu Then
            ' When IsSimplyAccounting is true, the Add button's caption alone decides whether all
            ' eight captions get the prefix; otherwise each caption is checked on its own, so none
            ' is prefixed twice.
            If IsSimplyAccounting() Then
                If Strings.Left(cmdAddLicence.Text, 1) <> "&" Then
                    cmdAddLicence.Text = "&" & cmdAddLicence.Text
                    cmdEdit.Text = "&" & cmdEdit.Text
                    cmdDelete.Text = "&" & cmdDelete.Text
                    mnuFile.Text = "&" & mnuFile.Text
                    mnuFileClose.Text = "&" & mnuFileClose.Text
                    mnuHelp.Text = "&" & mnuHelp.Text
                    mnuHelpContents.Text = "&" & mnuHelpContents.Text
                    mnuHelpAbout.Text = "&" & mnuHelpAbout.Text
                End If
            Else
                If Strings.Left(cmdAddLicence.Text, 1) <> "&" Then cmdAddLicence.Text = "&" & cmdAddLicence.Text
                If Strings.Left(cmdEdit.Text, 1) <> "&" Then cmdEdit.Text = "&" & cmdEdit.Text
                If Strings.Left(cmdDelete.Text, 1) <> "&" Then cmdDelete.Text = "&" & cmdDelete.Text
                If Strings.Left(mnuFile.Text, 1) <> "&" Then mnuFile.Text = "&" & mnuFile.Text
                If Strings.Left(mnuFileClose.Text, 1) <> "&" Then mnuFileClose.Text = "&" & mnuFileClose.Text
                If Strings.Left(mnuHelp.Text, 1) <> "&" Then mnuHelp.Text = "&" & mnuHelp.Text
                If Strings.Left(mnuHelpContents.Text, 1) <> "&" Then mnuHelpContents.Text = "&" & mnuHelpContents.Text
                If Strings.Left(mnuHelpAbout.Text, 1) <> "&" Then mnuHelpAbout.Text = "&" & mnuHelpAbout.Text
            End If
        Else
            ' F1 opens help only when IsBICore is true and IsSimplyAccounting is false.
            If KeyCode = System.Windows.Forms.Keys.F1 Then
                If IsBICore() And Not IsSimplyAccounting() Then
                    OpenHelpTopic("", Nothing, "", "")
                End If
            End If
        End If

        Exit Sub

FormKeyDownERR:
        ' AppEventErrorHandler decides the outcome; a result of 4 retries the failing statement
        ' with Resume, and any other result ends the handler.
        Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
            Case 4
                Resume
        End Select
    End Sub
End Class
