''' <summary>
''' Represents a row whose value is drawn from data described by DataLinkType (rule or attribute),
''' DataLinkTypeName and DataLink, together with a label and a SwitchSign flag. RowSet copies all
''' five into RowSetXMLRow on save and restores them on load.
''' </summary>
Public Class RowSetDataRow : Inherits RowSetRowBase

    Public Sub New(ByVal text As String, ByVal dataLink As String, ByVal dataLinkType As DataLinkTypes, ByVal dataLinkTypeName As String)
        Me.Text = text
        Me.DataLink = dataLink
        Me.DataLinkType = dataLinkType
        Me.DataLinkTypeName = dataLinkTypeName
    End Sub

    Public Enum DataLinkTypes
        rule = 1
        attribute = 2
    End Enum

    Public Property Text() As String
    Public Property DataLinkType() As DataLinkTypes
    Public Property DataLinkTypeName() As String
    Public Property DataLink() As String
    Public Property SwitchSign() As Boolean


End Class
