' Presents a dialog that gathers a connection's name, server, catalog, user ID and password, and
' reports through Cancelled whether the user accepted it. One of two setup methods lays the form
' out before it is shown. Build takes the connection type's alias fields and select methods, while
' BuildForAutoConnectLogon hides the name rows and arranges the remaining rows from its arguments.
' Each browse button carries its select method in Tag, and its click handler passes that to
' GetUserSelection, which opens the matching picker. Submit can run TestConnection with the mask,
' scalar SQL and session variable that were set earlier through the write-only properties. Cancel
' and closing the form leave Cancelled True.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports PLLIB.ADO_XTN
Imports PLLIB.ODBC_XTN
Imports PLLIB.OLAP_XTN
Imports PLLIB.COMMON_XTN
Imports PLLIB.COMMONDIALOG_XTN
Imports PLLIB.MoneyFuncs
Imports PLLIB.BOBO_XTN
Imports PLLIB.SaleU_XTN
Imports PLLIB.SystemFunctions

Friend Class frmConnectionInfo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Result flag for the caller: False after a successful Submit, True after Cancel or any close
    ''' of the form, and reset to False in Load.
    ''' </summary>
    Public Cancelled As Boolean

    ''' <summary>
    ''' Copied from the connection type by Build; the auto-connect checkbox uses it to choose which
    ''' placeholder tokens to write.
    ''' </summary>
    Public AutoConnectType As CXLentConTyp.eAutoConnectionSystem

    ''' <summary>
    ''' When True, Submit calls TestConnection before accepting the entries; it is written by the
    ''' ForceConnectVerification property.
    ''' </summary>
    Private mblnForceConnectVerification As Boolean
    ''' <summary>
    ''' Passed as the first TestConnection argument; only BuildForAutoConnectLogon sets it, so after
    ''' Build alone it stays Nothing.
    ''' </summary>
    Private mstrConnectStringMask As String
    ''' <summary>
    ''' This field and the next are always written together by the default property and passed as
    ''' the last two TestConnection arguments.
    ''' </summary>
    Private mstrScalarSQL As String
    Private mstrSessionVariableName As String
    ''' <summary>
    ''' Set by Form_Initialize only when it attached the hook, so that Load detaches it only in that
    ''' case.
    ''' </summary>
    Private mblnMustDetachHook As Boolean
    ''' <summary>
    ''' Default write-only indexed property: the index is stored as the scalar SQL and the assigned
    ''' value as the session variable name, so frm(sql) = name stores both in one statement.
    ''' </summary>
    Default Public WriteOnly Property GetDatabaseInformation(ByVal SQLScalar As String) As String
        Set(ByVal Value As String)
            mstrScalarSQL = SQLScalar
            mstrSessionVariableName = Value
        End Set
    End Property
    ''' <summary>
    ''' Also set from BuildForAutoConnectLogon's ForceConnectVerify argument.
    ''' </summary>
    Public WriteOnly Property ForceConnectVerification() As Boolean
        Set(ByVal Value As Boolean)
            mblnForceConnectVerification = Value
        End Set
    End Property
    ''' <summary>
    ''' Private, so only BuildForAutoConnectLogon supplies the mask.
    ''' </summary>
    Private WriteOnly Property ConnectStringMask() As String
        Set(ByVal Value As String)
            mstrConnectStringMask = Value
        End Set
    End Property
    ''' <summary>
    ''' Checking writes placeholder tokens in place of real values. The eAutoConnPastelPartner type
    ''' fills only server and catalog and leaves user and password as they are. Unchecking clears
    ''' all four fields and discards anything typed before.
    ''' </summary>
    Private Sub chkIsPVSAutoConnect_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkIsPVSAutoConnect.CheckStateChanged


        If chkIsPVSAutoConnect.CheckState = CheckState.Checked Then
            If AutoConnectType = CXLentConTyp.eAutoConnectionSystem.eAutoConnPastelPartner Then
                txtServer.Text = "@PVSSERVER@"
                txtCat.Text = "@PVSDB@"
            Else
                txtServer.Text = "@AUTO_CONN_SERVER@"
                txtCat.Text = "@AUTO_CONN_CATALOG@"
                txtUID.Text = "@AUTO_CONN_USER@"
                txtPWD.Text = "@AUTO_CONN_PASSWORD@"
            End If
        Else
            txtServer.Text = ""
            txtCat.Text = ""
            txtUID.Text = ""
            txtPWD.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' The catalog label's text is passed as the type name for the picker title. A picker that
    ''' returns nothing leaves the catalog field unchanged.
    ''' </summary>
    Private Sub cmdBrowseCAT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseCAT.Click
        Dim strDataSourceName As String
        Dim strTypeCode As String
        Dim eAddMethod As CXLentConTyp.eConAddFlags

        On Error GoTo ErrorHandler

        ' Tag must already hold a select method stored by Build or BuildForAutoConnectLogon;
        ' Option Strict Off lets the Object convert to the enum here.
        eAddMethod = cmdBrowseCAT.Tag

        strTypeCode = lblCat.Text
        strDataSourceName = GetUserSelection(eAddMethod, strTypeCode)
        ' True for any non-empty string; an empty or Nothing result from a cancelled picker fails
        ' the test.
        If strDataSourceName > "" Then
            txtCat.Text = strDataSourceName
        End If

        Exit Sub

    ' Hands the error to AppEventErrorHandler. On vbRetry, Resume reruns the failing statement; on
    ' any other answer the handler returns and the field stays as it was.
    ErrorHandler: 
        Dim lErr As Integer
        Dim sErr, sSource, sHelp As String
        lErr = Err.Number
        sSource = Err.Source
        sErr = Err.Description
        sHelp = Err.HelpFile
        sErr = AppEventErrorHandler(lErr, sSource, sErr, sHelp, CStr(Err.HelpContext), False)
        If sErr = vbRetry Then
            Resume
        End If
    End Sub
    Private Sub cmdBrowseSRV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseSRV.Click
        Dim strDataSourceName As String
        Dim strTypeCode As String
        Dim eAddMethod As CXLentConTyp.eConAddFlags

        On Error GoTo ErrorHandler

        ' Server counterpart of the catalog browse; the select method comes from this button's Tag
        ' and the title text from lblServer.
        eAddMethod = cmdBrowseSRV.Tag

        strTypeCode = lblServer.Text
        strDataSourceName = GetUserSelection(eAddMethod, strTypeCode)
        If strDataSourceName > "" Then
            txtServer.Text = strDataSourceName
        End If
        Exit Sub


    ErrorHandler: 
        Dim lErr As Integer
        Dim sErr, sSource, sHelp As String
        lErr = Err.Number
        sSource = Err.Source
        sErr = Err.Description
        sHelp = Err.HelpFile
        sErr = AppEventErrorHandler(lErr, sSource, sErr, sHelp, CStr(Err.HelpContext), False)
        If sErr = vbRetry Then
            Resume
        End If
    End Sub
    ''' <summary>
    ''' Hides rather than closes, so the caller can still read the fields and Cancelled afterwards.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Cancelled = True
        Me.Hide()
    End Sub
    Private Sub cmdSubmit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSubmit.Click
        On Error GoTo ErrorHandler

        ' The name is required. The auto-connect layout hides this box and fills it with a label,
        ' so that layout passes this check as long as the label text is not empty.
        If Trim(txtNAme.Text) = "" Then
            MsgBox(GLOB.AXLentAdmin.GetLabel("ENTER_CON_NAME"), MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("NO_NAME"))
            Exit Sub
        End If

        ' If TestConnection raises an error, control jumps to ErrorHandler, so the form is not
        ' hidden and Cancelled is not set to False.
        If mblnForceConnectVerification Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            TestConnection(mstrConnectStringMask, txtServer.Text, txtCat.Text, txtUID.Text, txtPWD.Text, mstrSessionVariableName, mstrScalarSQL)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        Cancelled = False
        Me.Hide()
        Exit Sub

ErrorHandler: 
        ' Restores the cursor first, because the error may come while the wait cursor set for
        ' TestConnection is still showing.
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Dim lErr As Integer
        Dim sErr, sSource, sHelp As String
        lErr = Err.Number
        sSource = Err.Source
        sErr = Err.Description
        sHelp = Err.HelpFile
        sErr = AppEventErrorHandler(lErr, sSource, sErr, sHelp, CStr(Err.HelpContext), False)
        ' Retrying reruns the statement that failed, which for a verification failure means
        ' TestConnection again.
        If sErr = vbRetry Then
            Resume
        End If
    End Sub


    ''' <summary>
    ''' Attaches the hook only when no other form is open yet and the DisableFormsToTaskBar session
    ''' value is False. On Error Resume Next ignores failures from GSesh or HookAttach.
    ''' </summary>
    Private Sub Form_Initialize()
        On Error Resume Next
        If Application.OpenForms.Count = 0 Then
            'this would be the first form!!! 
            If GSesh("DisableFormsToTaskBar") = False Then
                HookAttach()
                mblnMustDetachHook = True
            End If
        End If
        On Error GoTo 0
    End Sub
    Private Sub frmConnectionInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Detaches only a hook that this form's own Form_Initialize attached.
        If mblnMustDetachHook Then
            On Error Resume Next
            'this would be the first form!!! 
            If GSesh("DisableFormsToTaskBar") = False Then
                HookDetach()
            End If
            On Error GoTo 0
        End If

        'set to true if the fromm is not submitted!
        Cancelled = False
        ' Chr(Asc("*")) is simply "*", so the password box is always masked, whichever Build
        ' method ran.
        txtPWD.PasswordChar = Chr(Asc("*"))
        If IsAllarixBI() Then
            SetIcon(Me.Handle.ToInt32, "SAI_APPICON")
        End If
    End Sub

    ''' <summary>
    ''' Reads the select methods and auto-connect settings from the connection type cast to
    ''' CXLentConTyp, then releases that reference. After that it uses the IBrowsable's Name, ID and
    ''' RawData fields to label and enable each row.
    ''' </summary>
    Public Sub Build(ByRef IxsaNixConTyp As PLLIB.IBrowsable)
        Dim eAddServer As CXLentConTyp.eConAddFlags
        Dim eAddCatalog As CXLentConTyp.eConAddFlags
        Dim objBrowsable As PLLIB.IBrowsable
        Dim XConTyp As CXLentConTyp

        objBrowsable = IxsaNixConTyp
        XConTyp = XCast.CastXConTyp(IxsaNixConTyp)
        eAddServer = XConTyp.ServerSelectMethod
        eAddCatalog = XConTyp.CatalogSelectMethod
        Dim blnAutoConnectVisible As Boolean = XConTyp.AutoConnectAvailable
        Me.AutoConnectType = XConTyp.AutoConnectType
        Dim strAutoConnectSystemAlias As String = XConTyp.AutoConnectSystemAlias

        XConTyp = Nothing
        With objBrowsable
            txtSys.Text = .Name
            ' The connection type's ID is kept in the Tag for the caller, while the visible box
            ' shows the name.
            txtSys.Tag = .ID


            ' Alias rule, repeated for each row: a null or empty alias keeps the designer label.
            ' "N/A" in any case appends " (N/A)" and disables the text box. Any other value
            ' replaces the label text.
            If MapNull(objBrowsable.RawData.Fields("svr_alias").Value, "") > "" Then
                If UCase(objBrowsable.RawData.Fields("svr_alias").Value) = "N/A" Then
                    lblServer.Text = lblServer.Text & " (N/A)"
                    txtServer.Enabled = False
                    txtServer.BackColor = System.Drawing.SystemColors.Control
                    cmdBrowseSRV.Enabled = False
                Else
                    lblServer.Text = objBrowsable.RawData.Fields("svr_alias").Value
                End If
            End If

            ' The catalog browse button is not disabled here; the txtCat.Enabled test after the
            ' catalog select method disables it later.
            If MapNull(objBrowsable.RawData.Fields("cat_alias").Value, "") > "" Then

                If UCase(objBrowsable.RawData.Fields("cat_alias").Value) = "N/A" Then
                    lblCat.Text = lblCat.Text & " (N/A)"
                    txtCat.Enabled = False
                    txtCat.BackColor = System.Drawing.SystemColors.Control
                Else
                    lblCat.Text = objBrowsable.RawData.Fields("cat_alias").Value
                End If
            End If


            ' The user ID and password rows follow the same alias rule but have no browse button.
            If MapNull(objBrowsable.RawData.Fields("uid_alias").Value, "") > "" Then
                If UCase(objBrowsable.RawData.Fields("uid_alias").Value) = "N/A" Then

                    lblUID.Text = lblUID.Text & " (N/A)"
                    txtUID.Enabled = False
                    txtUID.BackColor = System.Drawing.SystemColors.Control
                Else
                    lblUID.Text = objBrowsable.RawData.Fields("uid_alias").Value
                End If
            End If


            If MapNull(objBrowsable.RawData.Fields("pswd_alias").Value, "") > "" Then
                If UCase(objBrowsable.RawData.Fields("pswd_alias").Value) = "N/A" Then

                    lblPWD.Text = lblPWD.Text & " (N/A)"
                    txtPWD.Enabled = False
                    txtPWD.BackColor = System.Drawing.SystemColors.Control
                Else
                    lblPWD.Text = objBrowsable.RawData.Fields("pswd_alias").Value
                End If
            End If

            ' When auto-connect is unavailable, the checkbox is hidden and the form loses exactly
            ' the checkbox's height, worked out in twips and converted back to pixels.
            If blnAutoConnectVisible Then

                With chkIsPVSAutoConnect
                    .Text = "Use " & strAutoConnectSystemAlias
                    .Visible = True
                End With
            Else
                chkIsPVSAutoConnect.Visible = False
                'UPGRADE_WARNING: Screen property Screen.TwipsPerPixelY has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="048EB43E-2D67-4ABE-A186-7FE22BE874BB"'
                Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(chkIsPVSAutoConnect.Height))
            End If

            With cmdBrowseSRV
                ' Every method listed except eType enables the button; a value not listed leaves
                ' the designer's Enabled state. eOLAPDB is not in this server list.
                If eAddServer = CXLentConTyp.eConAddFlags.eType Then
                    .Enabled = False
                ElseIf eAddServer = CXLentConTyp.eConAddFlags.ePath Then
                    .Enabled = True
                ElseIf eAddServer = CXLentConTyp.eConAddFlags.eFile Then
                    .Enabled = True
                ElseIf eAddServer = CXLentConTyp.eConAddFlags.eDSN Then
                    .Enabled = True
                ElseIf eAddServer = CXLentConTyp.eConAddFlags.ePVDB Then
                    .Enabled = True
                ElseIf eAddServer = CXLentConTyp.eConAddFlags.eSRV Then
                    .Enabled = True
                ElseIf eAddServer = CXLentConTyp.eConAddFlags.ePVDBAUTOCREATEPATH Then
                    .Enabled = True
                ElseIf eAddServer = CXLentConTyp.eConAddFlags.eODBCDriver Then
                    .Enabled = True
                ElseIf eAddServer = CXLentConTyp.eConAddFlags.eMYOBODBCDriver Then
                    .Enabled = True
                End If
                ' A disabled (N/A) server box always disables its browse button, whatever the
                ' method allowed.
                If Not txtServer.Enabled Then .Enabled = False
                ' Stores the method where cmdBrowseSRV_Click reads it.
                .Tag = eAddServer
            End With

            With cmdBrowseCAT
                ' The catalog list accepts eOLAPDB but not the two ODBC driver methods that the
                ' server list accepts.
                If eAddCatalog = CXLentConTyp.eConAddFlags.eType Then
                    .Enabled = False
                ElseIf eAddCatalog = CXLentConTyp.eConAddFlags.ePath Then
                    .Enabled = True
                ElseIf eAddCatalog = CXLentConTyp.eConAddFlags.eFile Then
                    .Enabled = True
                ElseIf eAddCatalog = CXLentConTyp.eConAddFlags.eDSN Then
                    .Enabled = True
                ElseIf eAddCatalog = CXLentConTyp.eConAddFlags.ePVDB Then
                    .Enabled = True
                ElseIf eAddCatalog = CXLentConTyp.eConAddFlags.eSRV Then
                    .Enabled = True
                ElseIf eAddCatalog = CXLentConTyp.eConAddFlags.ePVDBAUTOCREATEPATH Then
                    .Enabled = True
                ElseIf eAddCatalog = CXLentConTyp.eConAddFlags.eOLAPDB Then
                    .Enabled = True
                End If
                If Not txtCat.Enabled Then .Enabled = False
                .Tag = eAddCatalog
            End With

        End With
    End Sub

    ''' <summary>
    ''' Hides the name and type rows and stacks the remaining rows with 50-twip gaps. It sets
    ''' captions, defaults, browse methods, locking and masking, then sizes the form to the lowest
    ''' visible control.
    ''' </summary>
    Public Sub BuildForAutoConnectLogon(ByVal FormCaption As String, Optional ByVal ServerAlias As String = "", Optional ByVal CatalogAlias As String = "", Optional ByVal UserAlias As String = "", Optional ByVal PasswordAlias As String = "", Optional ByVal ServerDefault As String = "", Optional ByVal CatalogDefault As String = "", Optional ByVal UserDefault As String = "", Optional ByVal PasswordDefault As String = "", Optional ByVal SavePasswordDefault As Boolean = True, Optional ByVal ServerAddMethod As CXLentConTyp.eConAddFlags = -1, Optional ByVal CatalogAddMethod As CXLentConTyp.eConAddFlags = -1, Optional ByVal ServerVisible As Boolean = True, Optional ByVal CatalogVisible As Boolean = True, Optional ByVal UserVisible As Boolean = True, Optional ByVal PasswordVisible As Boolean = True, Optional ByVal ConnectionTypeStringMask As String = "", Optional ByVal ForceConnectVerify As Boolean = False, Optional ByVal ServerLocked As Boolean = False, Optional ByVal CatalogLocked As Boolean = False, Optional ByVal ShowSavePasswordOptionVisible As Boolean = True, Optional ByVal MaskServer As Boolean = False, Optional ByVal MaskCatalog As Boolean = False, Optional ByVal MaskUser As Boolean = False)
        Dim intControlTop As Integer
        Dim selLastControl As System.Windows.Forms.Control

        lblConn.Visible = False
        lblConType.Visible = False
        txtNAme.Visible = False
        txtSys.Visible = False
        chkIsPVSAutoConnect.Visible = False
        chkSavePassword.Visible = True
        txtUID.Visible = UserVisible
        lblUID.Visible = UserVisible
        txtPWD.Visible = PasswordVisible
        lblPWD.Visible = PasswordVisible
        txtCat.Visible = CatalogVisible
        lblCat.Visible = CatalogVisible

        If IsAllarixBI() Then
            chkSavePassword.Visible = False
        Else
            ' The save option appears only when the password row is visible and the caller asks
            ' for it, and never under IsAllarixBI.
            chkSavePassword.Visible = PasswordVisible And ShowSavePasswordOptionVisible
        End If

        ' A hidden server row is moved above the client area instead of being hidden. With label
        ' height L and text box height T, the label goes to -(L+T+50), the text box to -T, and
        ' lblCat to -T+T+50 = 50, the slot the server row would have used. Only the server row
        ' collapses; hidden catalog, user and password rows still take their space.
        lblServer.Top = VB6.TwipsToPixelsY(IIf(ServerVisible, 50, -(VB6.PixelsToTwipsY(lblServer.Height) + VB6.PixelsToTwipsY(txtServer.Height) + 50)))
        txtServer.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblServer.Top) + VB6.PixelsToTwipsY(lblServer.Height) + 50)

        cmdBrowseSRV.Top = txtServer.Top
        lblCat.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtServer.Top) + VB6.PixelsToTwipsY(txtServer.Height) + 50)
        txtCat.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblCat.Top) + VB6.PixelsToTwipsY(lblCat.Height) + 50)

        cmdBrowseCAT.Top = txtCat.Top
        lblUID.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtCat.Top) + VB6.PixelsToTwipsY(txtCat.Height) + 50)
        txtUID.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblUID.Top) + VB6.PixelsToTwipsY(lblUID.Height) + 50)

        lblPWD.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtUID.Top) + VB6.PixelsToTwipsY(txtUID.Height) + 50)
        txtPWD.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblPWD.Top) + VB6.PixelsToTwipsY(lblPWD.Height) + 50)

        'Resize the form ---------------------------------------------------
        'UPGRADE_WARNING: Screen property Screen.TwipsPerPixelY has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="048EB43E-2D67-4ABE-A186-7FE22BE874BB"'
        Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtPWD.Top) + VB6.PixelsToTwipsY(txtPWD.Height) + 50 + 500)

        cmdSubmit.Text = "OK"

        ' Places the save-password checkbox on the password row, 50 twips to the right of the
        ' password box.
        chkSavePassword.Top = txtPWD.Top
        chkSavePassword.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtPWD.Left) + VB6.PixelsToTwipsX(txtPWD.Width) + 50)

        ' Each alias that is given gets a colon added; an empty alias keeps the existing label
        ' text.
        If ServerAlias > "" Then
            lblServer.Text = ServerAlias & ":"
        End If


        If CatalogAlias > "" Then
            lblCat.Text = CatalogAlias & ":"
        End If

        If UserAlias > "" Then
            lblUID.Text = UserAlias & ":"
        End If

        If PasswordAlias > "" Then
            lblPWD.Text = PasswordAlias & ":"
        End If

        Me.Text = FormCaption

        ' Fills the hidden name box so Submit's name check passes.
        txtNAme.Text = GLOB.AXLentAdmin.GetLabel("AUTO_CON_DET")
        txtServer.Text = ServerDefault
        txtCat.Text = CatalogDefault
        txtUID.Text = UserDefault

        txtPWD.Text = PasswordDefault
        'UPGRADE_WARNING: MSForms.CheckBoxConstants has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
        chkSavePassword.CheckState = IIf(SavePasswordDefault, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

        ' -1, the default, means no picker, so the button is hidden. Any other value is stored in
        ' Tag for the click handler, and the button is shown and enabled.
        If CInt(ServerAddMethod) <> -1 Then
            cmdBrowseSRV.Tag = ServerAddMethod
            cmdBrowseSRV.Visible = True
            cmdBrowseSRV.Enabled = True
        Else
            cmdBrowseSRV.Visible = False
        End If


        If CInt(CatalogAddMethod) <> -1 Then
            cmdBrowseCAT.Tag = CatalogAddMethod
            cmdBrowseCAT.Visible = True
            cmdBrowseCAT.Enabled = True
        Else
            cmdBrowseCAT.Visible = False
        End If

        ' Switch returns the first control whose condition is True, in the order password, user,
        ' catalog, server. For example, with the password hidden and the user shown, txtUID is
        ' chosen. If all are False it returns Nothing, and txtPWD is used instead.
        selLastControl = Switch(PasswordVisible, txtPWD, UserVisible, txtUID, CatalogVisible, txtCat, ServerVisible, txtServer)
        If selLastControl Is Nothing Then selLastControl = txtPWD

        'UPGRADE_WARNING: Screen property Screen.TwipsPerPixelY has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="048EB43E-2D67-4ABE-A186-7FE22BE874BB"'

        If VB6.PixelsToTwipsY(selLastControl.Top) < VB6.PixelsToTwipsY(cmdCancel.Top) Then selLastControl = cmdCancel

        ' Set here so that Submit can later run TestConnection with this mask.
        ForceConnectVerification = ForceConnectVerify
        ConnectStringMask = ConnectionTypeStringMask

        ' Locking applies only outside IsAllarixBI. ReadOnly keeps the field enabled, unlike the
        ' N/A handling in Build.
        If (ServerLocked And Not IsAllarixBI()) Then
            txtServer.ReadOnly = True
            txtServer.BackColor = System.Drawing.SystemColors.InactiveBorder
        End If

        If (CatalogLocked And Not IsAllarixBI()) Then
            txtCat.ReadOnly = True
            txtCat.BackColor = System.Drawing.SystemColors.InactiveBorder
        End If

        ' Masking reuses PasswordChar; the password box itself is already masked in Load.
        If MaskServer Then txtServer.PasswordChar = "*"
        If MaskCatalog Then txtCat.PasswordChar = "*"
        If MaskUser Then txtUID.PasswordChar = "*"

        If IsAllarixBI() Then
        End If

        ' Uses the bottom of the lowest visible field, or cmdCancel if that sits lower. For
        ' example, a top of 1200 and a height of 300 twips give a form height of 1200+300+50+500 =
        ' 2050 twips, converted to pixels. This replaces the height set earlier from the password
        ' row.
        intControlTop = VB6.PixelsToTwipsY(selLastControl.Top) + VB6.PixelsToTwipsY(selLastControl.Height)
        'UPGRADE_WARNING: Screen property Screen.TwipsPerPixelY has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="048EB43E-2D67-4ABE-A186-7FE22BE874BB"'
        Me.Height = VB6.TwipsToPixelsY(intControlTop + 50 + 500)
        ' Under IsBICore the form gets the integrator's icon and is kept above other windows.
        If IsBICore() Then
            SetFormIcon(Me, GIntegrator.AppIconIDisp)
            SetTopMostWindow(Me.Handle.ToInt32, True)
        End If

    End Sub

    ''' <summary>
    ''' Opens the picker that matches the select method and returns its choice. eType, any method
    ''' not listed, or an empty file or path selection leave the result as Nothing, which the
    ''' callers' &gt; "" test treats as empty. strDataTypName only goes into the picker title.
    ''' </summary>
    Public Function GetUserSelection(ByRef eAddMethod As CXLentConTyp.eConAddFlags, ByRef strDataTypName As String) As String
        Dim strReturn As String
        Dim strDataSourceODBC As String
        Dim strDataSourceName As String
        Dim strTitle, strRestrictPath As String
        Dim strExtenstion, strFilter, strInitalDirectory As String
        Dim blnMultiSelect As Boolean
        Select Case eAddMethod
            Case CXLentConTyp.eConAddFlags.eFile
                'UPGRADE_WARNING: Couldn't resolve default property of object GLOB().AXLentAdmin.GetLabel(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                strDataSourceName = GetFileName("OPEN", "", "", GLOB.AXLentAdmin.GetLabel("SELECT_OBJECT", strDataTypName), "", "", True)
                If strDataSourceName > "" Then strReturn = strDataSourceName

            Case CXLentConTyp.eConAddFlags.ePath
                'UPGRADE_WARNING: Couldn't resolve default property of object GLOB().AXLentAdmin.GetLabel(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                strDataSourceName = GetUserSelectPath(GLOB.AXLentAdmin.GetLabel("SELECT_OBJECT", strDataTypName), Me.Handle.ToInt32, eBIF.BIF_RETURNTEXT, True)
                If strDataSourceName > "" Then strReturn = strDataSourceName

            Case CXLentConTyp.eConAddFlags.eType
                'not used

            Case CXLentConTyp.eConAddFlags.eDSN
                strDataSourceName = UserSelectDSN(False, "", 6000, 4000, Me)
                strReturn = strDataSourceName


            Case CXLentConTyp.eConAddFlags.ePVDB
                ' When the server box names this workstation, in any letter case, an empty string
                ' is passed instead of the name.
                If UCase(txtServer.Text) = UCase(GetWorkstationName()) Then
                    strDataSourceName = UserSelectPVDB("")
                Else
                    strDataSourceName = UserSelectPVDB(txtServer.Text)
                End If

                strReturn = strDataSourceName

            Case CXLentConTyp.eConAddFlags.ePVDBAUTOCREATEPATH
                'UPGRADE_WARNING: Couldn't resolve default property of object GLOB().AXLentAdmin.GetLabel(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                strDataSourceName = GetUserSelectPath(GLOB.AXLentAdmin.GetLabel("SELECT_OBJECT", strDataTypName), Me.Handle.ToInt32, eBIF.BIF_RETURNTEXT, True)
                If strDataSourceName > "" Then strReturn = strDataSourceName
            Case CXLentConTyp.eConAddFlags.eSRV
                strDataSourceName = UserSelectMachine(Me.Handle.ToInt32)
                strReturn = strDataSourceName
            Case CXLentConTyp.eConAddFlags.eOLAPDB
                ' Uses whatever is in the server box at that moment, so the server should be
                ' filled in before browsing OLAP catalogs.
                strDataSourceName = UserSelectOLAPDB(txtServer.Text)
                strReturn = strDataSourceName
            Case CXLentConTyp.eConAddFlags.eODBCDriver
                strDataSourceName = UserSelectODBCDriver(False, "", 6000, 4000, Nothing, Nothing)
                strReturn = strDataSourceName
            Case CXLentConTyp.eConAddFlags.eMYOBODBCDriver

                strDataSourceName = UserSelectMYOBODBCDriver()
                strReturn = strDataSourceName
        End Select
        GetUserSelection = strReturn
    End Function

    Private Sub frmConnectionInfo_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Any close of the form counts as a cancel, including one that follows a successful
        ' Submit.
        Cancelled = True

    End Sub
    Private Sub frmConnectionInfo_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Integer division moves the modifier bits into the low bits: Keys.Shift gives 1, Control
        ' 2 and Alt 4. For example, Ctrl+S has KeyData &H20053, and &H20053 \ &H10000 = 2.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        On Error GoTo ErrorHandler

        ActionKeyCode(KeyCode, Shift, Me)
        Exit Sub

' Same retry-or-ignore handling as the other event handlers; a failed key action does not stop the
' form.
ErrorHandler: 
        Dim lErr As Integer
        Dim sErr, sSource, sHelp, Title As String
        lErr = Err.Number
        sSource = Err.Source
        sErr = Err.Description
        sHelp = Err.HelpFile
        sErr = AppEventErrorHandler(lErr, sSource, sErr, sHelp, CStr(Err.HelpContext), False)
        If sErr = vbRetry Then
            Resume
        End If
    End Sub

End Class
