' Supplies a DataGridView column whose cells are edited through a drop-down list built from a
' CDataEntity. ComboBoxColumn holds the data object, the key property names and the drop-down
' width. When editing starts, ComboBoxCell reads these from its owning column and fills the
' ComboBoxEditingControl with text read from each list item's key properties. It then sorts the
' list and selects the entry whose leading key equals the cell's initial formatted value. The
' editing control reports the selected item's full text back to the grid and marks the cell dirty
' on click, double-click and focus entry.
Imports FENVELIN

Public Class ComboBoxColumn : Inherits DataGridViewColumn
    ''' <summary>
    ''' Source of the list entries; BuildCombo calls its GetListOf and Count each time a cell enters
    ''' edit mode.
    ''' </summary>
    Private gobjData As CDataEntity                 'The Database object with the data to 
    ''' <summary>
    ''' Property names read from each list item: the first gives the entry's leading text, and a
    ''' second, if present, is appended after " - ".
    ''' </summary>
    Private gobjKeys As ArrayList                       'A collection of keys in order to get
    ''' <summary>
    ''' Width given to the drop-down part of the editing control.
    ''' </summary>
    Private gintListWidth As Integer

    Public Sub New(ByRef DataObject As CDataEntity, ByRef DataKeys As ArrayList, ByVal DataListWidth As Integer)
        MyBase.New(New ComboBoxCell())
        gobjData = DataObject
        gobjKeys = DataKeys
        gintListWidth = DataListWidth
        SortMode = DataGridViewColumnSortMode.Automatic
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Accepts a cell whose type is ComboBoxCell or a type derived from it.
            If (Not value Is Nothing) AndAlso Not GetType(ComboBoxCell).IsAssignableFrom(value.GetType()) Then
                Throw New InvalidCastException("Must be a ComboBoxCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
    Public ReadOnly Property DataObject() As FENVELIN.CDataEntity
        Get
            Return gobjData
        End Get
    End Property
    Public ReadOnly Property DataKeys()
        Get
            Return gobjKeys
        End Get
    End Property
    Public ReadOnly Property DataListWidth() As Integer
        Get
            Return gintListWidth
        End Get
    End Property
End Class

Public Class ComboBoxCell : Inherits DataGridViewTextBoxCell
    Public Sub New()
    End Sub

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        ' The base call runs first so the grid's editing control is initialised before it is cast
        ' and refilled; the cast holds because EditType names ComboBoxEditingControl.
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)

        Dim ctl As ComboBoxEditingControl
        ctl = DataGridView.EditingControl()

        With ctl
            ' Load up Combo Box with List items
            .Items.Clear()
            ' Tag carries the initial formatted value into BuildCombo, which compares it with each
            ' entry's leading key to choose the selection.
            .Tag = initialFormattedValue
            BuildCombo(ctl, CType(OwningColumn, ComboBoxColumn).DataObject, CType(OwningColumn, ComboBoxColumn).DataKeys, CType(OwningColumn, ComboBoxColumn).DataListWidth)
        End With
    End Sub
    Private Sub BuildCombo(ByVal Combo As ComboBoxEditingControl, ByRef DataObject As CDataEntity, ByRef DataKeys As ArrayList, ByVal DataListWidth As Integer)
        Dim lstList As ArrayList
        Dim strText As String

        ' The loop is bounded by DataObject.Count rather than lstList.Count, so GetListOf must
        ' return at least that many items. An empty list leaves the control empty, unstyled and
        ' without a selection.
        lstList = DataObject.GetListOf
        If lstList.Count > 0 Then
            For llngIndex As Integer = 0 To DataObject.Count - 1
                ' CallByName reads the property late-bound. With keys "Code" and "Name", an item
                ' whose Code is "A1" and Name is "Alpha" becomes "A1 - Alpha".
                strText = CallByName(lstList(llngIndex), CType(DataKeys(0), String), CallType.Get)

                If DataKeys.Count > 1 Then
                    Dim strKey2 As String
                    strKey2 = CallByName(lstList(llngIndex), CType(DataKeys(1), String), CallType.Get)
                    strText &= " - " & strKey2
                End If
                Combo.Items.Add(strText)
            Next
            Combo.DropDownWidth = DataListWidth
            Combo.DropDownStyle = ComboBoxStyle.DropDownList
            Combo.AutoCompleteSource = AutoCompleteSource.ListItems
            Combo.AutoCompleteMode = AutoCompleteMode.Suggest
            ' Sorting happens after all entries are added, so the selection search below walks the
            ' sorted order.
            Combo.Sorted = True

            ' The text before the first " - " is compared with Tag. For example, "A1 - Alpha"
            ' gives "A1", which matches a Tag of "A1". An entry without the separator is compared
            ' whole. The first match wins, and no match leaves nothing selected.
            For i As Integer = 0 To Combo.Items.Count - 1
                Dim intSep As Integer = Combo.Items(i).IndexOf(" - ")
                If intSep < 0 Then intSep = Len(CStr(Combo.Items(i)))
                If Left(Combo.Items(i), intSep) = Combo.Tag Then
                    Combo.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(ComboBoxEditingControl)
        End Get
    End Property
    ' Return the type of the value that ComboBoxCell contains.
    Public Overrides ReadOnly Property ValueType() As Type
        Get
            Return GetType(String)
        End Get
    End Property
    ' Use the default value when adding a row.
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return ""
        End Get
    End Property
End Class

Friend Class ComboBoxEditingControl : Inherits ComboBox
    Implements IDataGridViewEditingControl

    Private dataGridViewControl As DataGridView
    Private valueIsChanged As Boolean = False
    Private rowIndexNum As Integer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns the full entry text, including any " - " suffix, so that combined text is what the
    ''' cell receives; with no selection it returns an empty string.
    ''' </summary>
    Public Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            If Not IsNothing(SelectedItem) Then
                Return SelectedItem.ToString
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As Object)
            ' Values that are not strings are ignored. A string selects an item only if it equals
            ' an existing entry.
            If TypeOf value Is String Then
                SelectedItem = CStr(value)
            End If
        End Set
    End Property
    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        If Not IsNothing(SelectedItem) Then
            Return SelectedItem.ToString
        Else
            Return ""
        End If
    End Function
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Font = dataGridViewCellStyle.Font
        ForeColor = dataGridViewCellStyle.ForeColor
        ' The background is always white, whatever back colour the cell style carries.
        BackColor = Color.White
    End Sub
    Public Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndexNum
        End Get
        Set(ByVal value As Integer)
            rowIndexNum = value
        End Set
    End Property
    Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
        ' The combo box keeps the arrow, Home, End and paging keys; any other key goes to the
        ' combo box only when the grid does not claim it.
        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, _
            Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' No preparation needs to be done.
    End Sub
    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property
    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return dataGridViewControl
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            dataGridViewControl = value
        End Set
    End Property
    Public Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
    End Property
    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property
    ' Overrides for Valuechanged event.
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        valueIsChanged = True
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)

        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal eventargs As System.EventArgs)
        valueIsChanged = True
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)

        MyBase.OnDoubleClick(eventargs)
    End Sub

    Protected Overrides Sub OnEnter(ByVal eventargs As System.EventArgs)
        valueIsChanged = True
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)

        MyBase.OnEnter(eventargs)
    End Sub
End Class
