' Binds a parsed lookup definition to the master parameter configuration and to the workbook
' memory store current at construction. GetLookupData finds the configured data source whose name
' matches the definition. For a data-table source it copies that source's columns and rows into a
' new MemoryDB result set, and it throws when the matched source has no query or data table
' defined. The user's selection is held as a string list, which SetSelectedValues replaces as a
' whole.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions
Imports ValmeVex.Data

Public Class ParameterLookup

    Private _configparameterset As MasterParametersConfiguration
    Private _definition As ParameterLookupDefinition
    Private _type As LookupTypes
    Private _selectedvalues As New List(Of String)
    Private _memStore As MemStore

    ''' <summary>
    ''' The different auto-lookup types
    ''' </summary>
    Enum LookupTypes
        ''' <summary>
        ''' Not specified
        ''' </summary>
        NOTSPECIFIED = 1
        ''' <summary>
        ''' A lookup where the user can select only 1 entity value/option
        ''' </summary>
        SingleValueSelect
        ''' <summary>
        ''' A lookup where the user can select multiple entity values/options
        ''' </summary>
        MultiValueSelect
        ''' <summary>
        ''' Implicitly numbered 4, following NOTSPECIFIED = 1; ParameterLookupDefinition clears all
        ''' data-source settings for this type.
        ''' </summary>
        ReportingTreeUnitSelect
    End Enum

    Public ReadOnly Property Type() As LookupTypes
        Get
            Return _type
        End Get
    End Property

    ''' <summary>
    ''' The type is copied once, and the memory store is taken from whichever workbook is current at
    ''' construction time.
    ''' </summary>
    Friend Sub New(ByVal configparameterset As MasterParametersConfiguration, ByVal definition As ParameterLookupDefinition)
        _definition = definition
        _type = definition.Type
        _configparameterset = configparameterset
        _memStore = ThisAddIn.CurrentWBMemStore
    End Sub

    ''' <summary>
    ''' Clearing first means a new selection never merges with the previous one; Nothing leaves the
    ''' list empty, and the given order and any duplicates are kept.
    ''' </summary>
    Friend Sub SetSelectedValues(ByVal selectedValues As String())
        Me._selectedvalues.Clear()
        If selectedValues IsNot Nothing Then
            For Each selval As String In selectedValues
                Me._selectedvalues.Add(selval)
            Next
        End If
    End Sub


    Public Function GetLookupData() As MemoryDB.IResultSet
        ' If definition is built with data source, use data source for data
        Dim result As MemoryDB.IResultSet

        If Not String.IsNullOrEmpty(_definition.DataSourceName) Then

            Dim selectedDataSource As ConfigDataSource = Nothing
            For Each datasource As ConfigDataSource In _configparameterset.DataSources
                ' Names are compared case-insensitively and the first match wins, so "regions"
                ' selects a source named "Regions"; sources without a name are skipped.
                If Not String.IsNullOrEmpty(datasource.Name) AndAlso _definition.DataSourceName.ToUpper = datasource.Name.ToUpper Then
                    selectedDataSource = datasource
                    Exit For
                End If
            Next

            If selectedDataSource IsNot Nothing AndAlso selectedDataSource.Type = ConfigDataSource.ConfigDataSourceType.query Then

                If selectedDataSource.Query Is Nothing Then Throw New Exception("No query defined for data source " & selectedDataSource.Name)

            ElseIf selectedDataSource IsNot Nothing AndAlso selectedDataSource.Type = ConfigDataSource.ConfigDataSourceType.datatable Then

                If selectedDataSource.DataTable Is Nothing Then Throw New Exception("No data table defined for data source " & selectedDataSource.Name)

                'so create a MemoryDB with these values in. Keep the column names as per the metadata
                Dim factory As New MemoryDB.Factory
                Dim configcolumns As ConfigDataTableColumn() = selectedDataSource.DataTable.Columns

                ' The result set's columns take the configured column names, in configured order.
                result = factory.NewResultSet(configcolumns.Select(Function(col) col.Name).ToArray)

                'add rows
                For Each row As ConfigDataTableRow In selectedDataSource.DataTable.Rows

                    ' Each configured row contributes its values in their configured order.
                    result.AddRow(row.Values.Select(Function(v) v.Value).ToArray)

                Next

            Else
                ' Reached when no source matches the name, or when the match is neither a query
                ' nor a data table.
                result = Nothing
            End If

        Else
            result = Nothing
        End If

        Return result
    End Function

End Class
