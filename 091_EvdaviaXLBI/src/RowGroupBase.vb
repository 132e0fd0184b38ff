' Abstract base that gives each row group a string id, written as the id XML attribute.
Imports System.Xml.Serialization
Public MustInherit Class RowGroupBase

    Private mstrID As String
    Protected Sub New()
    End Sub

    <XmlAttribute("id")> _
    Public Property ID() As String
        Get
            Return mstrID
        End Get
        Set(ByVal Value As String)
            mstrID = Value
        End Set
    End Property

End Class
