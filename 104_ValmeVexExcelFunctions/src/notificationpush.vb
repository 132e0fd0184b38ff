''' <summary>
''' Carries a notification's heading, text and timeout as event arguments. Assigning Heading or Text
''' passes the value through GetRealtext, so "{KEY}" strings are stored already resolved. Timeout
''' stays -1 unless a value is given.
''' </summary>
Public Class NotificationPush
    Inherits EventArgs
    Property Heading As String
        Get
            Return _heading
        End Get
        Set(ByVal value As String)
            _heading = helpers.GetRealtext(value)
        End Set
    End Property
    Private _timeout As Integer = -1
    Private _text As String
    Private _heading As String
    ''' <summary>
    ''' Field initialisers run before any constructor body, so this helper already exists when the
    ''' constructors assign Heading and Text.
    ''' </summary>
    Private helpers As New GeneralHelperFunctions
    Property Text As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = helpers.GetRealtext(value)
        End Set
    End Property
    Property Timeout As Integer
        Get
            Return _timeout
        End Get
        Set(ByVal value As Integer)
            _timeout = value
        End Set
    End Property
    Public Sub New()
    End Sub
    Public Sub New(ByVal heading As String, ByVal text As String)
        Me.Heading = heading
        Me.Text = text
    End Sub
    Public Sub New(ByVal heading As String, ByVal Text As String, ByVal timeout As Integer)
        Me.Heading = heading
        Me.Text = Text
        Me.Timeout = timeout
    End Sub
End Class
