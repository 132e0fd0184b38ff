''' <summary>
''' Holds one SQL SELECT split into its clauses and reports the tables it reads. Assigning
''' SQLStatetment either splits a UNION into child statements, each parsed the same way, or fills
''' the clause fields through modSQLStatement.Decompose. Reading it rebuilds a statement from the
''' clause fields alone. Tables walks the child statements, while Tables2 gets its list by splitting
''' the stored text on FROM without creating child objects. Both pass the combined list through
''' DistinctArray.
''' </summary>
Friend Class CSQLStatement
    Public SelectClause As String
    Public FromClause As String
    Public WhereClause As String
    Public GroupClause As String
    Public OrderByClause As String
    Public IsUnion As Boolean
    Dim mobjSubUnionSQL As Collection
    Dim mstrFullSQLStatement As String

    Public Property SQLStatetment As String
        Get
            ' Empty clauses are left out; for example, SelectClause "a" and FromClause "t1" give
            ' "SELECT", "a", " FROM t1" on separate lines. In union mode the setter leaves these
            ' fields as they were, so nothing from the children appears here.
            SQLStatetment = "SELECT " + vbNewLine +
                SelectClause + vbNewLine &
                IIf(FromClause > "", " FROM " & FromClause & vbNewLine, "") &
                IIf(WhereClause > "", " WHERE " & WhereClause & vbNewLine, "") &
                IIf(GroupClause > "", " GROUP BY " & GroupClause & vbNewLine, "") &
                IIf(OrderByClause > "", " ORDER BY " & OrderByClause & vbNewLine, "")
        End Get
        Set(sql As String)
            Dim strTest As String
            Dim objChildStatements
            Dim i As Integer
            Dim objChildSQL As CSQLStatement

            mstrFullSQLStatement = sql

            ' Line breaks become spaces, so " UNION " is found even when it sits at a line break.
            strTest = Replace(sql, vbNewLine, " ")
            IsUnion = InStr(1, strTest, " UNION ", vbTextCompare) > 0

            If IsUnion Then
                objChildStatements = Split(strTest, " UNION ", -1, vbTextCompare)

                mobjSubUnionSQL = New Collection
                For i = LBound(objChildStatements) To UBound(objChildStatements)
                    ' InStr here uses binary comparison, so only pieces containing an upper-case "
                    ' FROM" become children. For example, "SELECT a FROM t1 UNION SELECT b FROM
                    ' t2" yields the children "SELECT a FROM t1" and "SELECT b FROM t2".
                    If InStr(objChildStatements(i), " FROM") Then
                        objChildSQL = New CSQLStatement
                        ' A child's text no longer contains " UNION ", so this recursive
                        ' assignment always takes the Decompose branch.
                        objChildSQL.SQLStatetment = objChildStatements(i)
                        Call mobjSubUnionSQL.Add(objChildSQL)
                    End If
                Next i
            Else
                SelectClause = modSQLStatement.Decompose(sql, eSQLStatementParts.eSQLPartSelect)
                FromClause = modSQLStatement.Decompose(sql, eSQLStatementParts.eSQLPartFrom)
                WhereClause = modSQLStatement.Decompose(sql, eSQLStatementParts.eSQLPartWhere)
                GroupClause = modSQLStatement.Decompose(sql, eSQLStatementParts.eSQLPartgroupBy)
                OrderByClause = modSQLStatement.Decompose(sql, eSQLStatementParts.eSQLPartOrderBy)
            End If
        End Set
    End Property
    Public ReadOnly Property Tables
        Get
            Dim objStatement As CSQLStatement
            Dim varResult
            Dim i As Integer
            If IsUnion Then
                varResult = Nothing
                i = 0
                ' The first child's list seeds the result and each later list is merged in; with
                ' no children, Nothing goes to DistinctArray.
                For Each objStatement In ChildSQLStatements
                    If i = 0 Then
                        varResult = objStatement.Tables
                    Else
                        varResult = Union1DArrays(varResult, objStatement.Tables)
                    End If
                    i = i + 1
                Next objStatement
            Else
                varResult = GetTableListFromSourceFrom(Me.FromClause)
            End If
            Tables = modCommonExtensionsIII.DistinctArray(varResult)
        End Get
    End Property


    Public ReadOnly Property Tables2
        Get
            Dim objStatement As CSQLStatement
            Dim objChildStatements
            Dim varResult
            Dim i As Integer
            If IsUnion Then
                varResult = Nothing

                'use this  method so as not to create class objects 
                ' in order to improve perrformance
                objChildStatements = Split(mstrFullSQLStatement, " FROM", -1, vbBinaryCompare)

                ' Piece 0 is the text before the first FROM and never names a table, so the loop
                ' starts at the second piece.
                For i = LBound(objChildStatements) + 1 To UBound(objChildStatements)
                    If i = 1 Then
                        varResult = GetTableListFromSourceFrom(objChildStatements(i))
                    Else
                        varResult = Union1DArrays(varResult, GetTableListFromSourceFrom(objChildStatements(i)))
                    End If
                Next i
            Else
                varResult = GetTableListFromSourceFrom(Me.FromClause)
            End If
            Tables2 = modCommonExtensionsIII.DistinctArray(varResult)
        End Get
    End Property
    Public ReadOnly Property TableAliases
        Get
            ' Works from FromClause only, which is filled only when the statement is not a union.
            TableAliases = StripTablesFromSource(FromClause, True)
        End Get
    End Property
    ''' <summary>
    ''' Holds a collection only after a union statement has been assigned.
    ''' </summary>
    Public ReadOnly Property ChildSQLStatements As Collection
        Get
            ChildSQLStatements = mobjSubUnionSQL
        End Get
    End Property
    ''' <summary>
    ''' Each part is wrapped in parentheses so that an OR inside either side cannot bind across the
    ''' AND. For example, "a=1" plus "b=2" becomes "(a=1)", a line break, then " AND  (b=2)". An
    ''' empty clause becomes just "(b=2)".
    ''' </summary>
    Friend Sub AppendConditionToWhereClause(Condition As String)
        If WhereClause > "" Then
            WhereClause = "(" & WhereClause & ")" & vbNewLine & " AND  "
        End If
        WhereClause = WhereClause & "(" & Condition & ")"
    End Sub

End Class
