' Shows a checkbox list dialog in which the user picks one or more instructions and gets them back
' as one semicolon-separated string. The constructor fills the hosted inputString control with a
' description and the preselected values. Load wires that control's OK and Cancel buttons to this
' form. btnOK_Click then walks the list items to build DistributionDirectives, which the caller
' reads after the dialog closes with DialogResult OK. ReportingUnitGuid and treeFile are only
' stored here.
Imports System.Windows.Forms

Public Class frmDirectivesSelect
    Public Property ReportingUnitGuid() As Guid
        Get
            Return _ReportingUnitGuid
        End Get
        Set(ByVal value As Guid)
            _ReportingUnitGuid = value
        End Set
    End Property
    Private _ReportingUnitGuid As Guid
    Public Property treeFile() As String
        Get
            Return _treeFile
        End Get
        Set(ByVal value As String)
            _treeFile = value
        End Set
    End Property
    Private _treeFile As String
    Public Property DistributionDirectives() As String
        Get
            Return _DistributionDirectives
        End Get
        Set(ByVal value As String)
            _DistributionDirectives = value
        End Set
    End Property
    Private _DistributionDirectives As String


    Public Sub New(ByVal Values() As String, ByVal Description As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        inputString.lblDescription.Content = Description
        ' Values go to the backend as preselected entries, and the first row is then made current
        ' so that, with a non-empty list, the SelectedIndex check in btnOK_Click passes.
        inputString.DataSource.SetSelectedValues(Values)
        inputString.lstInput.SelectedIndex = 0
    End Sub

    Private Sub frmInputString_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        inputString.UpdateLayout()
    End Sub

    Private Sub frmDirectivesSelect_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles MyBase.HelpRequested
        ShowHelpFile()
    End Sub


    Private Sub frmInputString_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AddHandler inputString.btnOK.Click, AddressOf btnOK_Click
        AddHandler inputString.btnCancel.Click, AddressOf btnCancel_Click
        inputString.lstInput.Focus()

        Me.Text = GetResValue("SELECT_INSTRUCTIONS", "Select Instruction(s)")

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim objListbox As icsBackend.CheckedListboxItem

        If inputString.lstInput.SelectedIndex < 0 Then
            _DistributionDirectives = ""
        Else
            'return selected items as text
            For Each objListbox In inputString.lstInput.Items
                If objListbox.Checked Then
                    ' Checked names are appended to whatever the field already holds; for checked
                    ' items A and C the field becomes "A;C;" and the two steps below turn it into
                    ' "A;C".
                    _DistributionDirectives += objListbox.Name & ";"
                End If
            Next
            ' If(..., "") covers the case where nothing was checked and the field was never set,
            ' giving an empty string instead of Nothing before Trim is called.
            _DistributionDirectives = If(_DistributionDirectives, "").Trim()
            If _DistributionDirectives.EndsWith(";") Then _DistributionDirectives = _DistributionDirectives.Remove(_DistributionDirectives.Length - 1, 1)
        End If

        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Cancel only hides the form and leaves DistributionDirectives unchanged.
        Me.Hide()
    End Sub
End Class
