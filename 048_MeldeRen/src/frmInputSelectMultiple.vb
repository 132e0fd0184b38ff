''' <summary>
''' A modal dialog that shows rows as a list of tickable items and lets the caller read back the
''' ticked ones. The constructor sets the description and fills the embedded control's item
''' collection, pre-ticking the given positions. Load wires the embedded OK and Cancel buttons. OK
''' closes with DialogResult OK only when at least one item is ticked. InputValues and InputIndices
''' both rescan that same collection, so they report the ticks as they stand when read.
''' </summary>
Public Class frmInputSelectMultiple

#Region "Public"
    ReadOnly Property InputValues() As List(Of String)
        Get
            Return GetSelectedValues()
        End Get
    End Property

    ReadOnly Property InputIndices() As List(Of Integer)
        Get
            Return GetSelectedIndices()
        End Get
    End Property

#End Region

#Region "Private"
    ''' <summary>
    ''' Collects the Value of each ticked item, not its Description, in collection order.
    ''' </summary>
    Private Function GetSelectedValues() As List(Of String)
        Dim selectedValues As New List(Of String)
        Dim item As InputSelectMultipleDataItem
        For Each item In inputString.DataSource.Data
            If item.Selected Then
                selectedValues.Add(item.Value)
            End If
        Next
        Return selectedValues
    End Function

    Private Function GetSelectedIndices() As List(Of Integer)
        Dim selectedValues As New List(Of Integer)
        Dim i As Integer
        ' Positions match the rows passed to the constructor, because LoadDataSource adds one item
        ' per row in order. For rows A, B and C with B and C ticked, the result is {1, 2}.
        For i = 0 To inputString.DataSource.Data.Count - 1
            If inputString.DataSource.Data.Item(i).Selected Then
                selectedValues.Add(i)
            End If
        Next
        Return selectedValues
    End Function

    ''' <summary>
    ''' Stops at the first ticked item. An empty collection yields False.
    ''' </summary>
    Private Function IsValueSelected() As Boolean

        Dim isSelected As Boolean = False
        For Each item In inputString.DataSource.Data
            If item.Selected Then
                isSelected = True
                Exit For
            End If

        Next
        Return isSelected

    End Function
#End Region

    Public Sub New(ByVal data As List(Of ValmeVex.Data.MemoryDB.IResultSetRow), ByVal selectedIndices As List(Of Integer), ByVal description As String)
        InitializeComponent()

        ' Any failure during setup is reported through AppErrorHandler, and the form is still
        ' constructed.
        Try

            inputString.lblDescription.Content = description

            LoadDataSource(data, selectedIndices)

            inputString.lstInput.SelectedIndex = 0

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    Private Sub LoadDataSource(ByVal values As List(Of ValmeVex.Data.MemoryDB.IResultSetRow), ByVal selectedIndices As List(Of Integer))

        ' Clearing first ensures that only the passed rows appear, whatever the collection held
        ' before.
        inputString.DataSource.Data.Clear()

        If values.Count > 0 Then
            For Each value As ValmeVex.Data.MemoryDB.IResultSetRow In values

                ' A row with two or more columns supplies Description from column 0 and Value from
                ' column 1. For example, ("West Site", "102") shows "West Site" and returns "102".
                ' A single-column row uses column 0 for both.
                If value.Values.Count() > 1 Then
                    inputString.DataSource.Data.Add(New InputSelectMultipleDataItem(CType(value.Values(0), String), CType(value.Values(1), String), False))
                Else
                    inputString.DataSource.Data.Add(New InputSelectMultipleDataItem(CType(value.Values(0), String), CType(value.Values(0), String), False))
                End If

            Next

            ' Set current selected value
            For Each selectedIndex As Integer In selectedIndices
                ' Out-of-range indices are skipped silently. A duplicate index only sets the same
                ' tick again.
                If selectedIndex >= 0 And selectedIndex < inputString.DataSource.Data.Count Then
                    inputString.DataSource.Data.Item(selectedIndex).Selected = True
                End If
            Next
        Else
            ' With no rows the dialog still opens after this message, but nothing can be ticked,
            ' so OK keeps refusing to close.
            MessageBox.Show(GetResValue("FRMINPUTSELECTMULTIPLE_NODATA", "No data"), GetResValue("FRMINPUTSELECTMULTIPLE_NODATA_HEADER", "Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub frmInputString_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        Try
            inputString.UpdateLayout()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub frmInputSelect_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested

        ShowHelpFile()

    End Sub

    Private Sub frmInputString_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The buttons belong to the embedded input control, so their Click handlers are
            ' attached here rather than through Handles clauses.
            AddHandler inputString.btnOK.Click, AddressOf btnOK_Click
            AddHandler inputString.btnCancel.Click, AddressOf btnCancel_Click

            inputString.lstInput.Focus()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
        ' Placed after the Try block so the title is set even if wiring or focusing fails.
        Me.Text = GetResValue("SELECT_A_VALUE_FRMINPUTSELECT", "Select a Value")
    End Sub


    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        Try


            ' Closing with OK requires at least one ticked item; otherwise the user is told and
            ' the form stays open.
            If Not IsValueSelected() Then
                MessageBox.Show(GetResValue("PLEASE_SELECT_A_VALUE_FRMINPUTSELECT_BTNOK_CLICK", "Please select a value!"), GetResValue("ENTER_NAME_FRMINPUTSELECT_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        ' Closes without setting DialogResult to OK, so the caller can tell a cancel from a
        ' confirmed choice.
        Me.Close()
    End Sub

End Class

''' <summary>
''' Holds the observable item collection. Its constructor fills five fixed sample sites, two of them
''' ticked, and the Data setter lets the whole collection be replaced.
''' </summary>
Public Class InputSelectMultipleData
    Private _Data As Collections.ObjectModel.ObservableCollection(Of InputSelectMultipleDataItem)

    Sub New()
        _Data = New Collections.ObjectModel.ObservableCollection(Of InputSelectMultipleDataItem)
        _Data.Add(New InputSelectMultipleDataItem(CStr("West Site"), "102", False))
        _Data.Add(New InputSelectMultipleDataItem(CStr("South Site"), "103", False))
        _Data.Add(New InputSelectMultipleDataItem(CStr("East Site"), "104", False))
        _Data.Add(New InputSelectMultipleDataItem(CStr("Northern Site"), "105", True))
        _Data.Add(New InputSelectMultipleDataItem(CStr("Central Site"), "106", True))

    End Sub

    Property Data() As Collections.ObjectModel.ObservableCollection(Of InputSelectMultipleDataItem)
        Get
            Return _Data
        End Get
        Set(ByVal value As Collections.ObjectModel.ObservableCollection(Of InputSelectMultipleDataItem))
            _Data = value
        End Set
    End Property
End Class

''' <summary>
''' One list entry: Description is the text shown, Value is what InputValues returns, and Selected
''' is the tick state that every selection scan reads.
''' </summary>
Public Class InputSelectMultipleDataItem
    Private _Description As String
    Private _Value As String
    Private _Selected As Boolean
    Sub New(ByVal description As String, ByVal value As String, ByVal selected As Boolean)
        _Description = description
        _Value = value
        _Selected = selected
    End Sub
    Property Description() As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Property Value() As String
        Get
            Return _Value
        End Get
        Set(value As String)
            _Value = value
        End Set
    End Property

    Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(value As Boolean)
            _Selected = value
        End Set
    End Property
End Class
