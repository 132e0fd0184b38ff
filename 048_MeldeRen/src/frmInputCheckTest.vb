' A Windows Forms dialog that wraps the inputCheckTest control. The constructor shows a
' description, loads the given values into the control's data source and preselects the first
' entry. The Load handler attaches the button handlers because the buttons belong to the embedded
' control. OK requires a selection, sets DialogResult.OK and hides the form instead of closing it,
' so the caller can still read InputValue and GetDirectivesToUse afterwards.
Imports Evdavia.NET.Integration.Excel.Base

Public Class frmInputCheckTest

    ''' <summary>
    ''' ReportingUnitGuid, treeFile and DistributionDirectives only store what the caller assigns;
    ''' nothing in this form reads them.
    ''' </summary>
    Private _ReportingUnitGuid As System.Guid

#Region "Treedata for calculated Member"


    Public Property ReportingUnitGuid() As System.Guid
        Get
            Return _ReportingUnitGuid
        End Get
        Set(ByVal Value As System.Guid)
            _ReportingUnitGuid = Value
        End Set
    End Property

    Private _treeFile As String
    Public Property treeFile() As String
        Get
            Return _treeFile
        End Get
        Set(ByVal Value As String)
            _treeFile = Value
        End Set
    End Property

    Private _DistributionDirectives As String
    Public Property DistributionDirectives() As String
        Get
            Return _DistributionDirectives
        End Get
        Set(ByVal Value As String)
            _DistributionDirectives = Value
        End Set
    End Property

    'this function returns the InputValue so Call can be made from Access/vba
    Public ReadOnly Property InputValue() As String
        Get
            ' With no selection, SelectedItem is Nothing and this line throws; btnOK_Click blocks
            ' that case before it accepts.
            Return Me.inputCheckTest.lstInput.SelectedItem.ToString
        End Get
    End Property

#End Region
    Public Sub New(ByVal Values() As String, ByVal Description As String)
        MyBase.New()

        'Call the win form init method, this is required
        InitializeComponent()
        Me.inputCheckTest.lblDescription.Content = Description
        Me.inputCheckTest.DataSource.LoadDirectives(Values)
        ' Preselecting index 0 lets OK succeed even if the user never touches the list.
        Me.inputCheckTest.lstInput.SelectedIndex = 0

    End Sub


    Function GetDirectivesToUse() As String

        Return Me.inputCheckTest.DataSource.GetDirectivesToUse

    End Function


    Private Sub frmInputString_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Me.inputCheckTest.UpdateLayout()
    End Sub

    Private Sub frmInputCheckTest_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested

        ShowHelpFile()

    End Sub

    Private Sub frmInputString_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler Me.inputCheckTest.btnOK.Click, AddressOf Me.btnOK_Click
        AddHandler Me.inputCheckTest.btnCancel.Click, AddressOf Me.btnCancel_Click

        Me.Text = GetResValue("SELECT_A_VALUE_FRMINPUTCHECKTEST", "Select a Value")

        Me.inputCheckTest.lstInput.Focus()

    End Sub


    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' SelectedIndex is -1 when nothing is chosen, and the dialog then stays open.
        If Me.inputCheckTest.lstInput.SelectedIndex < 0 Then
            MessageBox.Show(GetResValue("PLEASE_SELECT_A_VALUE_FRMINPUTCHECKTEST_BTNOK_CLICK", "Please select a value!"), GetResValue("ENTER_NAME_FRMINPUTCHECKTEST_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Cancel does not set DialogResult, so callers should test for OK rather than for Cancel.
        Me.Hide()

    End Sub

End Class
