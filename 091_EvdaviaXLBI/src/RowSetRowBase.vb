Imports System.Xml.Serialization
''' <summary>
''' Each new row gets a 32-character hex ID, taken from a GUID with its hyphens removed; RowCode and
''' Hidden start unset.
''' </summary>
Public MustInherit Class RowSetRowBase
    Protected Sub New()
        ID = Guid.NewGuid.ToString.Replace("-", "")
    End Sub
    Private mstrRowCode As String
    Public Property ID As String
    Public Property RowCode As String
        Get
            Return mstrRowCode
        End Get
        Set(ByVal value As String)
            mstrRowCode = value
        End Set
    End Property
    Public Property Hidden As Boolean
End Class
