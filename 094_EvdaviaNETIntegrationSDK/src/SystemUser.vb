Imports Evdavia.NET.Integration.Interfaces

''' <summary>
''' Deriving from MarshalByRefObject means that, across application domains, callers work with this
''' object through a proxy rather than a copy.
''' </summary>
<Serializable()> Public Class SystemUser : Inherits MarshalByRefObject : Implements ISystemUser
    Private mstrUser As String
    ''' <summary>
    ''' Password starts as an empty string, but User stays Nothing until it is set.
    ''' </summary>
    Private mstrPassword As String = ""
    Property User As String Implements ISystemUser.User
        Get
            Return mstrUser
        End Get
        Set(value As String)
            mstrUser = value
        End Set
    End Property
    Property Password As String Implements ISystemUser.Password
        Get
            Return mstrPassword
        End Get
        Set(value As String)
            mstrPassword = value
        End Set
    End Property
End Class
