Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' Pairs an attribute name with a display name read from XML attributes. It does not inherit
    ''' System.Attribute, so it cannot be applied to code; it is a plain data class filled by
    ''' XmlSerializer.
    ''' </summary>
    Public Class ConfigRowsetTypeAttribute
        Private _AttributeName As String
        Private _DisplayName As String

        <XmlAttribute("attributename")> _
        Public Property AttributeName() As String
            Get
                Return Me._AttributeName
            End Get
            Set(ByVal value As String)
                Me._AttributeName = value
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

    End Class

End Namespace
