''' <summary>
''' Asks for one line of text (a reporting tree name) in the hosted InputString control.
''' </summary>
Friend Class frmInputString

    Private mobjController As ReportingTreeUIController

    ''' <summary>
    ''' The untrimmed text; read it after the dialog returns OK.
    ''' </summary>
    Public ReadOnly Property InputValue() As String
        Get
            Return inputString.txtInput.Text
        End Get
    End Property

    Public Sub New(ByVal controller As ReportingTreeUIController, ByVal Description As String, ByVal DefaultValue As String)
        InitializeComponent()
        mobjController = controller
        inputString.lblDescription.Content = Description
        inputString.txtInput.Text = DefaultValue
    End Sub

    Private Sub frmInputString_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        inputString.UpdateLayout()
    End Sub

    Private Sub frmInputString_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelpByTopicID(Me, "803")
    End Sub

    Private Sub frmInputString_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler inputString.btnOK.Click, AddressOf btnOK_Click
        AddHandler inputString.btnCancel.Click, AddressOf btnCancel_Click
        Me.Text = GetResValue("ENTER_A_VALUE_FRMINPUTSTRING", "Enter a Value")
        inputString.txtInput.SelectAll()
        inputString.txtInput.Focus()
    End Sub

    ''' <summary>
    ''' An empty entry, or one that would make the tree file's full name too long, keeps the dialog open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If inputString.txtInput.Text.Trim.Length = 0 Then
            AppInfoMessage(GetResValue("PLEASE_ENTER_A_VALUE_FRMINPUTSTRING_BTNOK_CLICK", "Please enter a value!"), GetResValue("ENTER_NAME_FRMINPUTSTRING_BTNOK_CLICK", "Enter Name"))
        ElseIf mobjController.ReportingTreesPath.Length + inputString.txtInput.Text.Length > 260 Then
            AppInfoMessage(GetResValue("THE_SPECIFIED_PATH_FRMINPUTSTRING_BTNOK_CLICK", "The specified path, file name or both are too long."), GetResValue("FILE_NAME_TOO_LONG_FRMINPUTSTRING_BTNOK_CLICK", "File Name too long"))
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
