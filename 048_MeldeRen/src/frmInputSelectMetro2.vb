' Windows Forms dialog that hosts a WPF selection control (inputString) and lets the user pick one
' row of an IResultSet. The constructor turns the result set into a DataTable bound to the grid
' and stores the row to preselect. dataGrid1_Loaded applies that preselection once the grid
' exists. OK, or a double-click, closes the form with DialogResult.OK only when a row is selected,
' and InputIndices then reports that row.
Imports ValmeVex.Data.MemoryDB

Public Class frmInputSelectMetro2
    ''' <summary>
    ''' Always a one-element list; it holds the grid's SelectedIndex, which is -1 when no row is
    ''' selected.
    ''' </summary>
    Private Function GetSelectedIndices() As List(Of Integer)
        Dim lSelectedIndices As List(Of Integer) = New List(Of Integer)
        lSelectedIndices.Add(inputString.dataGrid1.SelectedIndex)
        Return lSelectedIndices
    End Function
    Public ReadOnly Property InputIndices() As List(Of Integer)
        Get
            Return GetSelectedIndices()
        End Get
    End Property


    Private _selectedindex As Integer
    ''' <summary>
    ''' Any failure during setup is passed to AppErrorHandler and the form is still created,
    ''' possibly without data.
    ''' </summary>
    Public Sub New(Values As ValmeVex.Data.MemoryDB.IResultSet, selectedIndex As Integer, Description As String)
        Me.InitializeComponent()

        Try
            Me.inputString.lblDescription.Content = Description
            Me.inputString.DataContext = GetDataTable(Values).DefaultView

            _selectedindex = selectedIndex


            AddHandler Me.inputString.dataGrid1.Loaded, AddressOf dataGrid1_Loaded
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each column holds Tuple(Of String) values; null cells become a tuple of "" and other values
    ''' their ToString text. AcceptChanges leaves every row in the Unchanged state.
    ''' </summary>
    Private Shared Function GetDataTable(values As IResultSet) As DataTable
        Dim dt = New DataTable("SelectionItems")
        For Each x In values.ColumnNames
            dt.Columns.Add(New DataColumn(x, GetType(Tuple(Of String))))
        Next
        For x = 0 To values.Rows.Count - 1
            Dim rowValues As List(Of Tuple(Of String)) = New List(Of Tuple(Of String))
            For Each val As Object In values.Rows(x).Values
                If val Is Nothing Then
                    rowValues.Add(New Tuple(Of String)(""))
                Else
                    rowValues.Add(New Tuple(Of String)(val.ToString()))
                End If
            Next
            dt.Rows.Add(rowValues.ToArray())

        Next
        dt.AcceptChanges()
        Return dt
    End Function

    Private Sub frmInputString_Activated(
      ByVal sender As Object,
      ByVal e As System.EventArgs) _
      Handles Me.Activated
        Try
            Me.inputString.UpdateLayout()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    Private Sub frmInputSelect_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        modCommon.ShowHelpFile()
    End Sub

    Private Sub frmInputString_Load(
      ByVal sender As System.Object,
      ByVal e As System.EventArgs) _
      Handles MyBase.Load
        Try
            ' Handlers are attached on Load rather than in the constructor, so they are added each
            ' time Load is raised.
            AddHandler Me.inputString.btnOK.Click, AddressOf btnOK_Click
            AddHandler Me.inputString.btnCancel.Click, AddressOf btnCancel_Click
            AddHandler Me.inputString.dataGrid1.MouseDoubleClick, AddressOf dataGrid1_MouseDoubelClick
            Me.inputString.dataGrid1.Focus()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
        Me.Text = GetResValue("SELECT_A_VALUE_FRMINPUTSELECT", "Select a Value")

    End Sub
    Private Sub dataGrid1_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Indices outside 0 to Items.Count-1, such as -1, leave the grid without a preselected
        ' row.
        If _selectedindex >= 0 AndAlso _selectedindex < inputString.dataGrid1.Items.Count Then
            ' Scrolling first makes the grid generate a container for a row outside the visible area.
            inputString.dataGrid1.ScrollIntoView(inputString.dataGrid1.Items(_selectedindex))
            ' After the scroll, the layout pass makes the row container available to
            ' ContainerFromIndex.
            inputString.dataGrid1.UpdateLayout()
            Dim selectionRow = CType(inputString.dataGrid1.ItemContainerGenerator.ContainerFromIndex(_selectedindex), System.Windows.Controls.DataGridRow)
            If selectionRow IsNot Nothing Then
                ' When the target is not row 0, row 0 is deselected first and the target is
                ' scrolled to again.
                If _selectedindex > 0 Then
                    Dim firstRow = CType(inputString.dataGrid1.ItemContainerGenerator.ContainerFromIndex(0), System.Windows.Controls.DataGridRow)
                    If firstRow IsNot Nothing Then
                        firstRow.IsSelected = False
                        firstRow.UpdateLayout()
                    End If
                    inputString.dataGrid1.ScrollIntoView(inputString.dataGrid1.Items(_selectedindex))

                End If
                ' Setting IsSelected to False and then True forces a real change, so the row is
                ' selected even if it already counted as selected.
                selectionRow.IsSelected = False
                selectionRow.IsSelected = True
            End If
        End If

    End Sub


    Private Sub dataGrid1_MouseDoubelClick(sender As Object, e As EventArgs)
        ' Goes through the same check as the OK button, so double-clicking with no row selected
        ' only shows the message.
        btnOK_Click(sender, e)
    End Sub


    Private Sub btnOK_Click(
      sender As System.Object,
      e As System.EventArgs)
        Try
            ' The form stays open until a row is chosen.
            If inputString.dataGrid1.SelectedIndex < 0 Then 'Not a row selected
                Dim pleaseSel As String = GetResValue("PLEASE_SELECT_A_VALUE_FRMINPUTSELECT_BTNOK_CLICK", "Please select a value!")
                Dim enterName As String = GetResValue("ENTER_NAME_FRMINPUTSELECT_BTNOK_CLICK", "Enter Name")
                MessageBox.Show(pleaseSel, enterName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(
      sender As System.Object,
      e As System.EventArgs)

        ' DialogResult is not set here, so callers should only treat DialogResult.OK as a
        ' confirmed choice.
        Me.Close()
    End Sub
End Class
