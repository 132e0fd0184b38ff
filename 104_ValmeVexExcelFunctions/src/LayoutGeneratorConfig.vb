' Maps the XML "supportshowdetail" attribute onto a Boolean layout generation setting.
Imports System.Xml.Serialization

Public Class LayoutGeneratorConfig
    <XmlAttribute("supportshowdetail")>
    Public Property SupportShowDetail As Boolean
End Class
