' Wraps one worksheet part of an Open XML spreadsheet package. It loads the part's XML into an
' XDocument on first use and edits that copy in memory; Save writes it back to the part.
' Single-cell reads and writes go through the Cell returned by the default Cells property: the
' sheet handles that Cell's ValueGet and ValueSet events and finds, rebuilds or inserts the
' matching <c> element. Bulk loads from a Recordset, DataTable or IDataReader drop every row from
' the start row onward and then append new row elements. GetCorrectXLColumnElement chooses how
' each value is stored in a cell.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml
Imports <xmlns="http://schemas.openxmlformats.org/spreadsheetml/2006/main">
Imports ADODB
Imports System.Text


Public Class Worksheet
    ''' <summary>
    ''' Cached sheet XML. It stays Nothing until SheetXDoc is first read, and after that every edit
    ''' goes to this copy until Save.
    ''' </summary>
    Private mxdocSheet As XDocument
    ''' <summary>
    ''' Relationship id of the sheet part within the workbook part. It is used to load and save the
    ''' part and to derive Index.
    ''' </summary>
    Private mstrSheetRelID As String
    Private mstrName As String
    Private mobjWB As Workbook
    Private mobjNames As Names


    ''' <summary>
    ''' Holds the Cell most recently returned by Cells. Because the field is WithEvents, assigning a
    ''' new Cell detaches the old one, so events from a Cell obtained earlier are no longer handled
    ''' here.
    ''' </summary>
    Private WithEvents mobjCell As Cell
    Public ReadOnly Property Index As Integer
        Get
            ' Strips "rId" and converts the rest, so "rId3" gives 3; an id with other text makes
            ' CInt throw.
            Return CInt(Replace(mstrSheetRelID, "rId", ""))
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            Return mstrName
        End Get
    End Property

    ''' <summary>
    ''' Sorts rows by their r attribute and returns the smallest, or 0 when sheetData has no rows.
    ''' Every row must carry an r attribute, or ToString on the missing attribute throws.
    ''' </summary>
    Private Function GetFirstRowIndex() As Long
        Dim iTmp As Long = 0
        Dim oQuery = From rowItem In SheetXDoc.<worksheet>.<sheetData>.<row>
                     Select node = rowItem, iRowNr = CLng(rowItem.@r.ToString)


        Dim oFirstMin = oQuery.OrderBy(Function(e) e.iRowNr).FirstOrDefault
        If Not oFirstMin Is Nothing Then
            iTmp = oFirstMin.iRowNr
        End If
        Return iTmp
    End Function
    ''' <summary>
    ''' Scans every cell in all rows, not just the first row, and returns the smallest column number
    ''' taken from the letters of its reference, or 0 when there are no cells.
    ''' </summary>
    Private Function GetFirstColIndex() As Long
        Dim iTmp As Long = 0
        Dim oQuery = From rowItem In SheetXDoc.<worksheet>.<sheetData>.<row>.<c>
                     Select node = rowItem, iCellNr = GetIntFromColumnName(GetAlphaPart(rowItem.@r.ToString))


        Dim oFirstMin = oQuery.OrderBy(Function(e) e.iCellNr).FirstOrDefault
        If Not oFirstMin Is Nothing Then
            iTmp = GetIntFromColumnName(GetAlphaPart(oFirstMin.node.@r.ToString))
        End If
        Return iTmp
    End Function
    ''' <summary>
    ''' Same as GetFirstRowIndex but sorted descending, so it returns the largest row number or 0.
    ''' </summary>
    Private Function GetLastRowIndex() As Long
        Dim iTmp As Long = 0
        Dim oQuery = From rowItem In SheetXDoc.<worksheet>.<sheetData>.<row>
                     Select node = rowItem, iRowNr = CLng(rowItem.@r.ToString)


        Dim oFirstMin = oQuery.OrderByDescending(Function(e) e.iRowNr).FirstOrDefault
        If Not oFirstMin Is Nothing Then
            iTmp = oFirstMin.iRowNr
        End If
        Return iTmp
    End Function
    ''' <summary>
    ''' Same as GetFirstColIndex but sorted descending, giving the rightmost column used in any row.
    ''' </summary>
    Private Function GetLastColIndex() As Long
        Dim iTmp As Long = 0
        Dim oQuery = From rowItem In SheetXDoc.<worksheet>.<sheetData>.<row>.<c>
                     Select node = rowItem, iCellNr = GetIntFromColumnName(GetAlphaPart(rowItem.@r.ToString))


        Dim oFirstMin = oQuery.OrderByDescending(Function(e) e.iCellNr).FirstOrDefault
        If Not oFirstMin Is Nothing Then
            iTmp = GetIntFromColumnName(GetAlphaPart(oFirstMin.node.@r.ToString))
        End If
        Return iTmp
    End Function
    Public ReadOnly Property UsedRange As Range
        Get
            ' Builds the bounding rectangle of all cells, whose corners need not exist. For
            ' example, cells only at B5 and D2 give rows 2 to 5 and columns B to D, which is
            ' B2:D5. An empty sheet gives Cell(0,0) for both corners.
            Return Me.Range(New Cell(GetFirstRowIndex, GetFirstColIndex), New Cell(GetLastRowIndex, GetLastColIndex))
        End Get
    End Property

    Public Property Visible As Boolean
        Get
            Return mobjWB.GetWorksheetVisibility(Me.Name)
        End Get
        Set(value As Boolean)
            mobjWB.SetWorksheetVisibility(Me.Name, value)
        End Set
    End Property

    Friend ReadOnly Property SheetXDoc As XDocument
        Get
            If mxdocSheet Is Nothing Then
                ' Finds the sheet part through the workbook part by relationship id and parses it
                ' once. Later reads return the cached document.
                Using objRdr As New IO.StreamReader(mobjWB.OXMLDocument.WorkbookPart.GetPartById(mstrSheetRelID).GetStream)
                    mxdocSheet = XDocument.Load(objRdr)
                End Using
            End If
            Return mxdocSheet
        End Get
    End Property
    ''' <summary>
    ''' Stores references only; no XML is read until SheetXDoc is first used.
    ''' </summary>
    Friend Sub New(ByVal wb As Workbook, ByVal relID As String, ByVal sheetName As String)
        mobjWB = wb
        mstrSheetRelID = relID
        mstrName = sheetName
    End Sub
    Public ReadOnly Property Parent As Workbook
        Get
            Return mobjWB
        End Get
    End Property



    Private Function DoesCellExist(ByVal iRowNr As Long, ByVal colNr As Long) As Boolean
    End Function

    ''' <summary>
    ''' Returns a new Cell on every call and stores it in the WithEvents field, so that its value
    ''' reads and writes reach the handlers below.
    ''' </summary>
    Default Public ReadOnly Property Cells(ByVal rowNr As Long, ByVal colNr As Long) As Cell
        Get
            mobjCell = New Cell(rowNr, colNr)
            Return mobjCell
        End Get
    End Property

    Public ReadOnly Property Range(ByVal rangeStart As Object, Optional ByVal rangeEnd As Object = Nothing) As Range
        Get
            Return New Range(Me, rangeStart, rangeEnd)
        End Get
    End Property
    Public ReadOnly Property Columns(ByVal colNum As Long) As Range
        Get
            ' Builds an absolute whole-column address in the form $X:$X, using the column name for
            ' colNum at both ends.
            Dim strAddr As String = "$" & GetColumnNameFromInt(colNum) & ":$" & GetColumnNameFromInt(colNum)
            Return New Range(Me, strAddr)
        End Get
    End Property

    Public ReadOnly Property Names As Names
        Get
            ' Created on first access and reused afterwards.
            If mobjNames Is Nothing Then
                mobjNames = New Names(Me)
            End If
            Return mobjNames
        End Get
    End Property

    ''' <summary>
    ''' Drops any prefix up to "!", so "Sheet1!Total" becomes "Total". With no "!", InStr returns 0
    ''' and Mid from position 1 keeps the whole name. The name is then bound to this sheet's quoted
    ''' name plus the range address.
    ''' </summary>
    Public Sub SetRangeDotName(ByVal rng As Range, ByVal nameValue As String)
        Dim strName As String = ""
        Dim iHoek2 As Integer
        iHoek2 = InStr(nameValue, "!")
        strName = Mid(nameValue, iHoek2 + 1)
        SetNamedRange(mobjWB, strName, "'" & Me.Name & "'!" & rng.Address, Me.Name, False, False)
    End Sub
    ''' <summary>
    ''' True only when the id equals the workbook's date number format id.
    ''' </summary>
    Private Function IsDateFmtID(ByVal fmtID As Long) As Boolean

        If fmtID = mobjWB.DateNumFmtId Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Answers a Cell's value read by finding the &lt;c&gt; whose r matches exactly. If no element
    ''' matches, Nothing is passed back. With t="s" the value is a shared string index. Other t
    ''' values return the raw text, such as the inline string or the 1/0 of a boolean. Without t, a
    ''' style equal to the date format turns the serial number into a DateTime.
    ''' </summary>
    Private Sub mobjCell_ValueGet(ByVal rowNr As Long, ByVal colNr As Long) Handles mobjCell.ValueGet
        Dim objRetVal As Object = Nothing
        Dim strCellID As String = ""
        strCellID = GetColumnNameFromInt(CInt(colNr)) & rowNr
        Dim oItem = (From cellItem In SheetXDoc.<worksheet>.<sheetData>.<row>.<c>
                     Select node = cellItem, iCellNr = GetIntFromColumnName(GetAlphaPart(cellItem.@r.ToString))) _
               .Where(Function(e) e.node.@r.ToString = strCellID).FirstOrDefault

        If Not oItem Is Nothing Then
            objRetVal = oItem.node.Value

            If Not oItem.node.@t Is Nothing Then


                If oItem.node.@t = "s" Then
                    Dim lIndex As Long = CLng(objRetVal)
                    ' Skip(lIndex) selects the si at that position, so index 4 gives the fifth
                    ' entry. Value joins all text beneath it, including rich-text runs.
                    objRetVal = mobjWB.SharedStringXDocument...<si>.Skip(lIndex).FirstOrDefault.Value
                End If
            Else
                If Not oItem.node.@s Is Nothing Then
                    If oItem.node.@s.ToString = mobjWB.DateNumFmtId Then
                        ' The serial is parsed with the invariant culture so a "." decimal always
                        ' works. Its fractional part becomes the time of day.
                        objRetVal = DateTime.FromOADate(Double.Parse(CStr(objRetVal), System.Globalization.CultureInfo.InvariantCulture))
                    End If
                End If

            End If

        End If
        ' Always called, so the Cell receives Nothing for a missing cell.
        mobjCell.SetReadValue(objRetVal)
    End Sub

    ''' <summary>
    ''' Removes every row whose number is greater than startRowNum. ToArray collects the matches
    ''' first so that removing them does not disturb the query being enumerated.
    ''' </summary>
    Private Sub RemoveRowsAfter(ByVal startRowNum As Long)
        Dim oItems = (From rowItem In SheetXDoc.<worksheet>.<sheetData>.<row>
                      Where CLng(rowItem.@r.ToString) > startRowNum).ToArray
        For Each rowItem In oItems
            rowItem.Remove()
        Next
    End Sub

    Private Sub RemoveRowsAfter_OLD(ByVal startRowNum As Long)
    End Sub

    ''' <summary>
    ''' Increments the variable passed by reference and returns the new value. Inside a lazy LINQ
    ''' projection it numbers items as they are enumerated, so enumerating the same query again
    ''' continues counting from where it stopped.
    ''' </summary>
    Private Function Inc(ByRef num As Long) As Long
        num = num + 1
        Return num
    End Function

    ''' <summary>
    ''' Produces the XML text of one row per DataTable row, numbered from startRow, since the
    ''' counter starts at startRow - 1 and Inc runs first: startRow 5 gives rows 5, 6 and onward.
    ''' Each row carries spans "1:n" for n columns. The single For Each is what drives the lazy
    ''' numbering.
    ''' </summary>
    Private Function DataTableToXML(ByVal dt As DataTable, startRow As Long) As String
        Dim iColCnt As Integer = dt.Columns.Count
        Dim lRowNum As Long = startRow - 1
        Dim xRowsQuery = dt.Rows.Cast(Of Object).Select(Function(rd) New With {.rd = rd, .irownum = Inc(lRowNum)})

        Dim xRows = xRowsQuery.Select(Function(irow) <row r=<%= irow.irownum %> spans=<%= "1:" & iColCnt %>>
                                                         <%= From cd In dt.Columns.Cast(Of Object)
                                                             Let colname = cd.ColumnName
                                                             Let cn = cd.ColumnName
                                                             Let colIndex = cd.Ordinal
                                                             Select GetCorrectXLColumnElement(irow.rd(colIndex), CShort(colIndex), irow.irownum) %>
                                                     </row>)
        Dim sb As String = ""
        For Each xr In xRows
            sb += xr.ToString
        Next

        Return sb
    End Function
    ''' <summary>
    ''' colIndex is used directly as the column number. Nothing is treated as DBNull and is written
    ''' as an empty inline string. Text starting with "=" becomes a formula with style 0, and other
    ''' text and chars become inline strings. Booleans are stored as 1/0 with t="b", and dates as an
    ''' invariant OADate serial with the workbook's date style. Anything else goes through
    ''' Convert.ToString with the invariant culture, so 1.5 stays "1.5" in any locale.
    ''' </summary>
    Public Function GetCorrectXLColumnElement(ByVal val As Object, ByVal colIndex As Short, ByVal rowNum As Long) As XElement

        If val Is Nothing Then val = DBNull.Value
        If Type.GetTypeCode(val.GetType) = TypeCode.String Or Type.GetTypeCode(val.GetType) = TypeCode.Char Or Type.GetTypeCode(val.GetType) = TypeCode.DBNull Then
            ' DBNull is swapped for "" before the Like test, and the pattern "=*" matches only
            ' text starting with "=".
            If Not If(IsDBNull(val), "", val) Like "=*" Then
                Return <c r=<%= GetColumnNameFromInt(colIndex) & rowNum %> t="inlineStr"><is><t><%= val.ToString %></t></is></c>
            Else
                Return <c r=<%= GetColumnNameFromInt(colIndex) & rowNum %> s="0"><f><%= val.ToString %></f></c>
            End If


        ElseIf Type.GetTypeCode(val.GetType) = TypeCode.Boolean Then
            Return <c r=<%= GetColumnNameFromInt(colIndex) & rowNum %> t="b"><v><%= IIf(CBool(val), 1, 0) %></v></c>

        ElseIf Type.GetTypeCode(val.GetType) = TypeCode.DateTime Then

            val = CDate(val).ToOADate.ToString(System.Globalization.CultureInfo.InvariantCulture)

            Return <c r=<%= GetColumnNameFromInt(colIndex) & rowNum %> s=<%= mobjWB.DateNumFmtId %>><v><%= val %></v></c>

        Else
            Return <c r=<%= GetColumnNameFromInt(colIndex) & rowNum %>><v><%= Convert.ToString(val, System.Globalization.CultureInfo.InvariantCulture) %></v></c>
        End If


    End Function
    ''' <summary>
    ''' Replaces rows from startRowNum onward with one row per record, numbered consecutively, with
    ''' field 0 in column 1. Appending keeps rows in order because every row at or after startRowNum
    ''' was removed first. LimitRows -1 means no limit, and so does 0, since the count is 1 or more
    ''' when it is compared. When the limit is reached the loop exits before MoveNext, so the
    ''' recordset stays on the last copied record.
    ''' </summary>
    Public Sub CopyFromDataHolder(ByVal adoRS As Recordset, ByVal startRowNum As Long, Optional ByVal LimitRows As Long = -1)

        Dim sb As StringBuilder = New StringBuilder()
        Dim rnCnt As Long = startRowNum - 1
        Dim sheetData As XElement, iCnt As Long = 0
        sheetData = SheetXDoc.<worksheet>.<sheetData>.First
        ' Removes rows numbered startRowNum and above, so startRowNum 2 keeps a header in row 1.
        RemoveRowsAfter(startRowNum - 1)

        Dim iColCnt As Long = adoRS.Fields.Count
        Do While Not adoRS.EOF
            Dim lColIdx As Long = -1
            rnCnt += 1

            Dim xrows = <row r=<%= rnCnt %>>
                            <%= From cd As ADODB.Field In adoRS.Fields
                                Let colIndex = Inc(lColIdx)
                                Select GetCorrectXLColumnElement(cd.Value, CShort(colIndex + 1), rnCnt) %>
                        </row>

            sheetData.Add(xrows)
            iCnt += 1
            If Not LimitRows = -1 Then
                If iCnt = LimitRows Then
                    Exit Do
                End If
            End If
            adoRS.MoveNext()
        Loop
    End Sub

    Public Sub CopyFromDataHolder(ByVal dt As DataTable, ByVal startRowNum As Long, Optional ByVal LimitRows As Long = -1)
        ' Converts the table to a reader and uses the IDataReader overload.
        CopyFromDataHolder(dt.CreateDataReader, startRowNum, LimitRows)
    End Sub
    ''' <summary>
    ''' Works like the Recordset overload, but Read advances the reader. The reader is not closed
    ''' here.
    ''' </summary>
    Public Sub CopyFromDataHolder(ByVal dr As IDataReader, ByVal startRowNum As Long, Optional ByVal LimitRows As Long = -1)

        Dim rnCnt As Long = startRowNum - 1
        Dim sheetData As XElement, iCnt As Long = 0
        sheetData = SheetXDoc.<worksheet>.<sheetData>.First
        RemoveRowsAfter(startRowNum - 1)

        Dim iColCnt As Integer = dr.FieldCount
        Do While dr.Read
            rnCnt += 1

            Dim xrows = <row r=<%= rnCnt %>><%= "" %></row>

            For i As Short = 0 To CShort(iColCnt - 1)
                xrows.Add(GetCorrectXLColumnElement(dr(i), CShort(i + 1), rnCnt))
            Next

            SheetXDoc.<worksheet>.<sheetData>.First.Add(xrows)
            iCnt += 1
            If Not LimitRows = -1 Then
                If iCnt = LimitRows Then
                    Exit Do
                End If
            End If

        Loop
    End Sub
    ''' <summary>
    ''' Answers a Cell's value write. If the cell exists, its style is kept and the old element is
    ''' removed. If it does not, its row is found, or created and inserted before the first row with
    ''' a larger number (or appended), which keeps rows ascending when they already are. The new
    ''' element is then placed before the first cell in that row with a larger column, or at the
    ''' row's end.
    ''' </summary>
    Private Sub mobjCell_ValueSet(ByVal rowNr As Long, ByVal colNr As Long, ByVal value As Object) Handles mobjCell.ValueSet

        Dim strCellID As String = GetCellId(rowNr, colNr)
        Dim CellRowEl As XElement = Nothing
        Dim ReplCellEl As XElement, strStyID As String = Nothing

        Dim oItem = (From cellItem In SheetXDoc.<worksheet>.<sheetData>.<row>.<c>
                     Select node = cellItem, iCellNr = GetIntFromColumnName(GetAlphaPart(cellItem.@r.ToString))) _
                    .Where(Function(e) e.node.@r.ToString = strCellID).FirstOrDefault
        If oItem Is Nothing Then

            ' Compares row numbers as Double, so "7" matches rowNr 7.
            Dim oRow = (From cellItem In SheetXDoc.<worksheet>.<sheetData>.<row>
                        Where CDbl(cellItem.@r.ToString) = rowNr).FirstOrDefault


            If oRow Is Nothing Then
                CellRowEl = <row r=<%= rowNr %>><%= "" %></row>

                Dim oRow2AddBefore = (From cellItem In SheetXDoc.<worksheet>.<sheetData>.<row>
                                      Where CLng(cellItem.@r.ToString) > rowNr).FirstOrDefault
                If oRow2AddBefore Is Nothing Then
                    SheetXDoc...<sheetData>.First.Add(CellRowEl)
                Else
                    oRow2AddBefore.AddBeforeSelf(CellRowEl)
                End If
            Else
                CellRowEl = oRow
            End If
        Else

            CellRowEl = oItem.node.Parent
            If Not oItem.node.@s Is Nothing Then
                strStyID = oItem.node.@s.ToString
            End If

            oItem.node.Remove()

        End If


        ReplCellEl = GetCorrectXLColumnElement(value, colNr, rowNr)
        If strStyID Is Nothing Then
            'do nothing
        Else
            ' A kept style replaces whatever style the new element got, including a date's
            ' DateNumFmtId.
            ReplCellEl.@s = strStyID
        End If

        ' Scans all cells, keeps those in rowNr whose column exceeds colNr, and takes the nearest
        ' one as the insertion point.
        Dim oQuery = From cellItem In SheetXDoc.<worksheet>.<sheetData>.<row>.<c>
                     Where GetIntFromColumnName(GetAlphaPart(cellItem.@r.ToString)) > colNr And CDbl(Replace(cellItem.@r.ToString, GetAlphaPart(cellItem.@r.ToString), "")) = rowNr
        Dim elQry = oQuery.OrderBy(Function(e) GetIntFromColumnName(GetAlphaPart(e.@r.ToString))).FirstOrDefault

        If Not elQry Is Nothing Then
            elQry.AddBeforeSelf(ReplCellEl)
        Else
            CellRowEl.Add(ReplCellEl)
        End If
    End Sub

    Private Sub mobjCell_ValueSet_OLD(ByVal rowNr As Long, ByVal colNr As Long, ByVal value As Object)
    End Sub

    ''' <summary>
    ''' Reads the value by column name and adds 1 to colIndex, so this overload takes a zero-based
    ''' index. It has no Boolean or Nothing case; a Boolean reaches the last branch and is written
    ''' through Convert.ToString.
    ''' </summary>
    Public Function GetCorrectXLColumnElement(ByVal rowItem As DataRow, ByVal colName As String, ByVal colIndex As Short, ByVal rowNum As Long) As XElement
        Dim oVal As Object


        oVal = rowItem.Item(colName)

        If Type.GetTypeCode(oVal.GetType) = TypeCode.String Or Type.GetTypeCode(oVal.GetType) = TypeCode.Char Or Type.GetTypeCode(oVal.GetType) = TypeCode.DBNull Then
            If Not If(IsDBNull(oVal), "", oVal) Like "=*" Then
                Return <c r=<%= GetColumnNameFromInt(colIndex + 1) & rowNum %> t="inlineStr"><is><t><%= oVal.ToString %></t></is></c>
            Else
                Return <c r=<%= GetColumnNameFromInt(colIndex + 1) & rowNum %> s="0"><f><%= oVal.ToString %></f></c>
            End If


        ElseIf Type.GetTypeCode(oVal.GetType) = TypeCode.DateTime Then

            Dim dtTmp As DateTime = CType(oVal, DateTime)
            Dim dblDate As Double = dtTmp.ToOADate
            oVal = dblDate.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Return <c r=<%= GetColumnNameFromInt(colIndex + 1) & rowNum %> s=<%= mobjWB.DateNumFmtId %>><v><%= oVal %></v></c>

        Else
            Return <c r=<%= GetColumnNameFromInt(colIndex + 1) & rowNum %>><v><%= Convert.ToString(oVal, System.Globalization.CultureInfo.InvariantCulture) %></v></c>
        End If
    End Function


    ''' <summary>
    ''' Removes attributes literally named xmlns from all descendants; the root is not included.
    ''' Then it writes the cached document back to the part.
    ''' </summary>
    Friend Sub Save()

        For Each xel In SheetXDoc.Root.Descendants
            xel.Attributes("xmlns").Remove()
        Next

        ' FileMode.Create replaces the part's content, so shorter XML leaves no old bytes behind.
        Using objStrm As New IO.StreamWriter(mobjWB.OXMLDocument.WorkbookPart.GetPartById(mstrSheetRelID).GetStream(IO.FileMode.Create, IO.FileAccess.Write))
            SheetXDoc.Save(objStrm)
        End Using
    End Sub
End Class
