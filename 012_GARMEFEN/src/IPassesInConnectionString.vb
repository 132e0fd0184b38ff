' Base class that holds a connection string for derived classes. The parameterless constructor
' leaves the string as the empty value set on the field.
Option Strict Off
Option Explicit On

Public Class IPassesInConnectionString

    Private mstrConnectionString As String = ""
    Public Property ConnectionString() As String
        Get
            ConnectionString = mstrConnectionString
        End Get
        Set(ByVal Value As String)
            mstrConnectionString = Value
        End Set
    End Property

    Public Sub New(ByVal ConnectionString As String)
        mstrConnectionString = ConnectionString
    End Sub

    Sub New()

    End Sub

End Class
