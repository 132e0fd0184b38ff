' Holds one report parameter: its name, display name, flags, layout instructions, and two
' index-aligned lists of chosen values and their display texts. It also holds a ParameterLookup
' built from the same lookup definition. Values arrive by one of three routes: copied from a saved
' report parameter, picked by row index from a lookup result set, or set directly as one pair. The
' first two routes also push the values into the lookup, which later marks them as previously
' selected rows. The owning ParameterSet reads Values when it substitutes tokens into query text.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration

Public Class Parameter

    Private _name As String
    Private _displayname As String
    Private _lookupDefinition As ParameterLookupDefinition
    Private _lookup As ParameterLookup

    Private _values As List(Of String)
    Private _displayvalues As List(Of String)

    Private _parameterset As ParameterSet

    Private _ismandatory As Boolean
    Private _iscompany As Boolean

    Private _layoutgeneratorInstructions As String

    ''' <summary>
    ''' Only the lists and flags are set here; name, lookup definition, lookup and owner set stay
    ''' Nothing.
    ''' </summary>
    Sub New()
        _values = New List(Of String)
        _displayvalues = New List(Of String)
        _ismandatory = False
        _iscompany = False
    End Sub
    ''' <summary>
    ''' ParameterSet calls this for each configured parameter. The lookup gets the same owner set,
    ''' master configuration and process ID, so its queries can resolve other parameters' values and
    ''' reach the same host process.
    ''' </summary>
    Friend Sub New(ownerSet As ParameterSet, configparameterset As MasterParametersConfiguration, parameterName As String, parameterDisplayName As String, lookupDefinition As ParameterLookupDefinition, mandatory As Boolean, excelProcessID As Integer, company As Boolean, generatorInstructions As String)
        _values = New List(Of String)
        _displayvalues = New List(Of String)
        _name = parameterName
        _displayname = parameterDisplayName
        _lookupDefinition = lookupDefinition
        _lookup = New ParameterLookup(ownerSet, configparameterset, lookupDefinition, excelProcessID)
        _parameterset = ownerSet
        _ismandatory = mandatory
        _iscompany = company
        _layoutgeneratorInstructions = generatorInstructions
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            Return _displayname
        End Get
    End Property

    Public ReadOnly Property LayoutGeneratorInstructions As String
        Get
            Return _layoutgeneratorInstructions
        End Get
    End Property

    ''' <summary>
    ''' Joins the display texts with commas and no spaces, e.g. North and South give "North,South";
    ''' an empty list gives an empty string.
    ''' </summary>
    Public ReadOnly Property DisplayValuesString As Object
        Get
            If Me.DisplayValues.Count = 0 Then
                Return ""
            End If
            Return String.Join(",", Me.DisplayValues.ToArray)
        End Get
    End Property

    Public ReadOnly Property DisplayValues As List(Of String)
        Get
            Return _displayvalues
        End Get
    End Property

    ''' <summary>
    ''' Callers get the live lists, so changes made through them do not reach the lookup's
    ''' selection.
    ''' </summary>
    Public ReadOnly Property Values As List(Of String)
        Get
            Return _values
        End Get
    End Property

    Public ReadOnly Property Lookup As ParameterLookup
        Get
            Return _lookup
        End Get
    End Property

    Public ReadOnly Property IsMandatory As Boolean
        Get
            Return _ismandatory
        End Get
    End Property

    Public ReadOnly Property IsCompany As Boolean
        Get
            Return _iscompany
        End Get
    End Property

    ''' <summary>
    ''' Both lists are cleared first. If the report parameter's value or display array is missing or
    ''' empty, this parameter ends up empty and the lookup's previous selection is not replaced.
    ''' </summary>
    Public Sub LoadValuesFromReportParameter(repParam As ReportParameter)
        _values.Clear()
        _displayvalues.Clear()
        If Not repParam.Values Is Nothing Then
            If repParam.Values.Length > 0 Then
                If Not repParam.DisplayValues Is Nothing Then
                    If repParam.DisplayValues.Length > 0 Then
                        _values.AddRange(repParam.Values)
                        _displayvalues.AddRange(repParam.DisplayValues)
                        _lookup.SetSelectedValues(_values.ToArray)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A null result set or index array returns before anything is cleared. Column names from the
    ''' definition are matched case-insensitively, and the first matching column is used.
    ''' </summary>
    Public Sub SelectValuesFromResultSet(rowIndexes() As Integer, rs As ValmeVex.Data.MemoryDB.IResultSet)
        If rs Is Nothing Then
            Exit Sub
        End If
        If rowIndexes Is Nothing Then
            Exit Sub
        End If
        _values.Clear()
        _displayvalues.Clear()
        For Each rowIndex In rowIndexes
            ' An out-of-range index throws after the lists were cleared, leaving only the rows
            ' already processed.
            If rowIndex < 0 Or rowIndex > rs.Rows.Count - 1 Then
                Throw New Exception("Invalid row to select for lookup")
            End If
            Dim xValueColumnIndex As Integer = -1
            Dim xDisplayColumnIndex As Integer = -1
            For xIndex As Integer = 0 To rs.ColumnNames.Length - 1
                Dim xColumnName As String = rs.ColumnNames(xIndex)
                If Not String.IsNullOrEmpty(xColumnName) Then
                    If xValueColumnIndex = -1 Then
                        If Not String.IsNullOrEmpty(_lookupDefinition.DataSourceOnSelectValueColumn) Then
                            If xColumnName.ToUpper = _lookupDefinition.DataSourceOnSelectValueColumn.ToUpper Then
                                xValueColumnIndex = xIndex
                            End If
                        End If
                    End If
                    If xDisplayColumnIndex = -1 Then
                        If Not String.IsNullOrEmpty(_lookupDefinition.DataSourceOnSelectDisplayColumn) Then
                            If xColumnName.ToUpper = _lookupDefinition.DataSourceOnSelectDisplayColumn.ToUpper Then
                                xDisplayColumnIndex = xIndex
                            End If
                        End If
                    End If
                End If
            Next
            ' A row adds nothing when the value column is not found. Otherwise the display text
            ' starts as the value and is overwritten from the display column if that exists, so
            ' both lists keep the same length. E.g. row ID=7, Label=Seven with columns ID and
            ' Label adds 7 and Seven.
            If xValueColumnIndex <> -1 Then
                _values.Add(rs.Rows(rowIndex).Values(xValueColumnIndex))
                _displayvalues.Add(rs.Rows(rowIndex).Values(xValueColumnIndex))
                If xDisplayColumnIndex <> -1 Then
                    _displayvalues(_displayvalues.Count - 1) = rs.Rows(rowIndex).Values(xDisplayColumnIndex)
                End If
            End If
        Next
        ' This runs even when no row was added, which empties the lookup's selection.
        _lookup.SetSelectedValues(_values.ToArray)
    End Sub

    ''' <summary>
    ''' Replaces any selection with exactly one value and display pair; unlike the other loaders,
    ''' the lookup's selection is left as it was.
    ''' </summary>
    Public Sub SetSimpleValue(value As String, displayValue As String)
        _values.Clear()
        _displayvalues.Clear()
        _values.Add(value)
        _displayvalues.Add(displayValue)
    End Sub

End Class
