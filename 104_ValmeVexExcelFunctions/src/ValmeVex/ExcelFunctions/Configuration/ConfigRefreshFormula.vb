Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' Carries a single name attribute and nothing else; an element without that attribute
    ''' deserializes to an instance whose Name is Nothing.
    ''' </summary>
    Public Class ConfigRefreshFormula
        Private _Name As String

        <XmlAttribute("name")> _
        Public Property Name() As String
            Get
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

    End Class

End Namespace
