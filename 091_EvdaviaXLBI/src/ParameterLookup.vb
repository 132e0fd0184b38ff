' Turns a parameter's lookup definition into actual lookup rows and remembers which values are
' currently selected. GetLookupData finds the named data source in the master configuration. It
' then either runs the source's query through the IPC client, after substituting current values
' from the owning set, or builds an in-memory result set from a configured data table. In both
' cases the stored selection is mapped back to row indexes of the new result, so earlier choices
' can be shown as selected.
Imports ValmeVex.Data.MemoryDB
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports System.Xml.Serialization
Imports System.IO

Public Class ParameterLookup

    Private _configparameterset As ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration.MasterParametersConfiguration
    Private _definition As ParameterLookupDefinition
    Private _type As LookupTypes
    Private _parameterset As ParameterSet
    ''' <summary>
    ''' Copies of the values last chosen on the owning Parameter, matched against each new lookup
    ''' result.
    ''' </summary>
    Private _selectedvalues As List(Of String) = New List(Of String)
    Private _excelProcessID As Integer

    Friend Sub New(ownerSet As ParameterSet, configparameterset As ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration.MasterParametersConfiguration, definition As ParameterLookupDefinition, excelProcessID As Integer)
        _definition = definition
        _type = definition.Type
        _configparameterset = configparameterset
        _parameterset = ownerSet
        _excelProcessID = excelProcessID
    End Sub

    Public ReadOnly Property Type As LookupTypes
        Get
            Return _type
        End Get
    End Property

    ''' <summary>
    ''' Replaces the selection with a copy of the array; Nothing just clears it.
    ''' </summary>
    Friend Sub SetSelectedValues(selectedValues() As String)
        _selectedvalues.Clear()
        If Not selectedValues Is Nothing Then
            For Each selectedValue In selectedValues
                _selectedvalues.Add(selectedValue)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing in three cases: the definition names no data source, no configured source
    ''' matches that name, or the source type is neither query nor datatable.
    ''' </summary>
    Public Function GetLookupData() As ParameterLookupData
        If String.IsNullOrEmpty(_definition.DataSourceName) Then
            Return Nothing
        End If
        Dim xConfigDataSource As ConfigDataSource = Nothing
        ' Names are compared case-insensitively and the first match wins; unnamed sources are
        ' skipped.
        For Each datasource In _configparameterset.DataSources
            If String.IsNullOrEmpty(datasource.Name) Then
                Continue For
            End If
            If _definition.DataSourceName.ToUpper = datasource.Name.ToUpper Then
                xConfigDataSource = datasource
                Exit For
            End If
        Next
        If xConfigDataSource Is Nothing Then
            Return Nothing
        End If
        If xConfigDataSource.Type = ConfigDataSource.ConfigDataSourceType.query Then
            If xConfigDataSource.Query Is Nothing Then
                Throw New Exception("No query defined for data source " & xConfigDataSource.Name)
            End If
            Dim xReader As System.IO.StringWriter
            Dim xSerialiser As XmlSerializer
            Dim xXMLText As String
            ' The query object is serialised to XML text so that @@PARAMETERVALUE:name@@ tokens
            ' can be replaced as plain text before it is sent.
            xSerialiser = New XmlSerializer(GetType(ConfigQuery))
            xReader = New StringWriter
            xSerialiser.Serialize(xReader, xConfigDataSource.Query)
            xXMLText = xReader.ToString
            xXMLText = _parameterset.ReplaceParameterVariablesWithValues(xXMLText)
            Dim xIPC As ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient
            ' -1 is what ParameterSet passes when it has no application object, and in that case
            ' the client is built without a process ID.
            If _excelProcessID <> -1 Then
                xIPC = New ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient(_excelProcessID)
            Else
                xIPC = New ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient()
            End If
            Dim rs As IResultSet = xIPC.ExecuteXMLQuery(xXMLText)
            ' The client reports failure through its Error property, which is rethrown here before
            ' the result is used.
            If Not xIPC.Error Is Nothing Then
                Throw xIPC.Error
            Else
                Return New ParameterLookupData(rs, GetValuesRowIndexesFromResultSet(_selectedvalues, rs).ToArray)
            End If
        ElseIf xConfigDataSource.Type = ConfigDataSource.ConfigDataSourceType.datatable Then
            If xConfigDataSource.DataTable Is Nothing Then
                Throw New Exception("No data table defined for data source " & xConfigDataSource.Name)
            End If
            Dim xMDB As New Factory()
            ' Column names come from the configured columns in order. Each configured row's values
            ' are added in their stored order, so they must line up with those columns.
            Dim rs As IResultSet = xMDB.NewResultSet((From col In xConfigDataSource.DataTable.Columns Select col.Name).ToArray)
            For Each moConfigDataTableRow In xConfigDataSource.DataTable.Rows
                rs.AddRow((From v In moConfigDataTableRow.Values Select v.Value).ToArray)
            Next
            Return New ParameterLookupData(rs, GetValuesRowIndexesFromResultSet(_selectedvalues, rs).ToArray)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' For each wanted value, finds the value column by case-insensitive name and adds the index of
    ''' every row whose cell equals the value. Results follow the order of the values, then of the
    ''' rows. E.g. value B against rows A, B, B gives [1, 2], and a repeated value adds its indexes
    ''' again. Null input or no matching column gives an empty list.
    ''' </summary>
    Friend Function GetValuesRowIndexesFromResultSet(values As List(Of String), rs As IResultSet) As List(Of Integer)
        Dim xRowIndexes As New List(Of Integer)
        If rs Is Nothing Then
            Return xRowIndexes
        End If
        If values Is Nothing Then
            Return xRowIndexes
        End If
        For Each value In values
            Dim xValueColumnIndex As Integer = -1
            For xIndex As Integer = 0 To rs.ColumnNames.Length - 1
                Dim xColumnName As String = rs.ColumnNames(xIndex)
                If Not String.IsNullOrEmpty(xColumnName) Then
                    If xValueColumnIndex = -1 Then
                        If Not String.IsNullOrEmpty(_definition.DataSourceOnSelectValueColumn) Then
                            If xColumnName.ToUpper = _definition.DataSourceOnSelectValueColumn.ToUpper Then
                                xValueColumnIndex = xIndex
                            End If
                        End If
                    End If
                End If
            Next
            If xValueColumnIndex <> -1 Then
                For xIndex As Integer = 0 To rs.Rows.Count - 1
                    If rs.Rows(xIndex).Values(xValueColumnIndex) = value Then
                        xRowIndexes.Add(xIndex)
                    End If
                Next
            End If
        Next
        Return xRowIndexes
    End Function


    ''' <summary>
    ''' Definitions parsed from text only set NOTSPECIFIED, SingleValueSelect, MultiValueSelect or
    ''' ReportingTreeUnitSelect. The alias members share those numbers and so compare equal to them.
    ''' </summary>
    Public Enum LookupTypes
        NOTSPECIFIED = 1
        SingleValueSelect = 2
        MultiValueSelect = 3
        ReportingTreeUnitSelect = 4
        ' The names the report designer's wizard uses
        SingleListLookup = SingleValueSelect
        MultipleListLookup = MultiValueSelect
        ReportingTreeLookup = ReportingTreeUnitSelect
        Month = 5
        cbigINTEGERGRID = 6
    End Enum


End Class
