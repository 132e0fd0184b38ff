''' <summary>
''' A time-of-day picker. MyValue carries the time on the picker's date.
''' </summary>
Public Class ucALTime
    Inherits System.Windows.Forms.UserControl

    Public Event Changed()
    Private mblnMyDataChanged As Boolean
    Private WithEvents DateTimePicker1 As DateTimePicker

    Public Sub New()
        MyBase.New()
        DateTimePicker1 = New DateTimePicker
        DateTimePicker1.Format = DateTimePickerFormat.Time
        DateTimePicker1.ShowUpDown = True
        DateTimePicker1.Dock = DockStyle.Fill
        Me.Controls.Add(DateTimePicker1)
        Me.Size = New System.Drawing.Size(91, 20)
    End Sub

    Public Property MyValue() As DateTime
        Get
            Return New Date(DateTimePicker1.Value.Year, DateTimePicker1.Value.Month, DateTimePicker1.Value.Day, DateTimePicker1.Value.Hour, DateTimePicker1.Value.Minute, DateTimePicker1.Value.Second)
        End Get
        Set(ByVal Value As DateTime)
            DateTimePicker1.Value = Value
        End Set
    End Property

    Public Property MyDataChanged() As Boolean
        Get
            MyDataChanged = mblnMyDataChanged
        End Get
        Set(ByVal Value As Boolean)
            mblnMyDataChanged = Value
        End Set
    End Property

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        MyDataChanged = True
        RaiseEvent Changed()
    End Sub
End Class
