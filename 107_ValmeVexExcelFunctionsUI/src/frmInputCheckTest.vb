''' <summary>
''' Lets the user tick the distribution instructions for a reporting unit in the hosted InputCheckTest
''' control; the directives found in the controller's folder are listed, those in Values ticked.
''' </summary>
Friend Class frmInputCheckTest

    Public Sub New(ByVal Values() As String, ByVal Description As String)
        InitializeComponent()
        inputCheckTest.lblDescription.Content = Description
        inputCheckTest.DataSource.LoadDirectives(Values)
    End Sub

    ''' <summary>
    ''' The ticked names joined with "; ".
    ''' </summary>
    Function GetDirectivesToUse() As String
        Return inputCheckTest.DataSource.GetDirectivesToUse
    End Function

    Private Sub frmInputCheckTest_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        inputCheckTest.UpdateLayout()
    End Sub

    Private Sub frmInputCheckTest_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ShowHelpByTopicID(Me, "803")
    End Sub

    Private Sub frmInputCheckTest_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler inputCheckTest.btnOK.Click, AddressOf btnOK_Click
        AddHandler inputCheckTest.btnCancel.Click, AddressOf btnCancel_Click
        Me.Text = GetResValue("SELECT_A_VALUE_FRMINPUTCHECKTEST", "Select a Value")
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
