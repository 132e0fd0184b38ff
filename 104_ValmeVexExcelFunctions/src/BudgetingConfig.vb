' Maps the XML "active" attribute onto a Boolean budgeting flag.
Imports System.Xml.Serialization

Public Class BudgetingConfig
    <XmlAttribute("active")>
    Public Property Active As Boolean
End Class
