' Maps the XML "type" and "disabled" attributes; XmlSerializer writes the enum by member name, not
' as 1 or 2.
Imports System.Xml.Serialization

Public Class ReportingTreeConfig
    Public Enum ReportingTreeType
        segmented = 1
        dimensional = 2
    End Enum

    <XmlAttribute("type")>
    Public Property Type() As ReportingTreeType

    <XmlAttribute("disabled")>
    Public Property Disabled() As Boolean
End Class
