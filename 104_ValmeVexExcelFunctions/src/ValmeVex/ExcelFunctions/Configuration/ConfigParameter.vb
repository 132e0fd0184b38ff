Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' Describes one parameter read from a parameters list: name and label strings, a lookup
    ''' definition, a default display value, two flags, and a table and column pair. All of these
    ''' are bound to XML attributes, so each is optional in the file.
    ''' </summary>
    Public Class ConfigParameter
        Inherits Object

        Private _Name As String
        Private _DisplayName As String
        Private _LookupDefinition As String
        Private _DefaultDisplayValue As String
        Private _Mandatory As Boolean
        Private _IsCompany As Boolean
        Private _DataTable As String
        Private _DataColumn As String

        Private _LayoutGeneratorInstructions As String

        ''' <summary>
        ''' Mandatory already defaults to False as a Boolean. XmlSerializer calls this parameterless
        ''' constructor before applying attributes, so a mandatory attribute in the XML still
        ''' overrides this value.
        ''' </summary>
        Public Sub New()
            Me.Mandatory = False
        End Sub

        <XmlAttribute("name")> _
        Public Property Name() As String
            Get
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

        <XmlAttribute("displayname")> _
        Public Property DisplayName() As String
            Get
                Return Me._DisplayName
            End Get
            Set(ByVal value As String)
                Me._DisplayName = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as the raw text of the lookup attribute; nothing in this class parses or validates
        ''' it.
        ''' </summary>
        <XmlAttribute("lookup")> _
        Public Property LookupDefinition() As String
            Get
                Return Me._LookupDefinition
            End Get
            Set(ByVal value As String)
                Me._LookupDefinition = value
            End Set
        End Property

        ''' <summary>
        ''' Held as display text rather than a typed value, and left as Nothing when the attribute
        ''' is missing.
        ''' </summary>
        <XmlAttribute("defaultdisplayvalue")> _
        Public Property DefaultDisplayValue() As String
            Get
                Return Me._DefaultDisplayValue
            End Get
            Set(ByVal value As String)
                Me._DefaultDisplayValue = value
            End Set
        End Property

        <XmlAttribute("mandatory")> _
        Public Property Mandatory() As Boolean
            Get
                Return Me._Mandatory
            End Get
            Set(ByVal value As Boolean)
                Me._Mandatory = value
            End Set
        End Property

        ''' <summary>
        ''' Like mandatory, iscompany stays False when the attribute is missing.
        ''' </summary>
        <XmlAttribute("iscompany")> _
        Public Property IsCompany() As Boolean
            Get
                Return Me._IsCompany
            End Get
            Set(ByVal value As Boolean)
                Me._IsCompany = value
            End Set
        End Property

        ''' <summary>
        ''' DataTable and DataColumn are separate plain names, so nothing here checks that the
        ''' column belongs to the table or that both are set together.
        ''' </summary>
        <XmlAttribute("datatable")>
        Public Property DataTable() As String
            Get
                Return Me._DataTable
            End Get
            Set(ByVal value As String)
                Me._DataTable = value
            End Set
        End Property

        <XmlAttribute("datacolumn")>
        Public Property DataColumn() As String
            Get
                Return Me._DataColumn
            End Get
            Set(ByVal value As String)
                Me._DataColumn = value
            End Set
        End Property

        ''' <summary>
        ''' One raw attribute string; any structure inside it is up to the code that reads it.
        ''' </summary>
        <XmlAttribute("layoutgeneratorinstructions")> _
        Public Property LayoutGeneratorInstructions() As String
            Get
                Return Me._LayoutGeneratorInstructions
            End Get
            Set(ByVal value As String)
                Me._LayoutGeneratorInstructions = value
            End Set
        End Property

    End Class

End Namespace
