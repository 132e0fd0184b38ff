' Writes tabular data into an Excel range and supplies related rendering settings and objects.
' DataSetToExcel picks a write method: a recordset copy that is tried silently and then retried
' before a final call that lets errors through, a block write of an array with optional row
' insertion above the target, or a query table that runs SQL over an OLE DB connection.
' XLSheetRowLimit caches the first row limit it finds in module state for all later calls.
' GetExcelOpenXMLRenderer creates a renderer object at run time by name and either raises a named
' error or returns Nothing when that fails.
Imports Excel = Microsoft.Office.Interop.Excel

Module modIxsaNixRender
    '''--------------------------------------------------------------------------
    ''' This .MDL file handles the entity-side rendering of Data to Excel
    '''
    ''' Entity side data is referenced through the Sheet and Range objects.
    ''' The renderer may be configured to write the data to the Excel Application.
    '''--------------------------------------------------------------------------

    Public Enum eDataToExcelMethod
        eCopyRecordset = 1              'much faster
        eCopyArray = 2                  'much faster
        eQueryDef = 3                   'avoid - occassional problems!!
        eCopyCellByCell = 4             'avoid - too slow!!
        ''' <summary>
        ''' An alias holding the value 2, so the Select Case in DataSetToExcel handles it exactly
        ''' like eCopyArray.
        ''' </summary>
        eXDTEFromColA1 = eCopyArray
    End Enum

    ''' <summary>
    ''' A new config object is built on every call, so the setting is read afresh each time and
    ''' never cached here.
    ''' </summary>
    Public Function GetAbortIfNoData() As Boolean
        Dim C As New CXLentRenderConfig
        GetAbortIfNoData = C.AbortReportIfNoData
        C = Nothing
    End Function

    '''--------------------------------------------------------------------------
    ''' DataSetToExcel: Writes data from an OleDB compliant recordset to excel
    '''--------------------------------------------------------------------------
    Public Const DATA_OUTPUT_SHEET_INDEX = 1
    Public Const XL_ROW_LIMIT = 65536
    ''' <summary>
    ''' Zero means "not yet computed"; once set, it is never reset, so the first caller's sheet
    ''' decides the limit for the whole session.
    ''' </summary>
    Private mXLRowLimit As Integer   'holds the cached worksheet row limit.

    ''' <summary>
    ''' Runs up to NumberOfTimesToRetryOnFailure silent attempts and then one unprotected call so
    ''' the last error reaches the caller. With 20 from DataSetToExcel, a failing copy is tried 1 +
    ''' 20 + 1 = 22 times. With 0, the loop is skipped and only the unprotected call runs.
    ''' </summary>
    Private Sub DoASingleCopyFromRecordsetWithMultipleRetriesOnFailure(Data As Object, ByRef DestRange As Object, ByVal LimitRows As Integer, NumberOfTimesToRetryOnFailure As Int16)
        Dim TimesHasAlreadyBeenTried As Int16
        Dim Success As Boolean
        While (Not Success) And (TimesHasAlreadyBeenTried < NumberOfTimesToRetryOnFailure)
            If TryDoASingleCopyFromRecordset(Data, DestRange, LimitRows) Then
                Success = True
            Else
                TimesHasAlreadyBeenTried = TimesHasAlreadyBeenTried + 1
                ' Lets pending messages be processed before the next attempt.
                Application.DoEvents()
            End If
        End While

        If Not Success Then
            DoASingleCopyFromRecordset(Data, DestRange, LimitRows)
        End If

    End Sub

    ''' <summary>
    ''' Err.Clear stops an earlier error from making a good copy look failed, and Resume Next turns
    ''' any error into a False result.
    ''' </summary>
    Private Function TryDoASingleCopyFromRecordset(ByVal Data As Object, ByRef DestRange As Object, ByVal LimitRows As Integer) As Boolean
        Err.Clear()
        On Error Resume Next
        DoASingleCopyFromRecordset(Data, DestRange, LimitRows)
        TryDoASingleCopyFromRecordset = (Err.Number = 0)
    End Function

    ''' <summary>
    ''' -1 is the "copy every row" sentinel; any other value is passed as the maximum row count.
    ''' </summary>
    Private Sub DoASingleCopyFromRecordset(ByVal Data As Object, ByRef DestRange As Object, ByVal LimitRows As Integer)

        If LimitRows = -1 Then
            DestRange.CopyFromRecordset(Data)
        Else
            DestRange.CopyFromRecordset(Data, LimitRows)
        End If

    End Sub

    ''' <summary>
    ''' DestRange is ByRef because the insert branches replace it with the block's top-left cell,
    ''' and the caller sees that new range. SQL and ConnectionString are used only by eQueryDef.
    ''' eCopyCellByCell writes nothing.
    ''' </summary>
    Public Sub DataSetToExcel(ByVal Data As Object, _
                              ByRef DestRange As Object, _
                              ByVal Method As eDataToExcelMethod, _
                              Optional ByVal LimitRows As Integer = -1, _
                              Optional ByVal MirrorArrayFirst As Boolean = True, _
                              Optional ByVal InsertRows As Boolean = False, _
                              Optional ByVal InsertRowsBlock As Boolean = False, _
                              Optional ByVal SQL As String = "", _
                              Optional ByRef ConnectionString As String = "", _
                              Optional SelectRange As Boolean = False)

        Dim DataArray As Object
        Dim qtbl As Excel.QueryTable
        Dim prevCellRow As Integer
        Dim prevCellCol As Integer
        Dim iCol As Integer

        Select Case Method
            Case eDataToExcelMethod.eCopyRecordset

                If Not TryDoASingleCopyFromRecordset(Data, DestRange, LimitRows) Then
                    DoASingleCopyFromRecordsetWithMultipleRetriesOnFailure(Data, DestRange, LimitRows, 20)
                End If

            Case eDataToExcelMethod.eCopyArray
                '''-----------------------------------------------------------------
                '''__NOTES__
                '''-----------------------------------------------------------------
                '''   The TRANSPOSE method of data will not work with records that
                '''   are multiples that are retrieved duing a GetList for example!
                '''-----------------------------------------------------------------

                If (TypeOf Data Is ADODB.Recordset) Then
                    ' ADO GetRows puts fields in the first dimension and records in the second,
                    ' while the writes below treat dimension 1 as rows and dimension 2 as columns.
                    DataArray = Data.GetRows()
                Else
                    DataArray = Data
                End If

                ' Data that is not an array, such as Nothing, is skipped without writing anything
                ' or raising an error.
                If IsArray(DataArray) Then
                    If MirrorArrayFirst Then
                        DataArray = modCommonExtensionsIII.Array2DMirror(DataArray)
                    End If
                    If InsertRowsBlock Then
                        prevCellRow = DestRange.Rows.Row
                        prevCellCol = DestRange.Columns.Column
                        ' The block size comes from the array bounds: bounds 0..9 and 0..2 give 10
                        ' rows by 3 columns. Inserting the selected block shifts existing cells
                        ' down, leaving an empty area of exactly that size.
                        DestRange.Resize(UBound(DataArray, 1) - LBound(DataArray, 1) + 1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Select()
                        DestRange.Application.Selection.Insert(Excel.XlDirection.xlDown)
                        ' The target is rebuilt from the saved row and column so the write starts
                        ' at the original top-left cell.
                        DestRange = DestRange.Worksheet.Cells(prevCellRow, prevCellCol)
                        DestRange.Select()
                        DestRange.Resize(UBound(DataArray, 1) - LBound(DataArray, 1) + 1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Value = DataArray
                        If SelectRange Then
                            DestRange.Resize(UBound(DataArray, 1) - LBound(DataArray, 1) + 1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Select()
                        End If
                    ElseIf InsertRows Then
                        prevCellRow = DestRange.Rows.Row
                        prevCellCol = DestRange.Columns.Column
                        DestRange.Resize(1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Select()
                        ' Inserts one strip one row high per array row, counted over dimension 1
                        ' despite the name iCol. Each strip shifts cells down only in the columns
                        ' the data spans: 10 rows by 3 columns gives ten 1×3 inserts.
                        For iCol = LBound(DataArray, 1) To UBound(DataArray, 1)
                            DestRange.Resize(1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Insert(Excel.XlDirection.xlDown)
                        Next
                        ' As in the block branch, the saved position puts the target back at the
                        ' original top-left cell.
                        DestRange = DestRange.Worksheet.Cells(prevCellRow, prevCellCol)
                        DestRange.Select()
                        DestRange.Resize(UBound(DataArray, 1) - LBound(DataArray, 1) + 1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Value = DataArray
                        If SelectRange Then
                            DestRange.Resize(UBound(DataArray, 1) - LBound(DataArray, 1) + 1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Select()
                        End If
                    Else
                        ' Plain overwrite: cells under the block are replaced and nothing is
                        ' shifted.
                        DestRange.Resize(UBound(DataArray, 1) - LBound(DataArray, 1) + 1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Value = DataArray
                        If SelectRange Then
                            DestRange.Resize(UBound(DataArray, 1) - LBound(DataArray, 1) + 1, UBound(DataArray, 2) - LBound(DataArray, 2) + 1).Select()
                        End If
                    End If
                End If


                '-------------------------------------------------------------------
                '__NOTES__
                '-------------------------------------------------------------------
                'Open XML requires Qtables to be drawn and created one at a time
                '-------------------------------------------------------------------
            Case eDataToExcelMethod.eQueryDef
                '--- for testing purposes only - mad failures occur sometimes
                qtbl = DestRange.Worksheet.QueryTables.Add(Connection:="OLEDB;" & ConnectionString, Destination:=DestRange, SQL:=SQL)
                ' FieldNames False leaves out a header row. xlInsertDeleteCells shifts nearby
                ' cells to fit the result. MaintainConnection False closes the connection after
                ' use. Refresh runs the query now, so the sheet is filled before this returns.
                With qtbl
                    .SavePassword = False
                    .SaveData = True
                    .RefreshStyle = Excel.XlCellInsertionMode.xlInsertDeleteCells
                    .EnableEditing = False
                    .EnableRefresh = True
                    .FillAdjacentFormulas = True
                    .MaintainConnection = False
                    .FieldNames = False
                    .Refresh()
                End With
                '-------------------------------------------------------------------
                '__NOTES__
                '-------------------------------------------------------------------
                'Open XML requires copies to arrays to be tranposed and written to
                'sheets first so that column references may be picked up.
                '-------------------------------------------------------------------
            Case eDataToExcelMethod.eCopyCellByCell

        End Select

    End Sub

    '''--------------------------------------------------------------------------
    ''' The maximum number of rows allowed on a supported EXCEL worksheet
    '''
    ''' TheSheet may be either an EXCEL or lexington sheet.
    '''
    '''--------------------------------------------------------------------------
    Public Function XLSheetRowLimit(Optional ByRef TheSheet As Object = Nothing) As Integer
        ' Only the first call sets the value: a sheet passed later is ignored once the cache is
        ' filled.
        If mXLRowLimit = 0 Then
            If TheSheet Is Nothing Then
                mXLRowLimit = XL_ROW_LIMIT
            Else
                ' The given sheet's own row count replaces the 65536 constant.
                mXLRowLimit = TheSheet.Rows.count
            End If
        End If
        XLSheetRowLimit = mXLRowLimit
    End Function

    ''' <summary>
    ''' Returns Nothing when creation fails and RaiseErrorIfCant is False.
    ''' </summary>
    Public Function GetExcelOpenXMLRenderer(Optional ByVal RaiseErrorIfCant As Boolean = True) As Object
        On Error Resume Next
        Dim tempobject As Object
        Dim ErrorDescription As String
        Dim tempObj
        tempObj = CreateObject("MIMEBEX.ExcelOpenXML", "")
        If Err.Number <> 0 Then
            ' The description is saved first because On Error GoTo 0 clears Err.
            ErrorDescription = Err.Description
            On Error GoTo 0
            If RaiseErrorIfCant Then
                GLOB.AXLentAdmin.Errors("OPEN_XML_RENDERING_COMPONENT_PROBLEM").RaiseMe(New Object() {"Evdavia Open XML Rendering Components", ErrorDescription})
            End If
        Else
            ' When RaiseErrorIfCant is False, Resume Next stays on, so failures in the calls below
            ' are swallowed and the result may be Nothing.
            If RaiseErrorIfCant Then
                On Error GoTo 0
            End If
            ' Inside the IDE, the directly created object is returned as is.
            If RunningInIDE() Then
                GetExcelOpenXMLRenderer = tempObj
            Else
                ' Outside the IDE, the new instance is taken before the creating object is closed
                ' and released, so only the new instance goes to the caller.
                tempobject = tempObj.GetNewAppDomainInstance
                tempObj.Close()
                tempObj = Nothing
                GetExcelOpenXMLRenderer = tempobject
            End If
        End If
    End Function

End Module
