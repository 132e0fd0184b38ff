Imports <xmlns:r="http://schemas.openxmlformats.org/officeDocument/2006/relationships">

Public Class Sheets

#Region "Private Data"
    Private mclnSheets As New Collection
#End Region

#Region "Private Methods"
    Friend Sub New(ByVal wb As Workbook)
        Dim objSheet As Worksheet
        ' Sheets are taken in workbook.xml document order; ToArray takes a fixed snapshot of the
        ' sheet elements.
        For Each xel As System.Xml.Linq.XElement In wb.WBXDocument.Descendants(System.Xml.Linq.XName.Get("sheet", "http://schemas.openxmlformats.org/spreadsheetml/2006/main")).ToArray
            objSheet = New Worksheet(wb, xel.@r:id.ToString, xel.@name.ToString)
            mclnSheets.Add(objSheet)
        Next

    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property Count() As Integer
        Get
            Return mclnSheets.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index) As Worksheet
        Get
            Dim objXLSheet As Worksheet

            For Each objXLSheet In mclnSheets
                ' A numeric string such as "2" is taken as a position, so a sheet whose name looks
                ' like a number can't be found by its name here.
                If IsNumeric(index) Then
                    If objXLSheet.Index = index Then

                        Return objXLSheet
                    End If
                Else
                    'object should be the sheet name
                    If objXLSheet.Name = index Then
                        Return objXLSheet
                    End If
                End If
            Next objXLSheet
            ' A VB Collection is 1-based, so Count + 1 is always out of range and this line
            ' throws; an unmatched position or name raises an error instead of returning Nothing.
            Return mclnSheets.Item(mclnSheets.Count + 1)
        End Get
    End Property


#End Region

End Class
Public Class Workbook
#Region "Enums"
    'From enum XlFileFormat (Excel)
    Public Const xlOpenXMLWorkbook As Long = 51
    Public Const xlOpenXMLWorkbookMacroEnabled As Long = 52
    Public Const xlExcel12 As Long = 50
    Public Const xlExcel8 As Long = 56
    Public Const xlOpenXMLTemplateMacroEnabled As Long = 53
    'map to OpenXmlSpreadsheetTemplate
    Public Const xlOpenXMLTemplate As Long = 54
    ''' <summary>
    ''' Ids 0 to 163 are reserved for built-in number formats; custom formats begin at 164.
    ''' </summary>
    Private Const CUSTOM_NUMFMT_OFFSET As Integer = 163
#End Region

#Region "Private Data"
    Private mxlDoc As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument
    Private mxdocWB As System.Xml.Linq.XDocument
    Private mxdocSharedString As System.Xml.Linq.XDocument
    Private mlngDateNumFmtId As Long
    Private mblnDateNumFmtSet As Boolean
    Private mobjSheets As Sheets
    Private mobjNames As Names
    Private mobjDocProps As BuiltinDocumentProperties
    Private mstrFileName As String
#End Region

#Region "Properties"
    'Return the xl document
    Friend ReadOnly Property OXMLDocument() As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument
        Get
            Return mxlDoc
        End Get
    End Property

    'Return the workbook xml file part
    Friend ReadOnly Property WBXDocument() As System.Xml.Linq.XDocument
        Get
            ' The workbook part is parsed once and cached; sheet and visibility edits accumulate
            ' here until Save writes them back.
            If mxdocWB Is Nothing Then
                Using srWB As New System.IO.StreamReader(Me.OXMLDocument.WorkbookPart.GetStream)
                    mxdocWB = System.Xml.Linq.XDocument.Load(srWB)
                End Using
            End If
            Return mxdocWB
        End Get
    End Property
    Friend ReadOnly Property SharedStringXDocument() As System.Xml.Linq.XDocument
        Get
            If mxdocSharedString Is Nothing Then
                Using srSS As New System.IO.StreamReader(Me.OXMLDocument.WorkbookPart.SharedStringTablePart.GetStream)
                    mxdocSharedString = System.Xml.Linq.XDocument.Load(srSS)
                End Using
            End If
            Return mxdocSharedString
        End Get

    End Property
#End Region

#Region "Private Methods"
    Friend Sub New(ByVal fileName As String)
        InitialiseMe(fileName)
    End Sub
    Private Sub InitialiseMe(ByVal fileName As String)
        ' The package is opened editable, so the file is held open until Close.
        mxlDoc = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(fileName, True)
        mstrFileName = fileName

        ' Sheets must be built after mxlDoc is set because its constructor reads the workbook
        ' part.
        mobjSheets = New Sheets(Me)
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property Application() As MIMEBEX.Application
        Get
            ' A new Application is created on every read, so two reads are never the same object.
            Return New MIMEBEX.Application With {.ActiveWorkbook = Me}
        End Get
    End Property

    Public ReadOnly Property Sheets() As Sheets

        Get
            Return mobjSheets
        End Get
    End Property
    Public ReadOnly Property Worksheets() As Sheets
        Get
            Return mobjSheets
        End Get

    End Property

    Public ReadOnly Property Names() As Names
        Get
            If mobjNames Is Nothing Then mobjNames = New Names(Me)
            Return mobjNames
        End Get
    End Property

    Public ReadOnly Property BuiltinDocumentProperties() As BuiltinDocumentProperties
        Get
            If mobjDocProps Is Nothing Then
                mobjDocProps = New BuiltinDocumentProperties(mxlDoc)
            End If
            Return mobjDocProps
        End Get
    End Property
    Public ReadOnly Property DateNumFmtId() As Long
        Get
            ' The first read can add a numFmt and an xf to the styles part and write it back.
            EnsureDateFormatSet()
            Return mlngDateNumFmtId
        End Get
    End Property

    'added to see if we could handle ActiveSheet in general
    Public ReadOnly Property ActiveSheet() As Worksheet
        Get
            Return Nothing
        End Get
    End Property

    Private Sub EnsureDateFormatSet()
        Dim xelNumFmts As System.Xml.XmlElement
        Dim xeldate As System.Xml.XmlElement
        Dim xelattr As System.Xml.XmlAttribute
        Dim xelattrCode As System.Xml.XmlAttribute
        Dim i As Integer
        Dim elcXMLDoc As System.Xml.XmlDocument
        Dim lngMaxDateFmt As Long
        Dim xelCellXfs As System.Xml.XmlElement
        Dim xelcxf As System.Xml.XmlNode
        Dim sNumFmt As Short
        Dim lstFmtId As IOrderedEnumerable(Of Long)
        Dim lstCustomFmt As IOrderedEnumerable(Of Long)
        Dim xelXLNumFmts As System.Xml.XmlNodeList

        ' The styles part is searched or changed once per Workbook instance; later reads return
        ' the cached index.
        If mblnDateNumFmtSet = False Then


            'get the styles workbook part
            'This requires some finessing and unfortunately I haven't worked out how to 
            'do it using XDocument so I drop down into XMLDocument
            elcXMLDoc = New System.Xml.XmlDocument
            Using stmStylesIn As System.IO.Stream = Me.mxlDoc.WorkbookPart.WorkbookStylesPart.GetStream
                elcXMLDoc.Load(stmStylesIn)
            End Using

            'if this is a file that has ever (in its history) had extended numFmts it needs numFmts element. check for it and create if necessary
            If elcXMLDoc.GetElementsByTagName("numFmts").Count = 0 Then
                'numFmts doesn't exist, format element is
                'If the fmxffile hasn't used extended numFmts then there'll be no numFmts
                Dim xelDummyNumFmt = <numFmts xmlns="http://schemas.openxmlformats.org/spreadsheetml/2006/main" count="0"></numFmts>


                ' numFmts must be the first child of styleSheet, so the element is prepended
                ' rather than appended.
                elcXMLDoc.GetElementsByTagName("styleSheet")(0).InnerXml = xelDummyNumFmt.ToString + elcXMLDoc.GetElementsByTagName("styleSheet")(0).InnerXml
                ' Reassigning InnerXml reparses the whole document so the spliced text becomes
                ' real nodes.
                elcXMLDoc.InnerXml = elcXMLDoc.InnerXml

            End If

            'look for the maximum extended numFmt format, use it to build a new custom style to format dates
            'Strategy: find existing maximum custom numfmt = highest number above 163. This will be most recently set date style. If no date styles have been set all custom numfmt codes will be less than 163
            'Create existing worksheet numFmts collection
            lstFmtId = From xelnumfmt As System.Xml.XmlNode In elcXMLDoc.GetElementsByTagName("numFmt") _
                       Let fmtid = CLng(xelnumfmt.Attributes("numFmtId").Value) _
                       Where xelnumfmt.Attributes("formatCode").Value = "dd/mm/yyyy;@" _
                       Select fmtid _
                       Order By fmtid Descending

            'if key exists, theres an excel extend custom numFmt for dates that was created earlier. read cell xfs and get the xfid that uses the required numfmtid
            If lstFmtId.Count > 0 Then
                lngMaxDateFmt = lstFmtId.First
                xelCellXfs = elcXMLDoc.GetElementsByTagName("cellXfs")(0)
                xelXLNumFmts = xelCellXfs.GetElementsByTagName("xf")
                ' The returned value is the position of the first cellXfs xf using the date
                ' numFmtId, not the numFmtId itself; if no xf uses it, a new numFmt and xf are
                ' created below.
                For i = 0 To xelXLNumFmts.Count - 1
                    If xelXLNumFmts(i).Attributes("numFmtId").Value = lngMaxDateFmt Then
                        sNumFmt = CShort(i)
                        Exit For
                    End If
                Next i
                If i < xelXLNumFmts.Count Then
                    mlngDateNumFmtId = sNumFmt
                    mblnDateNumFmtSet = True
                    Return
                End If
            End If
            'if key doesn't exist then there was no custom numfmt date style which means there was no customnumFormat in the style to start with
            'so create one from scratch
            lstCustomFmt = From xelnumfmt As System.Xml.XmlNode In elcXMLDoc.GetElementsByTagName("numFmt") _
                           Let fmtid = CLng(xelnumfmt.Attributes("numFmtId").Value) _
                           Select fmtid _
                           Order By fmtid Descending


            'numFmts doesn't exist, format element is
            'If the fmxffile hasn't used extended numFmts then there'll be no numFmts
            'update the existing numFmts element
            xelNumFmts = elcXMLDoc.GetElementsByTagName("numFmts")(0)
            xelNumFmts.Attributes("count").Value += 1
            xeldate = elcXMLDoc.CreateElement("numFmt")
            xelattr = elcXMLDoc.CreateAttribute("numFmtId")
            xeldate.Attributes.Append(xelattr)
            xelattrCode = elcXMLDoc.CreateAttribute("formatCode")
            xeldate.Attributes.Append(xelattrCode)

            'get the maximum custom (extended) is in use
            If lstCustomFmt.Count = 0 Then
                'set highest for a custom format
                xeldate.Attributes("numFmtId").Value = 164
            Else
                'get the value of the highest to use as the max +1
                'add one to this to get one higher than we setup to indicate is the date numfmt
                xeldate.Attributes("numFmtId").Value = lstCustomFmt.First + 1
            End If
            'setup the date format to the base format for a date (dd/mm/yyyy;@). if this changes so does the businesslogic for setting something as a date
            xeldate.Attributes("formatCode").Value = "dd/mm/yyyy;@"
            'append the node to numFmts node
            xelNumFmts.AppendChild(xeldate)
            'preven the xmlns= attribute being inserted in the node when appending.
            xelNumFmts.InnerXml = Replace(xelNumFmts.InnerXml, "xmlns=""""", "")


            'Because we have had to amend the numfmts element we need to add an xfid to the index that numfmts to apply dat breaks the preexisting xfids
            'Normally we only need to amend the cellxfs by adding a new xfid identical to xfId=0 in style (assume its the normal style) but change the applynumberFormat="1" and
            'the numFmtId to the maximum extended which we know has been incremented. Finally we need to get the index of this and set it up to be the new custom number format
            'c s (index) in cells (ref=x, c s = (index)) can then be used as the destination of a date

            xelCellXfs = elcXMLDoc.GetElementsByTagName("cellXfs")(0)

            'create a copy of the first cellxfs element (index 0)
            xelcxf = xelCellXfs.GetElementsByTagName("xf")(0).Clone
            'update the numfmtid attr to the numFmtid created above (Biggest Extension) + 1
            xelcxf.Attributes("numFmtId").Value = xeldate.Attributes("numFmtId").Value
            'set the xfid to 0
            xelcxf.Attributes("xfId").Value = 0
            'check the applyNumberFormat attribute exists if not it needs to be added. if it does it needs setting to 1 (to apply the formatId) 
            If xelcxf.Attributes("applyNumberFormat") Is Nothing Then
                Dim xelattrApply As System.Xml.XmlAttribute = elcXMLDoc.CreateAttribute("applyNumberFormat")
                xelcxf.Attributes.Append(xelattrApply)
            End If
            xelcxf.Attributes("applyNumberFormat").Value = "1"
            'append it to the cellxfs collection
            xelCellXfs.AppendChild(xelcxf)
            'Add the new index node value to the workbook

            mlngDateNumFmtId = xelCellXfs.Attributes("count").Value
            'increment the count
            xelCellXfs.Attributes("count").Value += 1
            mblnDateNumFmtSet = True
            ' FileMode.Create truncates the styles part so the rewritten XML replaces it rather
            ' than overwriting its start.
            Using stmStylesOut As System.IO.Stream = Me.mxlDoc.WorkbookPart.WorkbookStylesPart.GetStream(System.IO.FileMode.Create)
                elcXMLDoc.Save(stmStylesOut)
            End Using
        End If


    End Sub

    Friend Sub SetWorksheetVisibility(sheetName As String, isVisible As Boolean)
        ' Sheet names are compared exactly; with no match elxSheet is Nothing.
        Dim elxSheet = (From xsd In Me.WBXDocument.Descendants(System.Xml.Linq.XName.Get("sheet", "http://schemas.openxmlformats.org/spreadsheetml/2006/main")) Where xsd.@name = sheetName).FirstOrDefault
        'maniplate node so there
        If isVisible Then
            'If show need to remove the hidden attribute (if it exists)
            If elxSheet.@state IsNot Nothing Then
                ' Assigning Nothing through the attribute axis removes the attribute; a sheet with
                ' no state attribute is visible.
                elxSheet.@state = Nothing
            End If
        Else
            'If hide need to append the hidden attribute
            elxSheet.@state = "hidden"
        End If
    End Sub
#End Region

    Public ReadOnly Property OXMLWorkbookType() As DocumentFormat.OpenXml.SpreadsheetDocumentType

        Get
            Return Me.mxlDoc.DocumentType
        End Get
    End Property

    Public ReadOnly Property FileFormat() As Long
        Get
            Select Case mxlDoc.DocumentType
                Case DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook
                    Return xlOpenXMLWorkbook
                Case DocumentFormat.OpenXml.SpreadsheetDocumentType.MacroEnabledWorkbook
                    Return xlOpenXMLWorkbookMacroEnabled
                Case DocumentFormat.OpenXml.SpreadsheetDocumentType.Template
                    Return xlOpenXMLTemplate
                Case DocumentFormat.OpenXml.SpreadsheetDocumentType.MacroEnabledTemplate
                    Return xlOpenXMLTemplateMacroEnabled

                Case Else
                    ' Any other SpreadsheetDocumentType has no matching Excel file format code.
                    Throw New Exception("Unknown file format on OpenXML on workbook")
            End Select
        End Get
    End Property

    Friend Function GetWorksheetVisibility(sheetName As String) As Boolean
        Dim ret As Boolean = True
        Dim elxSheet = (From xsd In Me.WBXDocument.Descendants(System.Xml.Linq.XName.Get("sheet", "http://schemas.openxmlformats.org/spreadsheetml/2006/main")) Where xsd.@name = sheetName).FirstOrDefault
        If elxSheet.@state IsNot Nothing Then

            ' Only "hidden" counts as hidden; "veryHidden" or any other state reports the sheet as
            ' visible.
            If elxSheet.@state.ToString = "hidden" Then
                ret = False
            End If

        End If


        Return ret
    End Function

    Public Sub Close()

        Me.mxlDoc.Close()
        ' After Close every member that uses mxlDoc fails until InitialiseMe runs again.
        Me.mxlDoc = Nothing

        'added for 'blanket' tidyup. also allows re-save after the initial save is effectively forced by the close
        Me.mobjSheets = Nothing
        Me.mobjDocProps = Nothing
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()


    End Sub

    Public Sub SaveAs(ByVal fileName As String, Optional ByVal FileFormat As Long = -1)
        'put in what MS recommend - close first, 
        Save()
        ' Save must come before Close so pending XML is written into the package before it is
        ' flushed and released.
        Close()


        Dim strOpenName As String = mstrFileName
        Try
            'then copy over the existing
            System.IO.File.Copy(mstrFileName, fileName)
            strOpenName = fileName
        Finally
            'open it again (No changes yet until close or save
            InitialiseMe(strOpenName)
        End Try

        Select Case FileFormat
            Case xlOpenXMLWorkbook
                mxlDoc.ChangeDocumentType(DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
            Case xlOpenXMLWorkbookMacroEnabled
                mxlDoc.ChangeDocumentType(DocumentFormat.OpenXml.SpreadsheetDocumentType.MacroEnabledWorkbook)
            Case xlOpenXMLTemplate
                mxlDoc.ChangeDocumentType(DocumentFormat.OpenXml.SpreadsheetDocumentType.Template)
            Case xlOpenXMLTemplateMacroEnabled
                mxlDoc.ChangeDocumentType(DocumentFormat.OpenXml.SpreadsheetDocumentType.MacroEnabledTemplate)
        End Select

    End Sub
    Public Sub SaveCopyAs(ByVal fileName As String)

        'put in what MS recommend - close first,
        Save()
        Close()

        'then copy over the existing
        Try
            System.IO.File.Copy(mstrFileName, fileName)
        Finally
            'Open it again 
            '(no changes yet until save).
            'that statement is not totally true and ignores closed catches etc.
            '.FALSE if a copy clients should explicitly save if they want the workbook saved
            InitialiseMe(mstrFileName)
        End Try


    End Sub

    Public Sub Save()
        Dim intI As Integer
        Dim elx As System.Xml.Linq.XElement

        ' Worksheets are saved before the workbook part so their changes are flushed first.
        For intI = 1 To mobjSheets.Count
            'tidyup any remaining existing sheets that don't appear to have been saved (e.g. shared ctrl strings etc)
            mobjSheets.Item(intI).Save()
        Next

        'move the xmlns from first level down by removing the top level child nodes xmlns
        'each workbook save adds in and the constant workbook load appends it at the top after node attributes.
        'starting afresh on each save is cleaner
        For Each elx In Me.WBXDocument.Root.Descendants
            ' Remove on an empty attribute sequence does nothing, so elements without xmlns are
            ' unaffected.
            elx.Attributes("xmlns").Remove()


        Next
        'extract and call our own save of built in document properties. (PrpFn populated by properties, doesn't actually change BIP collection
        Me.BuiltinDocumentProperties.Save()
        ' FileMode.Create truncates the workbook part before the cached XML is written.
        Using swWB As New System.IO.StreamWriter(Me.OXMLDocument.WorkbookPart.GetStream(System.IO.FileMode.Create, System.IO.FileAccess.Write))
            Me.WBXDocument.Save(swWB)
        End Using

    End Sub
End Class
