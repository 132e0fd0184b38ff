' Shows a DataTable in a WPF ListView, either as single selection or with a leading check-box
' column, and reports the chosen row indices. SetDataTable builds the view: in check-box mode it
' copies the table into one with an extra Boolean column 0 and a GridView whose first column uses
' the check-box templates. The header and row check-box handlers keep column 0 and the "chkAll"
' header box in step, with _bUnCheckAll guarding against a cascade. CheckBoxes must be set before
' SetDataTable, and GetSelectedIndices and SelectIndexes read the same _dt.
Imports System.Data
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class InputSelectFromDataTableList
    Inherits System.Windows.Controls.UserControl
    ''' <summary>
    ''' Chooses between single selection and check-box mode; it is read by SetDataTable,
    ''' CreateGridViewColumns, SelectIndexes and GetSelectedIndices, so changing it after
    ''' SetDataTable leaves the built table and the mode out of step.
    ''' </summary>
    Private _CheckBoxes As Boolean


    Public Event LookupItemSelected()


    Public Property CheckBoxes() As Boolean
        Get
            Return Me._CheckBoxes
        End Get
        Set(ByVal value As Boolean)
            Me._CheckBoxes = value
        End Set
    End Property
    Private _dt As DataTable
    Public Sub SetDataTable(dt As DataTable)
        _dt = dt
        If Me.CheckBoxes = True Then
            ' From here on _dt is the copy, so row indices still match the caller's table but
            ' column 0 is the check flag and the data columns are shifted by one.
            _dt = MakeCheckBoxedDT(dt)
        End If
        lstInput.View = CreateGridViewColumns(_dt)
        lstInput.ItemsSource = _dt.DefaultView
    End Sub
    Private _chkHeader As CheckBox
    ''' <summary>
    ''' Without check boxes only the first index is used, and an out-of-range first index leaves the
    ''' current selection as it is. A null or empty list clears the selection only in that mode. In
    ''' check-box mode rows are only ticked, never cleared, and rebinding ItemsSource refreshes the
    ''' view.
    ''' </summary>
    Friend Sub SelectIndexes(indexes As List(Of Integer))
        If Me.CheckBoxes = False Then
            If indexes IsNot Nothing AndAlso indexes.Count > 0 Then
                If indexes(0) >= 0 AndAlso indexes(0) < _dt.Rows.Count Then
                    Me.lstInput.SelectedIndex = indexes(0)

                End If
            Else
                Me.lstInput.SelectedIndex = -1
            End If

        Else
            If indexes IsNot Nothing AndAlso indexes.Count > 0 Then
                For Each ind In indexes

                    If ind >= 0 AndAlso ind < _dt.Rows.Count Then
                        _dt.Rows(ind)(0) = True

                    End If
                Next
                Me.lstInput.ItemsSource = _dt.DefaultView
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every data column becomes String and values are copied by position into column k+1, with
    ''' every row starting unchecked.
    ''' </summary>
    Private Function MakeCheckBoxedDT(dt As DataTable) As DataTable
        Dim dt2 As New DataTable
        dt2.Columns.Add("a5bb5629-a713-49eb-8719-8280cf80a123", GetType(Boolean)) 'A unique name to avoid conflicts with a normal data column.

        For Each dc As DataColumn In dt.Columns
            dt2.Columns.Add(dc.ColumnName, GetType(String))
        Next

        For Each dr As DataRow In dt.Rows
            Dim newRow As DataRow = dt2.NewRow
            newRow(0) = False
            For k As Integer = 0 To dr.ItemArray.Length - 1
                newRow(k + 1) = dr(k)
            Next
            dt2.Rows.Add(newRow)
        Next

        Return dt2
    End Function

    Public Function CreateGridViewColumns(ByVal dt As DataTable) As GridView

        Dim gridView As GridView = New GridView
        gridView.AllowsColumnReorder = True
        gridView.ColumnHeaderContainerStyle = CType(Resources("GridViewColumnHeaderStyleStandard"), Style)

        For Each c As DataColumn In dt.Columns
            Dim gridviewColumn As GridViewColumn = New GridViewColumn
            ' Only column 0 of a check-boxed table gets the template cells; all other columns bind
            ' by column name, so column names must be valid binding paths.
            If Me.CheckBoxes = True AndAlso dt.Columns.IndexOf(c) = 0 Then
                gridviewColumn.HeaderTemplate = CType(Resources.Item("HeaderCheckboxDataTemplate"), DataTemplate)
                gridviewColumn.CellTemplate = CType(Resources.Item("CheckboxDataTemplate"), DataTemplate)
            Else
                gridviewColumn.Header = c.ColumnName
                gridviewColumn.DisplayMemberBinding = New System.Windows.Data.Binding(c.ColumnName)
            End If

            gridView.Columns.Add(gridviewColumn)
        Next

        Return gridView
    End Function

    ''' <summary>
    ''' Check-box mode returns every ticked row in table order, for example [0, 2] when rows 0 and 2
    ''' are checked. Otherwise it returns at most the one selected index, and an empty list when
    ''' nothing is selected.
    ''' </summary>
    Public Function GetSelectedIndices() As List(Of Integer)
        Dim ints As List(Of Integer) = New List(Of Integer)()
        If CheckBoxes Then
            For Each row In _dt.Rows
                If row(0) = True Then
                    ints.Add(_dt.Rows.IndexOf(row))
                End If
            Next
        Else
            If lstInput.SelectedIndex <> -1 Then
                ints.Add(lstInput.SelectedIndex)
            End If
        End If
        Return ints
    End Function


    ''' <summary>
    ''' Depth-first search returning the first element with the given Name. If that element is not a
    ''' T, the result is Nothing rather than a later match.
    ''' </summary>
    Public Shared Function FindVisualChildByName(Of T As DependencyObject)(ByVal parent As DependencyObject, ByVal name As String) As T
        For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(parent) - 1
            Dim child As DependencyObject = VisualTreeHelper.GetChild(parent, i)
            If TryCast(child.GetValue(FrameworkElement.NameProperty), String) = name Then
                Return TryCast(child, T)
            End If
            Dim grandChild As T = FindVisualChildByName(Of T)(child, name)
            If grandChild IsNot Nothing Then Return grandChild
        Next
        Return Nothing
    End Function

    Private Sub CheckBox_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)

        For Each row As DataRow In _dt.Rows
            row(0) = True
        Next
        lstInput.ItemsSource = _dt.DefaultView
    End Sub
    Private _bUnCheckAll As Boolean
    ''' <summary>
    ''' The header's Unchecked event also fires when a single row is unticked, and the flag keeps
    ''' that case from clearing every row.
    ''' </summary>
    Private Sub CheckBox_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)

        If _bUnCheckAll Then

            For Each row As DataRow In _dt.Rows
                row(0) = False
            Next
            lstInput.ItemsSource = _dt.DefaultView
        End If
    End Sub

    ''' <summary>
    ''' Ticks the header only when every row is now checked, which raises CheckBox_Checked and sets
    ''' all rows to True again without changing anything.
    ''' </summary>
    Private Sub DataCheckBox_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        _chkHeader = FindVisualChildByName(Of CheckBox)(lstInput, "chkAll")
        Dim bCheckHeader As Boolean = True
        For Each row As DataRow In _dt.Rows
            If row(0) = False Then
                bCheckHeader = False
            End If
        Next

        If bCheckHeader Then
            If Not IsNothing(_chkHeader) Then
                _chkHeader.IsChecked = True
            End If
        End If

        lstInput.ItemsSource = _dt.DefaultView
    End Sub

    ''' <summary>
    ''' If any row is unchecked, the header is cleared with _bUnCheckAll briefly False, so
    ''' CheckBox_Unchecked leaves the other rows alone. The flag is set back to True afterwards.
    ''' </summary>
    Private Sub DataCheckBox_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        _chkHeader = FindVisualChildByName(Of CheckBox)(lstInput, "chkAll")
        Dim bCheckHeader As Boolean = False
        For Each row As DataRow In _dt.Rows
            If row(0) = False Then
                bCheckHeader = True
            End If
        Next

        If bCheckHeader Then
            If Not IsNothing(_chkHeader) Then
                _bUnCheckAll = False
                _chkHeader.IsChecked = False
                _bUnCheckAll = True
            End If
        End If
        lstInput.ItemsSource = _dt.DefaultView
    End Sub

    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()
        AddHandler lstInput.ItemContainerGenerator.StatusChanged, AddressOf ItemContainerGenerator_StatusChanged
        ' Add any initialization after the InitializeComponent() call.
        AddHandler lstInput.Loaded, AddressOf lstInput_Loaded

    End Sub
    ''' <summary>
    ''' _bUnCheckAll stays False until this runs, so the header cannot clear rows before the list
    ''' has loaded. The header is ticked on load when all rows start checked, for example after
    ''' SelectIndexes ticked them all.
    ''' </summary>
    Private Sub lstInput_Loaded(sender As Object, e As RoutedEventArgs)

        UpdateColumnsWidth(CType(sender, ListView))
        _bUnCheckAll = True
        _chkHeader = FindVisualChildByName(Of CheckBox)(lstInput, "chkAll")
        If Not IsNothing(_chkHeader) Then
            Dim bCheckHeader As Boolean = True
            For Each row As DataRow In _dt.Rows
                If row(0) = False Then
                    bCheckHeader = False
                End If
            Next

            If bCheckHeader Then
                If Not IsNothing(_chkHeader) Then
                    _chkHeader.IsChecked = True
                End If
            End If
        End If

    End Sub
    Protected Overridable Sub OnLookupItemSelected()
        RaiseEvent LookupItemSelected()
    End Sub
    Private Sub ItemContainerGenerator_StatusChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub lstInput_ItemMouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)


        OnLookupItemSelected()

    End Sub

    ''' <summary>
    ''' Depth-first search returning the first visual descendant of type T, or Nothing when depObj
    ''' is Nothing or there is no such descendant.
    ''' </summary>
    Public Shared Function FindVisualChild(Of T As DependencyObject)(depObj As DependencyObject) As T
        If depObj IsNot Nothing Then
            For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(depObj) - 1
                Dim child As DependencyObject = VisualTreeHelper.GetChild(depObj, i)
                If child IsNot Nothing AndAlso TypeOf child Is T Then
                    Return DirectCast(child, T)
                Else
                    Dim childOfChild As T = FindVisualChild(Of T)(child)
                    If childOfChild IsNot Nothing Then
                        Return childOfChild
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives the last column whatever width the others leave. Example: a list 500 wide with columns
    ''' of 120 and 80 sets the last to 300; if the others sum to 600, it is set to 0 rather than a
    ''' negative width.
    ''' </summary>
    Public Sub UpdateColumnsWidth(listView As ListView)
        Dim lastColumn As Integer = TryCast(listView.View, GridView).Columns.Count - 1
        If listView.ActualWidth = [Double].NaN Then
            listView.Measure(New Size([Double].PositiveInfinity, [Double].PositiveInfinity))
        End If
        Dim remainingWidth As Double = listView.ActualWidth

        For i As Integer = 0 To TryCast(listView.View, GridView).Columns.Count - 1
            If i <> lastColumn Then
                remainingWidth -= TryCast(listView.View, GridView).Columns(i).ActualWidth
            End If
        Next
        If remainingWidth >= 0 Then
            TryCast(listView.View, GridView).Columns(lastColumn).Width = remainingWidth
        Else
            TryCast(listView.View, GridView).Columns(lastColumn).Width = 0
        End If
    End Sub

   
    Private Sub InputSelectFromDataTableList_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        btnOK.Content = GetResValue("EVDAVIAWIZARD_INPUT_SELECTFROMDATATABLELIST_OK", "OK")
        btnCancel.Content = GetResValue("EVDAVIAWIZARD_INPUT_SELECTFROMDATATABLELIST_CANCEL", "Cancel")
    End Sub
End Class
