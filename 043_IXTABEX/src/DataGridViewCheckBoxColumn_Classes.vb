''' <summary>
''' Column of check boxes, each edited through a hosted CheckBox control.
''' </summary>
Public Class CheckBoxColumn : Inherits DataGridViewColumn

    Public Sub New()
        MyBase.New(New CheckBoxCell())
        SortMode = DataGridViewColumnSortMode.Automatic
    End Sub

    ' Properties
    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Accepts a CheckBoxCell or a type derived from it.
            If (Not value Is Nothing) AndAlso Not GetType(CheckBoxCell).IsAssignableFrom(value.GetType()) Then
                Throw New InvalidCastException("Must be a CheckBoxCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

End Class

''' <summary>
''' Cell that holds a Boolean and is edited with a real CheckBox, centred in the cell.
''' </summary>
Public Class CheckBoxCell : Inherits DataGridViewCheckBoxCell
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim initCheck As CheckBoxEditingControl = DataGridView.EditingControl()
        ' The cell value is converted to Boolean here. An empty string or a database null is
        ' taken as unchecked.
        If "".Equals(Me.Value) OrElse IsDBNull(Me.Value) Then
            initCheck.Checked = False
        Else
            initCheck.Checked = Me.Value
        End If
        ' Centres the check mark to match the cell alignment set in New.
        initCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
    End Sub

    ' Return the type of the editing control that CheckBoxCell uses.
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(CheckBoxEditingControl)
        End Get
    End Property
    ' Return the type of the value that CheckBoxCell contains.
    Public Overrides Property ValueType() As Type
        Get
            Return GetType(Boolean)
        End Get
        Set(ByVal value As Type)
            ' Do Nothing
        End Set
    End Property
    ' Use the default value when adding a row.
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            ' New rows start with an empty string, not False.
            Return ""
        End Get
    End Property

    Public Sub New()
        Me.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub
End Class

Friend Class CheckBoxEditingControl : Inherits CheckBox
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
            Return Me.Checked
        End Get
        Set(ByVal value As Object)
            ' Values that are not Boolean are ignored and the current check state is kept.
            If TypeOf value Is Boolean Then
                Me.Checked = CBool(value)
            End If
        End Set
    End Property

    ' Implements the 
    ' IDataGridViewEditingControl.GetEditingControlFormattedValue method.
    Public Function GetEditingControlFormattedValue(ByVal context As  _
    DataGridViewDataErrorContexts) As Object _
    Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Checked
    End Function

    ' Implements the 
    ' IDataGridViewEditingControl.ApplyCellStyleToEditingControl method.
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle _
    As DataGridViewCellStyle) _
    Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        Me.ForeColor = dataGridViewCellStyle.ForeColor
        ' Unlike the date and combo editors, this control takes its background colour from the
        ' cell style.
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
        ' Let the control handle the keys listed.
        Select Case key And Keys.KeyCode
            ' Navigation keys stay with the check box. Any other key goes to the grid whenever the
            ' grid wants it.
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

    ' Called when the checked state of the editing control has changed.
    Protected Overrides Sub OnCheckedChanged(ByVal eventargs As EventArgs)

        ' Notify the DataGridView that the contents of the cell
        ' have changed.
        valueIsChanged = True
        ' Runs on every change of check state, including the assignment in
        ' InitializeEditingControl when the state differs.
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnCheckedChanged(eventargs)
    End Sub

End Class
