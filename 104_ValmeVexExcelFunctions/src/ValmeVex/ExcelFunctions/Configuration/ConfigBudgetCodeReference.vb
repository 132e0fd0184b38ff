Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' XmlSerializer fills this class from the tablename and columnname attributes of one element,
    ''' and either property stays Nothing when its attribute is absent.
    ''' </summary>
    Public Class ConfigBudgetCodeReference
        Private _TableName As String
        Private _ColumnName As String

        ''' <summary>
        ''' XML names are lower case and matched case-sensitively, so renaming the attribute changes
        ''' the file format, while renaming the property does not.
        ''' </summary>
        <XmlAttribute("tablename")> _
        Public Property TableName() As String
            Get
                Return _TableName
            End Get
            Set(ByVal value As String)
                _TableName = value
            End Set
        End Property

        <XmlAttribute("columnname")> _
        Public Property ColumnName() As String
            Get
                Return _ColumnName
            End Get
            Set(ByVal value As String)
                _ColumnName = value
            End Set
        End Property

    End Class

End Namespace
