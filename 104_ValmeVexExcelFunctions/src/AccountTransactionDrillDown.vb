Imports System.Data, System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports ValmeVex.Diagnostics

''' <summary>
''' Collects named string parameters for a drilldown. Derived classes supply Execute.
''' </summary>
Public MustInherit Class AccountTransactionDrillDownBase
    ' This class is an abstract class on which later classes can be built amd designed. General methods for dealing with drilldowns can
    ' be encapsulated here

#Region "Private Variables"

    Private mlstParams As List(Of TransactionDrillDownParameter)

#End Region

#Region "Constructor/Destructor"

    Protected Sub New()
        mlstParams = New List(Of TransactionDrillDownParameter)
    End Sub

#End Region

#Region "Public Methods"

    Public MustOverride Sub Execute()

    ''' <summary>
    ''' Duplicate names are not checked, and parameters keep the order they were added in.
    ''' </summary>
    Public Sub AddParameter(name As String, value As String)
        mlstParams.Add(New TransactionDrillDownParameter(name, value))
    End Sub

#End Region

#Region "Public Propertes"

    ''' <summary>
    ''' Returns the live list, so changes made by callers affect later calls to Execute.
    ''' </summary>
    Public ReadOnly Property Parameters As List(Of TransactionDrillDownParameter)
        Get
            Return mlstParams
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Runs a named drilldown report through SDKInfo and writes the resulting transactions to a new
''' worksheet as a table.
''' </summary>
Public Class AccountTransactionDrillDownViaIntelligence
    Inherits AccountTransactionDrillDownBase

#Region "Private Variables"

    Private _excelApp As Excel.Application
    Private _tenantCode As String
    Private _reportName As String
    Private _fallBackReportName As String


#End Region

#Region "Constructor/Destructor"

    ''' <summary>
    ''' The fall-back report name is handed to SDKInfo along with the main report name. It
    ''' defaults to an empty string.
    ''' </summary>
    Public Sub New(ByVal excelApp As Excel.Application, tenantCode As String, reportName As String, Optional fallBackReportName As String = "")
        MyBase.New
        _excelApp = excelApp
        _tenantCode = tenantCode
        _reportName = reportName
        _fallBackReportName = fallBackReportName
    End Sub

#End Region

#Region "Private Methods"

    Private Function GetSDKPath() As String
        Dim path As String

        ' The workbook name's value has the form ="text". Dropping the first two characters
        ' and the last one leaves the text, so ="abc" becomes abc.
        path = _excelApp.ActiveWorkbook.Names.Item("ENG_BI_CORE_LOCATION").Value

        ' Process this into a string

        ' Get rid of leading = sign
        path = Mid(path, 3)

        ' Get rid of trailing ".........
        path = Mid(path, 1, Len(path) - 1)

        Return path
    End Function

    ''' <summary>
    ''' Returns -1 when the workbook name is missing or its value is not an integer. For
    ''' example, ="2" gives 2.
    ''' </summary>
    Private Function GetDBType() As Integer
        Dim sDBTypeName As String = "SV_DBTYPE"
        Dim ret As Integer

        ' We know the database type if the "SV_DBTYPE" Workbook name exists
        If ExcelUtilities.DoesNameExistInWorkbook(sDBTypeName, _excelApp.ActiveWorkbook) Then
            ' We read the database type from the "SV_DBTYPE" Workbook Name
            Dim thePath As String
            Dim tempDBType As Integer = -1

            thePath = _excelApp.ActiveWorkbook.Names.Item("SV_DBTYPE").Value

            ' Process this into a string

            ' Get rid of leading = sign
            thePath = Mid(thePath, 3)

            ' Get rid of trailing ".........
            thePath = Mid(thePath, 1, Len(thePath) - 1)

            If Integer.TryParse(thePath, tempDBType) Then ret = tempDBType Else ret = -1
        Else
            ret = -1
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Tries the prefix, then prefix(1), prefix(2) and so on, and returns the first name no
    ''' sheet in the active workbook already uses.
    ''' </summary>
    Private Function GetDrillSheetName() As String
        ' Get the name of a Worksheet that does not exist 
        Dim retNumber As Integer = 0
        Dim mvarStrName As String = StringResourceTable.GetStringByResourceID("LABEL_TRANSACTION_DRILLDOWN_SHEET_PREFIX")
        Dim mvarSheetExists As Boolean = False

        Do While Not mvarSheetExists
            mvarSheetExists = True

            Dim mvarWorksheetTest As Object
            For Each mvarWorksheetTest In _excelApp.ActiveWorkbook.Worksheets

                If mvarWorksheetTest.Name = mvarStrName &
                    If(retNumber = 0, "", "(" & retNumber & ")") Then
                    ' We need to increment and go again ...
                    mvarSheetExists = False
                    Exit For
                End If

            Next ' mvarWorksheet

            ' A match restarts the scan over all sheets with the next number.
            If mvarSheetExists = False Then retNumber += 1

        Loop ' mvarSheetExists = False     

        Return mvarStrName & If(retNumber = 0, "", "(" & retNumber & ")")
    End Function

    Private Function GetSafeRecordCount(ByVal adoRs As ADODB.Recordset) As Integer
        Dim ret As Integer = 0

        Try
            ' Only an exception triggers the counting fallback. Any value RecordCount returns
            ' is used as it is.
            ret = adoRs.RecordCount
        Catch ex As Exception
            ' If the RecordCount is not available, try enumerating the records
            adoRs.MoveFirst()
            ' Counting walks the cursor to the end, so it is moved back to the first record
            ' afterwards for the copy.
            While Not adoRs.EOF
                adoRs.MoveNext()
                ret += 1
            End While
            adoRs.MoveFirst()
        End Try

        Return ret
    End Function

#Region "Public Methods"

    Public Overrides Sub Execute()

        '***************************************************************************************************************
        ' Note that the code here is actually set up to execute various drilldowns. (Currently only one drilldown is implemented and the design gives you an
        ' idea of what is possible/how to write your own drilldown.)
        ' Add in other drilldowns at the location marked -> ****** HOOK BACK TO OTHER DRILLDOWNS
        '***************************************************************************************************************

        Dim mvarSDKInfo As SDKInfo
        Dim mvarRS As ADODB.Recordset
        Dim mvarTransactionCount As Integer
        Dim oldDisplayAlert As Boolean

        ' Ensure seamless Excel interaction with Devleoper creation
        oldDisplayAlert = _excelApp.DisplayAlerts
        ' Alerts are off while the sheet is added and named, and the Finally block restores
        ' the previous setting.
        _excelApp.DisplayAlerts = False
        Const displayDebug As Boolean = False
        Try

            Dim fieldNumForDateCols As List(Of Integer)
            Dim fieldNumForTimeColumns As List(Of Integer)

            '*************************************************************************************************************
            ' We have a valid DB (well, lets first assume DB Type 1 or 2 !!)
            ' So lets branch to that DB's Routine to do a drilldown
            '*************************************************************************************************************

            mvarSDKInfo = New SDKInfo(GetSDKPath, GetDBType, _excelApp.ActiveWorkbook)

            ' Sage 50 Sales Transaction Drilldown - uses EFFA
            If displayDebug Then
                MsgBox("GetDrillDownDataFromDrillDownReport: " + _tenantCode + ", " + _reportName)
            End If

            mvarRS = mvarSDKInfo.GetDrillDownDataFromDrillDownReport(_tenantCode, _reportName, _fallBackReportName, Me.Parameters, displayDebug)
            ' Zero or a negative count is treated as no data and ends the drilldown with an
            ' error.
            mvarTransactionCount = GetSafeRecordCount(mvarRS)

            If mvarTransactionCount <= 0 Then
                Throw New DrillDownException(StringResourceTable.GetStringByResourceID("ERR_DRILL_TRANSACTION_DRILLDOWN_NODATA"))
            End If

            '-> ****** HOOK BACK TO OTHER DRILLDOWNS

            '******************************************************************************
            ' Lets try writing the data back to a sheet.
            ' Add the headings
            '******************************************************************************

            Dim mvarWorkSheet As Excel.Worksheet
            Dim i As Integer

            fieldNumForDateCols = New List(Of Integer)
            fieldNumForTimeColumns = New List(Of Integer)

            ' The new sheet is inserted after the currently active sheet and then activated.
            mvarWorkSheet = _excelApp.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, _excelApp.ActiveWorkbook.ActiveSheet, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            mvarWorkSheet.Select()
            mvarWorkSheet.Activate()
            mvarWorkSheet.Name = GetDrillSheetName()

            ' First, lets create the report header
            For i = 0 To mvarRS.Fields.Count - 1
                ' Field indexes are 0-based and Excel columns are 1-based. Row 1 holds the
                ' headings, and the data starts in row 2.
                mvarWorkSheet.Cells(1, i + 1).Value = mvarRS.Fields(i).Name
                If mvarRS.Fields(i).Type = ADODB.DataTypeEnum.adDate _
                    OrElse mvarRS.Fields(i).Type = ADODB.DataTypeEnum.adDBDate _
                    OrElse mvarRS.Fields(i).Type = ADODB.DataTypeEnum.adDBTimeStamp Then
                    ' Date columns are formatted before the data is pasted, so the pasted
                    ' values show as dates.
                    fieldNumForDateCols.Add(i + 1)
                ElseIf mvarRS.Fields(i).Type = ADODB.DataTypeEnum.adDBTime Then
                    fieldNumForTimeColumns.Add(i + 1)
                End If
            Next

            'setting format for date fields
            For Each colNO As Integer In fieldNumForDateCols
                mvarWorkSheet.Columns(colNO).NumberFormat = "m/d/yyyy"
            Next

            'setting format for time fields
            For Each selectedbycolNO As Integer In fieldNumForTimeColumns
                mvarWorkSheet.Columns(selectedbycolNO).NumberFormat = "hh:mm:ss"
            Next

            ' If CopyFromRecordset fails, the array method writes the same rows starting from
            ' the same cell.
            Try
                'Paste data direct from recordset into the Excel Worksheet
                mvarWorkSheet.Cells(2, 1).CopyFromRecordSet(mvarRS)
            Catch ex As Exception
                ' Sage 50 Database Deleted subsequent to report run?

                ' Lets write the recordset back to the sheet the old way
                ' The failed paste may have moved the cursor, so start again from the first record
                mvarRS.MoveFirst()
                CopyRecordsetToExcelUsingArrayMethod(mvarRS, mvarTransactionCount, mvarWorkSheet.Cells(2, 1))
            End Try

            ' We should "Convert" it to a table
            mvarWorkSheet.ListObjects.Add(Excel.XlListObjectSourceType.xlSrcRange, mvarWorkSheet.Range(mvarWorkSheet.Cells(1, 1), _
                                          mvarWorkSheet.Cells(mvarWorkSheet.UsedRange.Rows.Count, mvarWorkSheet.UsedRange.Columns.Count)), _
                                                , Excel.XlYesNoGuess.xlYes, System.Reflection.Missing.Value)

        Catch excep As Exception
            ' Every failure reaches the caller as a DrillDownException carrying the original
            ' message.
            Throw New DrillDownException(excep.Message, excep.InnerException)
        Finally
            _excelApp.DisplayAlerts = oldDisplayAlert
            ' Release handles to Objects
            If mvarRS IsNot Nothing Then
                ' The recordset and SDKInfo are released even when the drilldown fails.
                Marshal.ReleaseComObject(mvarRS)
                mvarRS = Nothing
            End If

            If Not mvarSDKInfo Is Nothing Then
                mvarSDKInfo.Dispose()
                mvarSDKInfo = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one blank row per record above the destination, shifting cells down, and then
    ''' writes all the values in a single assignment.
    ''' </summary>
    Public Sub CopyRecordsetToExcelUsingArrayMethod(ByVal Data As ADODB.Recordset, ByVal recordCount As Integer, ByRef DestRange As Object)
        Dim RowPointer As Integer
        Dim ColPointer As Integer

        ' An empty recordset, where both BOF and EOF are true, writes nothing.
        If Data.EOF = False AndAlso Data.BOF = False Then
            Dim DataArray As Object = GetRecordsetArray(Data, recordCount)
            If DataArray IsNot Nothing Then
                If IsArray(DataArray) Then
                    'Assign values into the Worksheet
                    ' Note the next step may go faster by recording recordset size and just using the array size for the number of rows.
                    RowPointer = DestRange.Rows.Row
                    ColPointer = DestRange.Columns.Column
                    DestRange.Resize(1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Select()

                    For i As Integer = LBound(DataArray, 1) To UBound(DataArray, 1)
                        DestRange.Resize(1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Insert(Excel.XlDirection.xlDown)

                    Next

                    ' DestRange is ByRef, so this reassignment also replaces the caller's
                    ' range with the top-left cell.
                    DestRange = DestRange.Worksheet.Cells(RowPointer, ColPointer)
                    DestRange.Select()

                    ' The array bounds are 1-based, so the size is UBound. A 10 x 4 array
                    ' fills a 10-row, 4-column block.
                    DestRange.Resize(UBound(DataArray, 1) - LBound(DataArray, 1) + 1,
                     UBound(DataArray, 2) - LBound(DataArray, 2) + 1).value = DataArray

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads from the current cursor position to EOF. recordCount must be at least the number
    ''' of records remaining.
    ''' </summary>
    Public Function GetRecordsetArray(ByVal Data As ADODB.Recordset, ByVal recordCount As Integer) As Object
        Dim i, j As Integer
        Dim resultArray As Object = Nothing
        Dim ColumnCount As Integer

        'Get column count in recordset
        ColumnCount = Data.Fields.Count

        ' Lower bounds of 1 on both dimensions give the row-by-column layout that Range.Value
        ' takes. Rows that are never read stay Nothing.
        resultArray = Array.CreateInstance(GetType(Object), New Integer() {recordCount, Data.Fields.Count}, New Integer() {1, 1})

        i = 1

        Do While Data.EOF = False
            For j = 0 To ColumnCount - 1
                Try
                    'Array:  i = row index, j = column index
                    'Above parameters:  i = row, j = column
                    resultArray(i, j + 1) = Data.Fields.Item(j).Value()
                Catch ex As Exception
                    'Array:  i = row index, j = column index
                    'Above parameters:  i = row, j = column
                    resultArray(i, j + 1) = "#ERROR: COULD NOT READ VALUE"
                End Try
            Next j
            i = i + 1
            Data.MoveNext()
        Loop

        Return resultArray
    End Function

#End Region

#End Region


End Class
