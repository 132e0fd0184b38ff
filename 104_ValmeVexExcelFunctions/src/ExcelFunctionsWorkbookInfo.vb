' Decides whether a late-bound Excel workbook can be used by the Excel functions, and derives
' storage paths from the workbook's BI metadata. The validity check runs three tests in order:
' whether the workbook is a BI workbook, whether every data model table has a matching worksheet
' with its columns, and whether the report designer is licensed for the workbook. A worksheet
' counts as a data source either when it holds a "RawData" name, in which case each column must be
' a name on that sheet, or when it holds exactly one Excel table, in which case each column must
' be one of that table's headings. Only the two-argument constructor supplies the data model, so
' the sheet-data checks need an instance built that way. The reporting-tree and publishing paths,
' and the reporting-trees flag, are rebuilt from a fresh BIWorkbookInfo on every read.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports XL = Microsoft.Office.Interop.Excel

''' <summary>
''' Class for processing additional information which might be needed for processing Excel functions
''' </summary>
Friend Class ExcelFunctionsWorkbookInfo
    'These properties relate to functionality processed by and through Excel Functions.  If properties need to be added that
    'deal with functionality that would be processed through or used by the Configuration Utility, then we need to make a new
    '"WorkbookInfo" class

    '    'Properties
    ' 1. IsValidForExcelFunctions - f(x)


    Dim mobjWB As Object
    ''' <summary>
    ''' Set only by the two-argument constructor; GetDataModelTablesWithNoSheetData enumerates its
    ''' tables without a null check, so an instance from the one-argument constructor leaves this
    ''' Nothing.
    ''' </summary>
    Dim mobjDataModel As IMDBDataModelConfiguration

    Public Sub New(ByVal workbook As Object)
        mobjWB = workbook
    End Sub

    Public Sub New(ByVal workbook As Object, dataModel As IMDBDataModelConfiguration)
        mobjWB = workbook
        mobjDataModel = dataModel
    End Sub

    Public ReadOnly Property IsValidForExcelFunctions() As Boolean
        Get
            Return IsValid()
        End Get
    End Property

    ''' <summary>
    ''' AndAlso short-circuits, so the worksheet scan runs only for BI workbooks, and the license
    ''' check runs only when every table has sheet data.
    ''' </summary>
    Private Function IsValid() As Boolean
        Dim wbinfo As New BIWorkbookInfo(mobjWB)
        Return wbinfo.IsBIWorkbook AndAlso HasSheetDataForAllDataModelTables() AndAlso HasReportDesignerLicense()
    End Function

    Public Enum WorkbookLoadMode
        Automatic = 1
        Manual = 2
    End Enum

    Public ReadOnly Property LoadMode As WorkbookLoadMode
        Get
            ' Automatic is never returned here, whatever the workbook holds.
            Return WorkbookLoadMode.Manual  'Should now always be manual.  WS#210315
        End Get
    End Property


    Public Function HasReportDesignerLicense() As Boolean
        Return ReportDesignerLicenseChecker.IsReportLicensedForWorkbook(mobjWB)
    End Function

    Public Function HasLayoutGeneratorConfig() As Boolean
        'Returns true if the workbook has a column set defined in the workbook
        Return Evdavia.XLBI.ColumnSet.ExistsInWorkbook(mobjWB)
    End Function


    ''' <summary>
    ''' Returns true if the workbook's file format is compatible with the layout generator
    ''' </summary>
    Public Function IsFormatCompatibleForLayoutGenerator() As Boolean
        ' FileFormat is read late-bound and compared with six Open XML and binary XlFileFormat
        ' values; any other value leaves bolOK False.
        Dim myFormat As Integer = CType(mobjWB.FileFormat, Integer)
        Dim bolOK As Boolean

        bolOK = False

        If myFormat = XL.XlFileFormat.xlOpenXMLAddIn Then
            'Open XML add-in (xlam)
            bolOK = True
        End If

        If myFormat = XL.XlFileFormat.xlOpenXMLTemplate Then
            'Open XML template (xltx)
            bolOK = True
        End If

        If myFormat = XL.XlFileFormat.xlOpenXMLTemplateMacroEnabled Then
            'Open XML macro-enabled template (xltm)
            bolOK = True
        End If

        If myFormat = XL.XlFileFormat.xlOpenXMLWorkbook Then
            'Open XML workbook (xlsx)
            bolOK = True
        End If
        If myFormat = XL.XlFileFormat.xlOpenXMLWorkbookMacroEnabled Then
            'Open XML macro-enabled workbook (xlsm)
            bolOK = True
        End If

        If myFormat = XL.XlFileFormat.xlExcel12 Then
            'Excel binary workbook (xlsb)
            bolOK = True
        End If

        Return bolOK

    End Function

    ''' <summary>
    ''' True only when both lists from GetDataModelTablesWithNoSheetData are empty. The pair built
    ''' on the line above is discarded when it is reassigned.
    ''' </summary>
    Public Function HasSheetDataForAllDataModelTables() As Boolean
        Dim tblsWithNoData As KeyValuePair(Of List(Of ConfigDimensionTable), List(Of ConfigMeasureTable))
        tblsWithNoData = New KeyValuePair(Of List(Of ConfigDimensionTable), List(Of ConfigMeasureTable))

        tblsWithNoData = GetDataModelTablesWithNoSheetData()

        Return (tblsWithNoData.Key.Count = 0 And tblsWithNoData.Value.Count = 0)
    End Function

    ''' <summary>
    ''' No return type is declared, so the Boolean comes back as Object. A sheet is treated as raw
    ''' data when it holds a name "RawData", and its columns are then looked up as names on the
    ''' sheet.
    ''' </summary>
    Friend Shared Function IsSheetRawDataSheet(ByVal sheet As Object)

        If ExcelUtilities.DoesNameExistInSheet("RawData", sheet) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Exactly one ListObject is required; a sheet with none, or with two or more, does not count
    ''' as a table data sheet.
    ''' </summary>
    Friend Shared Function IsSheetTableDataSheet(ByVal sheet As Object)

        If Not sheet.ListObjects Is Nothing AndAlso sheet.ListObjects.Count = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Excel collections are 1-based, so ListObjects(1) is the sheet's single table. The same
    ''' exactly-one rule as IsSheetTableDataSheet applies, and any other count returns Nothing.
    ''' </summary>
    Friend Shared Function GetSheetDataTable(ByVal sheet As Object)
        If Not sheet.ListObjects Is Nothing AndAlso sheet.ListObjects.Count = 1 Then
            Return sheet.ListObjects(1)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetCrossTab(ByVal tbl As ConfigMeasureTable, ByVal crosstabName As String) As ConfigCrossTab
        For Each EachCT As ConfigCrossTab In tbl.DataSourceCrossTabs
            ' Names are compared upper-cased, so "Budget" matches "BUDGET". A Nothing or empty
            ' name on either side never matches, and the first match in DataSourceCrossTabs wins.
            If Not String.IsNullOrEmpty(EachCT.Name) AndAlso Not String.IsNullOrEmpty(crosstabName) AndAlso EachCT.Name.ToUpper().Equals(crosstabName.ToUpper()) Then
                Return EachCT
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The Key list collects dimension tables and the Value list collects measure tables whose
    ''' sheet data is missing or incomplete. A table with no DataSourceName is never reported.
    ''' Otherwise the first worksheet whose name equals the data source name, ignoring case, decides
    ''' the result, and later sheets are not examined.
    ''' </summary>
    Public Function GetDataModelTablesWithNoSheetData() As KeyValuePair(Of List(Of ConfigDimensionTable), List(Of ConfigMeasureTable))
        Dim pReturn As KeyValuePair(Of List(Of ConfigDimensionTable), List(Of ConfigMeasureTable))

        pReturn = New KeyValuePair(Of List(Of ConfigDimensionTable), List(Of ConfigMeasureTable))(New List(Of ConfigDimensionTable), New List(Of ConfigMeasureTable))

        For Each tbl As ConfigDimensionTable In mobjDataModel.DimensionTables
            Dim tableHasData As Boolean = True
            Dim isRawDataSheet As Boolean = False
            Dim isTableSheet As Boolean = False

            If Not String.IsNullOrEmpty(tbl.DataSourceName) Then

                ' A named source counts as missing until a worksheet with the same name is found.
                tableHasData = False

                For Each sheet As XL.Worksheet In mobjWB.Worksheets
                    If sheet.Name.ToUpper = tbl.DataSourceName.ToUpper Then
                        'sheet name matches table name, 
                        tableHasData = True
                        isRawDataSheet = IsSheetRawDataSheet(sheet)
                        isTableSheet = IsSheetTableDataSheet(sheet)

                        ' A matching sheet that is neither a raw-data sheet nor a single-table
                        ' sheet fails the table at once.
                        If isRawDataSheet OrElse isTableSheet Then
                            For Each field In tbl.DimensionColumns
                                ' A column with no data source column fails the table, and the
                                ' remaining columns are skipped.
                                If field.DataSourceColumn Is Nothing Then
                                    tableHasData = False
                                    Exit For
                                End If
                                ' A sheet that has the "RawData" name and also exactly one table
                                ' is checked by names, not by table headings.
                                If isRawDataSheet Then
                                    If Not ExcelUtilities.DoesNameExistInSheet(field.DataSourceColumn, sheet) Then
                                        tableHasData = False
                                        Exit For
                                    End If
                                ElseIf isTableSheet Then
                                    Dim sheetTable As Object = GetSheetDataTable(sheet)
                                    If Not sheetTable Is Nothing Then
                                        If Not ExcelUtilities.DoesColumnHeadingExistInExcelTable(field.DataSourceColumn, sheetTable) Then
                                            tableHasData = False
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                            ' This stops the worksheet loop after the first name match, whether or
                            ' not its columns passed.
                            Exit For
                        Else
                            tableHasData = False
                            Exit For
                        End If

                    End If
                Next
            End If

            If Not tableHasData Then
                pReturn.Key.Add(tbl)
            End If
        Next

        ' Measure tables follow the same sheet-matching rules. Their dimension columns, measure
        ' columns and crosstab columns must all be present.
        For Each tbl As ConfigMeasureTable In mobjDataModel.MeasureTables
            Dim tableHasData As Boolean = True
            Dim isRawDataSheet As Boolean = False
            Dim isTableSheet As Boolean = False

            If Not String.IsNullOrEmpty(tbl.DataSourceName) Then

                tableHasData = False

                For Each sheet As XL.Worksheet In mobjWB.Worksheets

                    If sheet.Name.ToUpper = tbl.DataSourceName.ToUpper Then
                        'sheet name matches table name, 
                        tableHasData = True
                        isRawDataSheet = IsSheetRawDataSheet(sheet)
                        isTableSheet = IsSheetTableDataSheet(sheet)

                        If isRawDataSheet OrElse isTableSheet Then
                            For Each field As ConfigDimensionColumn In tbl.DimensionColumns
                                ' Columns flagged as crosstab pivots are skipped here; the
                                ' crosstab's own source columns are gathered into fieldList below.
                                If field.IsCrossTabPivot = False Then
                                    If field.DataSourceColumn Is Nothing Then
                                        tableHasData = False
                                        Exit For
                                    End If
                                    If isRawDataSheet Then
                                        If Not ExcelUtilities.DoesNameExistInSheet(field.DataSourceColumn, sheet) Then
                                            tableHasData = False
                                            Exit For
                                        End If
                                    ElseIf isTableSheet Then
                                        Dim sheetTable As Object = GetSheetDataTable(sheet)
                                        If Not sheetTable Is Nothing Then
                                            If Not ExcelUtilities.DoesColumnHeadingExistInExcelTable(field.DataSourceColumn, sheetTable) Then
                                                tableHasData = False
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' Names from measure columns and from referenced crosstabs are
                            ' collected first, then checked against the sheet in one pass. The
                            ' checks below only ever set tableHasData to False, so an earlier
                            ' failure of a dimension column is never undone.
                            Dim fieldList As New List(Of String)

                            For Each field As ConfigMeasureColumn In tbl.MeasureColumns
                                If Not field.DataSourceColumn Is Nothing Then
                                    fieldList.Add(field.DataSourceColumn)
                                End If
                            Next

                            For Each field As ConfigMeasureColumn In tbl.MeasureColumns
                                ' A measure column that names a crosstab not found on the table
                                ' fails the table. For a crosstab that is found, every non-empty
                                ' source column is added to the list.
                                If Not field.CrossTabName Is Nothing Then
                                    Dim crosstab As ConfigCrossTab = Nothing
                                    crosstab = GetCrossTab(tbl, field.CrossTabName)
                                    If IsNothing(crosstab) Then
                                        tableHasData = False
                                        Exit For
                                    Else
                                        For Each crosstablecolumn As ConfigCrossTabColumn In crosstab.Columns
                                            If Not String.IsNullOrEmpty(crosstablecolumn.DataSourceColumn) Then
                                                fieldList.Add(crosstablecolumn.DataSourceColumn)
                                            End If
                                        Next

                                    End If
                                End If
                            Next

                            ' A name that appears twice in fieldList is simply checked twice.
                            For Each fieldname In fieldList
                                If isRawDataSheet Then
                                    If Not ExcelUtilities.DoesNameExistInSheet(fieldname, sheet) Then
                                        tableHasData = False
                                        Exit For
                                    End If

                                ElseIf isTableSheet Then
                                    Dim sheetTable As Object = GetSheetDataTable(sheet)
                                    If Not sheetTable Is Nothing Then
                                        If Not ExcelUtilities.DoesColumnHeadingExistInExcelTable(fieldname, sheetTable) Then
                                            tableHasData = False
                                            Exit For
                                        End If
                                    End If

                                End If
                            Next
                            Exit For
                        Else
                            ' This is reached when the matching sheet has neither a "RawData" name
                            ' nor exactly one table.
                            tableHasData = False
                            Exit For
                        End If

                    End If
                Next
            End If

            If Not tableHasData Then
                pReturn.Value.Add(tbl)
            End If
        Next

        Return pReturn

    End Function

    ''' <summary>
    ''' Returns -1 when the SV_DBTYPE name is absent or its trimmed text is not an integer.
    ''' </summary>
    Private Function GetDBType() As Integer
        If ExcelUtilities.DoesNameExistInWorkbook("SV_DBTYPE", mobjWB) Then
            Dim lReturn As Integer = -1
            ' The name's Value is its formula text. The code drops the first two characters and
            ' the last one, so a Value of ="5" becomes 5.
            Dim dbType As String = mobjWB.Names.Item("SV_DBTYPE").Value
            dbType = Mid(dbType, 3)
            dbType = Mid(dbType, 1, Len(dbType) - 1)
            If Integer.TryParse(dbType, lReturn) Then
                Return lReturn
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

    Public Enum ReportingTreeStorage
        FilePath = 1
        Workbook = 2
    End Enum

    Public ReadOnly Property ReportingTreeStorageMode As ReportingTreeStorage
        Get
            ' Workbook storage is chosen whenever ReportingTreesPath is empty, which happens when
            ' BIWorkbookInfo reports no metadata path.
            If String.IsNullOrEmpty(ReportingTreesPath) Then
                Return ReportingTreeStorage.Workbook
            Else
                Return ReportingTreeStorage.FilePath
            End If
        End Get
    End Property


    ''' <summary>
    ''' The result is the metadata path followed by ReportTrees. For pre-BI-core Raltaza workbooks
    ''' with dbType 5 or 19, an SQL or PVS folder is placed in between. An empty metadata path is
    ''' returned as is.
    ''' </summary>
    Public ReadOnly Property ReportingTreesPath() As String
        Get
            Dim wbInfo As New BIWorkbookInfo(mobjWB)
            ' dbType is read on every access, even when the workbook is not a pre-BI-core workbook
            ' and the value goes unused.
            Dim dbType As Integer = GetDBType()
            Dim pReturn As String = wbInfo.MetaDataPath

            If Not String.IsNullOrEmpty(pReturn) Then
                pReturn = IOUtilities.WrapPath(pReturn)
                ' With a metadata path M and a pre-BI-core workbook with dbType 5, the result is
                ' WrapPath(WrapPath(WrapPath(M) & "SQL")) & "ReportTrees"; dbType 19 uses "PVS" in
                ' place of "SQL".
                If modPreBICoreRaltaza.IsPreBICoreRaltaza(mobjWB) Then

                    ' Any other dbType, including -1 when SV_DBTYPE is missing or unparsable, adds
                    ' no middle folder.
                    If dbType = 5 _
                        OrElse dbType = 19 Then
                        If dbType = 5 Then
                            pReturn = IOUtilities.WrapPath(pReturn) & "SQL"
                        End If
                        If dbType = 19 Then
                            pReturn = IOUtilities.WrapPath(pReturn) & "PVS"
                        End If
                        pReturn = IOUtilities.WrapPath(pReturn)
                    End If
                End If
                pReturn = IOUtilities.WrapPath(pReturn) & "ReportTrees"
            End If
            Return pReturn
        End Get
    End Property

    Public ReadOnly Property PublishingDirectivesPath() As String
        Get
            Dim wbInfo As New BIWorkbookInfo(mobjWB)
            Dim strMetaPath As String
            ' Unlike ReportingTreesPath, this appends "Distribution" without first checking
            ' whether the metadata path is empty.
            strMetaPath = IOUtilities.WrapPath(wbInfo.MetaDataPath) & "Distribution"
            Return strMetaPath
        End Get
    End Property

    Public ReadOnly Property ReportingTreesEnabled() As Boolean
        Get
            Dim wbInfo As New BIWorkbookInfo(mobjWB)
            ' The skin folder is searched and a file is parsed on every read of this property;
            ' nothing is cached.
            Return IsReportingTreesEnabled(wbInfo.SDKIntegrationPath)
        End Get
    End Property

    ''' <summary>
    ''' This returns True only when a direct child of the root element of the first .xaml file in
    ''' BIRES\SKIN is system:String with x:Key UseReportingTrees and its text is TRUE, ignoring
    ''' case.
    ''' </summary>
    Private Function IsReportingTreesEnabled(integrationPath As String) As Boolean
        Dim strPath, myFiles() As String
        Dim xmlDoc As New Xml.XmlDocument

        If String.IsNullOrEmpty(integrationPath) Then Return False

        strPath = integrationPath
        ' The path from the line above is overwritten here. A missing folder, a folder with no
        ' .xaml file, or an empty integration path all return False rather than throwing.
        strPath = IOUtilities.WrapPath(integrationPath) & "\BIRES\SKIN\"
        If Not IO.Directory.Exists(strPath) Then Return False

        ' Directory.GetFiles does not guarantee any order, so the "first" file is whichever one
        ' the file system returns first.
        myFiles = IO.Directory.GetFiles(strPath, "*.xaml")

        If myFiles.Count <= 0 Then Return False

        Try
            ' Any read or XML parse error is treated as "not enabled" instead of being raised.
            xmlDoc.LoadXml(IO.File.ReadAllText(myFiles(0)))
        Catch ex As Exception
            Return False
        End Try

        If Not xmlDoc.DocumentElement Is Nothing Then
            For Each xmlNode As Xml.XmlNode In xmlDoc.DocumentElement.ChildNodes
                ' Only direct children of the root element are examined. They are matched by
                ' qualified name upper-cased, so the prefixes must be literally "system" and "x";
                ' namespace URIs are not checked.
                If Not xmlNode.Name Is Nothing AndAlso xmlNode.Name.ToUpper() = "SYSTEM:STRING" AndAlso
                    Not xmlNode.Attributes Is Nothing AndAlso xmlNode.Attributes.Count > 0 Then
                    For Each xmlAttr As Xml.XmlAttribute In xmlNode.Attributes
                        If Not xmlAttr.Name Is Nothing AndAlso xmlAttr.Name.ToUpper() = "X:KEY" AndAlso
                            Not String.IsNullOrEmpty(xmlAttr.Value) AndAlso xmlAttr.Value.ToUpper() = "USEREPORTINGTREES" Then
                            ' The first element with the UseReportingTrees key decides the result.
                            ' Empty text, or any text other than "true" in any letter case, gives
                            ' False.
                            If String.IsNullOrEmpty(xmlNode.InnerText) Then Return False
                            Return xmlNode.InnerText.ToUpper() = "TRUE"
                        End If
                    Next
                End If
            Next
        End If
        Return False
    End Function

End Class
