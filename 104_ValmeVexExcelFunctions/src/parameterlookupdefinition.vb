' Parses a definition string of KEY:VALUE pairs separated by ";" into a lookup type and
' data-source settings. The constructor parses at once, and the properties can still be changed
' afterwards. Unknown keys, malformed pairs and unrecognised type values are ignored, leaving the
' defaults of NOTSPECIFIED and empty strings. ParameterLookup reads these values to choose its
' data source.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions

Public Class ParameterLookupDefinition

    Private _Type As ParameterLookup.LookupTypes = ParameterLookup.LookupTypes.NOTSPECIFIED
    Private _DataSourceName As String = ""
    Private _DataSourceOnSelectValueColumn As String = ""
    Private _DataSourceOnSelectDisplayColumn As String = ""

    Sub New(ByVal definitionText As String)
        LoadPropertiesFromDefinitionText(definitionText)
    End Sub

    Public Property Type() As ParameterLookup.LookupTypes
        Get
            Return _Type
        End Get
        Set(ByVal value As ParameterLookup.LookupTypes)
            _Type = value
        End Set
    End Property

    Public Property DataSourceName() As String
        Get
            Return _DataSourceName
        End Get
        Set(ByVal value As String)
            _DataSourceName = value
        End Set
    End Property

    Public Property DataSourceOnSelectValueColumn() As String
        Get
            Return _DataSourceOnSelectValueColumn
        End Get
        Set(ByVal value As String)
            _DataSourceOnSelectValueColumn = value
        End Set
    End Property

    Public Property DataSourceOnSelectDisplayColumn() As String
        Get
            Return _DataSourceOnSelectDisplayColumn
        End Get
        Set(ByVal value As String)
            _DataSourceOnSelectDisplayColumn = value
        End Set
    End Property

    Private Sub LoadPropertiesFromDefinitionText(ByVal definitionText As String)
        ' Text that is empty, blank or has no ":" keeps every default.
        If Not String.IsNullOrEmpty(definitionText) AndAlso Not String.IsNullOrEmpty(Trim(definitionText)) AndAlso definitionText.Contains(":") Then
            ' Empty entries, for example from a trailing ";", are kept by the split and skipped by
            ' the check below.
            Dim keyvals As String() = definitionText.Split(New String() {";"}, StringSplitOptions.None)
            For Each keyval As String In keyvals
                If Not String.IsNullOrEmpty(keyval) Then
                    Dim keyvalparts As String() = keyval.Split(New String() {":"}, StringSplitOptions.None)
                    ' Only entries with exactly one ":" count: "DataSource:A:B" and "DataSource"
                    ' are both ignored.
                    If keyvalparts IsNot Nothing AndAlso keyvalparts.Length = 2 Then
                        Dim theKey As String = keyvalparts(0)
                        Dim theValue As String = keyvalparts(1)
                        If Not String.IsNullOrEmpty(theKey) Then
                            If String.IsNullOrEmpty(theValue) Then theValue = ""
                            ' Keys match case-insensitively but are not trimmed, so " TYPE"
                            ' matches nothing; later pairs overwrite earlier ones. For example,
                            ' "type:MultiValueSelect;DataSource:Regions" yields Type
                            ' MultiValueSelect and DataSourceName "Regions".
                            Select Case theKey.ToUpper
                                Case "TYPE"
                                    ' An unrecognised type value leaves Type as it was.
                                    Select Case theValue.ToUpper
                                        Case "SINGLEVALUESELECT"
                                            Me.Type = ParameterLookup.LookupTypes.SingleValueSelect
                                        Case "MULTIVALUESELECT"
                                            Me.Type = ParameterLookup.LookupTypes.MultiValueSelect
                                        Case "REPORTINGTREEUNITSELECT"
                                            Me.Type = ParameterLookup.LookupTypes.ReportingTreeUnitSelect
                                    End Select
                                Case "DATASOURCE"
                                    Me.DataSourceName = theValue
                                Case "DATASOURCEONSELECTVALUECOLUMN"
                                    Me.DataSourceOnSelectValueColumn = theValue
                                Case "DATASOURCEONSELECTDISPLAYCOLUMN"
                                    Me.DataSourceOnSelectDisplayColumn = theValue
                            End Select
                        End If
                    End If
                End If
            Next

            ' Applied after all pairs are read, so "DataSource:X;Type:ReportingTreeUnitSelect"
            ' still ends with an empty DataSourceName, and GetLookupData then returns Nothing for
            ' it.
            If Me.Type = ParameterLookup.LookupTypes.ReportingTreeUnitSelect Then
                Me.DataSourceName = ""
                Me.DataSourceOnSelectValueColumn = ""
                Me.DataSourceOnSelectDisplayColumn = ""
            End If

        End If

    End Sub

End Class
