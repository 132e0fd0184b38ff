Option Strict Off
Option Explicit On

''' <summary>
''' Workbook helpers: sheets, names and ranges that may or may not exist, pivot table lists.
''' </summary>
Module modExcelExtensions

    Public Const xlSheetHidden As Integer = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden

    ''' <summary>
    ''' The names the core writes into every rendered book; they are cleared before being written again.
    ''' </summary>
    Private ReadOnly ImportantNames As String() = {"AUTO_CONN_CATALOG", "AUTO_CONN_PASSWORD", "AUTO_CONN_SERVER", "AUTO_CONN_USER", "BI_CORE_LOCATION",
        "BI_EXEC_CMD_ARGS", "BI_EXE_FULL_PATH", "BI_EXE_NAME", "BI_GEN_LIC", "BI_GEN_LIC_WS", "BI_LANG_CODE", "BI_LBI", "BI_PROFILE_PATH", "BI_REPOS_FILE",
        "BI_REPOS_PATH", "DBTYPE", "EVOCOMMON_CATALOG", "EVOCOMMON_PASSWORD", "EVOCOMMON_SERVER", "EVOCOMMON_USER", "EXE_SERVER_PATH", "INSTANCE_ID",
        "INSTANCE_NAME", "LOGON_PWD", "LOGON_USER", "REPORT_CODE", "REPORT_ID", "REPORT_MAINT_LEVEL", "REPORT_NAME", "REPOSCODE", "RUN_USER",
        "RUN_WORKSTATION", "SOLUTION_ID", "TENANT_CODE", "TXS_IN_WS_WAREHOUSE", "USER_ACCESS_LEVEL_ID", "VIP_COMPANY_NUMBER", "VIP_DATA_PATH",
        "WORKINGSET", "WORKINGSET_ETL", "WS_LANG_ID"}

    Public Function DoesSheetExist(ByRef TheBook As Object, ByVal SheetName As String, Optional ByVal Raiserror As Boolean = False) As Boolean
        For Each oSheet As Object In TheBook.Sheets
            If UCase(oSheet.Name) = UCase(SheetName) Then Return True
        Next
        If Raiserror Then GLOB.AXLentAdmin.Errors("SHEET_NOT_EXIST").RaiseMe(New Object() {SheetName})
        Return False
    End Function

    Public Function BindExistingSheet(ByRef TheBook As Object, ByVal SheetName As String) As Object
        Return TheBook.Sheets(SheetName)
    End Function

    Public Function DoesNameExist(ByVal Name As String, ByRef TheBook As Object, Optional ByVal ThrowError As Boolean = False) As Boolean
        For Each oName As Object In TheBook.Names
            If UCase(oName.Name) = UCase(Name) Then Return True
        Next
        If ThrowError Then GLOB.AXLentAdmin.Errors("NAME_NOT_EXIST").RaiseMe(New Object() {Name})
        Return False
    End Function

    Public Function DoesRangeExist(ByVal Name As String, ByRef TheSheet As Object, Optional ByVal ThrowError As Boolean = False) As Boolean
        Try
            Return TheSheet.Range(Name) IsNot Nothing
        Catch ex As Exception
            If ThrowError Then GLOB.AXLentAdmin.Errors("RANGE_NOT_EXIST").RaiseMe(New Object() {Name})
            Return False
        End Try
    End Function

    Public Sub DeleteAllImportantEvdaviaNamedRanges(ByRef TheBook As Object)
        For Each strName As String In ImportantNames
            If DoesNameExist(strName, TheBook) Then TheBook.Names(strName).Delete()
        Next
    End Sub

    ''' <summary>
    ''' The book's pivot tables as a (column, row) array: index, name, sheet name, the table.
    ''' </summary>
    Public Function GetPivotTableList(ByRef TheBook As Object) As Object
        Dim colTables As New List(Of Object)
        Dim colSheets As New List(Of String)
        For Each oSheet As Object In TheBook.Worksheets
            For Each oPivot As Object In oSheet.PivotTables
                colTables.Add(oPivot)
                colSheets.Add(oSheet.Name)
            Next
        Next
        If colTables.Count = 0 Then Return Nothing
        Dim vntList(3, colTables.Count - 1) As Object
        For i As Integer = 0 To colTables.Count - 1
            vntList(0, i) = i
            vntList(1, i) = colTables(i).Name
            vntList(2, i) = colSheets(i)
            vntList(3, i) = colTables(i)
        Next
        Return vntList
    End Function

    ''' <summary>
    ''' Drops the items the pivot table's fields no longer find in its source: the cache keeps no
    ''' missing items and is refreshed. ClearFiltered is set when a field had a filter cleared.
    ''' </summary>
    Public Sub CleanPivotItemsInTables(ByRef TheBook As Object, ByVal oPivot As Object, ByVal SheetName As String, ByRef ClearFiltered As Boolean, ByVal UI As Object)
        oPivot.PivotCache.MissingItemsLimit = 0
        For Each oField As Object In oPivot.PivotFields
            If oField.Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlPageField Then
                If oField.CurrentPage.Name <> "(All)" Then ClearFiltered = True
                oField.ClearAllFilters()
            End If
        Next
        oPivot.PivotCache.Refresh()
    End Sub

    ''' <summary>
    ''' Lets go of the Excel instance the factory holds, before its owning run is stopped.
    ''' </summary>
    Public Sub FreeExcelLock()
        If goIxsaNixFactory IsNot Nothing Then goIxsaNixFactory.ReleaseExcel()
    End Sub

End Module
