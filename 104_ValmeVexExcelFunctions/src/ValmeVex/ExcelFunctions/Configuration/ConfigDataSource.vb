Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' Describes one named data source whose Type says which of the two child elements, query or
    ''' datatable, applies; the class does not itself stop both, or neither, from being set.
    ''' </summary>
    Public Class ConfigDataSource
        Private _Name As String
        Private _Type As ConfigDataSourceType
        Private _Query As ConfigQuery
        Private _DataTable As ConfigDataTable

        ''' <summary>
        ''' XmlSerializer reads the type attribute by member name, so the XML must say query or
        ''' datatable exactly, and other text fails deserialization. The numbers never appear in the
        ''' XML.
        ''' </summary>
        Public Enum ConfigDataSourceType
            query = 1
            datatable = 2
        End Enum

        <XmlAttribute("name")> _
        Public Property Name() As String
            Get
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

        ''' <summary>
        ''' With no type attribute, _Type keeps its default 0, which matches neither member, since
        ''' the values start at 1.
        ''' </summary>
        <XmlAttribute("type")> _
        Public Property Type() As ConfigDataSourceType
            Get
                Return Me._Type
            End Get
            Set(ByVal value As ConfigDataSourceType)
                Me._Type = value
            End Set
        End Property

        <XmlElement("query")> _
        Public Property Query() As ConfigQuery
            Get
                Return Me._Query
            End Get
            Set(ByVal value As ConfigQuery)
                Me._Query = value
            End Set
        End Property

        <XmlElement("datatable")> _
        Public Property DataTable() As ConfigDataTable
            Get
                Return Me._DataTable
            End Get
            Set(ByVal value As ConfigDataTable)
                Me._DataTable = value
            End Set
        End Property

    End Class

End Namespace
