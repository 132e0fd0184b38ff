Imports System.IO
Imports System.Xml
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging

Public Class ALOpenXMLRender


    Private mlngDatenumFmtId As Long = 0

    Private Class Cnt
        Private mlngCnt As Long = 0

        Public Shared Function IncAndVal(Optional reset As Boolean = False) As Long
            'Shared counter
            Static lngCnt As Long
            If reset Then
                lngCnt = 0
            Else
                lngCnt += 1
            End If
            Return lngCnt
        End Function
        Sub new()

            mlngCnt = 0
        End Sub
        Sub new(seed As Long)

            mlngCnt = seed
        End Sub
        Public Function NextCnt() As Long
            mlngCnt += 1
            Return mlngCnt
        End Function

    End Class

    Public Function DataToSheet(dt As DataTable, xlWorkbookFileName As String, sheetName As String)

        Dim spreadSheetDocument As SpreadsheetDocument = SpreadsheetDocument.Open(xlWorkbookFileName, True)

        'Update the stylesheet to have a date format to avoid the inbuilt German format that Windows uses.

        'Get the stylesheet xml
        Dim stylesXmlDoc As XmlDocument = New XmlDocument()
        stylesXmlDoc.Load(spreadSheetDocument.WorkbookPart.WorkbookStylesPart.GetStream())

        'Get the template's highest style format ID
        Dim numFmtsElms As IEnumerable(Of XmlNode) = stylesXmlDoc.GetElementsByTagName("numFmt").Cast(Of Object)().[Select](Function(xelnumfmt) CType(xelnumfmt, XmlNode))
        Dim numFmtHighestsElms As IEnumerable(Of Long) = numFmtsElms.[Select](Of Long)(Function(xelnumfmt) CType(xelnumfmt.Attributes("numFmtId").Value, Long))
        Dim orderedNumFMtHighest = From fmtid In numFmtHighestsElms Order By fmtid Descending

        'Add a new style format, named dd/mm/yyyy 
        Dim numFmtsXE As XmlElement = stylesXmlDoc.GetElementsByTagName("numFmts")(0)
        CType(numFmtsXE.Attributes("count"), XmlAttribute).Value += 1
        Dim newNumFmt As XmlNode
        Dim lastNumFmt As XmlNode = numFmtsXE.GetElementsByTagName("numFmt")(numFmtsXE.GetElementsByTagName("numFmt").Count - 1)
        newNumFmt = lastNumFmt.Clone()
        newNumFmt.Attributes("numFmtId").Value = orderedNumFMtHighest.First() + 1
        newNumFmt.Attributes("formatCode").Value = "dd/mm/yyyy;@"
        lastNumFmt.ParentNode.AppendChild(newNumFmt)

        'Now add a style in cellXfs that uses that number format
        Dim cellXfs As XmlElement = stylesXmlDoc.GetElementsByTagName("cellXfs")(0)
        Dim newXf As XmlNode = cellXfs.GetElementsByTagName("xf")(0).Clone()
        newXf.Attributes("numFmtId").Value = newNumFmt.Attributes("numFmtId").Value
        newXf.Attributes("xfId").Value = 0
        If newXf.Attributes("applyNumberFormat") Is Nothing Then
            Dim newxfatt As XmlAttribute = stylesXmlDoc.CreateAttribute("applyNumberFormat")
            newXf.Attributes.Append(newxfatt)
        End If
        newXf.Attributes("applyNumberFormat").Value = "1"
        cellXfs.AppendChild(newXf)
        mlngDatenumFmtId = CType(cellXfs.Attributes("count").Value, Long)
        CType(cellXfs.Attributes("count"), XmlAttribute).Value += 1

        'Save the updated stylesheet
        stylesXmlDoc.Save(spreadSheetDocument.WorkbookPart.WorkbookStylesPart.GetStream(FileMode.Create))

        'Now set the date styles on cells with dates in.

        'Get the workbook.xml
        Dim workbookXmlDoc As XmlDocument = New XmlDocument()
        workbookXmlDoc.Load(spreadSheetDocument.WorkbookPart.GetStream())

        'The namespace manager is needed for xpath querying with namespaces:
        Dim tbl As NameTable = New NameTable()
        Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(tbl)
        nsmgr.AddNamespace("d", "http://schemas.openxmlformats.org/spreadsheetml/2006/main")
        nsmgr.AddNamespace("s", "http://schemas.openxmlformats.org/spreadsheetml/2006/main")

        'Re-write the RawData range to include all the rows in the data.
        Dim selectQ As String = String.Format("//d:sheet[@name={0}]", XPathLiteral(sheetName))

        'Find the summaryPage sheet and get the relationship id to this
        Dim xn As XmlNode = workbookXmlDoc.SelectSingleNode(selectQ, nsmgr)
        If Not xn Is Nothing Then
            Dim rId As XmlAttribute = xn.Attributes("r:id") 'This why we imported the namespaces needed in the ERNamespaceManager
            If Not rId Is Nothing Then

                'Get the relationship ID of the sheet path (pathway) in the workbook
                'THE RELATIONSHIP ID, NOT THE SHEET ID
                Dim rid_SummaryPage As String = rId.Value

                'Open an xml doc for summaryPage
                Dim summaryPageSheetDoc As XmlDocument = New XmlDocument(tbl)   'Needs the namespacemanger uuid/guid for querying with
                summaryPageSheetDoc.Load(spreadSheetDocument.WorkbookPart.GetPartById(rid_SummaryPage).GetStream)

                'Open an xml doc for workbook
                Dim workbookDoc As XmlDocument = New XmlDocument(tbl)   'Needs the namespacemanger uuid/guid for querying with
                workbookDoc.Load(spreadSheetDocument.WorkbookPart.GetStream)

                'Get the current xml for sheetdata in summaryPage
                Dim summaryPageSheetXml As String = summaryPageSheetDoc.InnerXml
                Dim datatableSheetXml As String = ""
                Dim rowCount As Long = summaryPageSheetDoc.GetElementsByTagName("row").Count

                rowCount = 1

                'this line refreshes the data table xml in datatableSheetXml variable with the data from the dataTable

                datatableSheetXml = DataTableToXML(dt, rowCount)

                rowCount += dt.Rows.Count

                Dim colCount As Long = dt.Columns.Count


                '_____ REPLACE SHEET DATA TEMPLATE WITH THE NEW DATATABLE DATA _______________

                'The sheetdata needs to be substituted with our new dataTableSheetData
                If summaryPageSheetXml.IndexOf("<sheetData />", StringComparison.OrdinalIgnoreCase) <> -1 Then
                    'Replace empty sheetData tag if it exists
                    summaryPageSheetXml = summaryPageSheetXml.Replace("<sheetData />", "<sheetData></sheetData>")
                End If

                If summaryPageSheetXml.IndexOf("<sheetData/>", StringComparison.OrdinalIgnoreCase) <> -1 Then
                    'Replace empty sheetData tag if it exists
                    summaryPageSheetXml = summaryPageSheetXml.Replace("<sheetData/>", "<sheetData></sheetData>")
                End If

                If summaryPageSheetXml.IndexOf("</row>", StringComparison.OrdinalIgnoreCase) <> -1 Then
                    Dim spanStartIndex As Long = summaryPageSheetXml.IndexOf("</row>", StringComparison.OrdinalIgnoreCase)
                    Dim spanEndIndex As Long = summaryPageSheetXml.IndexOf("</sheetData>", StringComparison.OrdinalIgnoreCase)
                    summaryPageSheetXml = Mid$(summaryPageSheetXml, 1, spanStartIndex) & "</row>" & Mid$(summaryPageSheetXml, spanEndIndex + 1)
                End If

                summaryPageSheetXml = summaryPageSheetXml.Replace("</sheetData>", datatableSheetXml & "</sheetData>")


                'Now update the sheet xml in the sheet...
                summaryPageSheetDoc.InnerXml = summaryPageSheetXml

                '_____ Now re-write the 'dimensions' value in sheet to take account of new rows _______
                Dim dimElm As XmlElement = summaryPageSheetDoc.GetElementsByTagName("dimension").Item(0)
                dimElm.Attributes("ref").Value = "A1:" & GetColumnNameFromInt(colCount) & rowCount

                '_____ NOW Update the defined name for the sheet to take account of more or less rows _______
                Dim workbkDfndNames As IEnumerable(Of Object) = workbookDoc.GetElementsByTagName("definedName").Cast(Of Object)().Where(Function(xel) CType(xel, XmlElement).Attributes("name").Value = "RawData").Select(Function(xel) xel)
                For Each xel As XmlElement In workbkDfndNames
                    xel.InnerText = sheetName & "!A1:" & GetColumnNameFromInt(colCount) & rowCount
                Next

                '_____ Re-save sheet, and workbook xml _______
                'Now save the xml doc
                summaryPageSheetDoc.Save(spreadSheetDocument.WorkbookPart.GetPartById(rid_SummaryPage).GetStream(FileMode.Create))
                workbookDoc.Save(spreadSheetDocument.WorkbookPart.GetStream(FileMode.Create))

            End If
        End If

        spreadSheetDocument.Close()

    End Function

    Public Function ParametersToSheet(xlWorkBookFileName As String, paramSheetName As String, requestParameterString As String)
        Dim spreadSheetDocument As SpreadsheetDocument = SpreadsheetDocument.Open(xlWorkBookFileName, True)

        Dim worksheetDoc As XmlDocument
        Dim rid_Sheet As String

        'Open the parameters sheet as an xmldocument
        Dim wsBits = GetWorksheetXMLDoc(spreadSheetDocument, paramSheetName)
        worksheetDoc = wsBits(1)
        rid_Sheet = wsBits(2)

        'Create a list of report parameter objects from the request parameter string
        Dim reportParameterList As List(Of ReportParameter) = New List(Of ReportParameter)
        If requestParameterString <> "" Then
            Dim rps() As String
            Dim rp() As String
            rps = Split(requestParameterString, "<RECDELIM>")

            For i As Integer = LBound(rps) To UBound(rps)
                rp = Split(rps(i), "<FIELDDELIM>")
                'rp(0) is the Virtual COLUMN [Not] Used in Reports
                'rp(1) is the parameter name
                'rp(2) is the parameter value
                reportParameterList.Add(New ReportParameter() With {.Name = rp(1), .Value = rp(2)})
            Next i
        End If

        Dim rowCounter As New Cnt(2)
        Dim paramCounter As New Cnt(-1)
        Dim sheetDataElem As XElement = New XElement(XName.[Get]("sheetData", ""), New XElement(XName.[Get]("row", ""), New XAttribute(XName.[Get]("r", ""), "1"), New XAttribute(XName.[Get]("spans", ""), "2:6"), New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), "B1"), New XAttribute(XName.[Get]("t", ""), "inlineStr"), New XElement(XName.[Get]("is", ""), New XElement(XName.[Get]("t", ""), "Parameters: -"))), New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), "F1"), New XAttribute(XName.[Get]("t", ""), "inlineStr"), New XElement(XName.[Get]("is", ""), New XElement(XName.[Get]("t", ""), "Report Info: -")))), New XElement(XName.[Get]("row", ""), New XAttribute(XName.[Get]("r", ""), "2"), New XAttribute(XName.[Get]("spans", ""), "2:6"), New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), "B2"), New XAttribute(XName.[Get]("t", ""), "inlineStr"), New XElement(XName.[Get]("is", ""), New XElement(XName.[Get]("t", ""), "Run On"))), New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), "C2"), New XAttribute(XName.[Get]("t", ""), "inlineStr"), New XElement(XName.[Get]("is", ""), New XElement(XName.[Get]("t", ""), "Date"))), New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), "D2"), New XAttribute(XName.[Get]("s", ""), mlngDatenumFmtId), New XElement(XName.[Get]("v", ""), Now.ToOADate)), New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), "E2"), New XAttribute(XName.[Get]("t", ""), "inlineStr"), New XElement(XName.[Get]("is", ""), New XElement(XName.[Get]("t", ""), "Data Catalog")))))
        sheetDataElem.Add(From x In reportParameterList
                          Let rowNum = rowCounter.NextCnt
                          Let paramNum = paramCounter.NextCnt
                          Select New XElement(XName.[Get]("row", ""), New XAttribute(XName.[Get]("r", ""), rowNum), New XAttribute(XName.[Get]("spans", ""), "2:4"),
                                              (GetCorrectXLColumnElement("Parameter " & paramNum, 2, rowNum)),
                                              (GetCorrectXLColumnElement(x.Name, 3, rowNum)),
                                              (GetCorrectXLColumnElement(x.Value, 4, rowNum))
                                             )
        )
        sheetDataElem.Add(vbLf & "                      ")

        Dim strRowData = sheetDataElem.ToString()
        strRowData = Replace(strRowData, "<sheetData>", "")
        strRowData = Replace(strRowData, "</sheetData>", "")

        worksheetDoc.GetElementsByTagName("sheetData").Item(0).InnerXml = strRowData

        'Save the parameters sheet
        worksheetDoc.Save(spreadSheetDocument.WorkbookPart.GetPartById(rid_Sheet).GetStream(FileMode.Create))
        spreadSheetDocument.Close()
    End Function

    Private Function DataTableToXML(dt As DataTable, startRow As Long) As String

        Dim datatableXElmsAsXmlString As String

        Dim rowCounter As New Cnt(startRow)

        Dim datatableXElms As IEnumerable(Of XElement) = From rowItem In dt.Rows.Cast(Of Object)()
                                                         Let rowItemAndLineNum = New With {Key .rd = rowItem,
                                                             Key .irownum = rowCounter.NextCnt}
                                                         Let rowItemLineNumColCount = New With {Key .rd = rowItemAndLineNum.rd,
                                                             Key .irownum = rowItemAndLineNum.irownum,
                                                             Key .colcnt = dt.Columns.Count}
                                                         Select New XElement(XName.[Get]("row", ""), New XAttribute(XName.[Get]("r", ""),
                                                                                                                       rowItemLineNumColCount.irownum),
                                                                             New XAttribute(XName.[Get]("spans", ""), "1:" &
                                                                                            rowItemLineNumColCount.colcnt),
                                                                                            From cllItem In dt.Columns.Cast(Of Object)()
                                                                                            Let colnmItem = New With {Key .cn = cllItem.ColumnName, Key .ordinal = cllItem.Ordinal}
                                                                                            Select Me.GetCorrectXLColumnElement(rowItemLineNumColCount.rd, colnmItem.cn, colnmItem.ordinal, rowItemLineNumColCount.irownum))

        For Each datatableXElm In datatableXElms
            datatableXElmsAsXmlString = datatableXElmsAsXmlString & datatableXElm.ToString
        Next

        Return datatableXElmsAsXmlString

    End Function
    Private Class ReportParameter
        Public Name As String
        Public Value As Object

    End Class

    Private Function GetCorrectXLColumnElement(rowItem As DataRow, colName As String, colIndex As Int16, rowNum As Long) As XElement
        Dim dataVal = rowItem(colName)
        If System.Type.GetTypeCode(dataVal.GetType) = TypeCode.String Or System.Type.GetTypeCode(dataVal.GetType) = TypeCode.Char Or System.Type.GetTypeCode(dataVal.GetType) = TypeCode.DBNull Then
            'This code is used to determine if the value is a string, and then to see if the string is an Excel formula.
            'The test to check if the string is a formula, is to use an Excel wildcard comparison, which in VB
            'is the 'Like' operator.  Excel formulas start with an '=', and the source object wants to do a wildcard
            'comparison on the string value with the string "=*"
            'We also have to put a check on for a DBNull otherwise this object was not used by dataVal.ToString cast as (string).
            If Not If(IsDBNull(dataVal), "", dataVal) Like "=*" Then
                Dim returnedXElm As New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), (GetColumnNameFromInt(colIndex + 1) & rowNum)), New XAttribute(XName.[Get]("t", ""), "inlineStr"), New XElement(XName.[Get]("is", ""), New XElement(XName.[Get]("t", ""), dataVal.ToString)))
                Return returnedXElm
            Else
                'WE HAVE AN EXCEL FORMULA
                '_________________________
                Dim returnedXElm As New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), (GetColumnNameFromInt(colIndex + 1) & rowNum)), New XAttribute(XName.[Get]("s", ""), "0"), New XElement(XName.[Get]("f", ""), dataVal.ToString))
                Return returnedXElm
            End If
        ElseIf System.Type.GetTypeCode(dataVal.GetType) = TypeCode.DateTime Then
            'turn the date value into a daynum format 
            dataVal = CDate(dataVal).ToOADate.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Dim returnedXElm As New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), (GetColumnNameFromInt(colIndex + 1) & rowNum)), New XAttribute(XName.[Get]("s", ""), mlngDatenumFmtId), New XElement(XName.[Get]("v", ""), dataVal))
            Return returnedXElm
        Else
            Dim returnedXElm As New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), (GetColumnNameFromInt(colIndex + 1) & rowNum)), New XElement(XName.[Get]("v", ""), Convert.ToString(dataVal, System.Globalization.CultureInfo.InvariantCulture)))
            Return returnedXElm
        End If
    End Function

    Private Function GetCorrectXLColumnElement(val As Object, colIndex As Int16, rowNum As Long) As XElement

        If System.Type.GetTypeCode(val.GetType) = TypeCode.String Or System.Type.GetTypeCode(val.GetType) = TypeCode.Char Or System.Type.GetTypeCode(val.GetType) = TypeCode.DBNull Then
            'This code is used to determine if the value is a string, and then to see if the string is an Excel formula.
            'The test to check if the string is a formula, is to use an Excel wildcard comparison, which in VB
            'is the 'Like' operator.  Excel formulas start with an '=', and the source object wants to do a wildcard
            'comparison on the string value with the string "=*"
            'We also have to put a check on for a DBNull otherwise this object was not used by dataVal.ToString cast as (string).
            If Not If(IsDBNull(val), "", val) Like "=*" Then
                Dim returnedXElm As New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), (GetColumnNameFromInt(colIndex) & rowNum)), New XAttribute(XName.[Get]("t", ""), "inlineStr"), New XElement(XName.[Get]("is", ""), New XElement(XName.[Get]("t", ""), val.ToString)))
                Return returnedXElm
            Else
                'WE HAVE AN EXCEL FORMULA
                '_________________________
                Dim returnedXElm As New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), (GetColumnNameFromInt(colIndex) & rowNum)), New XAttribute(XName.[Get]("s", ""), "0"), New XElement(XName.[Get]("f", ""), val.ToString))
                Return returnedXElm
            End If
        ElseIf System.Type.GetTypeCode(val.GetType) = TypeCode.DateTime Then
            'turn the date value into a daynum format 
            val = CDate(val).ToOADate.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Dim returnedXElm As New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), (GetColumnNameFromInt(colIndex) & rowNum)), New XAttribute(XName.[Get]("s", ""), mlngDatenumFmtId), New XElement(XName.[Get]("v", ""), val))
            Return returnedXElm
        Else
            Dim returnedXElm As New XElement(XName.[Get]("c", ""), New XAttribute(XName.[Get]("r", ""), (GetColumnNameFromInt(colIndex) & rowNum)), New XElement(XName.[Get]("v", ""), Convert.ToString(val, System.Globalization.CultureInfo.InvariantCulture)))
            Return returnedXElm
        End If

    End Function

    Private Function GetWorksheetXMLDoc(xlDoc As SpreadsheetDocument, sheetName As String) As Collection

        'get the workbook xml doc
        Dim wkbkDoc As XmlDocument = New Xml.XmlDocument()
        wkbkDoc.Load(xlDoc.WorkbookPart.GetStream())

        'The namespace manager is needed for xpath querying with namespaces:
        Dim tbl As NameTable = New NameTable()
        Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(tbl)
        nsmgr.AddNamespace("d", "http://schemas.openxmlformats.org/spreadsheetml/2006/main")

        'Re-write the RawData range to include all the rows in the data.
        Dim selectQ As String = String.Format("//d:sheet[@name={0}]", XPathLiteral(sheetName))

        'get the workbook xml
        Dim xn As XmlNode = wkbkDoc.SelectSingleNode(selectQ, nsmgr)

        Dim paramSheetDoc As XmlDocument = New XmlDocument(tbl)   'Needs the namespacemanger uuid/guid for querying with


        If Not xn Is Nothing Then

            'get the parameter sheet relationship id 
            Dim rId As XmlAttribute = xn.Attributes("r:id")
            If Not rId Is Nothing Then

                'Get the relationship ID of the sheet path (pathway) in the workbook
                'THE RELATIONSHIP ID, NOT THE SHEET ID
                Dim rid_Sheet As String = rId.Value

                Dim xSets As New Collection

                paramSheetDoc.Load(xlDoc.WorkbookPart.GetPartById(rid_Sheet).GetStream) 'Gets the data from the xlxs file in the .net container
                xSets.Add(paramSheetDoc)
                xSets.Add(rid_Sheet)

                Return xSets

            Else
                Throw New Exception("Couldn't open sheet " & sheetName)
            End If
        Else
            Throw New Exception("Couldn't open sheet " & sheetName)
        End If

    End Function

    Public Function MakeWorkbookFromTemplate(templateFileName As String, workbookFileNameMinusExtension As String) As String

        'Create a SpreadsheetDocument based on the template
        'We can do this by checking the template is .xlsx or .xlsm and then copying the template to a new workbook name
        'The Styles and Shared Formula / Shared String parts are also copied accross with all the other parts when the workbook is copied
        'Need to give it a different file name.
        Dim templatesdt As SpreadsheetDocumentType = SpreadsheetDocumentType.Workbook
        Dim newTypesdt As SpreadsheetDocumentType = SpreadsheetDocumentType.Workbook

        Dim ext As String = ""
        Dim spreadSheetDocument As SpreadsheetDocument = SpreadsheetDocument.Open(templateFileName, False)

        'Flick off and create a new type in the copy of the template if the template has the macro enabled type
        templatesdt = spreadSheetDocument.DocumentType
        spreadSheetDocument.Close()
        If templatesdt = SpreadsheetDocumentType.MacroEnabledTemplate Then
            newTypesdt = SpreadsheetDocumentType.MacroEnabledWorkbook
            ext = ".xlsm"
        Else
            newTypesdt = SpreadsheetDocumentType.Workbook
            ext = ".xlsx"
        End If

        'Copy the template sheet to a new name created from the original workbookFileNameMinusExtension and the extension worked out from the teplate
        Dim fileNameWithExtension = workbookFileNameMinusExtension & ext
        File.Copy(templateFileName, fileNameWithExtension)

        'Open the copy...
        Dim copySpreadSheetDocument As SpreadsheetDocument = SpreadsheetDocument.Open(fileNameWithExtension, True)

        'Change the type from the template type to the matching workbook type
        copySpreadSheetDocument.ChangeDocumentType(newTypesdt)
        copySpreadSheetDocument.Close()

        'Now return the new workbook file name
        Return fileNameWithExtension

    End Function

    Private Function GetColumnNameFromInt(colIndex As Int32) As String
        If colIndex > 26 Then
            If colIndex Mod 26 = 0 Then
                Return Chr(64 + ((colIndex \ 26) - 1)) & "Z"
            Else
                Return Chr(64 + (colIndex \ 26)) & Chr(64 + (colIndex Mod 26))
            End If
        End If
        Return (Chr(64 + colIndex))
    End Function

End Class
