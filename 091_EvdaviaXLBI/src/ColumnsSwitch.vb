' XML-serializable switch: a name attribute plus the ReportColumn entries it turns on, written as
' column elements inside switchoncolumns; ColumnSwitchBoard holds these in its switches array.
Imports System.Xml.Serialization

Public Class ColumnsSwitch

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

    Private marrColumnsToSwitchOn() As ReportColumn
    <XmlArray("switchoncolumns")>
    <XmlArrayItem("column")>
    Public Property SwitchOnColumns() As ReportColumn()
        Get
            Return marrColumnsToSwitchOn
        End Get
        Set(ByVal value As ReportColumn())
            marrColumnsToSwitchOn = value
        End Set
    End Property

End Class
