Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' Describes one dimension column: its name, the data source column it reads, whether it is the
    ''' cross-tab pivot, and a data type held as free text.
    ''' </summary>
    Public Class ConfigDimensionColumn
        Private _Name As String
        Private _DataSourceColumn As String
        Private _IsCrossTabPivot As Boolean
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

        <XmlAttribute("datasourcecolumn")> _
        Public Property DataSourceColumn() As String
            Get
                Return Me._DataSourceColumn
            End Get
            Set(ByVal value As String)
                Me._DataSourceColumn = value
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer reads this as an XML boolean, so only true, false, 1 or 0 are accepted;
        ''' when the attribute is absent the value stays False.
        ''' </summary>
        <XmlAttribute("iscrosstabpivot")> _
        Public Property IsCrossTabPivot() As Boolean
            Get
                Return Me._IsCrossTabPivot
            End Get
            Set(ByVal value As Boolean)
                Me._IsCrossTabPivot = value
            End Set
        End Property

        ''' <summary>
        ''' DataType is a plain string, so any text is accepted at load time and its meaning is left
        ''' to the code that reads it.
        ''' </summary>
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
