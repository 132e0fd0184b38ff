' Persists a report's column set as Storage settings in the "columnset" section and rebuilds typed
' column objects from them. Each column is one setting whose Value1 holds STATIC or CALC, and the
' other value slots are laid out differently for each kind, so the add, update and ColumnSet code
' must agree on that layout. ColumnSet rereads Storage on every access, so ParseCalculation checks
' against whatever is stored when it runs. RawColumns reads header cells from the late-bound
' workbook given to the constructor.
Imports Evdavia.XLBI.ColumnCalculationParser

Public Class ColumnSetManager_OLD
    Private mobjWB As Object
    Private mstrDataSheetName As String

    Private mlstColumnSet As List(Of ColumnBase)

    ''' <summary>
    ''' Tag written to Value1; ColumnSet uses it to choose StaticColumn or CalcColumn, and it skips
    ''' settings with any other tag.
    ''' </summary>
    Private Const STATIC_COLUMN_IDENTIFIER As String = "STATIC"
    Private Const CALC_COLUMN_IDENTIFIER As String = "CALC"
    Private Const COLUMNSET_SECTION_IDENTIFIER As String = "columnset"

    Friend Sub New(theBook As Object, dataSheetName As String)
        mobjWB = theBook
        mstrDataSheetName = dataSheetName
    End Sub

    ''' <summary>
    ''' Stores a static column keyed by the raw column's named range, with Value1 as the tag, Value2
    ''' the display name, Value3 the alias, Value4 the order and Value5 the custom tag. An omitted
    ''' sortOrder is Nothing, which is 0 for an Integer.
    ''' </summary>
    Public Sub AddDataColumn(rawColumn As RawColumn, uniqueAliasName As String, uniqueDisplayName As String, Optional sortOrder As Integer = Nothing, Optional customTag As String = "")
        'aliasname is the name in the database

        Storage.AddSetting(COLUMNSET_SECTION_IDENTIFIER, rawColumn.NamedRange, STATIC_COLUMN_IDENTIFIER, uniqueDisplayName, uniqueAliasName, sortOrder, customTag, "", "", "", "", "")
    End Sub

    ''' <summary>
    ''' Calc columns get a new GUID as their key and a different slot layout: Value3 holds the
    ''' calculation, Value5 the alias and Value6 the custom tag.
    ''' </summary>
    Public Sub AddCalculatedColumn(uniqueAliasName As String, uniqueDisplayName As String, calculation As String, Optional sortOrder As Integer = Nothing, Optional customTag As String = "")
        'aliasname is the name in the database
        Storage.AddSetting(COLUMNSET_SECTION_IDENTIFIER, Guid.NewGuid().ToString, CALC_COLUMN_IDENTIFIER, uniqueDisplayName, calculation, sortOrder, uniqueAliasName, customTag, "", "", "", "")
    End Sub

    Public Function ParseCalculation(calculation As String, columnPropertyUsedInCalc As ColumnPropertyUsedInCalc) As ExpressionParser.ParseResult
        ' The parser is built from a fresh ColumnSet read, so columns added just before this call
        ' count as legal operands.
        Dim objParser = New ColumnCalculationParser(ColumnSet, columnPropertyUsedInCalc)
        Return objParser.Parse(calculation)
    End Function

    ''' <summary>
    ''' Writes back by ID in the same slot order as the Add methods; a column of neither type is not
    ''' written.
    ''' </summary>
    Public Sub UpdateColumn(columnToUpdate As ColumnBase)
        If TypeOf columnToUpdate Is StaticColumn Then
            Dim objTempColumnToUpdate As StaticColumn = CType(columnToUpdate, StaticColumn)

            Storage.UpdateSetting(objTempColumnToUpdate.ID, STATIC_COLUMN_IDENTIFIER, objTempColumnToUpdate.Description, objTempColumnToUpdate.AliasName, objTempColumnToUpdate.ColumnSetOrder, objTempColumnToUpdate.CustomTag, "", "", "", "", "")
        End If

        If TypeOf columnToUpdate Is CalcColumn Then
            Dim objTempColumnToUpdate As CalcColumn = CType(columnToUpdate, CalcColumn)

            Storage.UpdateSetting(objTempColumnToUpdate.ID, CALC_COLUMN_IDENTIFIER, objTempColumnToUpdate.Description, objTempColumnToUpdate.Calculation, objTempColumnToUpdate.ColumnSetOrder, objTempColumnToUpdate.AliasName, objTempColumnToUpdate.CustomTag, "", "", "", "")
        End If
    End Sub

    Public Sub DeleteColumn(columnToRemove As ColumnBase)
        Storage.DeleteSetting(columnToRemove.ID)
    End Sub

    Public ReadOnly Property ColumnSet As List(Of ColumnBase)
        Get
            Dim lstSettings = Storage.GetSectionSettings(COLUMNSET_SECTION_IDENTIFIER, "IGNOREKEYFILTER", "IGNOREIDFILTER")
            Dim lstToReturn = New List(Of ColumnBase)
            For Each setting In lstSettings
                If setting.Value1 = STATIC_COLUMN_IDENTIFIER Then
                    Dim temp As New StaticColumn
                    temp.ColumnID = setting.ID
                    temp.Name = setting.Key
                    temp.Description = setting.Value2
                    temp.AliasName = setting.Value3
                    temp.ColumnSetOrder = setting.Value4
                    temp.CustomTag = setting.Value5
                    lstToReturn.Add(temp)
                End If

                If setting.Value1 = CALC_COLUMN_IDENTIFIER Then
                    Dim temp As New CalcColumn
                    temp.ColumnID = setting.ID
                    temp.AliasName = setting.Value5
                    temp.Description = setting.Value2
                    temp.Calculation = setting.Value3
                    temp.ColumnSetOrder = setting.Value4
                    temp.CustomTag = setting.Value6
                    lstToReturn.Add(temp)
                End If

            Next
            Return lstToReturn
        End Get
    End Property

    Public ReadOnly Property RawColumns As List(Of RawColumn)
        Get
            ' The workbook is late-bound, so sheet and range members are resolved at run time.
            Dim objActiveDataSheet = mobjWB.Worksheets(mstrDataSheetName)
            Dim objRawCols = objActiveDataSheet.Range("RawDataCols")

            Dim lstRawCols = New List(Of RawColumn)
            ' Headers come from row 1 of the sheet, starting at column A, one for each column of
            ' RawDataCols; a three-column range gives A1, B1 and C1 wherever the range itself
            ' sits.
            For idx = 1 To objRawCols.Columns.Count
                lstRawCols.Add(New RawColumn(mstrDataSheetName, objActiveDataSheet.Cells(1, idx).Value))
            Next

            Return lstRawCols
        End Get
    End Property

End Class
