' Row group serialized to XML with name, switchsign and type attributes.
Imports System.Xml.Serialization

Public Class DataGroup
    Inherits RowGroupBase

    Private mstrName As String
    <XmlAttribute("name")>
    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    Private mblnSwitchSign As Boolean
    <XmlAttribute("switchsign")>
    Public Property SwitchSign() As Boolean
        Get
            Return mblnSwitchSign
        End Get
        Set(ByVal value As Boolean)
            mblnSwitchSign = value
        End Set
    End Property

    ''' <summary>
    ''' Type starts as "data"; deserialization overwrites it only when the XML carries a type
    ''' attribute, so a group without one still reads as data.
    ''' </summary>
    Private mstrType As String = "data"
    <XmlAttribute("type")>
    Public Property Type() As String
        Get
            Return mstrType
        End Get
        Set(ByVal value As String)
            mstrType = value
        End Set
    End Property

End Class
