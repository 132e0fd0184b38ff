' A Windows Forms dialog that hosts a WPF control, inputString, and lets the user pick one string
' from a list. The constructor loads the description, the values and the starting selection into
' the hosted control. Load connects the control's buttons and its list double-click to the form's
' handlers. OK keeps the dialog open until something is selected, then sets DialogResult.OK and
' closes. After that, callers read InputValue or InputIndices.
Imports System.Windows.Controls.Primitives

Public Class frmInputSelectMetro

#Region "Properties"
    Public ReadOnly Property InputValue() As String
        Get
            ' OK closes with DialogResult.OK only once SelectedIndex is 0 or more, so after that
            ' result SelectedItem is one of the Values strings and ToString returns it as is.
            Return inputString.lstInput.SelectedItem.ToString
        End Get
    End Property

    Public ReadOnly Property InputIndices() As List(Of Integer)
        Get
            Return GetSelectedIndices()
        End Get
    End Property

    Private Function GetSelectedIndices() As List(Of Integer)
        Dim indices As New List(Of Integer)
        ' The list holds exactly one entry, the single selected index; picking the third value
        ' gives {2}, and no selection gives {-1}.
        indices.Add(inputString.lstInput.SelectedIndex)
        Return indices
    End Function
#End Region

#Region " Private Methods "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal Values() As String, _
                    ByVal selectedIndex As Integer, _
                    ByVal Description As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' Add any initialization after the InitializeComponent() call.

            inputString.lblDescription.Content = Description
            ' Values are loaded before SelectedIndex is set, so the index refers to these items;
            ' -1 starts with nothing selected.
            inputString.lstInput.ItemsSource = Values
            inputString.lstInput.SelectedIndex = selectedIndex

        Catch ex As Exception
            ' Only the message is reported, and construction continues with whatever was already
            ' set.
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs each time the form becomes active, forcing a layout pass on the hosted control.
    ''' </summary>
    Private Sub frmInputString_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            'make sure every thing is suitable for wpf
            inputString.UpdateLayout()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub frmInputSelect_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelpFile()
    End Sub

    Private Sub frmInputString_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The buttons and the list belong to the hosted WPF control, so the form attaches its
            ' own handlers to them here.
            AddHandler inputString.btnOK.Click, AddressOf btnOK_Click
            AddHandler inputString.btnCancel.Click, AddressOf btnCancel_Click
            AddHandler inputString.lstInput.MouseDoubleClick, AddressOf lstInput_MouseDoubleClick

            inputString.lstInput.Focus()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
        ' Set after the Try block, so the title is applied even when the wiring fails.
        Text = GetResValue("SELECT_A_VALUE_FRMINPUTSELECT", "Select a Value")
    End Sub

    Private Sub lstInput_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A double-click goes through the same selection check as pressing OK.
        btnOK_Click(sender, e)
    End Sub

    ''' <exclude/>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' SelectedIndex is -1 when nothing is picked; a message is shown and the dialog stays
            ' open.
            If inputString.lstInput.SelectedIndex < 0 Then
                MessageBox.Show(GetResValue("PLEASE_SELECT_A_VALUE_FRMINPUTSELECT_BTNOK_CLICK", "Please select a value!"), GetResValue("ENTER_NAME_FRMINPUTSELECT_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            DialogResult = DialogResult.OK

            Close()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Closes without setting DialogResult, so the caller does not receive OK.
        Close()
    End Sub

#End Region

End Class
