' The About dialog: on load it fills its title, solution, company and version labels from session
' settings and labels returned by GLOB.AXLentAdmin.GetLabel, with an optional report-set version
' line and a year or version suffix chosen by product checks and SolutionID. It then widens or
' heightens the form so the logo fits, moves labels to fixed positions for some solutions, and
' shows or hides the powered-by image and label. Key presses go to ActionKeyCode and
' CheckForEasterEgg, and the System Info button calls StartSysInfo. Each event handler passes
' failures to AppEventErrorHandler.
Option Strict Off
Option Explicit On
imports BICore.modIxsaNixAdmin.GLOB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmAboutSolution
	Inherits System.Windows.Forms.Form

    'members
    Private Const CONTROL_GAP As Short = 50

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub cmdSysInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSysInfo.Click
        ' Errors from StartSysInfo are passed to the shared handler below, so they never leave the
        ' Sub.
        On Error GoTo AppEventHandler

        StartSysInfo()

        Exit Sub

AppEventHandler:
        Dim lErrNumber As Integer
        Dim sErrSource As String
        Dim sErrDescription As String
        Dim sErrHelpFile As String
        Dim sErrHelpContext As String
        Dim iErrResult As Integer
        lErrNumber = Err.Number
        sErrSource = Err.Source
        sErrDescription = Err.Description
        sErrHelpFile = Err.HelpFile
        sErrHelpContext = Err.HelpContext
        ' The Err fields are copied to locals, passed by reference to AppEventErrorHandler, then
        ' written back. A result of 4 makes Resume run the failing statement again; any other
        ' result ends the Sub.
        iErrResult = AppEventErrorHandler(lErrNumber, sErrSource, sErrDescription, sErrHelpFile, sErrHelpContext, False)
        Err.HelpFile = sErrHelpFile
        Err.Description = sErrDescription
        Err.Source = sErrSource
        Err.Number = lErrNumber
        If iErrResult = 4 Then Resume
    End Sub

    Private Sub Form_Initialize()
        On Error Resume Next

        ' Attaches the hook only when the session allows forms on the taskbar and Windows is Vista
        ' or later, or when running in the IDE. The Load handler detaches it under the same test.
        If GSesh.Item("DisableFormsToTaskBar") = False Then
            If IsThisWinVistaOrLater() Or RunningInIDE() = True Then
                HookAttach()
            End If
        End If
    End Sub

    Private Sub frmAboutSolution_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' The modifier flags sit above the low 16 bits of KeyData, so integer division by &H10000
        ' gives the VB6-style Shift mask: Shift+key gives 1, Ctrl+key gives 2, Alt+key gives 4.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error GoTo AppEventHandler

        Call ActionKeyCode(KeyCode, Shift, Me, "")

        Exit Sub

AppEventHandler:
        Dim lErrNumber As Integer
        Dim sErrSource As String
        Dim sErrDescription As String
        Dim sErrHelpFile As String
        Dim sErrHelpContext As String
        Dim iErrResult As Integer
        lErrNumber = Err.Number
        sErrSource = Err.Source
        sErrDescription = Err.Description
        sErrHelpFile = Err.HelpFile
        sErrHelpContext = Err.HelpContext
        iErrResult = AppEventErrorHandler(lErrNumber, sErrSource, sErrDescription, sErrHelpFile, sErrHelpContext, False)
        Err.HelpFile = sErrHelpFile
        Err.Description = sErrDescription
        Err.Source = sErrSource
        Err.Number = lErrNumber
        If iErrResult = 4 Then Resume
    End Sub

    Private Sub frmAboutSolution_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        If GSesh.Item("DisableFormsToTaskBar") = False Then
            If IsThisWinVistaOrLater() Or RunningInIDE() = True Then
                HookDetach()
            End If
        End If

        On Error GoTo AppEventHandler

        On Error Resume Next

        ' All labelling and resizing below runs only when branding is on or IsAllarixBI is true.
        ' Otherwise the designer text and layout stay, and only the visibility block further down
        ' runs.
        If GSesh.Item("BrandingEnabled") Or IsAllarixBI() Then
            ' Loads the branding images stored under the keys "icon_app" and "splash_logo" into
            ' the form icon and the logo picture box.
            BrandingBlobToFormIcon("icon_app", Me)

            BrandingBlobToPictureCtrl("splash_logo", Me.picLogo)

            If IsAllarixBI() Then
                ' The title bar and the solution label get the same text, the system name followed
                ' by its dotted version.
                Me.Text = GetAllaRixpacSystemName() & " " & GetRaltazaNumericDotVersion()
                Me.lblSolution.Text = GetAllaRixpacSystemName() & " " & GetRaltazaNumericDotVersion()
                ' Allarix builds also show lblCompany below, so this leaves that label visible but
                ' empty.
                Me.lblCompany.Text = ""
            Else
                Me.Text = CStr(GSesh.Item("BrandingSolutionName"))
                Me.lblSolution.Text = CStr(GSesh.Item("BrandingSolutionName"))
                ' The LICENSED_TO label is formatted with the session's CompanyName as its
                ' argument.
                Me.lblCompany.Text = GLOB.AXLentAdmin.GetLabel("LICENSED_TO", New Object() {GSesh.Item("CompanyName")})
            End If


            ' Major, minor and revision come from the running assembly. MapBlank puts the
            ' UNKNOWN_HEAD label in place of a blank metabase version.
            Me.lblVersion.Text = GLOB.AXLentAdmin.GetLabel("APP_VERSION_INFO_AND_MB", New Object() {My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Revision, modCommonExtensions.MapBlank(GetMetabaseVersion(), GLOB.AXLentAdmin.GetLabel("UNKNOWN_HEAD", Nothing))})
            'add BOTS version info if available
            lblVersion.Text = lblVersion.Text & GetReportSetVerLabel()

            'v11-AddNewSolutions- for now display v11 in the solution product 
            If gblnPastelLowVer Or gblnPastelHighVer Or IsPastelAuditorBIProduct() Then
                ' The branches are tested in order and only the first match adds a suffix. For
                ' example, SolutionID 18 gets " 2009", IDs 2 and 26 get nothing, and any ID that
                ' matches no test gets " 2005".
                If IsPastelV11BIProduct() = True Then
                    lblSolution.Text = lblSolution.Text & " Version 11"
                ElseIf IsPastelXpressV11BIProduct = True Then
                    lblSolution.Text = lblSolution.Text & " Version 11"
                ElseIf GSesh.Item("SolutionID") = 10 Then
                    Me.lblSolution.Text = Me.lblSolution.Text & " 2007"
                ElseIf (GSesh.Item("SolutionID") = 18) Or IsPastel2009BIProduct() Then
                    Me.lblSolution.Text = Me.lblSolution.Text & " 2009"
                ElseIf GSesh.Item("SolutionID") = 13 Then
                    Me.lblSolution.Text = Me.lblSolution.Text & " 2007"
                ElseIf (GSesh.Item("SolutionID") = 19) Or IsPastelXpress2009BIProduct() Then
                    Me.lblSolution.Text = Me.lblSolution.Text & " 2009"
                ElseIf GSesh.Item("SolutionID") = 17 Then
                    Me.lblSolution.Text = Me.lblSolution.Text & " 2007"
                ElseIf GSesh.Item("SolutionID") = 4 Then
                    Me.lblSolution.Text = Me.lblSolution.Text & " 2007"
                ElseIf GSesh.Item("SolutionID") = 2 Then
                    Me.lblSolution.Text = Me.lblSolution.Text & ""
                ElseIf GSesh.Item("SolutionID") = 26 Then
                    Me.lblSolution.Text = Me.lblSolution.Text & ""
                Else
                    Me.lblSolution.Text = Me.lblSolution.Text & " 2005"
                End If

            End If

            ' Sizes are compared and computed in twips and converted back to pixels. The form is
            ' widened to the logo width plus 500 twips, and OK is placed 500 twips from the right
            ' edge with System Info below it. With a 375-twip button and a 3000-twip client
            ' height, OK's top is 3000-750-200-50 = 2000 and System Info's top is 2425, which
            ' leaves a gap of exactly CONTROL_GAP.
            If VB6.PixelsToTwipsX(Me.Width) < VB6.PixelsToTwipsX(Me.picLogo.Width) Then
                Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.picLogo.Width) + 500)
                Me.cmdOK.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Me.cmdOK.Width) - 500)
                Me.cmdSysInfo.Left = Me.cmdOK.Left
                Me.cmdOK.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - (2 * VB6.PixelsToTwipsY(Me.cmdOK.Height)) - 200 - CONTROL_GAP)
                Me.cmdSysInfo.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - (1 * VB6.PixelsToTwipsY(Me.cmdOK.Height)) - 200)
            End If
            If VB6.PixelsToTwipsY(Me.Height) < VB6.PixelsToTwipsY(Me.picLogo.Top) + VB6.PixelsToTwipsY(Me.picLogo.Height) Then
                ' The new height repeats the logo's top offset so there is space above and below
                ' it. A logo at top 120 with height 1500 gives 3*120+1500 = 1860 twips.
                Me.Height = VB6.TwipsToPixelsY((3 * VB6.PixelsToTwipsY(Me.picLogo.Top)) + VB6.PixelsToTwipsY(Me.picLogo.Height))
            End If

            If GSesh.Item("SolutionID") = 1 Or _
            GSesh.Item("SolutionID") = 10 Or _
            GSesh.Item("SolutionID") = 18 Or _
            GSesh.Item("SolutionID") = 17 Or _
            GSesh.Item("SolutionID") = 13 Or _
            GSesh.Item("SolutionID") = 19 Or GSesh.Item("SolutionID") = 4 Or IsSageBICProduct() Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
                ' For these solutions, the four labels are moved to fixed twip positions, whatever
                ' their designer positions were.
                Me.lblSolution.Left = VB6.TwipsToPixelsX(1995)
                Me.lblSolution.Top = VB6.TwipsToPixelsY(1065)

                Me.lblCompany.Left = VB6.TwipsToPixelsX(2115)
                Me.lblCompany.Top = VB6.TwipsToPixelsY(1785)

                Me.lblLicenseLevel.Left = VB6.TwipsToPixelsX(2115)
                Me.lblLicenseLevel.Top = VB6.TwipsToPixelsY(2265)

                Me.lblVersion.Left = VB6.TwipsToPixelsX(1995)
                Me.lblVersion.Top = VB6.TwipsToPixelsY(1425)
            End If

        End If

        ' This visibility block runs whether or not branding is enabled. lblCompany is shown for
        ' these products and hidden for all others.
        If IsSybizVisionBIProduct() Or IsVIPBIProduct() Or IsSageBICProduct() Or IsEvdaviaWGE() Or IsAllarixBI() Then
            Me.lblCompany.Visible = True

            Me.lblPoweredBy.Visible = True
            Me.imgPoweredBy.Visible = True
            Me.lblPoweredBy.Top = VB6.TwipsToPixelsY(100)
            Me.imgPoweredBy.Top = VB6.TwipsToPixelsY(100)
            ' Right-aligns the powered-by image with the logo's right edge, and puts its label 100
            ' twips to the left of the image, both 100 twips from the top.
            Me.imgPoweredBy.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.picLogo.Left) + VB6.PixelsToTwipsX(Me.picLogo.Width) - VB6.PixelsToTwipsX(Me.imgPoweredBy.Width))
            Me.lblPoweredBy.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.picLogo.Left) + VB6.PixelsToTwipsX(Me.picLogo.Width) - VB6.PixelsToTwipsX(Me.imgPoweredBy.Width) - VB6.PixelsToTwipsX(Me.lblPoweredBy.Width) - 100)
        Else
            Me.lblCompany.Visible = False

            Me.lblPoweredBy.Visible = False
            Me.imgPoweredBy.Visible = False
        End If

        Exit Sub

AppEventHandler:
        Dim lErrNumber As Integer
        Dim sErrSource As String
        Dim sErrDescription As String
        Dim sErrHelpFile As String
        Dim sErrHelpContext As String
        Dim iErrResult As Integer
        lErrNumber = Err.Number
        sErrSource = Err.Source
        sErrDescription = Err.Description
        sErrHelpFile = Err.HelpFile
        sErrHelpContext = Err.HelpContext
        iErrResult = AppEventErrorHandler(lErrNumber, sErrSource, sErrDescription, sErrHelpFile, sErrHelpContext, False)
        Err.HelpFile = sErrHelpFile
        Err.Description = sErrDescription
        Err.Source = sErrSource
        Err.Number = lErrNumber
        If iErrResult = 4 Then Resume
    End Sub

    Private Sub picLogo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles picLogo.KeyPress
        ' Converts the typed character to its character code and passes it to the VB6-style
        ' overload below.
        picLogo_KeyPress(CShort(Asc(eventArgs.KeyChar)))
    End Sub

    Private Sub picLogo_KeyPress(ByRef KeyAscii As Short)
        Call CheckForEasterEgg(KeyAscii, Me)
    End Sub

    Private Function GetReportSetVerLabel() As String
        Dim retVal As String
        Dim reportSetVer As String
        On Error Resume Next

        ' MapNull turns a null version into an empty string. If the call fails, the Err check
        ' below gives an empty result instead of raising the error.
        reportSetVer = MapNull(GetMetadataReportSetVersion, "")

        'If there isn't a version available, don't add extra information to the label.
        If Err.Number = 0 Then
            On Error GoTo 0
            ' Comparing with "" as a string is true for any non-empty value. A version of "0" is
            ' treated like a missing one.
            If reportSetVer > "" And reportSetVer <> "0" Then
                ' The label starts with a newline, so the caller can append it to lblVersion as a
                ' separate line.
                retVal = vbNewLine & GLOB.AXLentAdmin.GetLabel("REPORT_SET_VERSION", New Object() {reportSetVer})
            Else
                retVal = ""
            End If
        Else
            On Error GoTo 0
            retVal = ""
        End If

        GetReportSetVerLabel = retVal
    End Function
End Class
