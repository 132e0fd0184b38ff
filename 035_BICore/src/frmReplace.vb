Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmReplace
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set True only by cmdCancel, which is also the form's CancelButton, so Escape sets it too.
    ''' </summary>
    Public Cancel As Boolean

    Private menumMode As eFindMode

    Enum eFindMode
        eReplace = 1
        eFind = 2
        eReplaceExtended = 3
    End Enum

    Private Const CONTROL_GAP As Integer = 50

    Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCancel.Click
        Cancel = True
        ' Hide keeps the form and its controls alive, so the caller can still read Cancel and the
        ' text and option properties.
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOK.Click
        Cancel = False
        Me.Hide()
    End Sub

    'loads the string to replace the find string
    Public Property ReplaceWith() As String
        Get
            ' Returns the string placed in the "With" box.
            ReplaceWith = txtReplaceWith.Text
        End Get
        Set(ByVal value As String)
            txtReplaceWith.Text = value
        End Set
    End Property

    'loads the string to be searched for and replaced
    Public Property ReplaceWhat() As String
        Get
            ReplaceWhat = txtFindWhat.Text
        End Get
        Set(ByVal value As String)
            txtFindWhat.Text = value
        End Set
    End Property

    ' Should any Names be replaced?
    Public ReadOnly Property ReplaceNames() As Boolean
        Get
            ' Set to the value of the chkNames CheckBox control.
            ReplaceNames = chkNames.CheckState = CheckState.Checked
        End Get
    End Property

    'Should any Excel formulae be modified?
    Public ReadOnly Property ReplaceExcelFormulae() As Boolean
        Get
            ' Set to the value of the chkExcelExpressions CheckBox control.
            ReplaceExcelFormulae = chkExcelExpressions.CheckState = CheckState.Checked
        End Get
    End Property

    ' Should any ReportContainer links be replaced?
    Public ReadOnly Property ReplaceContainer() As Boolean
        Get
            ' Set to the value of the chkContainer CheckBox control.
            ReplaceContainer = chkContainer.CheckState = CheckState.Checked
        End Get
    End Property

    ' Should any Data Field links be replaced?
    Public ReadOnly Property ReplaceDataFields() As Boolean
        Get
            ' Set to the value of the chkDataFields CheckBox control.
            ReplaceDataFields = chkDataFields.CheckState = CheckState.Checked
        End Get
    End Property

    ' Should any SQL Expressions be replaced?
    Public ReadOnly Property ReplaceSQLExpressions() As Boolean
        Get
            ' Set to the value of the chkExpressions CheckBox control.
            ReplaceSQLExpressions = chkExpressions.CheckState = CheckState.Checked
        End Get
    End Property

    ' Should any Expression Lookups be replaced?
    Public ReadOnly Property ReplaceLookups() As Boolean
        Get
            ' Set to the value of the chLookups CheckBox control.
            ReplaceLookups = chLookups.CheckState = CheckState.Checked
        End Get
    End Property

    'Should pass through variables be modified?
    Public ReadOnly Property ReplacePassThroughVars() As Boolean
        Get
            ReplacePassThroughVars = chkPassThroughVars.CheckState = CheckState.Checked
        End Get
    End Property

    'Should any Expression Source fields be replaced?
    Public ReadOnly Property ReplaceSourceField() As Boolean
        Get
            ReplaceSourceField = chkExpressionSource.CheckState = CheckState.Checked
        End Get
    End Property

    Public WriteOnly Property UsageMode() As eFindMode
        Set(ByVal Value As eFindMode)

            menumMode = Value

        End Set
    End Property

    Private Sub Form_Initialize()

        ' Without a UsageMode call, the full designer layout with both option groups is used.
        menumMode = eFindMode.eReplaceExtended

    End Sub

    Private Sub frmReplace_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Layout is only adjusted here, so UsageMode must be set before the form is first shown.
        ' The hidden check boxes keep their designer Checked state, so every Replace* flag reads
        ' True in this mode.
        If menumMode = eFindMode.eReplace Then
            ' Pixels go to twips, get a 50-twip gap, and come back. At 96 DPI (15 twips per
            ' pixel): 35 + 19 = 54 px = 810 twips, plus 50 = 860 twips, which CInt rounds to 57
            ' px.
            cmdOK.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtReplaceWith.Top) + VB6.PixelsToTwipsY(txtReplaceWith.Height) + CONTROL_GAP))
            cmdCancel.Top = cmdOK.Top
            Me.Height = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdCancel.Top) + VB6.PixelsToTwipsY(cmdCancel.Height) + CONTROL_GAP + 550))
            Me.Text = "Find and Replace"
            fraIncludes.Visible = False
            fraTypes.Visible = False
        End If
        If menumMode = eFindMode.eFind Then
            Me.Text = "Find"
            txtReplaceWith.Visible = False
            lblReplaceWith.Visible = False
            cmdOK.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtFindWhat.Top) + VB6.PixelsToTwipsY(txtFindWhat.Height) + CONTROL_GAP))
            cmdCancel.Top = cmdOK.Top
            Me.Height = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdCancel.Top) + VB6.PixelsToTwipsY(cmdCancel.Height) + CONTROL_GAP + 550))
            fraIncludes.Visible = False
            fraTypes.Visible = False
        End If
    End Sub

    Private Sub txtFindWhat_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtFindWhat.Enter
        ' Errors from CoverText are ignored so entering the box never raises.
        On Error Resume Next
        CoverText(txtFindWhat)
    End Sub

    Private Sub txtReplaceWith_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtReplaceWith.Enter
        On Error Resume Next
        CoverText(txtReplaceWith)
    End Sub

    Private Sub frmReplace_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        ' KeyData keeps modifiers above bit 16 (Shift &H10000, Control &H20000, Alt &H40000), so
        ' this gives the VB6-style Shift value 1, 2 or 4; Ctrl+F (&H20046) gives 2.
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)
        On Error GoTo ErrorHandler
        ActionKeyCode(KeyCode, Shift, Me, "")
        Exit Sub
ErrorHandler:
        ' Retry re-runs ActionKeyCode; any other result ends the handler silently.
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
    End Sub

End Class
