Public Class ucALDate

    Public Event Changed()
    Private mblnMyDataChanged As Boolean

    Public Sub New()

        ' Add any initialization after the InitializeComponent() call.
        MyBase.New()

        'InitializeComponent is defined in ucALDate.Designer.vb.
        InitializeComponent()

        'Setup the format for the datetime object
        Me.DateTimePicker1.CustomFormat = "dd MMMM yyyy"

    End Sub
    ''' <summary>
    ''' The defaults match the DateTimePicker limits. A MinDate above MaxDate, or either date
    ''' outside those limits, throws.
    ''' </summary>
    Public Sub New(ByVal DateFormat As String, Optional ByVal MaxDate As Date = #12/31/9998#, Optional ByVal MinDate As Date = #1/1/1753#)
        MyBase.New()

        'InitializeComponent is defined in ucALDate.Designer.vb.
        InitializeComponent()

        'Setup the format for the datetime object
        Me.DateTimePicker1.CustomFormat = DateFormat
        Me.DateTimePicker1.MaxDate = MaxDate
        Me.DateTimePicker1.MinDate = MinDate

    End Sub

    Public Property MyValue() As DateTime
        Get
            MyValue = Me.DateTimePicker1.Value
        End Get
        Set(ByVal Value As DateTime)
            ' A value outside MinDate to MaxDate throws. A new value raises ValueChanged, so
            ' setting it from code also sets MyDataChanged and raises Changed.
            Me.DateTimePicker1.Value = Value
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
End Class
