''' <summary>
''' Carries an error heading, message text and optional exception as event arguments for controls
''' that handle errors. Both text properties pass every assigned value through GetRealtext before
''' storing it. The constructors assign through those properties, so their texts get the same
''' treatment, while the exception is stored as given.
''' </summary>
Public Class ErrorOccured
    Inherits EventArgs
    'this class is used to deliver errors to controls that capture the error
    Dim helpers As New GeneralHelperFunctions
    Private _errorheading As String
    Private _errorText As String
    Private _TheError As Exception
    ''' <summary>
    ''' Leaves heading, text and exception as Nothing until they are set.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(_heading As String, _text As String)
        ErrorHeading = _heading
        ErrorText = _text
    End Sub
    Public Sub New(_heading As String, _text As String, _exception As Exception)
        ErrorHeading = _heading
        ErrorText = _text
        TheError = _exception
    End Sub
    Public Property ErrorHeading As String
        Get
            Return _errorheading
        End Get
        Set(value As String)
            _errorheading = helpers.GetRealtext(value)
        End Set
    End Property
    Public Property ErrorText As String
        Get
            Return _errorText
        End Get
        Set(value As String)
            _errorText = helpers.GetRealtext(value)
        End Set
    End Property
    Public Property TheError As Exception
        Get
            Return _TheError
        End Get
        Set(value As Exception)
            _TheError = value
        End Set
    End Property
End Class
