''' <summary>
''' DateTimePicker that a DataGridView hosts as the editing control for a date cell. The date is
''' shown and returned in the current culture's short date format.
''' </summary>
Friend Class CalendarEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl

    ' Store the DataGridView control that is currently hosting this control.
    Private dataGridViewControl As DataGridView

    ' Stores whether the value of the control has changed.
    Private valueIsChanged As Boolean = False

    ' Stores the current row index.
    Private rowIndexNum As Integer

    ' Initializes a new instance of the CalendarEditingControl 
    ' control.
    Public Sub New()
        Me.Format = DateTimePickerFormat.Short
    End Sub

    ' Implements the 
    ' IDataGridViewEditingControl.EditingControlFormattedValue property.
    Public Property EditingControlFormattedValue() _
     As Object Implements IDataGridViewEditingControl. _
     EditingControlFormattedValue

        Get
            ' Only the short date text is returned, so any time of day is not passed back to the
            ' cell.
            Return Me.Value.ToShortDateString()
        End Get
        Set(ByVal value As Object)
            ' Values that are not strings are ignored and the picker keeps its current date.
            ' DateTime.Parse uses the current culture and throws on text it cannot read.
            If TypeOf value Is String Then
                Me.Value = DateTime.Parse(CStr(value))
            End If
        End Set
    End Property

    ' Implements the 
    ' IDataGridViewEditingControl.GetEditingControlFormattedValue method.
    Public Function GetEditingControlFormattedValue(ByVal context As  _
        DataGridViewDataErrorContexts) As Object _
        Implements IDataGridViewEditingControl.GetEditingControlFormattedValue

        Return Me.Value.ToShortDateString
    End Function

    ' Implements the 
    ' IDataGridViewEditingControl.ApplyCellStyleToEditingControl method.
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle _
        As DataGridViewCellStyle) _
        Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl

        Me.Font = dataGridViewCellStyle.Font
        Me.CalendarForeColor = dataGridViewCellStyle.ForeColor
        ' The calendar background is always white, whatever the cell style says.
        Me.CalendarMonthBackground = Color.White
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

        ' Let the DateTimePicker handle the keys listed.
        Select Case key And Keys.KeyCode
            ' Navigation keys stay with the picker so the user can move between date parts. Any
            ' other key goes to the grid whenever the grid wants it.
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

    ' Called when the value of the editing control has changed.
    Protected Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)

        ' Notify the DataGridView that the contents of the cell
        ' have changed.
        valueIsChanged = True
        ' Marks the cell dirty so the grid commits the new value when editing ends. The grid must
        ' have set EditingControlDataGridView before the value first changes.
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub

End Class
