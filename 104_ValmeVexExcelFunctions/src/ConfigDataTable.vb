' Defines the XmlSerializer shape of a configured table: a columns list of column elements
' carrying name and displayname attributes, and a rows list where each row holds a values list of
' value elements carrying plain text.
Imports System.Xml.Serialization

Public Class ConfigDataTable
    <XmlArray("columns"), XmlArrayItem("column")>
    Public Property Columns() As ConfigDataTableColumn()

    <XmlArray("rows"), XmlArrayItem("row")>
    Public Property Rows() As ConfigDataTableRow()
End Class

Public Class ConfigDataTableColumn
    <XmlAttribute("name")>
    Public Property Name() As String

    <XmlAttribute("displayname")>
    Public Property DisplayName() As String
End Class

Public Class ConfigDataTableColumnValue
    <XmlText(GetType(String))>
    Public Property Value() As String
End Class

Public Class ConfigDataTableRow
    <XmlArray("values"), XmlArrayItem("value")>
    Public Property Values() As ConfigDataTableColumnValue()
End Class
