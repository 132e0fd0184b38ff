Option Explicit On


Class CBasicAuthenticationDetails

    Private mstrApiKey As String
    Private mstrUserName As String
    Private mstrPassword As String

    ''' <summary>
    ''' Details must match the Like pattern {ApiKey:*,Password:*}. Otherwise an error is raised
    ''' before any field is set.
    ''' </summary>
    Public Sub Constructor(ByVal UserName As String,
                           ByVal Details As String)
        ' This is a potentially weak method for the authentication of a user's claim to use the API
        'The password needs to be a string of the form:-
        '    {ApiKey:*,Password:*}       'The API which is connecting with the web server.AddressList
        ' This approach will not be required in the long term as other authentication mechanisms will be used


        Dim DetailParts
        Dim sDefault As String = "{ApiKey:*,Password:*}"

        ' "{ApiKey:A1B2C3D4E5F6,Password:QWERTYUIOP233}"
        If Not Details Like sDefault Then Err.Raise(vbObjectError, "", "Password is not in the required form : " & sDefault)

        mstrUserName = UserName

        DetailParts = Split(Details, ",Password:")
        mstrApiKey = DetailParts(LBound(DetailParts))
        mstrApiKey = Mid(mstrApiKey, 9)

        ' If the text ",Password:" occurs more than once, only the last segment becomes the
        ' password.
        mstrPassword = DetailParts(UBound(DetailParts))
        mstrPassword = Left(mstrPassword, Len(mstrPassword) - 1)
    End Sub

    Public ReadOnly Property Password() As String
        Get
            Password = mstrPassword
        End Get
    End Property

    Public ReadOnly Property ApiKey() As String
        Get
            ApiKey = mstrApiKey
        End Get
    End Property

End Class
