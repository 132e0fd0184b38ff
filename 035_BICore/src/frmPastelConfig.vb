' A dialog that collects what is needed to create a database name for a Pastel company's data
' folder: the DDF folder, the DAT folder, an optional remote server, and a user and password. Load
' fills the fields from session values in GSesh, then calls the remote-server and show-details
' handlers directly so the dependent controls and the form height match the saved setting. Each
' browse button accepts a folder only if it holds matching *.ddf or *.dat files. OK passes the
' database name kept in fraPastel.Tag, along with the fields, to CreatePVDBNameForDATPAth, and
' status locks the form while that runs. Errors go to AppEventErrorHandler, where Retry re-runs
' the failing statement.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Friend Class frmPastelConfig
    Inherits System.Windows.Forms.Form

    Private mstrServer As String

    ''' <summary>
    ''' Heights are in twips and are converted to pixels wherever they are applied; the small height
    ''' collapses the form, and the large one shows the details area.
    ''' </summary>
    Private Const FORM_HEIGHT_SMALL As Integer = 2620
    Private Const FORM_HEIGHT_LARGE As Integer = 6020

    ''' <summary>
    ''' Turning the option on fills the server name from session value "PervasiveServer" and the
    ''' user name with "Administrator"; turning it off blanks both, so any edits are lost on each
    ''' toggle. The password is blanked in both states.
    ''' </summary>
    Private Sub chkPervasiveServer_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPervasiveServer.CheckStateChanged
        Dim bChecked As Boolean

        bChecked = (chkPervasiveServer.CheckState = CheckState.Checked)

        With txtxPVSServer
            .Text = IIf(bChecked, GSesh.Item("PervasiveServer"), "")
            .ReadOnly = Not bChecked
            .Enabled = bChecked
            ' IIf evaluates both colours and keeps one: the system Control grey when disabled,
            ' white when enabled, converted through OLE colour values.
            .BackColor = System.Drawing.ColorTranslator.FromOle(IIf(Not bChecked, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White)))
        End With

        ' The save checkbox always ends up with the same state as the remote-server checkbox.
        chkSave.CheckState = chkPervasiveServer.CheckState

        With txtUSer
            .Text = IIf(bChecked, "Administrator", "")
            .ReadOnly = Not bChecked
            .Enabled = bChecked
            .BackColor = System.Drawing.ColorTranslator.FromOle(IIf(Not bChecked, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White)))
        End With

        With txtPswd
            .Text = IIf(bChecked, "", "")
            .ReadOnly = Not bChecked
            .Enabled = bChecked
            .BackColor = System.Drawing.ColorTranslator.FromOle(IIf(Not bChecked, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White)))
        End With

        lblUser.Enabled = bChecked
        lblPswd.Enabled = bChecked
        lblPVSServer.Enabled = bChecked
        imgUser.Enabled = bChecked
        imgPVSServer.Enabled = bChecked
        fraPervasive.Enabled = bChecked

    End Sub

    Private Sub chkShowDetails_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowDetails.CheckStateChanged
        If chkShowDetails.CheckState = CheckState.Checked Then
            'Show details
            Me.Height = VB6.TwipsToPixelsY(FORM_HEIGHT_LARGE)
        Else
            Me.Height = VB6.TwipsToPixelsY(FORM_HEIGHT_SMALL)
        End If
        ' The form is re-centred because the height changed.
        CentreFormOnScreen(Me)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        Me.Close()
    End Sub

    Private Sub cmdDDFFilePath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDDFFilePath.Click
        Dim strResult As String
        On Error GoTo cmdDDFFilePath_ERROR

        '****************************************************************************

        strResult = GetUserSelectPath(GLOB.AXLentAdmin.GetLabel("PAS_DDF_LOC_PROMPT", Nothing), Me.Handle.ToInt32, modCommonDialog.eBIF.BIF_RETURNONLYFSDIRS, False)

        ' An empty result, for example from a cancelled dialog, leaves the text box unchanged.
        If strResult > "" Then
            ' The path goes through PathToUNC and WrapPath before the wildcard is appended, and
            ' this is the form stored in the text box.
            strResult = WrapPath(PathToUNC(strResult))

            If DoesFileExist(strResult & "*.ddf", False) Then
                txtDDFPath.Text = strResult
            Else
                ' Raising the named error jumps to the handler below, which shows it, and the text
                ' box keeps its old value.
                Call GLOB.AXLentAdmin.Errors.Item("NO_DDF_FILES").RaiseMe()
            End If
        End If

        Exit Sub
        '****************************************************************************

cmdDDFFilePath_ERROR:
        ' Retry re-executes the statement that raised the error; any other answer ends the handler
        ' without further action.
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False) = MsgBoxResult.Retry Then Resume


    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim sErrDescription As String
        Dim lErrNum As Integer

        On Error GoTo cmdOK_Click_ERROR

        '****************************************************************************

        status(GLOB.AXLentAdmin.GetLabel("CREATING_PVS_DB", Nothing))

        ' Resume Next makes a failure in the create call land in Err instead of the generic
        ' handler, so it can be reported under a specific error.
        On Error Resume Next
        ' The server argument is empty whenever the remote option is unchecked. fraPastel.Tag
        ' holds the raw database name stored during Load.
        Call CreatePVDBNameForDATPAth(fraPastel.Tag, IIf(chkPervasiveServer.CheckState = CheckState.Checked, txtxPVSServer.Text, ""), txtDDFPath.Text, txtOpenDATPath.Text, txtUSer.Text, txtPswd.Text, False)

        If Err.Number <> 0 Then

            ' Err is copied first because the next On Error statement clears it.
            sErrDescription = Err.Description
            lErrNum = Err.Number

            On Error GoTo cmdOK_Click_ERROR

            ' The form is unlocked before the error is shown, so the user can correct the fields.
            status("")

            Call GLOB.AXLentAdmin.Errors.Item("PASTEL_AUTOCONNECT_FAILED_TO_CREATE_DB").RaiseMe(New Object() {sErrDescription})

        Else

            On Error GoTo cmdOK_Click_ERROR

            status("")

            Dim strOK As String = GLOB.AXLentAdmin.GetLabel("PVS_DB_NAME_CREATED", Nothing)
            ' In these launch modes a report was being run, so the success message also tells the
            ' user to re-run it.
            If eLaunchMode = eRunMode.eActiveX Or _
             eLaunchMode = eRunMode.ePipFile Or _
             eLaunchMode = eRunMode.eShortCut Or _
             eLaunchMode = eRunMode.eShortCutGroup Or _
             eLaunchMode = eRunMode.eShortCutGroupNoAbort _
       Then
                strOK &= vbNewLine & vbNewLine & GLOB.AXLentAdmin.GetLabel("RE_RUN_REPORT", Nothing)
            End If

            ' The dialog closes after the success message.
            MsgBox(strOK, MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("SUCCESS_CREATE_DATA_LINK", Nothing), "", 0)
        End If
        Me.Hide()
        Me.Close()

        Exit Sub
        '****************************************************************************

cmdOK_Click_ERROR:
        ' status("") restores the normal cursor and re-enables the form before the error dialog
        ' appears.
        status("")
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False) = MsgBoxResult.Retry Then Resume

    End Sub

    ''' <summary>
    ''' Works like the DDF browse, but it checks for *.dat files and raises NO_DAT_FILES.
    ''' </summary>
    Private Sub cmdOpenDATPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenDATPath.Click
        Dim strResult As String

        On Error GoTo cmdOpenDATPath_ERROR

        '****************************************************************************
        strResult = GetUserSelectPath(GLOB.AXLentAdmin.GetLabel("PAS_CO_DAT_LOC_PROMPT", Nothing), Me.Handle.ToInt32, modCommonDialog.eBIF.BIF_RETURNONLYFSDIRS, False)

        If strResult > "" Then
            strResult = WrapPath(PathToUNC(strResult))

            If DoesFileExist(strResult & "*.dat", False) Then
                txtOpenDATPath.Text = strResult
            Else
                Call GLOB.AXLentAdmin.Errors.Item("NO_DAT_FILES").RaiseMe()
            End If
        End If
        Exit Sub
        '****************************************************************************

cmdOpenDATPath_ERROR:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False) = MsgBoxResult.Retry Then Resume


    End Sub


    ''' <summary>
    ''' Attaches the hook only when DisableFormsToTaskBar is False, the process is BIEngine or
    ''' BICore, and Windows is Vista or later. Resume Next ignores any failure in these checks or in
    ''' the hook.
    ''' </summary>
    Private Sub Form_Initialize()
        On Error Resume Next
        If GSesh.Item("DisableFormsToTaskBar") = False Then
            If (IsBIEngine() = True Or IsBICore() = True) Then
                If IsThisWinVistaOrLater() = True Then
                    HookAttach()
                End If
            End If
        End If
    End Sub

    Private Sub frmPastelConfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sToolTip As String


        On Error Resume Next
        ' Detaches the hook under the same three conditions that Form_Initialize uses to attach
        ' it; any failure here is ignored.
        If GSesh.Item("DisableFormsToTaskBar") = False Then
            If (IsBIEngine() = True Or IsBICore() = True) Then
                If IsThisWinVistaOrLater() = True Then
                    HookDetach()
                End If
            End If
        End If
        ' GoTo 0 turns off Resume Next before the real error handler is installed.
        On Error GoTo 0


        On Error GoTo Form_Load_Error

        'When a Pastel company file is selected as a data source, this screen  displays to help the user define the  name of a corresponding Pervasive dataset which will be created
        If eLaunchMode = eRunMode.eAdmin Then
            sToolTip = GLOB.AXLentAdmin.GetLabel("ACCESSING_DATA_FUNC", Nothing)
        Else
            sToolTip = GLOB.AXLentAdmin.GetLabel("RUNNING_REPORT_FUNC", Nothing)
        End If

        ' Every branch sets the same message. Only SolutionID 4 also replaces "Pastel" with
        ' "Payroll" in the caption and both path labels.
        If GSesh.Item("SolutionID") = 10 Or _
            GSesh.Item("SolutionID") = 18 Or _
            GSesh.Item("SolutionID") = 13 Or _
            GSesh.Item("SolutionID") = 19 Or _
            GSesh.Item("SolutionID") = 17 Or _
            IsPastelV11BIProduct() = True Or _
            IsPastelXpressV11BIProduct() = True Then
            lblMessage.Text = GLOB.AXLentAdmin.GetLabel("FIRST_PASTEL_CO_ACCESS", sToolTip, gstrSystemName)
        ElseIf GSesh.Item("SolutionID") = 4 Then
            lblMessage.Text = GLOB.AXLentAdmin.GetLabel("FIRST_PASTEL_CO_ACCESS", sToolTip, gstrSystemName)
            Me.Text = Replace(Me.Text, "Pastel", "Payroll")
            lblDDFPath.Text = Replace(lblDDFPath.Text, "Pastel", "Payroll")
            lblOpenDATPath.Text = Replace(lblOpenDATPath.Text, "Pastel", "Payroll")
        Else
            lblMessage.Text = GLOB.AXLentAdmin.GetLabel("FIRST_PASTEL_CO_ACCESS", sToolTip, gstrSystemName)
        End If

        ToolTip1.SetToolTip(txtUSer, GLOB.AXLentAdmin.GetLabel("FIRST_PASTEL_CO_ACCESS_CLI_SERVER", gstrSystemName))
        ' The password tooltip reuses the user tooltip text.
        ToolTip1.SetToolTip(txtPswd, ToolTip1.GetToolTip(txtUSer))

        ' The form starts collapsed, and the show-details call below may expand it.
        Me.Height = VB6.TwipsToPixelsY(FORM_HEIGHT_SMALL)

        txtDDFPath.Text = GSesh.Item("DefaultDDFPath")
        txtOpenDATPath.Text = GSesh.Item("PastelCompanyPath")
        fraPastel.Text = Replace(fraPastel.Text, "%1", GSesh.Item("PastelDatabase"))
        ' Tag keeps the plain database name because the frame caption has %1 replaced for display,
        ' and cmdOk_Click reads it from here.
        fraPastel.Tag = GSesh.Item("PastelDatabase")

        chkPervasiveServer.CheckState = IIf(GSesh.Item("UseRemotePervasiveServer"), System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        ' Setting CheckState raises CheckStateChanged only when the value changes, so the handler
        ' is also called explicitly to initialise the controls when the saved state equals the
        ' default.
        chkPervasiveServer_CheckStateChanged(chkPervasiveServer, New System.EventArgs())

        chkPervasiveServer.CheckState = IIf(GSesh.Item("UseRemotePervasiveServer"), System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkPervasiveServer_CheckStateChanged(chkPervasiveServer, New System.EventArgs())

        ' Details are expanded whenever a remote server is in use, so the server, user and
        ' password fields are visible.
        chkShowDetails.CheckState = IIf(GSesh.Item("UseRemotePervasiveServer"), System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkShowDetails_CheckStateChanged(chkShowDetails, New System.EventArgs())

        ' A failure to load the icon or apply branding is ignored, so Load still finishes.
        On Error Resume Next
        picQuestion.Image = VB6.LoadResPicture("REPORTENTPASSTHROUGHPARAM", VB6.LoadResConstants.ResIcon)

        If GSesh.Item("BrandingEnabled") Then Call BrandingBlobToFormIcon("icon_app", Me)

        Exit Sub

Form_Load_Error:

        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False) = MsgBoxResult.Retry Then Resume
    End Sub

    Private Sub lblMessage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblMessage.Click

    End Sub

    ''' <summary>
    ''' A non-empty message disables the form and shows the wait cursor, and an empty one (message
    ''' &lt;= "") restores both. For example, status("Creating") gives bEnable False: the form is
    ''' disabled with WaitCursor. DoEvents repaints the status text before a long call blocks the UI
    ''' thread.
    ''' </summary>
    Private Sub status(ByVal message As String)

        Dim bEnable As Boolean
        bEnable = (message <= "")
        staStatus.Text = message
        Me.Enabled = bEnable
        Me.Cursor = IIf(bEnable, System.Windows.Forms.Cursors.Default, System.Windows.Forms.Cursors.WaitCursor)
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
