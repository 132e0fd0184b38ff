''' <summary>
''' Parses a lookup definition string of semicolon-separated name:value pairs into a lookup type, a
''' data source name, and the value and display column names that ParameterLookup and Parameter use.
''' Names are matched case-insensitively, values are kept exactly as written, and unknown names are
''' ignored. All fields start empty or NOTSPECIFIED, so a missing or unparsable definition yields a
''' lookup with no data source.
''' </summary>
Public Class ParameterLookupDefinition

    Private _Type As ParameterLookup.LookupTypes
    Private _DataSourceName As String
    Private _DataSourceOnSelectValueColumn As String
    Private _DataSourceOnSelectDisplayColumn As String

    Public Sub New(definitionText As String)
        Type() = ParameterLookup.LookupTypes.NOTSPECIFIED
        DataSourceName = ""
        DataSourceOnSelectValueColumn = ""
        DataSourceOnSelectDisplayColumn = ""
        LoadPropertiesFromDefinitionText(definitionText)
    End Sub

    Public Property Type As ParameterLookup.LookupTypes
        Get
            Return _Type
        End Get
        Set(value As ParameterLookup.LookupTypes)
            _Type = value
        End Set
    End Property

    Public Property DataSourceName As String
        Get
            Return _DataSourceName
        End Get
        Set(value As String)
            _DataSourceName = value
        End Set
    End Property

    Public Property DataSourceOnSelectValueColumn As String
        Get
            Return _DataSourceOnSelectValueColumn
        End Get
        Set(value As String)
            _DataSourceOnSelectValueColumn = value
        End Set
    End Property

    Public Property DataSourceOnSelectDisplayColumn As String
        Get
            Return _DataSourceOnSelectDisplayColumn
        End Get
        Set(value As String)
            _DataSourceOnSelectDisplayColumn = value
        End Set
    End Property

    ''' <summary>
    ''' Example: "Type:MultiValueSelect;DataSource:Units;DataSourceOnSelectValueColumn:ID" sets Type
    ''' to MultiValueSelect (3), DataSourceName to Units and the value column to ID, and leaves the
    ''' display column empty.
    ''' </summary>
    Private Sub LoadPropertiesFromDefinitionText(definitionText As String)
        If String.IsNullOrEmpty(definitionText) Then
            Exit Sub
        End If
        If String.IsNullOrEmpty(Trim(definitionText)) Then
            Exit Sub
        End If
        ' Text without any colon cannot hold a pair, so it is ignored whole.
        If Not definitionText.Contains(":") Then
            Exit Sub
        End If
        Dim xDefinitions() As String = definitionText.Split(New String() {";"}, StringSplitOptions.None)
        For Each xDefinition In xDefinitions
            If String.IsNullOrEmpty(xDefinition) Then
                Continue For
            End If
            ' A piece must split into exactly two parts, so a value containing a colon makes three
            ' and the pair is skipped. Nothing is trimmed, so " Type" does not match TYPE.
            Dim xNameValueArray() As String = xDefinition.Split(New String() {":"}, StringSplitOptions.None)
            If xNameValueArray Is Nothing Then
                Continue For
            End If
            If xNameValueArray.Length <> 2 Then
                Continue For
            End If
            Dim xLeftSide As String = xNameValueArray(0)
            Dim xRightSide As String = xNameValueArray(1)
            If String.IsNullOrEmpty(xLeftSide) Then
                Continue For
            End If
            If String.IsNullOrEmpty(xRightSide) Then
                xRightSide = ""
            End If
            ' A later pair overrides an earlier one with the same name.
            Select Case xLeftSide.ToUpper
                Case "TYPE"
                    ' An unrecognised type text leaves Type unchanged.
                    Select Case xRightSide.ToUpper
                        Case "SINGLEVALUESELECT"
                            Type = ParameterLookup.LookupTypes.SingleValueSelect
                        Case "MULTIVALUESELECT"
                            Type = ParameterLookup.LookupTypes.MultiValueSelect
                        Case "REPORTINGTREEUNITSELECT"
                            Type = ParameterLookup.LookupTypes.ReportingTreeUnitSelect
                    End Select
                Case "DATASOURCE"
                    DataSourceName = xRightSide
                Case "DATASOURCEONSELECTVALUECOLUMN"
                    DataSourceOnSelectValueColumn = xRightSide
                Case "DATASOURCEONSELECTDISPLAYCOLUMN"
                    DataSourceOnSelectDisplayColumn = xRightSide
            End Select
        Next
        ' For reporting-tree lookups the data source settings are cleared whatever the text said,
        ' so GetLookupData returns Nothing for them.
        If Type = ParameterLookup.LookupTypes.ReportingTreeUnitSelect Then
            DataSourceName = ""
            DataSourceOnSelectValueColumn = ""
            DataSourceOnSelectDisplayColumn = ""
        End If
    End Sub

End Class
