' Reads report metadata from the database into DataViews and arrays for the rest of the program.
' GetReportParameters and GetReportExpressionData build SQL text, fill a DataSet through an
' OleDbDataAdapter on a fresh connection from GConfig.SVDConnectionString, and return the table's
' DefaultView; GetContainerSysVarList uses CData and DataViewToArray instead. Errors raised while
' querying are logged through LogEvent and turn into a Nothing result rather than propagating.
' GetReportExpressionData first asks FeatureSupported whether expression.lookup exists, and the
' answer decides which lookup columns it selects.
Imports FENVELIN
Imports System.Data.OleDb

Public Module modMetaData

    ''' <summary>
    ''' Returns the report_entity rows of type 4 for one report, in no set order, with an added
    ''' operator_desc column. reportID is a Long, so only a whole number reaches the SQL text.
    ''' </summary>
    Public Function GetReportParameters(ByVal reportID As Long) As DataView
        '//**********************************************************************
        '//Purpose:      Returns a dataview containing the report parameters for 
        '//              the reportID supplied.
        Dim strSql As String
        Dim objCommand As OleDbCommand

        Dim objDataView As DataView
        Dim objNewColumn As DataColumn

        Dim objDataSet As System.Data.DataSet

        strSql = "SELECT " & _
                 "   id, " & _
                 "entity_id, " & _
                 "name, " & _
                 "sequence_id, " & _
                 "operator_id " & _
                 "FROM " & _
                 "     report_entity " & _
                 "WHERE " & _
                 "    report_id = " & reportID & " AND " & _
                 "      report_entity_type_id = " & 4

        objCommand = New OleDbCommand(strSql, New OleDbConnection(GConfig.SVDConnectionString))

        objCommand.CommandType = CommandType.Text

        If Not objDataView Is Nothing Then
            objDataView.Dispose()
            objDataView = Nothing
        End If

        With New OleDbDataAdapter
            Try
                .SelectCommand = objCommand
                objDataSet = New DataSet

                .Fill(objDataSet, "data")

                With objDataSet.Tables("data")
                    objNewColumn = New DataColumn
                    With objNewColumn
                        .ColumnName = "operator_desc"
                        .DataType = Type.GetType("System.String")
                    End With
                    ' The column is added after Fill so that each row gets an operator_desc. Rows
                    ' with a null or unknown operator_id keep DBNull in it.
                    .Columns.Add(objNewColumn)

                    Dim objOperator As New COperator
                    Dim objRow As DataRow
                    ' One COperator serves every row. Refresh is called before each SSeek, and
                    ' Name is read only when SSeek returns True.
                    For Each objRow In .Rows
                        If Not IsDBNull(objRow("operator_id")) Then
                            With objOperator.CastBrowsable
                                .Refresh()
                                If .SSeek(CLng(objRow("operator_id"))) Then objRow("operator_desc") = .Name
                            End With
                        End If
                    Next

                    ' The view is taken only after every row has its description, so callers see
                    ' the finished table. An exception anywhere above skips this line, and the
                    ' function returns Nothing.
                    objDataView = .DefaultView
                End With
            Catch e As Exception
                LogEvent("modMetaData_GetReportParameters - " & e.Message, "Error")
            Finally
                ' The command and its connection are disposed whether or not Fill succeeded. Fill
                ' opens and closes the connection itself, which is why no explicit Open appears
                ' above.
                If Not .SelectCommand Is Nothing Then
                    If Not .SelectCommand.Connection Is Nothing Then
                        .SelectCommand.Connection.Dispose()
                    End If
                    .SelectCommand.Dispose()
                End If
                .Dispose()
            End Try
        End With

        GetReportParameters = objDataView
    End Function

    ''' <summary>
    ''' Returns the report_entity rows of types 2, 3, 4, 5, 7 and 8 for one or more reports,
    ''' left-joined to their expression and sorted by sequence_id. The lookup and lookup_type
    ''' columns are always present: real values when FeatureSupported reports expression.lookup,
    ''' otherwise an empty string and eLookupLiteral. Callers therefore read the same column names
    ''' against either schema.
    ''' </summary>
    Public Function GetReportExpressionData(ByVal arrReportIDs As Object, Optional ByVal arrFieldsAsArray As Object = Nothing, Optional ByVal OmitSysVars As Boolean = True)

        Dim objDataView As DataView
        Dim strReportIDs As String

        Dim HasLookup As Boolean

        HasLookup = FeatureSupported(F_EXPR_LOOKUP_EXTRA)

        Dim strSql As String = "SELECT " & vbNewLine & _
                               "expression.id AS expression_id, " & vbNewLine & _
                               "expression.name AS expression_name, " & vbNewLine & _
                               "expression.source AS expression_source, " & vbNewLine & _
                               "expression.is_raw_field AS is_raw_field, " & vbNewLine & _
                               "expression.use_dropdown AS use_dropdown, " & vbNewLine & _
                               "expression.adType AS adType, " & vbNewLine & _
                               "expression.input_mask AS input_mask, " & _
                               vbNewLine

        ' A null lookup_type becomes eLookupLiteral. SQL Server gets COALESCE, and other databases
        ' get the IIF with ISNULL form.
        If HasLookup Then
            If GConfig.UsingSQLServer Then
                strSql &= "expression.lookup AS lookup, " & vbNewLine & _
                          "COALESCE(expression.lookup_type, " & ELookupType.eLookupLiteral & ") AS lookup_type, " & vbNewLine
            Else
                strSql &= "expression.lookup AS lookup, " & vbNewLine & _
                          "IIF(ISNULL(expression.lookup_type)," & ELookupType.eLookupLiteral & ",expression.lookup_type) AS lookup_type, " & vbNewLine
            End If
        Else
            strSql &= "'' AS lookup, " & vbNewLine & _
                      ELookupType.eLookupLiteral & " AS lookup_type, " & vbNewLine
        End If


        strSql &= "report_entity.name AS report_entity_name, " & vbNewLine & _
                  "report_entity.* " & vbNewLine & _
                  "FROM report_entity " & vbNewLine & _
                  "LEFT JOIN expression  " & vbNewLine & _
                  "ON report_entity.entity_id = expression.id " & vbNewLine


        ' now do the criteria
        If Not IsArray(arrReportIDs) Then
            ' A single ID is wrapped in a one-element array so that the loop below handles both
            ' cases. CInt throws here for a value that is not numeric or is outside the Integer
            ' range, and this line is outside the Try.
            arrReportIDs = {CInt(arrReportIDs)}
        End If

        Dim i As Long

        ' Builds the comma-separated IN list; for example, IDs {12, 15} give "12, 15". Each
        ' numeric value passes through CLng, so only whole numbers reach the SQL text.
        For i = LBound(arrReportIDs) To UBound(arrReportIDs)
            If i <> LBound(arrReportIDs) Then
                strReportIDs &= ", "
            End If
            If IsNumeric(arrReportIDs(i)) Then
                strReportIDs &= CLng(arrReportIDs(i))
            End If
        Next

        strSql &= "WHERE report_entity.report_id IN (" & strReportIDs & ") " & vbNewLine & _
                  "AND report_entity.report_entity_type_id IN (2,3,4,5,7,8) " & vbNewLine

        ' and the sort string
        strSql &= "ORDER BY report_entity.sequence_id "

        Dim objCommand = New OleDbCommand(strSql, New OleDbConnection(GConfig.SVDConnectionString))
        objCommand.CommandType = CommandType.Text

        Dim objDataSet As System.Data.DataSet
        With New OleDbDataAdapter
            If Not objDataView Is Nothing Then
                objDataView.Dispose()
                objDataView = Nothing
            End If

            Try
                .SelectCommand = objCommand
                ' Now fill our DataSet.
                objDataSet = New DataSet
                .Fill(objDataSet, "data")

                ' On an exception this line is skipped, and the function returns Nothing after
                ' logging.
                objDataView = objDataSet.Tables("data").DefaultView
            Catch e As Exception
                LogEvent("modMetaData_GetReportExpressionData - " & e.Message, "Error")
            Finally
                If Not .SelectCommand Is Nothing Then
                    If Not .SelectCommand.Connection Is Nothing Then
                        .SelectCommand.Connection.Dispose()
                    End If
                    .SelectCommand.Dispose()
                End If
                .Dispose()
            End Try
        End With

        GetReportExpressionData = objDataView
        objDataView = Nothing

    End Function

    ''' <summary>
    ''' Returns, through DataViewToArray, the source of every expression in the container whose
    ''' is_raw_field equals eLookupSysVar. If the query throws, the error is logged and the function
    ''' returns Nothing.
    ''' </summary>
    Public Function GetContainerSysVarList(ByVal ContainerID As Long)
        Dim strSql As String
        Dim arrReturn
        With New CData(GConfig.SVDConnectionString)
            strSql = "SELECT [source] " & _
                     "FROM [expression] where container_id = " & CStr(ContainerID) & " AND is_raw_field = " & eLookupType.eLookupSysVar
            Try
                arrReturn = DataViewToArray(.GetDataTable(strSql).DefaultView)
            Catch e As Exception
                LogEvent("Reports_Refresh - " & e.Message, "Error")
            End Try
        End With
        GetContainerSysVarList = arrReturn
    End Function

    ''' <summary>
    ''' The format mask of a SQL style: 7 dates (yyyy-MM-dd), 14 times (HH:mm:ss), 19 dates with
    ''' times; any other style gives "".
    ''' </summary>
    Public Function SwitchStyle(ByVal Style As Integer) As String
        Select Case Style
            Case 7
                Return "yyyy-MM-dd"
            Case 14
                Return "HH:mm:ss"
            Case 19
                Return "yyyy-MM-dd HH:mm:ss"
            Case Else
                Return ""
        End Select
    End Function

End Module
