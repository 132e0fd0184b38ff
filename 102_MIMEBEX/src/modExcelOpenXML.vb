Imports System.Xml.Linq
Imports <xmlns="http://schemas.openxmlformats.org/spreadsheetml/2006/main">

Module modExcelOpenXML
    Public Const worksheetSchema As String = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
    Public Const sharedStringSchema As String = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"

    ''' <summary>
    ''' The worksheet lookups read from this workbook rather than one passed in, so it must be set
    ''' before they are called.
    ''' </summary>
    Public gMainWorkbook As MIMEBEX.Workbook


    ''' <summary>
    ''' Adds or updates a defined name in wb. An empty sheet means workbook scope; otherwise the
    ''' name is scoped to that sheet.
    ''' </summary>
    Public Sub SetNamedRange(ByVal wb As Workbook, ByVal name As String, ByVal value As String, Optional ByVal sheet As String = "", Optional ByVal Hidden As Boolean = False, Optional ByVal ForceAdd As Boolean = False)
        'need to add the named range to the workbook

        Dim definedNames As XElement = (From node In wb.WBXDocument.Descendants(XName.Get("definedNames", worksheetSchema))
                                              Select node).FirstOrDefault


        If definedNames Is Nothing Then
            'add it
            definedNames = <definedNames></definedNames>
            Dim workbookNode As XElement = (From node In wb.WBXDocument.Descendants(XName.Get("workbook", worksheetSchema))
                                            Select node).FirstOrDefault
            ' Placed after sheets, functionGroups or externalReferences, whichever comes last, to
            ' keep the schema order; the document must have a workbook element here.
            Dim precedingNode As XElement = (From node In workbookNode.Elements()
                                             Where node.Name = XName.Get("sheets", worksheetSchema) OrElse node.Name = XName.Get("functionGroups", worksheetSchema) OrElse node.Name = XName.Get("externalReferences", worksheetSchema)).LastOrDefault
            If precedingNode Is Nothing Then
                workbookNode.Add(definedNames)
            Else
                precedingNode.AddAfterSelf(definedNames)
            End If

        End If

        'now add the defined name, but only if it doesn't exist
        Dim definedName As XElement
        If sheet = "" Then
            ' With no sheet given, only a definedName with this name and no localSheetId is taken.
            definedName = (From node In wb.WBXDocument.Descendants(XName.Get("definedName", worksheetSchema))
                                        Where node.@name = name AndAlso node.@localSheetId Is Nothing).FirstOrDefault
        Else
            ' localSheetId is zero-based while the sheet Index is one-based, so the sheet with
            ' Index 3 is matched as localSheetId 2.
            definedName = (From node In wb.WBXDocument.Descendants(XName.Get("definedName", worksheetSchema))
                                              Where node.@name = name And node.@localSheetId = wb.Sheets(sheet).Index - 1).FirstOrDefault
        End If

        ' With ForceAdd the existing entry stays in place and a second one with the same name is
        ' added.
        If Not definedName Is Nothing And Not ForceAdd Then
            'it's already there.  just change the value
            definedName.Value = value
            Exit Sub
        End If

        Dim addItem As XElement
        If sheet = "" Then
            addItem = <definedName name=<%= name %>><%= value %></definedName>
        Else
            addItem = <definedName name=<%= name %> localSheetId=<%= wb.Sheets(sheet).Index - 1 %>><%= value %></definedName>
        End If
        If Hidden Then
            addItem.@hidden = "1"
        End If


        'and order them alphabetically (sort of at least - get some native stuff sorted to the beginning)
        Dim followingNode As XElement = (From node In wb.WBXDocument.Descendants(XName.Get("definedName", worksheetSchema)) Where
                                         node.@name >= name).FirstOrDefault

        If followingNode Is Nothing Then
            definedNames.Add(addItem)
        Else

            followingNode.AddBeforeSelf(addItem)
        End If
    End Sub

    Public Function GetWorksheetDocument(ByVal sheetNumber As Integer, ByRef sheetRelId As String, ByRef sheetName As String) As Xml.XmlDocument

        ' Relies on the sheet's relationship id being "rId" plus the number, so sheetNumber 2
        ' opens part "rId2".
        Dim strPath As String = "rId" & sheetNumber
        Dim newNameTable As New Xml.NameTable()
        Dim namespaceMgr As New Xml.XmlNamespaceManager(newNameTable)
        namespaceMgr.AddNamespace("d", "http://schemas.openxmlformats.org/spreadsheetml/2006/main")

        Dim xmlDoc As Xml.XmlDocument = Nothing
        xmlDoc = New Xml.XmlDocument(newNameTable)
        Using partStream As IO.Stream = gMainWorkbook.OXMLDocument.WorkbookPart.GetPartById(strPath).GetStream()
            xmlDoc.Load(partStream)
        End Using

        sheetRelId = strPath

        'We have the relID, let's find out the name of the sheet tab
        Dim workbookDoc As New Xml.XmlDocument
        Using workbookStream As IO.Stream = gMainWorkbook.OXMLDocument.WorkbookPart.GetStream
            workbookDoc.Load(workbookStream)
        End Using

        ' These lookups use qualified names without a namespace manager, so they match only
        ' unprefixed sheet elements whose attribute is written exactly as "r:id".
        Dim sheets As Xml.XmlNodeList = workbookDoc.GetElementsByTagName("sheet")

        ' If no sheet matches, sheetName keeps whatever the caller passed in.
        For Each sheet As Xml.XmlElement In sheets
            If sheet.Attributes("r:id").Value = sheetRelId Then
                sheetName = sheet.Attributes("name").Value
                Exit For
            End If
        Next

        Return xmlDoc
    End Function

    Public Function GetWorksheetDocument(ByVal sheetName As String, ByRef sheetRelId As String) As Xml.XmlDocument
        Return _GetWorkSheetDocument("name", sheetName, sheetRelId)
    End Function

    ''' <summary>
    ''' Returns Nothing and sets sheetRelID to "" when no sheet has this value or the matching sheet
    ''' has no r:id.
    ''' </summary>
    Private Function _GetWorkSheetDocument(searchByWhichSheetAttribute As String, searchAttributeValue As String, ByRef sheetRelID As String) As Xml.XmlDocument

        Dim xmlDoc As Xml.XmlDocument = Nothing

        Dim xmlSheet As New Xml.XmlDocument()
        sheetRelID = ""
        Using workbookStream As IO.Stream = gMainWorkbook.OXMLDocument.WorkbookPart.GetStream
            xmlSheet.Load(workbookStream)
        End Using

        Dim newNameTable As New Xml.NameTable
        Dim namespaceMgr As New Xml.XmlNamespaceManager(newNameTable)
        namespaceMgr.AddNamespace("d", "http://schemas.openxmlformats.org/spreadsheetml/2006/main")
        '// Note that the XmlNamespaceManager assumes a default prefix of "d" - This is the prefix assigned to 
        '// the WordprocessingML namespace when the document is opened in the Word 2007 UI where the WordprocessingML 
        '// xml is actually visible to the end user. A more robust solution would be to search the document for the 
        '// appropriate prefix that is defined for the WordprocessingML namespace - or - manually build the 
        '// wordprocessing ML package with the appropriate namespace prefix(es). Another possible solution is to 
        '// use an XSLT stylesheet to transform the WordprocessingML to a format that does not utilize namespaces.

        Dim strExpr As String
        ' The value is written as an XPath string literal, so it may contain apostrophes.
        strExpr = String.Format("//d:sheet[@{0}={1}]", searchByWhichSheetAttribute, XPathLiteral(searchAttributeValue))
        Dim xmlNode As Xml.XmlNode = xmlSheet.SelectSingleNode(strExpr, namespaceMgr)
        If xmlNode IsNot Nothing Then
            Dim r_id As Xml.XmlAttribute = xmlNode.Attributes("r:id")
            If r_id IsNot Nothing Then
                Dim strPath As String = r_id.Value
                xmlDoc = New Xml.XmlDocument(newNameTable)
                Using partStream As IO.Stream = gMainWorkbook.OXMLDocument.WorkbookPart.GetPartById(strPath).GetStream()
                    xmlDoc.Load(partStream)
                End Using

                sheetRelID = strPath
            End If
        End If

        Return xmlDoc

    End Function

    ''' <summary>
    ''' Returns Nothing with sheetRelID "" when no matching sheet with an r:id is found.
    ''' </summary>
    Private Function _GetWorkSheetXDocument(searchByWhichSheetAttribute As String, searchAttributeValue As String, ByRef sheetRelID As String) As XDocument


        Dim xmlSheet As New Xml.XmlDocument()
        sheetRelID = ""
        Using workbookStream As IO.Stream = gMainWorkbook.OXMLDocument.WorkbookPart.GetStream
            xmlSheet.Load(workbookStream)
        End Using

        Dim newNameTable As New Xml.NameTable
        Dim namespaceMgr As New Xml.XmlNamespaceManager(newNameTable)
        namespaceMgr.AddNamespace("d", "http://schemas.openxmlformats.org/spreadsheetml/2006/main")
        '// Note that the XmlNamespaceManager assumes a default prefix of "d" - This is the prefix assigned to 
        '// the WordprocessingML namespace when the document is opened in the Word 2007 UI where the WordprocessingML 
        '// xml is actually visible to the end user. A more robust solution would be to search the document for the 
        '// appropriate prefix that is defined for the WordprocessingML namespace - or - manually build the 
        '// wordprocessing ML package with the appropriate namespace prefix(es). Another possible solution is to 
        '// use an XSLT stylesheet to transform the WordprocessingML to a format that does not utilize namespaces.

        Dim xDoc As XDocument = Nothing

        Dim strExpr As String
        strExpr = String.Format("//d:sheet[@{0}={1}]", searchByWhichSheetAttribute, XPathLiteral(searchAttributeValue))
        Dim xmlNode As Xml.XmlNode = xmlSheet.SelectSingleNode(strExpr, namespaceMgr)
        If xmlNode IsNot Nothing Then
            Dim r_id As Xml.XmlAttribute = xmlNode.Attributes("r:id")
            If r_id IsNot Nothing Then
                Dim strPath As String = r_id.Value
                Using partStream As IO.Stream = gMainWorkbook.OXMLDocument.WorkbookPart.GetPartById(strPath).GetStream()
                    xDoc = XDocument.Load(Xml.XmlReader.Create(partStream))
                End Using
                sheetRelID = strPath
            End If
        End If

        Return xDoc

    End Function

    Friend Function XPathLiteral(ByVal value As String) As String
        If Not value.Contains("'") Then Return "'" & value & "'"
        If Not value.Contains("""") Then Return """" & value & """"
        Return "concat('" & value.Replace("'", "', ""'"", '") & "')"
    End Function
    ''' <summary>
    ''' One-based and at most two letters: 1 is "A", 28 is "AB", 702 is "ZZ".
    ''' </summary>
    Public Function GetColumnNameFromInt(ByVal colIndex As Integer) As String

        If colIndex > 26 Then
            ' A multiple of 26 ends in Z and takes one from the first letter: 52 gives "A" & "Z" =
            ' "AZ".
            If colIndex Mod 26 = 0 Then
                ' \ binds tighter than + and -, so this is 64 + (colIndex \ 26) - 1.
                Return Chr(64 + colIndex \ 26 - 1) & "Z"
            Else
                Return Chr(64 + colIndex \ 26) & Chr(64 + colIndex Mod 26)
            End If
        Else
            Return Chr(64 + colIndex)
        End If

    End Function

    ''' <summary>
    ''' Reads the letters as base 26 with A = 1, ignoring case: "ab" gives 1*26 + 2 = 28. At least
    ''' one character is needed.
    ''' </summary>
    Public Function GetIntFromColumnName(ByVal colAsAlpha As String) As Long
        Dim result As Long = 0

        Dim chrs() As String = Nothing

        colAsAlpha = colAsAlpha.ToUpper
        For i As Integer = 1 To colAsAlpha.Length
            Dim chrVal As String = Mid(colAsAlpha, i, 1)

            If chrs Is Nothing Then
                ReDim chrs(0)
            Else
                ReDim Preserve chrs(UBound(chrs) + 1)
            End If

            chrs(UBound(chrs)) = Asc(chrVal) - 64
        Next i

        For i As Integer = LBound(chrs) To UBound(chrs)
            result += chrs(i) * (26 ^ (UBound(chrs) - i))
        Next i

        Return result

    End Function

    ''' <summary>
    ''' Returns the characters before the first digit: "AB12" gives "AB". With no digit the whole
    ''' string comes back.
    ''' </summary>
    Public Function GetAlphaPart(ByVal str As String) As String
        Dim result As String = ""

        For i As Integer = 1 To str.Length
            Dim chr As String = Mid(str, i, 1)
            If IsNumeric(chr) Then
                Exit For
            Else
                result &= chr
            End If
        Next i

        Return result

    End Function

    ''' <summary>
    ''' Row 3, column 28 gives "AB3".
    ''' </summary>
    Public Function GetCellId(ByVal rowNr As Long, ByVal colNr As Long) As String

        Return GetColumnNameFromInt(colNr) & rowNr

    End Function

End Module

Public Class Name
    'This class will represent an Excel named cell or range
    'Most of the meat for this will come from the defined names class.

    Private mstrName, mstrValue As String
    Private mintIndex As Integer
    Private mobjParent As Object

    Friend Sub New(parent As Object, ByVal name As String)
        mstrName = name
        mobjParent = parent
    End Sub

    ''' <summary>
    ''' Value holds a copy read from the XML; setting it does not change the workbook.
    ''' </summary>
    Public Property Value As String
        Get
            Return mstrValue
        End Get
        Set(value As String)
            mstrValue = value

        End Set
    End Property

    Public ReadOnly Property Name As String
        Get
            Return mstrName
        End Get
    End Property

    Public ReadOnly Property Index As String
        Get
            Return mintIndex
        End Get

    End Property

    ''' <summary>
    ''' Removes the first matching definedName; First throws if there is none. A workbook parent
    ''' matches on name alone, whatever the localSheetId.
    ''' </summary>
    Public Sub Delete()

        Dim wb As Workbook
        Dim ws As Worksheet = Nothing

        If TypeOf (mobjParent) Is Workbook Then
            wb = mobjParent
        Else
            ' Any parent that is not a Workbook is treated as a worksheet and reached late-bound.
            wb = mobjParent.Parent

            ws = mobjParent
        End If

        Dim defName As XElement = Nothing

        If ws IsNot Nothing Then

            defName = (From node In wb.WBXDocument.Elements(XName.Get("workbook", worksheetSchema)).Elements(XName.Get("definedNames", worksheetSchema)).Elements(XName.Get("definedName", worksheetSchema)) Where
                    node.@name = Name And node.@localSheetId = ws.Index - 1).First
        Else
            defName = (From node In wb.WBXDocument.Elements(XName.Get("workbook", worksheetSchema)).Elements(XName.Get("definedNames", worksheetSchema)).Elements(XName.Get("definedName", worksheetSchema)) Where
                    node.@name = Name).First

        End If

        defName.Remove()
    End Sub
End Class


Public Class Names
    'This class represents the named cells and ranges in the workbook

    Private mclnNames As New Collection
    Private mobjParent As Object  'this is either the workbook object
    'or it's a worksheet
    Private mblnSheetIsParent As Boolean = False
    Private mobjWB As Workbook
    Private mobjSheet As Worksheet
    Friend Sub New(parent As Object) 'parent of names is either a workbook or a worksheet

        mobjParent = parent

        If TypeOf (parent) Is Workbook Then
            mobjWB = parent
            mobjSheet = Nothing
        ElseIf TypeOf (parent) Is Worksheet Then
            mobjWB = parent.Parent
            mobjSheet = parent
            mblnSheetIsParent = True
        Else
            ' Only a Workbook or Worksheet parent is accepted; for a sheet, its Parent is taken as
            ' the workbook.
            Throw New System.Exception("Invalid parent for Names object")
        End If

    End Sub

    ''' <summary>
    ''' Rebuilt from the XML on every Count and Item call, so Name objects from earlier calls are
    ''' not reused.
    ''' </summary>
    Private Sub RefreshDefinedNames()

        mclnNames.Clear()
        Dim parentOfNames
        If mblnSheetIsParent = False Then
            parentOfNames = mobjWB
        Else
            parentOfNames = mobjSheet
        End If

        ' With a workbook parent, sheet-scoped names are listed too.
        Dim definedNames As IEnumerable(Of XElement) = From node In mobjWB.WBXDocument.Elements(XName.Get("workbook", worksheetSchema)).Elements(XName.Get("definedNames", worksheetSchema)).Elements(XName.Get("definedName", worksheetSchema)) Select node
        If mblnSheetIsParent Then
            Dim sheetIndex As Integer = mobjSheet.Index
            definedNames = From x In definedNames Where x.@localSheetId = sheetIndex - 1
        End If

        For Each nme In definedNames
            Dim iIndex As String = nme.@localSheetId
            Dim strName As String = nme.@name
            Dim strV As String = nme.Value
            mclnNames.Add(New Name(parentOfNames, strName) With {.Value = strV})
        Next

    End Sub


    Public Sub Add(ByVal Name As String, ByVal RefersToR1C1 As String)

        If TypeOf Parent Is Workbook Then
            Dim reft As String = RefersToR1C1
            ' One leading "=" is dropped before storing: "=Sheet1!R1C1" becomes "Sheet1!R1C1".
            If Left(reft, 1) = "=" Then
                reft = Mid(reft, 2)
            End If
            ' Names added here are always workbook-scoped and hidden.
            SetNamedRange(Parent, Name, reft, "", True)
        Else
            Throw New Exception("Names.Add not supported on " & Parent.ToString)
        End If

    End Sub

    Public ReadOnly Property Parent As Object
        Get
            Return mobjParent
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            RefreshDefinedNames()
            Return mclnNames.Count
        End Get
    End Property
    Default Public Overloads ReadOnly Property Item(ByVal index As Object) As MIMEBEX.Name
        Get

            RefreshDefinedNames()

            Dim thename As MIMEBEX.Name = Nothing
            For i As Integer = 1 To mclnNames.Count
                ' A numeric index, including a string such as "2", is read as a one-based
                ' position, so a name that looks like a number cannot be looked up by name.
                If IsNumeric(index) Then
                    If i = index Then
                        thename = mclnNames(i)
                    End If
                Else
                    ' The loop does not stop at a match, so with duplicate names the last one is
                    ' returned.
                    If mclnNames(i).Name = index Then

                        thename = mclnNames(i)
                    End If
                End If
            Next

            If thename Is Nothing Then
                If IsNumeric(index) Then
                    ' Reading past the end makes the Collection throw, so an unknown position
                    ' fails just as an unknown name does.
                    Dim nextName As Object = mclnNames(mclnNames.Count + 1)
                Else
                    Throw New Exception("Invalid name : " & index)
                End If
            End If

            Return thename
        End Get
    End Property
End Class

Public Class PivotTable

End Class

Public Class PivotTables

    Private mclnPT As New Collection

    Friend Sub New(ByVal ws As Worksheet)

    End Sub


End Class
