' Maps the XML "show" attribute onto a Boolean for missing accounts.
Imports System.Xml.Serialization

Public Class MissingAccountsConfig
    <XmlAttribute("show")>
    Public Property Show As Boolean
End Class
