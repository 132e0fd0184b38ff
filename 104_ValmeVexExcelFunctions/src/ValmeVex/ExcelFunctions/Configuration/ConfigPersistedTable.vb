Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' Defines a persisted table by name, along with its column list, which is read from column
    ''' elements nested under a columns element.
    ''' </summary>
    Public Class ConfigPersistedTable
        Private _Name As String
        Private _Columns As ConfigPersistedTableColumn()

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
        ''' A columns element with no children gives an empty array, while a missing one leaves
        ''' Columns as Nothing, so callers that loop over Columns must check for Nothing first.
        ''' </summary>
        <XmlArray("columns"), XmlArrayItem("column")> _
        Public Property Columns() As ConfigPersistedTableColumn()
            Get
                Return Me._Columns
            End Get
            Set(ByVal value As ConfigPersistedTableColumn())
                Me._Columns = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Each column carries only a name and a free-text data type string; XmlSerializer applies no
    ''' conversion to either.
    ''' </summary>
    Public Class ConfigPersistedTableColumn
        Private _Name As String
        Private _DataType As String

        <XmlAttribute("name")> _
        Public Property Name() As String
            Get
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

        <XmlAttribute("datatype")> _
        Public Property DataType() As String
            Get
                Return Me._DataType
            End Get
            Set(ByVal value As String)
                Me._DataType = value
            End Set
        End Property
    End Class

End Namespace
