Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration

    ''' <summary>
    ''' Top-level container holding a parameters list of ConfigParameter entries and a datasources
    ''' list of ConfigDataSource entries, each in its own wrapper element. With no XmlRoot
    ''' attribute, a root element named MasterParametersConfiguration is expected when this type is
    ''' deserialized directly.
    ''' </summary>
    Public Class MasterParametersConfiguration
        Private _Parameters As ConfigParameter()
        Private _DataSources As ConfigDataSource()

        <XmlArray("parameters"), XmlArrayItem("parameter")>
        Public Property Parameters() As ConfigParameter()
            Get
                Return Me._Parameters
            End Get
            Set(ByVal value As ConfigParameter())
                Me._Parameters = value
            End Set
        End Property

        ''' <summary>
        ''' This array and Parameters are independent, and the class holds no link between a
        ''' parameter and a data source.
        ''' </summary>
        <XmlArray("datasources"), XmlArrayItem("datasource")>
        Public Property DataSources() As ConfigDataSource()
            Get
                Return Me._DataSources
            End Get
            Set(ByVal value As ConfigDataSource())
                Me._DataSources = value
            End Set
        End Property

    End Class

End Namespace
