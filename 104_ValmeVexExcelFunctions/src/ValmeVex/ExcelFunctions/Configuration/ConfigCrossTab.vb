Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' Holds one named cross tab whose column entries are read into ConfigCrossTabColumn objects,
    ''' one per column element.
    ''' </summary>
    Public Class ConfigCrossTab
        Private _Name As String
        Private _Columns As ConfigCrossTabColumn()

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
        ''' XmlArray with XmlArrayItem means column elements sit inside a columns wrapper element;
        ''' an empty wrapper yields an empty array, but a missing wrapper leaves Columns as Nothing,
        ''' so readers must handle both.
        ''' </summary>
        <XmlArray("columns"), XmlArrayItem("column")> _
        Public Property Columns() As ConfigCrossTabColumn()
            Get
                Return Me._Columns
            End Get
            Set(ByVal value As ConfigCrossTabColumn())
                Me._Columns = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Pairs a data source column name with a pivot value, both kept as plain strings, so no type
    ''' conversion or check is applied to the pivot value.
    ''' </summary>
    Public Class ConfigCrossTabColumn
        Private _DataSourceColumn As String
        Private _PivotValue As String

        <XmlAttribute("datasourcecolumn")> _
        Public Property DataSourceColumn() As String
            Get
                Return Me._DataSourceColumn
            End Get
            Set(ByVal value As String)
                Me._DataSourceColumn = value
            End Set
        End Property

        <XmlAttribute("pivotvalue")> _
        Public Property PivotValue() As String
            Get
                Return Me._PivotValue
            End Get
            Set(ByVal value As String)
                Me._PivotValue = value
            End Set
        End Property

    End Class

End Namespace
