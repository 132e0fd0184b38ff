''' <summary>
''' Text column that offers suggestions from a caller-supplied list, with an optional length limit.
''' </summary>
Public Class TextboxAutoColumn : Inherits DataGridViewColumn
    Private gCollAutoComplete As AutoCompleteStringCollection
    Private gIntMaxLength As Integer
    ''' <summary>
    ''' A Nothing collection leaves the column with no suggestion source. MaxLength defaults to 0.
    ''' </summary>
    Public Sub New(ByRef AutoCompleteCollection As AutoCompleteStringCollection, Optional ByVal MaxLength As Integer = 0)
        MyBase.New(New TextboxAutoCell())

        If Not IsNothing(AutoCompleteCollection) Then
            ' The column holds the caller's collection, not a copy, and every cell of the column
            ' shares it.
            gCollAutoComplete = AutoCompleteCollection
        End If
        ' TextBox treats 0 as no column-specific limit.
        gIntMaxLength = MaxLength
        SortMode = DataGridViewColumnSortMode.Automatic
    End Sub
    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            If (Not value Is Nothing) AndAlso Not GetType(TextboxAutoCell).IsAssignableFrom(value.GetType()) Then
                Throw New InvalidCastException("Must be a TextboxAutoCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
    Public ReadOnly Property AutoCompleteCollection() As AutoCompleteStringCollection
        Get
            Return gCollAutoComplete
        End Get
    End Property
    Public ReadOnly Property MaxLength() As Integer
        Get
            Return gIntMaxLength
        End Get
    End Property
End Class

Public Class TextboxAutoCell : Inherits DataGridViewTextBoxCell
    Public Sub New()
    End Sub

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim inittextauto As TextboxAutoEditingControl = DataGridView.EditingControl()
        ' The value is converted to String. Nothing and a database null give empty text.
        inittextauto.Text = If(IsDBNull(Me.Value), String.Empty, CStr(Me.Value))
        ' Suggest shows a list of matches without filling in the text. CustomSource makes the
        ' column's collection the only source.
        inittextauto.AutoCompleteMode = AutoCompleteMode.Suggest
        inittextauto.AutoCompleteSource = AutoCompleteSource.CustomSource
        inittextauto.AutoCompleteCustomSource = CType(OwningColumn, TextboxAutoColumn).AutoCompleteCollection
        ' MaxLength limits typed text only. Text already assigned above is not cut short.
        inittextauto.MaxLength = CType(OwningColumn, TextboxAutoColumn).MaxLength

    End Sub

    ' Return the type of the editing control that textboxAutoCell uses.
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(TextboxAutoEditingControl)
        End Get
    End Property
    ' Return the type of the value that textboxAutoCell contains.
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

Friend Class TextboxAutoEditingControl : Inherits TextBox
    Implements IDataGridViewEditingControl

    ' Store the DataGridView control that is currently hosting this control.
    Private dataGridViewControl As DataGridView

    ' Stores whether the value of the control has changed.
    Private valueIsChanged As Boolean = False

    ' Stores the current row index.
    Private rowIndexNum As Integer
    Public Sub New()
    End Sub
    ' Implements the 
    ' IDataGridViewEditingControl.EditingControlFormattedValue property.
    Public Property EditingControlFormattedValue() _
     As Object Implements IDataGridViewEditingControl. _
     EditingControlFormattedValue

        Get
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            ' Values that are not strings are ignored and the current text is kept.
            If TypeOf value Is String Then
                Me.Text = CStr(value)
            End If
        End Set
    End Property

    ' Implements the 
    ' IDataGridViewEditingControl.GetEditingControlFormattedValue method.
    Public Function GetEditingControlFormattedValue(ByVal context As  _
        DataGridViewDataErrorContexts) As Object _
        Implements IDataGridViewEditingControl.GetEditingControlFormattedValue

        Return Me.Text
    End Function

    ' Implements the 
    ' IDataGridViewEditingControl.ApplyCellStyleToEditingControl method.
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle _
        As DataGridViewCellStyle) _
        Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        Me.ForeColor = dataGridViewCellStyle.ForeColor
        Me.BackColor = dataGridViewCellStyle.BackColor
    End Sub

    ' Implements the IDataGridViewEditingControl.EditingControlRowIndex 
    ' property.
    Public Property EditingControlRowIndex() As Integer _
     Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndexNum
        End Get
        Set(ByVal value As Integer)
            rowIndexNum = value
        End Set
    End Property

    ' Implements the IDataGridViewEditingControl. 
    ' EditingControlWantsInputKey method.
    Public Function EditingControlWantsInputKey(ByVal key As Keys, _
        ByVal dataGridViewWantsInputKey As Boolean) As Boolean _
        Implements IDataGridViewEditingControl. _
        EditingControlWantsInputKey
        ' Let the TextBox handle the keys listed.
        Select Case key And Keys.KeyCode
            ' Arrows, Home and End stay in the text box so they move the caret instead of the grid
            ' cell.
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, _
                Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    ' Implements the IDataGridViewEditingControl.PrepareEditingControlForEdit
    ' method.
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) _
        Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' No preparation needs to be done.
    End Sub

    ' Implements the IDataGridViewEditingControl
    ' .RepositionEditingControlOnValueChange property.
    Public ReadOnly Property RepositionEditingControlOnValueChange() _
        As Boolean Implements IDataGridViewEditingControl. _
        RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    ' Implements the IDataGridViewEditingControl.EditingControlDataGridView 
    ' property.
    Public Property EditingControlDataGridView() As DataGridView _
        Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return dataGridViewControl
        End Get
        Set(ByVal value As DataGridView)
            dataGridViewControl = value
        End Set
    End Property

    ' Implements the IDataGridViewEditingControl
    '.EditingControlValueChanged property.
    Public Property EditingControlValueChanged() As Boolean _
        Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
    End Property

    ' Implements the IDataGridViewEditingControl
    '.EditingPanelCursor property.
    Public ReadOnly Property EditingPanelCursor() As Cursor _
        Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    ' Called when the text of the editing control has changed.
    Protected Overrides Sub OnTextChanged(ByVal eventargs As EventArgs)

        ' Notify the DataGridView that the contents of the cell
        ' have changed.
        valueIsChanged = True
        ' Runs on every keystroke, and also for the Text assignment in InitializeEditingControl.
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnTextChanged(eventargs)
    End Sub

End Class
