''' <summary>
''' Column of date cells edited with CalendarEditingControl (the date picker drop-down).
''' </summary>
Public Class CalendarColumn : Inherits DataGridViewColumn
    Public Sub New()
        MyBase.New(New CalendarCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            If (value IsNot Nothing) AndAlso Not GetType(CalendarCell).IsAssignableFrom(value.GetType()) Then
                Throw New InvalidCastException("Must be a CalendarCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class

''' <summary>
''' Date cell shown in the short date format; new rows start with today.
''' </summary>
Public Class CalendarCell : Inherits DataGridViewTextBoxCell
    Public Sub New()
        Me.Style.Format = "d"
    End Sub

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim ctl As CalendarEditingControl = CType(DataGridView.EditingControl, CalendarEditingControl)
        If IsDBNull(Me.Value) OrElse Me.Value Is Nothing Then
            ctl.Value = CDate(Me.DefaultNewRowValue)
        Else
            ctl.Value = CDate(Me.Value)
        End If
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(CalendarEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As Type
        Get
            Return GetType(Date)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return Date.Today
        End Get
    End Property
End Class
