' Scans Excel worksheets for cells whose formulas begin with one of the add-in's current dynamic
' range formula names, then finds other formulas that reference ranges overlapping those dynamic
' ranges. Each hit is stored as a TrackedFormulaInfo in shared dictionaries, keyed by generated Id
' and by worksheet name. The public load methods run LoadDynamicRangeFormulas before
' LoadFormulasDependentOnDynamicRangeFormulas, because the second looks up each sheet's dynamic
' ranges and throws if that sheet was not loaded first. Every load clears the previous results, so
' the lookups only reflect the worksheets passed to the most recent load.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports ValmeVex.Data
Imports System.ComponentModel.Design

''' <summary>
''' Records a formula found at a cell, keeping its first-seen text and position beside current
''' values that callers may update. Current row, column and formula start equal to the original
''' ones.
''' </summary>
Class TrackedFormulaInfo
    ''' <summary>
    ''' Set once in the constructor from a new GUID, so each instance gets its own key even when two
    ''' instances describe the same cell.
    ''' </summary>
    Private _id As String
    Private _formulaName As String
    Private _originalFormula As String
    Private _currentFormula As String
    Private _originalRow, _currentRow As Integer
    Private _originalCol, _currentCol As Integer
    ''' <summary>
    ''' Dependent formulas store a DynamicRangeReferencedFormula here; dynamic range formulas leave
    ''' it empty.
    ''' </summary>
    Private _tag As Object

    Friend Sub New(ByVal formulaName As String, ByVal originalFormula As String, ByVal originalRow As Integer, ByVal originalColumn As Integer)
        _formulaName = formulaName
        _originalFormula = originalFormula
        _currentFormula = originalFormula
        _originalRow = originalRow
        _originalCol = originalColumn
        _currentRow = originalRow
        _currentCol = originalColumn
        _id = Guid.NewGuid.ToString
    End Sub

    Public ReadOnly Property Id As String
        Get
            Return _id
        End Get
    End Property

    Public Property OriginalRow() As Integer
        Get
            Return _originalRow
        End Get
        Set(ByVal value As Integer)
            _originalRow = value
        End Set
    End Property

    Public Property OriginalColumn() As Integer
        Get
            Return _originalCol
        End Get
        Set(ByVal value As Integer)
            _originalCol = value
        End Set
    End Property

    Public Property CurrentRow() As Integer
        Get
            Return _currentRow
        End Get
        Set(ByVal value As Integer)
            _currentRow = value
        End Set
    End Property

    Public Property CurrentColumn() As Integer
        Get
            Return _currentCol
        End Get
        Set(ByVal value As Integer)
            _currentCol = value
        End Set
    End Property

    Public ReadOnly Property FormulaName() As String
        Get
            Return _formulaName
        End Get
    End Property

    Public ReadOnly Property OriginalFormula() As String
        Get
            Return _originalFormula
        End Get
    End Property

    Public Property CurrentFormula() As String
        Get
            Return _currentFormula
        End Get
        Set(value As String)
            _currentFormula = value
        End Set
    End Property

    Public Property Tag As Object
        Get
            Return _tag
        End Get
        Set(value As Object)
            _tag = value
        End Set
    End Property
End Class

''' <summary>
''' This class has the logic to:
''' <para></para>
''' 1. Find in Excel worksheets all of the dynamic range formulas (e.g. BVA Account begin at Row etc.)
'''<para></para>
''' 2. Find other formulas that are dependent on these dynamic ranges.
'''</summary>
''' 
Class FormulaTracker
    ''' <summary>
    ''' Shared state filled by the load methods below; the ById and BySheet maps of each pair hold
    ''' the same instances.
    ''' </summary>
    Private Shared _dynamicRangeFormulasById As New Dictionary(Of String, TrackedFormulaInfo)
    Private Shared _dynamicRangeFormulasBySheet As New Dictionary(Of String, List(Of TrackedFormulaInfo))
    Private Shared _formulasDependentOnDynamicRangesById As New Dictionary(Of String, TrackedFormulaInfo)
    Private Shared _formulasDependentOnDynamicRangesBySheet As New Dictionary(Of String, List(Of TrackedFormulaInfo))

    ''' <summary>
    ''' Returns one entry per used-range cell whose formula text starts with "=" followed by
    ''' formulaName, with sheet row and column numbers. An empty formulaName matches any formula.
    ''' </summary>
    Private Shared Function GetWorksheetFormulasByName(ByVal TheSheet As Excel.Worksheet, ByVal formulaName As String) As List(Of TrackedFormulaInfo)
        ' UsedRange.Formula is indexed from 1 relative to the used range, so these offsets turn
        ' array indexes into sheet coordinates; for a used range starting at C5, offsets are 4 and
        ' 2, and element (1,1) maps to row 5, column 3.
        Dim RowOffset As Integer = TheSheet.UsedRange.Row - 1
        Dim ColumnOffset As Integer = TheSheet.UsedRange.Column - 1
        Dim colNum, RowNum As Integer ' Row and Col Num in the Spreadsheet

        Dim theFormulas As Object = TheSheet.UsedRange.Formula
        Dim persistentFormulaInfo = New List(Of TrackedFormulaInfo)()

        ' Examine whether a given cell (document coordinates) contains the specified formula
        ' Store the cell coordinates in the Excel cell coords not DocumentCoords (there's an offset between the two
        Dim ExpectedFirstPart As String = "=" + formulaName
        Dim FirstPart As String

        ' A single-cell used range yields a scalar, not an array, so it is wrapped into a 1x1
        ' array with lower bounds of 1 and the loop below works unchanged.
        If Not IsArray(theFormulas) Then
            Dim v As Object = theFormulas
            theFormulas = Array.CreateInstance(GetType(Object), {1, 1}, {1, 1})
            theFormulas(1, 1) = v
        End If
        If IsArray(theFormulas) Then
            For r As Integer = LBound(theFormulas, 1) To UBound(theFormulas, 1)
                For c As Integer = LBound(theFormulas, 2) To UBound(theFormulas, 2)
                    ' Non-string entries are skipped.
                    If theFormulas(r, c) IsNot Nothing AndAlso TypeOf (theFormulas(r, c)) Is String Then
                        FirstPart = theFormulas(r, c).ToString()
                        ' The leading "=" check keeps only formulas, and a length above 1 excludes
                        ' a bare "=". With an empty formulaName, the StartsWith test alone would
                        ' accept every string.
                        If FirstPart.Length > 1 AndAlso FirstPart.Chars(0) = "=" AndAlso FirstPart.StartsWith(ExpectedFirstPart) Then
                            colNum = c + ColumnOffset
                            RowNum = r + RowOffset
                            persistentFormulaInfo.Add(New TrackedFormulaInfo(formulaName, FirstPart, RowNum, colNum))
                        End If
                    End If
                Next c
            Next r
        End If
        Return persistentFormulaInfo
    End Function

    ''' <summary>
    ''' Rebuilds the dynamic range dictionaries from scratch for the given sheets, searching each
    ''' sheet once per current formula name.
    ''' </summary>
    Private Shared Sub LoadDynamicRangeFormulas(forWorksheets As List(Of Excel.Worksheet))
        _dynamicRangeFormulasById.Clear()
        _dynamicRangeFormulasBySheet.Clear()

        'Iterator List for ALX formula Usage In Excel
        For Each worksheet In forWorksheets

            ' Need to search for all current Excel Formula  in worksheets
            Dim worksheetFormulaInfo = New List(Of TrackedFormulaInfo)()
            ' The formula name list is fetched again for every worksheet.
            Dim formulaList As List(Of String) = ThisAddIn.GetCurrentRDANewAccountsFormulas
            For Each eachAlxFormula In formulaList
                'Looping through multiple results from a single Alx formula
                worksheetFormulaInfo.AddRange(FormulaTracker.GetWorksheetFormulasByName(worksheet, eachAlxFormula))
            Next

            ' Add this worksheet's info into the 2nd level dictionary keyed by workheet name

            _dynamicRangeFormulasBySheet.Add(worksheet.Name, worksheetFormulaInfo)

            ' Add the info instances into the dictionary keyed by formula id
            For Each dynaFormulaInfo As TrackedFormulaInfo In worksheetFormulaInfo
                ' Add throws on a duplicate key, which new GUID Ids avoid.
                _dynamicRangeFormulasById.Add(dynaFormulaInfo.Id, dynaFormulaInfo)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reads the dynamic range dictionaries, so LoadDynamicRangeFormulas must already have run for
    ''' the same worksheets.
    ''' </summary>
    Private Shared Sub LoadFormulasDependentOnDynamicRangeFormulas(forWorksheets As List(Of Excel.Worksheet))
        _formulasDependentOnDynamicRangesById.Clear()
        _formulasDependentOnDynamicRangesBySheet.Clear()

        Dim currentAlxFormulas As List(Of String) = ThisAddIn.GetCurrentRDANewAccountsFormulas

        ' For each worksheet...
        For Each worksheet In forWorksheets
            ' Find every formula in the worksheet.
            Dim worksheetFormulaInfo = New List(Of TrackedFormulaInfo)

            ' Get all formulas and filter them by the once that have contain an ALX formula and is not are dynamic range formula.
            Dim dependentFormulaCandidateInfos = GetWorksheetFormulasByName(worksheet, "").Where(Function(c) c.CurrentFormula <> String.Empty _
                AndAlso (Not currentAlxFormulas.Any(Function(t) c.CurrentFormula.Contains(t)))
            )

            ' Candidates are every formula on the sheet whose text contains none of the current
            ' dynamic range formula names.
            For Each formulaInfo In dependentFormulaCandidateInfos
                ' Fetches the live cell so its formula, row and column can be re-read and
                ' intersected below.
                Dim rangeInFormula As Excel.Range = CType(worksheet.Cells.Item(formulaInfo.CurrentRow, formulaInfo.CurrentColumn), Excel.Range)
                Dim rangeReferencesInFormula = FormulaTracker.ExtractParameters(rangeInFormula.Formula.ToString())
                '  For each range reference in the formula
                For Each rangeReferenceInFormula In rangeReferencesInFormula
                    ' Only parameters containing ":" are treated as range references.
                    If rangeReferenceInFormula.Contains(":") Then

                        Dim rangeReferenceAsRange As Excel.Range
                        ' Parameters that are not valid addresses make Range throw a COMException
                        ' and are skipped.
                        Try
                            rangeReferenceAsRange = worksheet.Range(rangeReferenceInFormula)
                        Catch ex As System.Runtime.InteropServices.COMException
                            Continue For
                        End Try

                        ' GetDynamicRangeFormulasByWorksheetName throws if this sheet was not
                        ' loaded by LoadDynamicRangeFormulas.
                        For Each dynamicRangeFormulaInfo In GetDynamicRangeFormulasByWorksheetName(worksheet.Name)
                            ' The first extracted parameter of a dynamic range formula is used as
                            ' its range, for example "A1:A5" from "=NAME(A1:A5,3)".
                            Dim dynamicRangeReferencesInDynamicFormula = FormulaTracker.ExtractParameters(dynamicRangeFormulaInfo.CurrentFormula)
                            ' ignore dynamic ranges which start at 0:0  or with an #REF! range reference
                            If dynamicRangeReferencesInDynamicFormula.First.Trim() = String.Empty _
                                Or dynamicRangeReferencesInDynamicFormula.First.ToUpperInvariant().Contains("#REF") Then
                                ' This Continue For leaves only the inner dynamic range loop, so
                                ' the other dynamic ranges are still checked.
                                Continue For
                            End If

                            ' Both range names are resolved on the same sheet, so
                            ' Application.Intersect compares ranges within one worksheet.
                            Dim dynamicRangeReferenceAsRange = worksheet.Range(dynamicRangeReferencesInDynamicFormula.First)

                            ' If the reference range intersects the dynamic range
                            If worksheet.Application.Intersect(rangeReferenceAsRange, dynamicRangeReferenceAsRange) IsNot Nothing _
                                    AndAlso worksheet.Application.Intersect(rangeInFormula, dynamicRangeReferenceAsRange) Is Nothing Then

                                ' then add the formula defintion to the list of formulas and note that its dependent on dynamicRangeFormulaInfo
                                worksheetFormulaInfo.Add(New TrackedFormulaInfo("", rangeInFormula.Formula, rangeInFormula.Row, rangeInFormula.Column) _
                                                         With {.Tag = New DynamicRangeReferencedFormula(rangeInFormula, FormulaTracker.ExtractParameters(rangeInFormula.Formula.ToString()))})
                            End If
                        Next
                    End If
                Next
            Next


            ' Add this worksheet's info into the 2nd level dictionary keyed by workheet name
            _formulasDependentOnDynamicRangesBySheet.Add(worksheet.Name, worksheetFormulaInfo)

            ' Add the info instances into the dictionary keyed by formula id
            For Each dependentFormulaInfo As TrackedFormulaInfo In worksheetFormulaInfo
                _formulasDependentOnDynamicRangesById.Add(dependentFormulaInfo.Id, dependentFormulaInfo)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Splits a formula into its arguments by turning parentheses into commas and dropping pieces
    ''' containing "="; "=SUM(A1:A5,B2)" gives "A1:A5", "B2" and a trailing empty string.
    ''' </summary>
    Friend Shared Function ExtractParameters(formula As String) As IList(Of String)
        Return formula.Replace("(", ",").Replace(")", ",").Split(","c).Where(Function(c) Not c.Contains("=")).ToList()
    End Function

    ''' <summary>
    ''' Resizes the referenced range to the dynamic range's row count. Every occurrence of the
    ''' original reference text in the formula is replaced with the text that
    ''' RangeReferencePreserver.PreserveAnchoring returns for the resized range.
    ''' </summary>
    Friend Shared Function AdjustFormulaReference(referencedRange As Excel.Range, dynamicRange As Excel.Range, formula As String, originalFormulaRangeReference As String) As String
        Dim adjustedRange As Range = AdjustRange(referencedRange, dynamicRange)
        Return formula.Replace(originalFormulaRangeReference, RangeReferencePreserver.PreserveAnchoring(originalFormulaRangeReference, adjustedRange))
    End Function

    ''' <summary>
    ''' Keeps the top-left cell and column count and takes the row count from the dynamic range,
    ''' minus offset; B2:C4 against a 10-row dynamic range becomes B2:C11.
    ''' </summary>
    Private Shared Function AdjustRange(referencedRange As Excel.Range, dynamicRange As Excel.Range, Optional offset As Integer = 0) As Excel.Range
        Dim toReturn As Excel.Range

        toReturn = referencedRange.Resize(dynamicRange.Rows.Count - offset, referencedRange.Columns.Count)

        Return toReturn
    End Function

    ''' <summary>
    ''' Collects every cell in rangeToSearch matching value, using Find and then FindNext.
    ''' </summary>
    Private Shared Function FindRanges(ByVal rangeToSearch As Excel.Range, ByVal value As String, ByVal whereToLook As Excel.XlFindLookIn) As IList(Of Excel.Range)
        Dim ranges As IList(Of Excel.Range) = New List(Of Excel.Range)()
        Dim firstAddress As String = String.Empty

        With rangeToSearch
            Dim foundRange As Excel.Range = .Find(value, , whereToLook, , , Excel.XlSearchDirection.xlNext)
            If Not foundRange Is Nothing Then
                firstAddress = foundRange.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1)

                ' FindNext wraps around to the start, so the loop stops once it returns to the
                ' first match's address.
                Do
                    ranges.Add(foundRange)
                    foundRange = .FindNext(foundRange)
                Loop While Not foundRange Is Nothing And foundRange.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1) <> firstAddress
            End If
        End With

        Return ranges
    End Function

    ''' <summary>
    ''' Loads both kinds of formulas for every worksheet in the add-in's current workbook, dynamic
    ''' ranges first.
    ''' </summary>
    Public Shared Sub LoadDynamicRangeFormulasAndTheirDependentFormulasForActiveWorkbook()
        FormulaTracker.LoadDynamicRangeFormulas(ThisAddIn.CurrentWorkbook.Worksheets.Cast(Of Object)().Select(Function(sheet) CType(sheet, Worksheet)).Select(Function(sheet) sheet).ToList())
        FormulaTracker.LoadFormulasDependentOnDynamicRangeFormulas(ThisAddIn.CurrentWorkbook.Worksheets.Cast(Of Object)().Select(Function(sheet) CType(sheet, Worksheet)).Select(Function(sheet) sheet).ToList())
    End Sub

    ''' <summary>
    ''' Loads only the active sheet; the clearing in each load drops any other sheets' entries from
    ''' earlier loads.
    ''' </summary>
    Public Shared Sub LoadDynamicRangeFormulasAndTheirDependentFormulasForActiveWorksheet()
        LoadDynamicRangeFormulas(New Worksheet() {CType(ThisAddIn.CurrentWorkbook.ActiveSheet, Worksheet)}.ToList())
        LoadFormulasDependentOnDynamicRangeFormulas(New Worksheet() {CType(ThisAddIn.CurrentWorkbook.ActiveSheet, Worksheet)}.ToList())
    End Sub

    ''' <summary>
    ''' Throws a plain Exception for a sheet name not covered by the last load, not an empty list.
    ''' </summary>
    Public Shared Function GetDynamicRangeFormulasByWorksheetName(worksheetName As String) As List(Of TrackedFormulaInfo)
        If Not _dynamicRangeFormulasBySheet.ContainsKey(worksheetName) Then
            Throw New Exception("No entry was found for worksheet " + worksheetName)
        End If
        Return _dynamicRangeFormulasBySheet(worksheetName)
    End Function

    ''' <summary>
    ''' Ids come from TrackedFormulaInfo.Id of entries made by the last load; earlier Ids are gone
    ''' after a reload.
    ''' </summary>
    Public Shared Function GetDynamicRangeFormulaById(id As String) As TrackedFormulaInfo
        If Not _dynamicRangeFormulasById.ContainsKey(id) Then
            Throw New Exception("No entry was found for id " + id)
        End If
        Return _dynamicRangeFormulasById(id)
    End Function

    ''' <summary>
    ''' Same lookup rule as GetDynamicRangeFormulasByWorksheetName, applied to the dependent
    ''' formulas.
    ''' </summary>
    Public Shared Function GetFormulasDependentOnDynamicRangeFormulasByWorksheetName(worksheetName As String) As List(Of TrackedFormulaInfo)
        If Not _formulasDependentOnDynamicRangesBySheet.ContainsKey(worksheetName) Then
            Throw New Exception("No entry was found for worksheet " + worksheetName)
        End If
        Return _formulasDependentOnDynamicRangesBySheet(worksheetName)
    End Function

    ''' <summary>
    ''' Throws for an unknown Id.
    ''' </summary>
    Public Shared Function GetFormulaDependentOnDynamicRangeFormulaById(id As String) As TrackedFormulaInfo
        If Not _formulasDependentOnDynamicRangesById.ContainsKey(id) Then
            Throw New Exception("No entry was found for id " + id)
        End If
        Return _formulasDependentOnDynamicRangesById(id)
    End Function
End Class
