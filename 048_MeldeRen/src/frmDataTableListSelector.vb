' Provides a Windows Forms dialog that wraps a list input control, shows a DataTable's rows
' (optionally with checkboxes), and returns the selected row indices. The constructor loads the
' table and preselects indices, and Load wires the control's OK, Cancel and lookup events to this
' form. OK or a lookup selection closes the dialog with DialogResult.OK only when at least one
' index is selected. Callers read InputIndices afterwards.
Option Strict On

Imports System.Data
Public Class frmDataTableListSelector

    ''' <summary>
    ''' Each read asks the control for its current selection, so no copy is kept on the form.
    ''' </summary>
    Public ReadOnly Property InputIndices As List(Of Integer)
        Get
            Return Me.inputString.GetSelectedIndices()
        End Get
    End Property

    Public Sub New(ByVal checkBoxes As Boolean, dt As DataTable, selectedIndexes As List(Of Integer), Description As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Me.Text = Description
            Me.inputString.CheckBoxes = checkBoxes
            Me.inputString.SetDataTable(dt)
            ' Preselection happens after SetDataTable, because the indices refer to the rows just
            ' loaded.
            Me.inputString.SelectIndexes(selectedIndexes)
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The layout is refreshed each time the form gains focus; any error here is ignored.
    ''' </summary>
    Private Sub frmDataTableListSelector_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            Me.inputString.UpdateLayout()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmDataTableListSelector_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            ' Load runs after the constructor, so this title replaces the Description set there.
            Me.Text = GetResValue("EVDAVIAWIZARD_DATALISTSELECTFORM_TITLE", "Select Value")

            AddHandler Me.inputString.btnOK.Click, AddressOf btnOK_Click
            AddHandler Me.inputString.btnCancel.Click, AddressOf btnCancel_Click
            AddHandler Me.inputString.LookupItemSelected, AddressOf lstInput_MouseDoubleClick

            inputString.lstInput.Focus()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub lstInput_MouseDoubleClick()
        HandleSelectLookItem()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        HandleSelectLookItem()
    End Sub

    Private Sub HandleSelectLookItem()
        Try
            ' With no selection a message is shown and the dialog stays open, whether or not
            ' checkboxes are enabled.
            If inputString.GetSelectedIndices.Count = 0 Then
                If inputString.CheckBoxes Then
                    MessageBox.Show(GetResValue("PLEASE_SELECT_A_VALUE_FRMINPUTSELECT_BTNOK_CLICK", "Please select a value!"), GetResValue("ENTER_NAME_FRMINPUTSELECT_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(GetResValue("PLEASE_SELECT_A_VALUE_FRMINPUTSELECT_BTNOK_CLICK", "Please select a value!"), GetResValue("ENTER_NAME_FRMINPUTSELECT_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Exit Sub
            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        ' Closing without setting DialogResult makes a modal ShowDialog call report Cancel.
        Me.Close()
    End Sub

End Class
