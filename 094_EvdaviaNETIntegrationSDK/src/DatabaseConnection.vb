' Holds the settings for one database connection behind IDatabaseConnection. As a
' MarshalByRefObject, it is reached through a proxy across application-domain boundaries. The
' Password setter also records that a password was supplied. PasswordToPassToCore reads that
' record to decide what to hand on: nothing, a fixed placeholder, or the encrypted password.
Imports Evdavia.NET.Functions.General
Imports Evdavia.NET.Integration.Interfaces
Imports Evdavia.NET.Types

<Serializable()> _
Public Class DatabaseConnection
    Inherits MarshalByRefObject
    Implements IDatabaseConnection

    Private mstrServer As String
    Private mstrCatalog As String
    Private mstrUserName As String 'Windows we need ability to override the user name
    Private mstrPassword As String = ""

    Private meConnectionType As eConnectionTypes = 0
    ''' <summary>
    ''' Stays False until the Password setter runs, even if it is given Nothing, so an unassigned
    ''' password can be told apart from a blank one.
    ''' </summary>
    Private mblnPassordSet As Boolean = False

    ''' <summary>
    ''' Sent in place of a blank password, because an empty result already means no password was
    ''' set.
    ''' </summary>
    Private Const BLANK_PASSWFORD_DUMMY As String = "B_L_A_N_K_P_A_S_S_W_O_R_D"

    Public Property Catalog() As String Implements IDatabaseConnection.Catalog
        Get
            Return mstrCatalog
        End Get
        Set(ByVal Value As String)

            mstrCatalog = Value
        End Set
    End Property


    Public Property ConnectionType() As eConnectionTypes Implements IDatabaseConnection.ConnectionType
        Get
            Return meConnectionType
        End Get
        Set(ByVal Value As eConnectionTypes)

            meConnectionType = Value
        End Set
    End Property

    Public Property Password() As String Implements IDatabaseConnection.Password
        Get
            Return mstrPassword
        End Get
        Set(ByVal Value As String)
            mstrPassword = Value
            mblnPassordSet = True
        End Set
    End Property
    ''' <summary>
    ''' Returns "" when no password was ever assigned, and the placeholder when one was assigned as
    ''' Nothing or empty. Otherwise it returns the password encrypted by an Encrypter built from
    ''' this connection and the placeholder.
    ''' </summary>
    Friend ReadOnly Property PasswordToPassToCore() As String
    Get
        If mblnPassordSet Then
            If Password Is Nothing Then
                Return BLANK_PASSWFORD_DUMMY
            Else
                If Password.Length = 0 Then
                    Return BLANK_PASSWFORD_DUMMY
                Else
                    Try
                        Return (New Encrypter(Me, BLANK_PASSWFORD_DUMMY)).Encrypt(Password, True)
                    Catch ex As Exception
                        Throw ex
                    Finally

                    End Try
                End If
            End If
        Else
            Return ""
        End If
    End Get
    End Property


    Public Property Server() As String Implements IDatabaseConnection.Server
        Get
            Return mstrServer
        End Get
        Set(ByVal Value As String)

            mstrServer = Value
        End Set
    End Property

    Public Property UserName() As String Implements IDatabaseConnection.UserName
        Get
            Return mstrUserName
        End Get
        Set(ByVal Value As String)

            mstrUserName = Value
        End Set
    End Property


End Class
