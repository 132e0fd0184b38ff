' Shows a single-choice list dialog. The constructor binds the given string array to the hosted
' list and selects the first entry. OK, or a double-click on the list, closes the form with
' DialogResult OK once a row is selected, and the caller then reads InputValue, the selected
' item's text. Errors in setup and button handling go to AppErrorHandler with only the exception
' message instead of being thrown.
Imports System.Windows.Forms


Public Class frmInputSelect
    Public ReadOnly Property InputValue() As String
        Get
            ' SelectedItem is Nothing when no row is selected, so reading this then throws; it is
            ' meant to be read after OK, which requires a selection.
            Return inputString.lstInput.SelectedItem.ToString
        End Get
    End Property


    Public Sub New(ByVal Values As String(), ByVal Description As String)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            inputString.lblDescription.Content = Description
            inputString.lstInput.ItemsSource = Values
            inputString.lstInput.SelectedIndex = 0
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub frmInputString_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            inputString.UpdateLayout()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub frmInputSelect_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles MyBase.HelpRequested
        ShowHelpFile()
    End Sub


    Private Sub frmInputString_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            AddHandler inputString.btnOK.Click, AddressOf btnOK_Click
            AddHandler inputString.btnCancel.Click, AddressOf btnCancel_Click
            ' A double-click on a row goes through the same OK path, so the selection check
            ' applies there too.
            AddHandler inputString.lstInput.MouseDoubleClick, AddressOf lstInput_MouseDoubleClick
            inputString.lstInput.Focus()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

        Me.Text = GetResValue("SELECT_A_VALUE_FRMINPUTSELECT", "Select a Value")

    End Sub

    Private Sub lstInput_MouseDoubleClick(sender As Object, ByVal e As EventArgs)
        btnOK_Click(sender, e)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' With no selection the user gets a notice and the form stays open.
            If inputString.lstInput.SelectedIndex < 0 Then
                'display a message box
                MessageBox.Show(GetResValue("PLEASE_SELECT_A_VALUE_FRMINPUTSELECT_BTNOK_CLICK", "Please select a value!"), GetResValue("ENTER_NAME_FRMINPUTSELECT_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                'return selected item as text
                DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' No DialogResult is assigned here, so the caller does not receive OK.
        Me.Close()
    End Sub
End Class
