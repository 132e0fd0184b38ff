''' <summary>
''' The date part comes from DateTimePicker1 and the time of day from DateTimePicker2. MyValue joins
''' the two.
''' </summary>
Public Class ucALDateTime
    Inherits System.Windows.Forms.UserControl

    Public Event Changed()
    Private mblnMyDataChanged As Boolean

    Public Sub New()

        ' Add any initialization after the InitializeComponent() call.
        MyBase.New()

        'InitializeComponent is defined in ucALDateTime.Designer.vb.
        InitializeComponent()

        'Set the width of the first datetime object
        Me.DateTimePicker1.Width = Me.DateTimePicker2.Right - Me.DateTimePicker2.Width - 5

        'Setup the format for the datetime object
        Me.DateTimePicker1.CustomFormat = "dd MMMM yyyy"

    End Sub
    Public Sub New(ByVal DateFormat As String, Optional ByVal MaxDate As Date = #12/31/9998#, Optional ByVal MinDate As Date = #1/1/1753#)
        MyBase.New()

        'InitializeComponent is defined in ucALDateTime.Designer.vb.
        InitializeComponent()

        'Set the width of the first datetime object
        Me.DateTimePicker1.Width = Me.DateTimePicker2.Right - Me.DateTimePicker2.Width - 5

        'Setup the format for the datetime object
        Me.DateTimePicker1.CustomFormat = DateFormat
        Me.DateTimePicker1.MaxDate = MaxDate
        Me.DateTimePicker1.MinDate = MinDate

    End Sub

    Public Property MyValue() As DateTime
        Get
            ' Milliseconds are dropped and the result has DateTimeKind.Unspecified.
            MyValue = New Date(DateTimePicker1.Value.Year, DateTimePicker1.Value.Month, DateTimePicker1.Value.Day, DateTimePicker2.Value.Hour, DateTimePicker2.Value.Minute, DateTimePicker2.Value.Second)
        End Get
        Set(ByVal Value As DateTime)
            ' Both pickers receive the whole value, and each raises its own ValueChanged, so one
            ' assignment can raise Changed twice. A value outside DateTimePicker1's range throws
            ' before DateTimePicker2 is set.
            Me.DateTimePicker1.Value = Value
            Me.DateTimePicker2.Value = Value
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
        'Raise a change event back to the user
        MyDataChanged = True
        RaiseEvent Changed()
    End Sub

    Private Sub DateTimePicker2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        'Raise a change event back to the user
        MyDataChanged = True
        RaiseEvent Changed()
    End Sub

    Private Sub ucALDateTime_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' The time picker is docked right, so the date picker runs to its left edge less a 5 pixel
        ' gap. For a control 223 wide: 223 - 91 - 5 = 127.
        Me.DateTimePicker1.Width = Me.DateTimePicker2.Right - Me.DateTimePicker2.Width - 5
    End Sub

End Class
