Imports System.Xml.Serialization

''' <summary>
''' Flat serialisable form of a row: each property maps to a lower-case XML attribute, and RowType
''' records whether the row is text, data or calc.
''' </summary>
Public Class RowSetXMLRow

    <XmlAttribute("id")> _
    Public Property ID As String
    <XmlAttribute("rowcode")> _
    Public Property RowCode As String
    <XmlAttribute("text")> _
    Public Property Text As String
    <XmlAttribute("rowtype")> _
    Public Property RowType As RowSetRowTypes
    <XmlAttribute("switchsign")> _
    Public Property SwitchSign As Boolean
    <XmlAttribute("customdefaultnumberformat")> _
    Public Property CustomDefaultNumberFormat As String
    <XmlAttribute("datalinktype")> _
    Public Property DataLinkType As RowSetDataRow.DataLinkTypes = RowSetDataRow.DataLinkTypes.rule
    <XmlAttribute("datalinktypename")> _
    Public Property DataLinkTypeName As String
    <XmlAttribute("datalink")> _
    Public Property DataLink As String
    <XmlAttribute("calculation")> _
    Public Property Calculation As String
    <XmlAttribute("hidden")> _
    Public Property Hidden As Boolean
    ''' <summary>
    ''' Values start at 1, so an unset RowType of 0 matches none of the named kinds.
    ''' </summary>
    Public Enum RowSetRowTypes As Integer
        text = 1
        data = 2
        calc = 3
    End Enum

End Class
