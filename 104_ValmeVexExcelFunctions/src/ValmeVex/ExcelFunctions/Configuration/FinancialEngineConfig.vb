Imports System.Xml.Serialization

Namespace ValmeVex.ExcelFunctions.Configuration
    Public Class FinancialEngineConfig
        ''' <summary>
        ''' Read from a child element, not an attribute; when the element is missing the field stays
        ''' False.
        ''' </summary>
        <XmlElement("usefullaccountnumbersonly")>
        Public UseFullAccountNumbersOnly As Boolean
    End Class
End Namespace
