' Shows a list of CDataEntity objects in a DataGridView inside a user control, one row per entity.
' Each column is described by an ArrayList record built by AddColumn and AddColumnExtender.
' RenderGrid must run after Datasource and the columns are set: it lays out the grid, swaps in the
' special column types, reads each entity's properties by name through CallByName and fills the
' rows. The grid rows and garrRows are kept in the same order, and each row's Tag holds its
' entity, so edits, deletes and saves find the entity by row index. Depending on SaveMode, a
' changed cell is written back and saved at once, or every row is written back when SaveGrid is
' called.
Option Explicit On

Imports FENVELIN
Imports RALVORIX.TextboxControl

Public Class UcDataGrid

    ''' <summary>
    ''' Chooses when entities are written and saved. AtCellEdit saves from CellValueChanged,
    ''' DoAddRow and SetCellValue. AtSaveMethodCall leaves that to SaveGrid, which throws in the
    ''' other mode.
    ''' </summary>
    Public Enum SaveModeType
        AtCellEdit
        AtSaveMethodCall
        ' The name 023 uses: its grids have no Save button, so edits are stored as they are made.
        StandardClone = AtCellEdit
    End Enum
    ''' <summary>
    ''' Stored in slot 4 of a column record, where it chooses how CellValueChanged and
    ''' CellFormatting rewrite the cell text; Text and CheckBox get no rewriting. The aliases share
    ''' numeric values, so a Select Case on the base names also matches them.
    ''' </summary>
    Public Enum ColumnDataType
        Text = 0
        NumInt
        NumDbl
        DateTime
        DateTimeBoth
        TimeOnly
        CheckBox
        ' The same data types under the names the calling parts use.
        DataText = Text
        ValTypeString = Text
        ValTypeInteger = NumInt
        ValTypeDate = DateTime
    End Enum
    ''' <summary>
    ''' Stored in slot 6 of a column record. For each value except None, SetupDataColumns replaces
    ''' the plain text column with a matching column class.
    ''' </summary>
    Public Enum ColumnExtenderType
        None
        DataListDropDown
        DatePickerDropDown
        AutoCompleteTextbox
        DateTimeDropDown
        TimeTextbox
        Checkbox
    End Enum


#Region "_____Events_____"

#Region "Row Change"


#Region "Events"
    ''' <summary>
    ''' RowIndexChanged comes from RowEnter and after a delete. CellValueChanged is raised only
    ''' after this control has normalised and, if needed, saved the cell. DataRenderProgress carries
    ''' a whole percentage of rows added so far.
    ''' </summary>
    Public Event RowIndexChanged(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs)
    Public Event CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
    Public Event DataRenderProgress(ByVal Percent As Long)
    Public Event DataRenderComplete()
#End Region


#End Region


#End Region

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The defaults are immediate saving, no row highlight and a light grey highlight colour.
        genumSaveMode = SaveModeType.AtCellEdit
        gBlnHighlightRow = False
        gColorRowColour = Color.FromArgb(224, 224, 224)
        ' One style object is shared by whichever row is highlighted, so HighlightColor can
        ' recolour it in place.
        gSelectedStyle = New DataGridViewCellStyle
        gSelectedStyle.BackColor = gColorRowColour
        gIntLastRowIndex = 0
    End Sub

#Region "_____Member Variables_____"
    ''' <summary>
    ''' The grid is created here but is only added to Controls in SetupDataColumns, during
    ''' RenderGrid.
    ''' </summary>
    Private WithEvents thisDataGridView As New DataGridView
    Private gcdentDatasource As CDataEntity
    ''' <summary>
    ''' Holds the entities in grid row order, so index i must always be the entity shown in grid row
    ''' i; Sorted rebuilds it to keep that true.
    ''' </summary>
    Private garrRows As ArrayList
    ''' <summary>
    ''' Holds one record per column, with slots in the order GetColumnArray adds them: 0 property
    ''' name, 1 header, 2 width, 3 default text, 4 ColumnDataType, 5 read-only flag, 6 extender, 7
    ''' list entity, 8 key list, 9 extender width, 10 maximum text length, or -1 for none.
    ''' </summary>
    Private glstColumns As New List(Of ArrayList)

    Private genumSaveMode As SaveModeType
    ''' <summary>
    ''' Holds one autocomplete collection per column, at the same index as glstColumns.
    ''' </summary>
    Private gLstDataCollections As List(Of AutoCompleteStringCollection)
    Private gBlnHighlightRow As Boolean
    Private gColorRowColour As Color
    Private gIntLastRowIndex As Integer
    Private gSelectedStyle As DataGridViewCellStyle

#End Region


#Region "_____Non Public Methods_____"

#Region "Setup"
    ''' <summary>
    ''' Fills the control and stays anchored to all four edges. Because of EditOnEnter, a cell
    ''' starts editing as soon as it is selected. Users cannot add rows through the grid, so new
    ''' rows come only from AddRow.
    ''' </summary>
    Private Sub SetupLayout()
        With thisDataGridView
            .Width = Me.Width
            .Height = Me.Height
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            .Name = "thisDataGridView"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.Black
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
            .AllowUserToAddRows = False
            .EditMode = DataGridViewEditMode.EditOnEnter
            With thisDataGridView.ColumnHeadersDefaultCellStyle
                .BackColor = Color.CadetBlue
                .ForeColor = Color.White
                .Font = New Font(thisDataGridView.Font, FontStyle.Bold)
            End With
        End With
    End Sub
    ''' <summary>
    ''' Builds the grid columns from glstColumns, then copies the field sizes from the entity's
    ''' mappings into slot 10 of the matching column records.
    ''' </summary>
    Private Sub SetupDataColumns()

        Me.Controls.Add(thisDataGridView)

        ' The datasource entity supplies the full list of row entities.
        garrRows = gcdentDatasource.GetListOf()

        ' First creates plain text columns, one per record. Columns that have an extender are
        ' removed and inserted again at the same index, so grid positions keep matching
        ' glstColumns.
        thisDataGridView.ColumnCount = Me.ColumnCount

        ' This must run before the loop, because the autocomplete column at index i takes
        ' gLstDataCollections(i).
        SetupAutoCompleteCollections()

        With thisDataGridView

            For i As Integer = 0 To glstColumns.Count - 1
                If glstColumns(i)(6) = ColumnExtenderType.DataListDropDown Then
                    ' Slots 7, 8 and 9 come from AddColumnExtender: the list entity, the key list
                    ' and the drop-down width.
                    Dim NewColumn As New ComboBoxColumn(glstColumns(i)(7), glstColumns(i)(8), CInt(glstColumns(i)(9)))
                    .Columns.RemoveAt(i)
                    .Columns.Insert(i, NewColumn)
                End If
                If glstColumns(i)(6) = ColumnExtenderType.DatePickerDropDown Then
                    Dim NewColumn As New CalendarColumn()
                    .Columns.RemoveAt(i)
                    .Columns.Insert(i, NewColumn)
                End If
                If glstColumns(i)(6) = ColumnExtenderType.AutoCompleteTextbox Then
                    Dim NewColumn As New TextboxAutoColumn(gLstDataCollections(i), 0)
                    .Columns.RemoveAt(i)
                    .Columns.Insert(i, NewColumn)
                End If
                If glstColumns(i)(6) = ColumnExtenderType.DateTimeDropDown Then
                    Dim NewColumn As New DateTimeColumn(DateTimeColumn.DateTimeOptions.DateTimeBoth)
                    .Columns.RemoveAt(i)
                    .Columns.Insert(i, NewColumn)
                End If
                If glstColumns(i)(6) = ColumnExtenderType.TimeTextbox Then
                    Dim NewColumn As New DateTimeColumn(DateTimeColumn.DateTimeOptions.TimeOnly)
                    .Columns.RemoveAt(i)
                    .Columns.Insert(i, NewColumn)
                End If
                If glstColumns(i)(6) = ColumnExtenderType.Checkbox Then
                    Dim NewColumn As New CheckBoxColumn()
                    .Columns.RemoveAt(i)
                    .Columns.Insert(i, NewColumn)
                End If

                ' These are set after any replacement, so they apply to the column that actually
                ' stays in the grid.
                .Columns(CInt(i)).Name = CStr(glstColumns(i)(1))
                .Columns(CInt(i)).Width = CInt(glstColumns(i)(2))
                .Columns(CInt(i)).ReadOnly = CBool(glstColumns(i)(5))

            Next

        End With

        'Only set the sizes from entities after the datagrid columns are generated

        For j As Integer = 0 To gcdentDatasource.FieldPropertyMappings.GetUpperBound(0) - 1
            ' Each mapping's Size goes to every column whose property name matches.
            ' CellValueChanged later cuts the cell text to that length, while unmatched columns
            ' keep -1 and are not cut.
            Dim PropertyName As String = gcdentDatasource.FieldPropertyMappings(j).PropertyName

            For i As Integer = 0 To glstColumns.Count - 1
                If glstColumns(i)(0) = PropertyName Then
                    glstColumns(i)(10) = gcdentDatasource.FieldPropertyMappings(j).Size
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Reads every column property of every row into a jagged array. It then builds one collection
    ''' per column, skipping Nothing and empty values. Duplicates are not filtered: for the column
    ''' values "A", "", "A" the collection gets "A" twice.
    ''' </summary>
    Private Sub SetupAutoCompleteCollections()
        'Precalculate auto Complete for all columns. That about 500 adds in a very short time.
        'Is it better to add to collection if the BeginEdit triggers? (Don't want 500 adds when user presses F2 - small delay. Try it and see. Put an auto complete collection against the column rather than the cell)
        Dim RowCount As Integer = garrRows.Count
        Dim ColumnCount As Integer = glstColumns.Count
        'Can't have a datagridview and an autocompletecollection individually for a column. Can only have autocomplete source for textboxes on the screen. Column is not available on Beginedit to check if its a textbox
        'So it seems the only way to get the functionality is to preload the collections by column and hope there is not an issue when there are 1000 records
        '    with 20 columns it is 20000 adds to the collection fairly quickly

        Dim strValues(RowCount)() As String
        For Row As Integer = 0 To RowCount - 1
            ' Each row array gets ColumnCount + 1 slots; only the first ColumnCount are filled and
            ' read.
            ReDim strValues(Row)(ColumnCount)
            Dim gEntity As CDataEntity = CType(garrRows.Item(Row), CDataEntity)
            For Col As Integer = 0 To ColumnCount - 1
                ' Slot 0 names the property read from the entity by late binding, so it must be a
                ' readable property of CDataEntity's runtime type.
                strValues(Row)(Col) = CStr(CallByName(gEntity,
                                                      CStr(glstColumns.Item(Col)(0)),
                                                      CallType.Get)
                                               )
            Next
        Next

        gLstDataCollections = New List(Of AutoCompleteStringCollection)
        ' The outer loop runs over columns and the inner one over rows, so collection Z gathers
        ' column Z from every row.
        For Z As Integer = 0 To ColumnCount - 1
            Dim thisCollection As New AutoCompleteStringCollection
            For XX As Integer = 0 To RowCount - 1
                Dim dataValue As Object = strValues(XX)(Z)
                If Not (IsNothing(dataValue) Or dataValue = "") Then
                    thisCollection.Add(dataValue.ToString)
                End If
            Next
            gLstDataCollections.Add(thisCollection)
            thisCollection = Nothing
        Next
        'Finished collections here
    End Sub
#End Region

    ''' <summary>
    ''' Clears the rows and adds one row per entity, with cell values read by property name in
    ''' column order. Each row's Tag holds its entity, which Sorted relies on. Progress is the
    ''' rounded share of rows done: for 3 rows it reports 33, 67 and 100.
    ''' </summary>
    Private Sub PopulateDataGridView()
        Dim RowTotal As Long
        Dim AddValues As List(Of String)
        Dim gEntity As CDataEntity
        'In case the RenerGrid is called again
        RowTotal = garrRows.Count
        thisDataGridView.Rows.Clear()
        For i As Integer = 0 To garrRows.Count - 1
            gEntity = CType(garrRows.Item(i), CDataEntity)
            AddValues = New List(Of String)
            For iCol As Integer = 0 To glstColumns.Count - 1
                AddValues.Add(CStr(CallByName(gEntity,
                                      CStr(glstColumns.Item(iCol)(0)),
                                      CallType.Get)))
            Next
            thisDataGridView.Rows(thisDataGridView.Rows.Add(AddValues.ToArray)).Tag = gEntity
            RaiseEvent DataRenderProgress(CLng(Math.Round(100 * ((i + 1) / RowTotal))))
        Next
        thisDataGridView.Refresh()
        RaiseEvent DataRenderComplete()
    End Sub
    ''' <summary>
    ''' Returns slot 3 of every column in column order. DoAddRow uses the same array for the new
    ''' row's cells and, through AssignDefaults, for the entity, so both start with the same values.
    ''' </summary>
    Private Function GetDefaultRowArray() As String()
        Dim RowValues As New List(Of String)
        For i As Integer = 0 To glstColumns.Count - 1
            RowValues.Add(CStr(glstColumns(i)(3)))
        Next
        Return RowValues.ToArray
    End Function

#End Region
#Region "_____Events Called Internally_____"

#Region "Runtime Edits"
    Private Sub thisDataGridView_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles thisDataGridView.CellBeginEdit
        ' Cancels editing on any row without an entity behind it. RowIndex is zero based, so with
        ' 5 entities row index 5 gives 6 > 5 and is refused.
        If e.RowIndex + 1 > RowCount Then
            MessageBox.Show("Click on the Add button.", "Cannot Add", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    Private mblnInCellValueChanged As Boolean
    Private Sub thisDataGridView_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles thisDataGridView.CellValueChanged
        ' Mono raises CellValueChanged for every value set, also an unchanged one, so the values set
        ' below would come back here without end: a value set here is not handled a second time.
        If mblnInCellValueChanged Then Exit Sub
        ' The flag is set before any assignment to this_cell.Value, because each assignment raises
        ' this event again.
        mblnInCellValueChanged = True
        Try
            Dim this_cell As DataGridViewCell = thisDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
            ' Slot 10 holds the size copied from the entity mappings, or -1 when no mapping
            ' matched.
            Dim intMaxSize As Int64 = CLng(glstColumns(e.ColumnIndex)(10))
            If intMaxSize <> -1 Then
                ' Mid keeps the first intMaxSize characters: with a size of 5, "Hello World"
                ' becomes "Hello".
                this_cell.Value = Mid(CStr(this_cell.Value), 1, CInt(intMaxSize))
            End If
            ' Rewrites the stored text to the column's type. Text that does not convert falls back
            ' to 0, 0.00 or today's date; for TimeOnly that fallback is "00:00:00", since
            ' Date.Today has no time part.
            Select Case Columns(e.ColumnIndex)(4)
                Case ColumnDataType.NumInt
                    Try
                        this_cell.Value = CInt(this_cell.Value).ToString("0")
                    Catch ex As Exception
                        this_cell.Value = 0.ToString("0")
                    End Try
                Case ColumnDataType.NumDbl
                    Try
                        this_cell.Value = CDbl(this_cell.Value).ToString("0.00")
                    Catch ex As Exception
                        this_cell.Value = 0.0.ToString("0.00")
                    End Try
                Case ColumnDataType.DateTime
                    Try
                        this_cell.Value = CDate(this_cell.Value).ToShortDateString()
                    Catch ex As Exception
                        this_cell.Value = CStr(Date.Today.ToShortDateString)
                    End Try
                Case ColumnDataType.DateTimeBoth
                    Try
                        this_cell.Value = CDate(this_cell.Value).ToString("yyyy/MM/dd HH:mm:ss")
                    Catch ex As Exception
                        this_cell.Value = Date.Today.ToString("yyyy/MM/dd HH:mm:ss")
                    End Try
                Case ColumnDataType.TimeOnly
                    Try
                        this_cell.Value = CDate(this_cell.Value).ToString("HH:mm:ss")
                    Catch ex As Exception
                        this_cell.Value = Date.Today.ToString("HH:mm:ss")
                    End Try
            End Select
            ' Runs only when the key list has a display key, that is, two entries from
            ' GetDataKeysArray. A picked text such as "12 - Smith" is then cut to "12"; text
            ' without " - " stays as it is.
            If Columns(e.ColumnIndex)(6) = ColumnExtenderType.DataListDropDown AndAlso CType(Columns(e.ColumnIndex)(8), ArrayList).Count > 1 Then
                Dim ComboText As String = CStr(this_cell.Value)
                If Not IsNothing(ComboText) Then
                    Dim intNamePos As Integer = ComboText.IndexOf(" - ")
                    If intNamePos >= 0 Then
                        this_cell.Value = Mid(ComboText, 1, intNamePos)
                    End If
                End If
            End If

            If SaveMode = SaveModeType.AtCellEdit Then
                ' Finds the entity by row index, which depends on garrRows matching the grid's row
                ' order.
                Dim data_object As CDataEntity = CType(garrRows(e.RowIndex), CDataEntity)
                ' Writes through the setter named in slot 0. An empty cell is passed as "" rather
                ' than Nothing.
                CallByName(data_object, glstColumns(e.ColumnIndex)(0), CallType.Set, IIf(thisDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing, "", thisDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value))
                data_object.Save()
            End If
            ' This is raised after the save, so handlers see the value already stored in the
            ' entity.
            RaiseEvent CellValueChanged(sender, New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
        Finally
            ' Finally clears the flag even when a conversion or Save throws, so later edits are
            ' still handled.
            mblnInCellValueChanged = False
        End Try
    End Sub
    Private Sub thisDataGridView_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles thisDataGridView.CellEndEdit

    End Sub
    ''' <summary>
    ''' The context menu is attached only to the cell being entered, and CellLeave removes it again.
    ''' A right click therefore offers the menu only on the current cell.
    ''' </summary>
    Private Sub thisDataGridView_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles thisDataGridView.CellEnter

        Dim this_cell As DataGridViewCell = thisDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
        this_cell.ContextMenuStrip = ContextMenuStripMain

    End Sub
    Private Sub thisDataGridView_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles thisDataGridView.CellLeave
        Dim this_cell As DataGridViewCell = thisDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
        this_cell.ContextMenuStrip = Nothing
    End Sub

    ''' <summary>
    ''' Changes only the displayed text and alignment, not the cell's Value. A NumDbl value of 3.5
    ''' shows as "3.50", and text that does not convert shows the same fallbacks as in
    ''' CellValueChanged.
    ''' </summary>
    Private Sub thisDataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles thisDataGridView.CellFormatting
        Select Case Columns(e.ColumnIndex)(4)
            Case ColumnDataType.NumInt
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Try
                    e.Value = CInt(e.Value).ToString("0")
                Catch ex As Exception
                    e.Value = 0.ToString("0")
                End Try
            Case ColumnDataType.NumDbl
                e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Try
                    e.Value = CDbl(e.Value).ToString("0.00")
                Catch ex As Exception
                    e.Value = 0.0.ToString("0.00")
                End Try
            Case ColumnDataType.DateTime
                Try
                    e.Value = CDate(e.Value).ToShortDateString()
                Catch ex As Exception
                    e.Value = CStr(Date.Today.ToShortDateString)
                End Try
            Case ColumnDataType.DateTimeBoth
                Try
                    e.Value = CDate(e.Value).ToString("yyyy/MM/dd HH:mm:ss")
                Catch ex As Exception
                    e.Value = Date.Today.ToString("yyyy/MM/dd HH:mm:ss")
                End Try
            Case ColumnDataType.TimeOnly
                Try
                    e.Value = CDate(e.Value).ToString("HH:mm:ss")
                Catch ex As Exception
                    e.Value = Date.Today.ToString("HH:mm:ss")
                End Try
        End Select
    End Sub

#End Region


#Region "Highlight"

    Private Sub thisDataGridView_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles thisDataGridView.RowEnter
        ' The row index is wrapped as the row object itself, for listeners that take row event
        ' arguments.
        RaiseEvent RowIndexChanged(sender, New DataGridViewRowEventArgs(thisDataGridView.Rows(e.RowIndex)))
    End Sub
    Private Sub thisDataGridView_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles thisDataGridView.SelectionChanged
        If gBlnHighlightRow Then
            If thisDataGridView.Rows.Count > 0 Then
                ' The shared style is assigned to the current row; RowLeave sets the style back to
                ' Nothing so the left row returns to the grid default. The row count check avoids
                ' a CurrentRow of Nothing on an empty grid.
                thisDataGridView.CurrentRow.DefaultCellStyle = gSelectedStyle
            End If
        End If
    End Sub
    Private Sub thisDataGridView_RowLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles thisDataGridView.RowLeave
        If gBlnHighlightRow Then
            thisDataGridView.Rows(e.RowIndex).DefaultCellStyle = Nothing
        End If
    End Sub
    Private Sub thisDataGridView_Sorted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles thisDataGridView.Sorted
        ' The backing list is put in the new row order so that grid row i still matches garrRows(i).
        Dim arrSorted As New ArrayList
        For Each SortedRow As DataGridViewRow In thisDataGridView.Rows
            ' Each Tag was set to the row's entity when the row was added, so reading them in
            ' displayed order rebuilds the list in that order.
            arrSorted.Add(SortedRow.Tag)
        Next
        garrRows = arrSorted
        If gBlnHighlightRow Then
            ' Sorting can move the highlighted row, so the shared style is applied again to
            ' whichever row is current.
            thisDataGridView.CurrentRow.DefaultCellStyle = gSelectedStyle
        End If
    End Sub

#End Region


#End Region
    ''' <summary>
    ''' Sets every column's property on the entity to its default text, through the setter named in
    ''' slot 0. The defaults are matched to columns by index.
    ''' </summary>
    Private Sub AssignDefaults(ByRef objEntity As CDataEntity)
        Dim strDefaults() As String = GetDefaultRowArray()
        For i As Integer = 0 To strDefaults.GetUpperBound(0)
            CallByName(objEntity, glstColumns(i)(0), CallType.Set, strDefaults(i))
        Next
    End Sub

    ''' <summary>
    ''' Builds a column record with 11 slots. Every other method reads these slots by fixed index,
    ''' so the order of the Add calls must not change. An empty DisplayName becomes the property
    ''' name. Slots 6 to 9 keep their "no extender" values until AddColumnExtender runs, and slot 10
    ''' stays -1 until SetupDataColumns finds a matching mapping.
    ''' </summary>
    Private Function GetColumnArray(ByVal PropertyName As String,
                                    Optional ByVal DisplayName As String = "",
                                    Optional ByVal ColumnWidth As Integer = 100,
                                    Optional ByVal DefaultValue As String = "",
                                    Optional ByVal DataType As ColumnDataType = ColumnDataType.Text,
                                    Optional ByVal IsReadonly As Boolean = False) As ArrayList
        Dim arrData As New ArrayList
        If DisplayName = "" Then DisplayName = PropertyName
        arrData.Add(PropertyName)
        arrData.Add(DisplayName)
        arrData.Add(ColumnWidth)
        arrData.Add(DefaultValue)
        arrData.Add(DataType)
        arrData.Add(IsReadonly)
        arrData.Add(ColumnExtenderType.None)
        arrData.Add(Nothing)
        arrData.Add(Nothing)
        arrData.Add(0)
        arrData.Add(-1)
        Return arrData
    End Function

    ''' <summary>
    ''' Adds the entity to garrRows and the row to the grid in the same step, so their indexes stay
    ''' aligned. The entity gets the default values that the row shows, and in AtCellEdit mode it is
    ''' saved at once. In AtSaveMethodCall mode it waits for SaveGrid.
    ''' </summary>
    Private Sub DoAddRow(ByRef DataObject As CDataEntity)
        'Add the row to the datagrid and to the underlying arraylist
        garrRows.Add(DataObject)
        thisDataGridView.Rows(thisDataGridView.Rows.Add(GetDefaultRowArray())).Tag = DataObject
        'Assign the default values to the object
        AssignDefaults(DataObject)
        If SaveMode = SaveModeType.AtCellEdit Then
            DataObject.Save()
        End If

    End Sub
    Private Sub DoDeleteRow()
        If thisDataGridView.CurrentRow Is Nothing Then Exit Sub
        Dim RowId As Integer = thisDataGridView.CurrentRow.Index
        Dim ColumnId As Integer = thisDataGridView.CurrentCell.ColumnIndex
        If thisDataGridView.SelectedCells.Count > 0 Then
            ' The entity is taken from the row of the first selected cell; with MultiSelect off,
            ' that is the current cell's row.
            Dim SelectedDataObject As CDataEntity = CType(garrRows.Item(thisDataGridView.SelectedCells.Item(0).RowIndex), CDataEntity)
            ' DeleteCurrent is called only when the entity has an ID. Either way, the entity is
            ' removed from the list and its row from the grid.
            If Not IsNothing(SelectedDataObject.ID) Then
                SelectedDataObject.DeleteCurrent()
            End If
            ' The entity is removed from the list before its grid row, using the same index, so
            ' rows and entities stay aligned.
            garrRows.RemoveAt(thisDataGridView.SelectedCells.Item(0).RowIndex)
            thisDataGridView.Rows.RemoveAt(thisDataGridView.SelectedCells.Item(0).RowIndex)
        End If
        thisDataGridView.Refresh()

        ' Listeners are told about the new current cell and row. On an empty grid they get column
        ' and row -1 instead.
        If thisDataGridView.Rows.Count > 0 Then
            RowId = thisDataGridView.CurrentRow.Index
            ColumnId = thisDataGridView.CurrentCell.ColumnIndex
            RaiseEvent CellValueChanged(thisDataGridView, New DataGridViewCellEventArgs(ColumnId, RowId))
            RaiseEvent RowIndexChanged(thisDataGridView, New DataGridViewRowEventArgs(thisDataGridView.CurrentRow))
        Else
            RaiseEvent CellValueChanged(thisDataGridView, New DataGridViewCellEventArgs(-1, -1))
        End If
    End Sub

    Private Sub EditToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditToolStripMenuItem.Click
        ' Passing True selects all of the cell's text when editing starts.
        thisDataGridView.BeginEdit(True)
    End Sub
#Region "_____Public Members_____"
#Region "Properties"
    ''' <summary>
    ''' Serves as a prototype entity: GetListOf supplies the rows, GetNewInstance supplies new rows
    ''' and FieldPropertyMappings supplies the column sizes.
    ''' </summary>
    Public Property Datasource() As CDataEntity
        Get
            Return gcdentDatasource
        End Get
        Set(ByVal value As CDataEntity)
            gcdentDatasource = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live record list itself, so AddColumn and AddColumnExtender change it directly.
    ''' RenderGrid reads it when it builds the grid.
    ''' </summary>
    Public Property Columns() As List(Of ArrayList)
        Get
            Return glstColumns
        End Get
        Set(ByVal value As List(Of ArrayList))
            glstColumns = value
        End Set
    End Property
    Public ReadOnly Property ColumnCount() As Integer
        Get
            Return glstColumns.Count
        End Get
    End Property
    ''' <summary>
    ''' Counts the entities in garrRows, not the grid rows; CellBeginEdit compares against this
    ''' count.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return garrRows.Count
        End Get
    End Property
    Public Property SaveMode() As SaveModeType
        Get
            Return genumSaveMode
        End Get
        Set(ByVal value As SaveModeType)
            genumSaveMode = value
        End Set
    End Property
    Public Property HighlightSelectedRow() As Boolean
        Get
            Return gBlnHighlightRow
        End Get
        Set(ByVal value As Boolean)
            gBlnHighlightRow = value
        End Set
    End Property
    Public Property HighlightColor() As Drawing.Color
        Get
            Return gColorRowColour
        End Get
        Set(ByVal value As Drawing.Color)
            gColorRowColour = value
            ' The shared style object is changed in place, so a row already using it takes the new
            ' colour.
            gSelectedStyle.BackColor = gColorRowColour
        End Set
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' The order matters: layout first, then columns, which also loads garrRows, then the rows.
    ''' Without a Datasource the grid is not built, but the message label is still hidden and the
    ''' border removed.
    ''' </summary>
    Public Sub RenderGrid()
        Application.EnableVisualStyles()

        LabMessage.Visible = False
        Me.BorderStyle = BorderStyle.None

        If Not IsNothing(Datasource) Then
            SetupLayout()
            SetupDataColumns()
            PopulateDataGridView()
        End If

    End Sub
    Public Sub AddRow()
        ' The new entity comes from the datasource prototype and then gets the column defaults in
        ' DoAddRow.
        Dim NewDataObject As CDataEntity = CType(gcdentDatasource.GetNewInstance(), CDataEntity)
        DoAddRow(NewDataObject)
    End Sub
    Public Sub AddRow(ByRef NewRowObject As CDataEntity)
        DoAddRow(NewRowObject)
    End Sub
    ''' <summary>
    ''' Appends a column record. Columns appear in the order of the calls, and they must be added
    ''' before RenderGrid.
    ''' </summary>
    Public Sub AddColumn(ByVal PropertyName As String,
                         Optional ByVal DisplayName As String = "",
                         Optional ByVal ColumnWidth As Integer = 100,
                         Optional ByVal DefaultValue As String = "",
                         Optional ByVal DataType As ColumnDataType = ColumnDataType.Text,
                         Optional ByVal IsReadonly As Boolean = False)
        Columns.Add(GetColumnArray(PropertyName, DisplayName, ColumnWidth, DefaultValue, DataType, IsReadonly))
    End Sub
    Public Sub DeleteSelectedRow(Optional ByVal Silent As Boolean = False,
                                 Optional ByVal MessageText As String = "Delete this Item?",
                                 Optional ByVal MessageHeader As String = "Delete Row")
        Dim intAnswer As Integer
        ' When Silent is True there is no prompt and intAnswer stays 0, so only the Silent check
        ' lets the delete through. The prompt's default button is No.
        If Silent = False Then
            intAnswer = CInt(MessageBox.Show(MessageText, MessageHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2))
        End If
        If Silent = True Or intAnswer = DialogResult.Yes Then
            DoDeleteRow()
        End If
    End Sub
    ''' <summary>
    ''' Always asks first, with No as the default button, and deletes only on Yes.
    ''' </summary>
    Public Sub DeleteSelectedRow(ByVal MessageBoxText As String,
                                 Optional ByVal MessageBoxHeaderText As String = "Delete Row")
        Dim intAnswer As DialogResult
        intAnswer = MessageBox.Show(MessageBoxText, MessageBoxHeaderText, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If intAnswer = Windows.Forms.DialogResult.Yes Then
            DoDeleteRow()
        End If
    End Sub

    ''' <summary>
    ''' Changes only the first column whose property name matches; if none matches, nothing happens.
    ''' Only DataListDropDown stores the list entity, keys and width. The other types set just slot
    ''' 6.
    ''' </summary>
    Public Sub AddColumnExtender(ByVal ColumnName As String,
                                 ByVal ExtenderType As ColumnExtenderType,
                                 Optional ByRef DataObject As CDataEntity = Nothing,
                                 Optional ByVal DataKeys As ArrayList = Nothing,
                                 Optional ByVal ExtenderWidth As Integer = -1)
        For i As Integer = 0 To Columns.Count - 1
            If Columns(i)(0) = ColumnName Then
                Columns(i)(6) = ExtenderType
                If ExtenderType = ColumnExtenderType.DataListDropDown Then
                    Columns(i)(7) = DataObject
                    Columns(i)(8) = DataKeys
                    Columns(i)(9) = ExtenderWidth
                End If
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns one key, or two when a display key is given. Two keys make CellValueChanged cut a
    ''' picked "key - name" text to the key.
    ''' </summary>
    Public Function GetDataKeysArray(ByVal PrimaryDataKey As String,
                                     Optional ByVal DisplayDataKey As String = "") As ArrayList
        Dim arrKeys As New ArrayList
        arrKeys.Add(PrimaryDataKey)
        If DisplayDataKey <> "" Then arrKeys.Add(DisplayDataKey)
        Return arrKeys
    End Function
    Public Sub DeleteRecord(ByVal RowId As Integer)
        ' An index at or past the grid's row count is ignored; nothing here checks for a negative
        ' index.
        If RowId >= thisDataGridView.RowCount Then Exit Sub
        Dim datObject As CDataEntity = CType(garrRows.Item(RowId), CDataEntity)
        ' Unlike DoDeleteRow, this calls DeleteCurrent without checking the ID, and it raises no
        ' events.
        datObject.DeleteCurrent()
        garrRows.RemoveAt(RowId)
        thisDataGridView.Rows.RemoveAt(RowId)
    End Sub
    Public Sub SaveGrid()
        ' Copies every cell of every row into its entity through the setter named in that column's
        ' slot 0, then saves each entity once. Empty cells are written as "".
        If SaveMode = SaveModeType.AtSaveMethodCall Then
            For i As Integer = 0 To thisDataGridView.RowCount - 1
                Dim dataObject As CDataEntity = CType(garrRows(i), CDataEntity)
                For iCell As Integer = 0 To thisDataGridView.ColumnCount - 1
                    CallByName(dataObject, glstColumns(iCell)(0), CallType.Set, IIf(thisDataGridView.Rows(i).Cells(iCell).Value Is Nothing, "", thisDataGridView.Rows(i).Cells(iCell).Value))
                Next
                dataObject.Save()
            Next
        Else
            ' In AtCellEdit mode, edits are already saved as they happen, so this call is refused
            ' with an exception.
            Throw New Exception("The SaveGrid Method should Not be called in AtCellEdit Save Mode.")
        End If

    End Sub
    ''' <summary>
    ''' Adds up the cell values of one column, skipping empty cells and throwing on a value that is
    ''' not numeric. The sum is rounded to two decimals through Format: 1.234 + 2.1 = 3.334 gives
    ''' "3.33", which is returned as 3.33.
    ''' </summary>
    Public Function GetTotal(ByVal ColumnIndex As Integer) As Double
        Dim dblTotal As Double = 0
        For i As Integer = 0 To thisDataGridView.Rows.Count - 1
            Dim data_object As Object = thisDataGridView.Rows(i).Cells(ColumnIndex).Value
            If Not IsNothing(data_object) Then
                If IsNumeric(data_object) Then
                    Dim CurrentValue As Double = CDbl(data_object)
                    dblTotal += CurrentValue
                    CurrentValue = Nothing
                Else
                    Throw New Exception("You Cannot Total a field that is Not Numeric")
                End If
            End If
            data_object = Nothing
        Next
        Return CDbl(Format(dblTotal, "0.00"))
    End Function
    Public Function GetCellValue(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As String
        ' Returns the stored value, after any rewriting by CellValueChanged, and not the formatted
        ' display text.
        Return CStr(thisDataGridView.Rows(RowIndex).Cells(ColumnIndex).Value)
    End Function
    Public Sub SetCellValue(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal NewValue As String)
        ' Setting Value raises CellValueChanged, which can rewrite the cell and, in AtCellEdit
        ' mode, save it. The block below then writes NewValue as passed into the entity and saves
        ' it again.
        thisDataGridView.Rows(RowIndex).Cells(ColumnIndex).Value = NewValue
        If SaveMode = SaveModeType.AtCellEdit Then
            Dim data_object As CDataEntity = CType(garrRows(RowIndex), CDataEntity)
            CallByName(data_object, glstColumns(ColumnIndex)(0), CallType.Set, NewValue)
            data_object.Save()
        End If
    End Sub
#End Region


#End Region


End Class
