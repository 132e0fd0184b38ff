Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' Names a link between a memory measure table and a persisted table, with its own name and
    ''' category; only the table names are held, with no lookup or check that either table exists.
    ''' </summary>
    Public Class ConfigMemoryMeasureAndPersistedTableSynchronization
        Private _Name As String
        Private _Category As String
        Private _MemoryMeasureTableName As String
        Private _PersistedTableName As String

        <XmlAttribute("name")> _
        Public Property Name() As String
            Get
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

        <XmlAttribute("category")> _
        Public Property Category() As String
            Get
                Return Me._Category
            End Get
            Set(ByVal value As String)
                Me._Category = value
            End Set
        End Property

        ''' <summary>
        ''' The property names differ from the XML names measuretable and persistedtable, so the
        ''' attribute strings, not the property names, fix the file format.
        ''' </summary>
        <XmlAttribute("measuretable")> _
        Public Property MemoryMeasureTableName() As String
            Get
                Return Me._MemoryMeasureTableName
            End Get
            Set(ByVal value As String)
                Me._MemoryMeasureTableName = value
            End Set
        End Property

        <XmlAttribute("persistedtable")> _
        Public Property PersistedTableName() As String
            Get
                Return Me._PersistedTableName
            End Get
            Set(ByVal value As String)
                Me._PersistedTableName = value
            End Set
        End Property

    End Class

End Namespace
