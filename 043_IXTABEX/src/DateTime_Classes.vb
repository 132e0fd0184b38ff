''' <summary>
''' Column for Date values shown either as date and time or as time only. The option chooses the
''' cell template.
''' </summary>
Public Class DateTimeColumn : Inherits DataGridViewColumn
    Public Enum DateTimeOptions
        DateTimeBoth
        TimeOnly
    End Enum

    ''' <summary>
    ''' These constants repeat the formats written into the cells. Changing a constant does not
    ''' change the cells.
    ''' </summary>
    Public Const DateTimeFormatString As String = "yyyy/MM/dd HH:mm:ss"
    Public Const TimeFormatString As String = "HH:mm:ss"
    ''' <summary>
    ''' Any option other than DateTimeBoth gives a TimeCell.
    ''' </summary>
    Sub New(ByVal DateTimeFormat As DateTimeOptions)
        Dim objCell As DataGridViewCell
        If DateTimeFormat = DateTimeOptions.DateTimeBoth Then
            objCell = New DateTimeCell()
        Else
            objCell = New TimeCell()
        End If

        CellTemplate = objCell
        SortMode = DataGridViewColumnSortMode.Automatic
    End Sub
    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Accepts a template whose type is DateTimeCell, TimeCell or a type derived from either.
            If (Not value Is Nothing) AndAlso (Not GetType(DateTimeCell).IsAssignableFrom(value.GetType()) And Not GetType(TimeCell).IsAssignableFrom(value.GetType())) Then
                Throw New InvalidCastException("Must be a DateTimeCell or a TimeCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class

Public Class DateTimeCell : Inherits DataGridViewTextBoxCell
    Private gStrCustomFormat As String = "yyyy/MM/dd HH:mm:ss"
    Public Sub New()
        ' Style.Format sets how the Date is shown while the cell is not being edited. It should
        ' match the CustomFormat given to the editing control.
        Me.Style.Format = gStrCustomFormat
    End Sub

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim DateTimeEditingControl As DateTimeEditingControl = DataGridView.EditingControl
        DateTimeEditingControl.CustomFormat = gStrCustomFormat

        ' An empty cell value starts at the current date and time. Any other value must convert
        ' to a Date inside the picker's MinDate to MaxDate range, otherwise this assignment throws.
        If String.IsNullOrEmpty(Convert.ToString(Me.Value)) Then
            DateTimeEditingControl.Value = DateTime.Now
        Else
            DateTimeEditingControl.Value = CDate(Me.Value)
        End If
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            ' Return the type of the editing control that DateTimeCell uses.
            Return GetType(DateTimeEditingControl)
        End Get
    End Property
    Public Overrides ReadOnly Property ValueType() As Type
        Get
            ' Return the type of the value that DateTimeCell contains.
            Return GetType(Date)
        End Get
    End Property
    ''' <summary>
    ''' New rows start with the current date and time.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            ' Use the current date and time as the default value.
            Return System.DateTime.Now
        End Get
    End Property
End Class

Public Class TimeCell : Inherits DataGridViewTextBoxCell
    Private gStrCustomFormat As String = "HH:mm:ss"
    Public Sub New()
        Me.Style.Format = gStrCustomFormat
    End Sub

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim DateTimeEditingControl As DateTimeEditingControl = DataGridView.EditingControl

        DateTimeEditingControl.CustomFormat = gStrCustomFormat
        ' Spin buttons replace the calendar drop-down, because a time-only cell has no date to
        ' pick.
        DateTimeEditingControl.ShowUpDown = True
        ' The same rule applies here: an empty value starts at the current date and time, and any
        ' other value must convert to a Date within the picker's range.
        If String.IsNullOrEmpty(Convert.ToString(Me.Value)) Then
            DateTimeEditingControl.Value = DateTime.Now
        Else
            DateTimeEditingControl.Value = CDate(Me.Value)
        End If
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            ' Return the type of the editing control that TimeCell uses.
            Return GetType(DateTimeEditingControl)
        End Get
    End Property
    Public Overrides ReadOnly Property ValueType() As Type
        Get
            ' Return the type of the value that TimeCell contains.
            Return GetType(Date)
        End Get
    End Property
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            ' Use the current date and time as the default value.
            Return System.DateTime.Now
        End Get
    End Property
End Class

''' <summary>
''' Shared editing control for DateTimeCell and TimeCell. Each cell sets the CustomFormat it needs.
''' </summary>
Friend Class DateTimeEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl

    ' Store the DataGridView control that is currently hosting this control.
    Private dataGridViewControl As DataGridView

    ' Stores whether the value of the control has changed.
    Private valueIsChanged As Boolean = False

    ' Stores the current row index.
    Private rowIndexNum As Integer

    ' Initializes a new instance of the DateTimeEditingControl 
    ' control.
    Public Sub New()
        ' A Custom format is needed for the CustomFormat set by the cell to take effect.
        Me.Format = DateTimePickerFormat.Custom
    End Sub

    ' Implements the 
    ' IDataGridViewEditingControl.EditingControlFormattedValue property.
    Public Property EditingControlFormattedValue() _
     As Object Implements IDataGridViewEditingControl. _
     EditingControlFormattedValue

        Get
            ' Returns the short date only, so the time is dropped. GetEditingControlFormattedValue
            ' below keeps both.
            Return Me.Value.ToShortDateString()
        End Get
        Set(ByVal value As Object)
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

        ' Four-digit year, two-digit month and day, then 24-hour time. The "/" is replaced by the
        ' current culture's date separator.
        Return Me.Value.ToString("yyyy/MM/dd HH:mm:ss")

    End Function

    ' Implements the 
    ' IDataGridViewEditingControl.ApplyCellStyleToEditingControl method.
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle _
        As DataGridViewCellStyle) _
        Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl

        Me.Font = dataGridViewCellStyle.Font
        Me.CalendarForeColor = dataGridViewCellStyle.ForeColor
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
        ' Marks the cell dirty so the grid commits the value when editing ends. The grid must
        ' already be set on this control.
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub

End Class
