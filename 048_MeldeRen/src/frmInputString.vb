''' <summary>
''' Asks the user for one text value in a dialog whose label, text box and buttons come from the
''' hosted inputString control. The constructor fills in the description and default text and caps
''' the length. Load then attaches the control's events and sets the caption. OK or Enter checks the
''' text, and only a non-blank entry that fits the path limits closes the form with DialogResult OK.
''' Callers read InputValue after the dialog returns.
''' </summary>
Public Class frmInputString

#Region "Properties"

    ''' <summary>
    ''' Returns the raw text, untrimmed, even when the dialog was cancelled.
    ''' </summary>
    Public ReadOnly Property InputValue() As String
        Get
            Return inputString.txtInput.Text
        End Get
    End Property
#End Region

#Region "Methods"

    Public Sub New(Optional ByVal Description As String = "", Optional ByVal DefaultValue As String = "")

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        inputString.txtInput.MaxLength = 190
        ' Add any initialization after the InitializeComponent() call.
        inputString.lblDescription.Content = Description
        inputString.txtInput.Text = DefaultValue
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub frmInputString_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        inputString.UpdateLayout()
    End Sub

    Private Sub frmInputString_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelpFile()
    End Sub

    Private Sub frmInputString_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AddHandler inputString.btnOK.Click, AddressOf btnOK_Click
        AddHandler inputString.btnCancel.Click, AddressOf btnCancel_Click
        AddHandler inputString.txtInput.TextChanged, AddressOf txtInputString_TextChanged
        AddHandler inputString.txtInput.KeyUp, AddressOf txtInputString_KeyUp

        'Set form text
        Me.Text = GetResValue("ENTER_A_VALUE_FRMINPUTSTRING", "Enter a Value")

        ' Selecting the default text first lets typing replace it outright.
        inputString.txtInput.SelectAll()
        inputString.txtInput.Focus()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If inputString.txtInput.Text.Trim.Length > 0 Then
            ' Both sides of Or are always evaluated. For example, a 240-character path plus a
            ' 25-character entry gives 265, which is over 260 and is rejected; a 250-character
            ' path is rejected whatever is typed.
            If GetReportingTreesPath.Length + inputString.txtInput.Text.Length > 260 Or GetReportingTreesPath.Length > 248 Then
                Call AppInfoMessage((GetResValue("THE_SPECIFIED_PATH_FRMINPUTSTRING_BTNOK_CLICK", "The specified path, file name or both are too long. The fully qualified file name must be less than 260 characters, and the directory name must be less than 248 characters.")), (GetResValue("FILE_NAME_TOO_LONG_FRMINPUTSTRING_BTNOK_CLICK", "File Name too long")))
                Exit Sub
            Else
                ' Setting DialogResult before Close is what tells the caller the entry passed both
                ' checks.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
                Exit Sub
            End If
        Else
            Call AppInfoMessage((GetResValue("PLEASE_ENTER_A_VALUE_FRMINPUTSTRING_BTNOK_CLICK", "Please enter a value!")), (GetResValue("ENTER_NAME_FRMINPUTSTRING_BTNOK_CLICK", "Enter Name")))
            Exit Sub
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' DialogResult is not set to OK here, so the caller does not see OK.
        Me.Close()
    End Sub

    Private Sub txtInputString_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Enter runs the same checks as the OK button, so the two paths cannot disagree.
    ''' </summary>
    Private Sub txtInputString_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Windows.Input.Key.Enter Then
            btnOK_Click(sender, e)
        End If
    End Sub

#End Region

End Class
