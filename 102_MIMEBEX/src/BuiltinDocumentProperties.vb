' Loads the package's core-properties XML once, at construction, and serves title, author and
' comments through BuiltinDocumentProperty objects. The indexer turns a property name into a
' prefixed tag and stores the returned object in a WithEvents field. That object's ValueGet and
' ValueSet events are then handled here against the in-memory XDocument. Edits stay in memory
' until Save rewrites the part.
Imports System.IO
Imports System.Xml.Linq
Imports DocumentFormat.OpenXml.Packaging

Public Class BuiltinDocumentProperties
    Private mobjOXMLDoc As SpreadsheetDocument
    Private mxdocCore As XDocument
    Friend Sub New(OXMLDoc As SpreadsheetDocument)
        mobjOXMLDoc = OXMLDoc
        Dim CorePropsStream As Stream = mobjOXMLDoc.CoreFilePropertiesPart.GetStream()
        Using sr As New StreamReader(CorePropsStream)
            mxdocCore = XDocument.Load(sr)
        End Using
    End Sub

    Friend ReadOnly Property XDoc As XDocument
        Get
            Return mxdocCore
        End Get
    End Property

    ''' <summary>
    ''' Matching is case-insensitive ("Title" and "TITLE" both give dc:title). Any other name
    ''' throws.
    ''' </summary>
    Private Function GetBuiltInPropTagName(propertyName As String) As String
        Dim curProp As String = propertyName
        Dim elementTagName As String = ""
        curProp = LCase(curProp)
        Select Case curProp
            Case "title"
                elementTagName = "dc:title"
            Case "author"
                elementTagName = "dc:creator"
            Case "comments"
                elementTagName = "dc:description"
            Case Else
                Throw New Exception("Unknown BuiltinDocumentProperty " & curProp)
        End Select
        Return elementTagName
    End Function

    Default Public ReadOnly Property Item(Index As Object) As BuiltinDocumentProperty
        Get
            ' Only the object most recently returned here is wired to the handlers below.
            mobjDocCurrProp = New BuiltinDocumentProperty(GetBuiltInPropTagName(Index))
            Return mobjDocCurrProp
        End Get
    End Property

    Private WithEvents mobjDocCurrProp As BuiltinDocumentProperty

    Private Sub mobjDocCurrProp_ValueGet(elementTagName As String) Handles mobjDocCurrProp.ValueGet
        ' The prefix is dropped, so "dc:creator" becomes "creator". Elements match by local name
        ' alone, and the first match is used. A missing element reads as "".
        Dim lclElementTagName As String = Mid(elementTagName, InStr(elementTagName, ":") + 1)
        Dim foundElmnt As XElement
        foundElmnt = XDoc.Descendants.Where(Function(x) x.Name.LocalName = lclElementTagName).FirstOrDefault()
        mobjDocCurrProp.SetReadValue(If(foundElmnt Is Nothing, "", foundElmnt.Value))
    End Sub

    Private Sub mobjDocCurrProp_ValueSet(elementTagName As String, value As String) Handles mobjDocCurrProp.ValueSet
        Dim lclElementTagName As String = Mid(elementTagName, InStr(elementTagName, ":") + 1)
        Dim foundElmnt As XElement
        foundElmnt = XDoc.Root.Descendants.Where(Function(x) x.Name.LocalName = lclElementTagName).FirstOrDefault()
        If foundElmnt Is Nothing Then
            ' A new element takes the namespace the root binds to the tag's prefix, such as dc for
            ' dc:description. It is appended as the root's last child.
            Dim ns As XNamespace = XDoc.Root.GetNamespaceOfPrefix(Left(elementTagName, InStr(elementTagName, ":") - 1))
            foundElmnt = New XElement(ns + lclElementTagName)
            XDoc.Root.Add(foundElmnt)
        End If
        foundElmnt.Value = value
        ' Refreshes the cached value so a later read returns what was written.
        mobjDocCurrProp.SetReadValue(foundElmnt.Value)
    End Sub

    Friend Sub Save()
        ' FileMode.Create truncates the part, so the whole XDocument replaces the old content.
        Using sw As New StreamWriter(mobjOXMLDoc.CoreFilePropertiesPart.GetStream(FileMode.Create, FileAccess.Write))
            XDoc.Save(sw)
        End Using
    End Sub
End Class
