Option Strict Off
Option Explicit On

''' <summary>
''' The SQL each join style makes from a persisted join model (rows of
''' "<:>:left table:<:>:left field:<:>:right table:<:>:right field:<:>:left:<:>:top:<:>:join type").
''' Styles 1 and Escape chain the tables with join keywords; styles 2 and 3 list them and put the
''' relations, in the standard's own outer-join operators, after WHERE.
''' </summary>
Friend Module modJoinSQL
    ''' <summary>
    ''' "A INNER JOIN B ON A.x = B.y LEFT JOIN C ON B.z = C.w": each row joins its right table
    ''' to what came before; a row whose right table is already in gives another ON condition.
    ''' </summary>
    Public Function ChainedJoinSQL(ByVal JoinInfo As String, ByVal SQLStandardID As Integer, ByVal KeyWord As Func(Of CJoin.eJoinType, String)) As String
        Dim aRow As Object, strSQL As String = "", colIn As New Collection
        Dim strLT As String, strRT As String, strOn As String
        If JoinInfo = "" Then Return ""   ' a new model: no joins yet
        For Each aRow In GetRelations(JoinInfo, SQLStandardID, Nothing, True)
            strLT = modShema.SQLWrap(aRow(IX_LEFTTABLE), SQLStandardID)
            strRT = modShema.SQLWrap(aRow(IX_RIGHTTABLE), SQLStandardID)
            strOn = strLT & "." & modShema.SQLWrap(aRow(IX_LEFTFIELD), SQLStandardID) & " = " & strRT & "." & modShema.SQLWrap(aRow(IX_RIGHTFIELD), SQLStandardID)
            If strSQL = "" Then
                strSQL = strLT
                colIn.Add(strLT, UCase(strLT))
            End If
            If IsInCollection(colIn, UCase(strRT)) Then
                strSQL = strSQL & " AND " & strOn
            Else
                strSQL = strSQL & " " & KeyWord(CInt(aRow(IX_JOINTYPE))) & " " & strRT & IIf(CInt(aRow(IX_JOINTYPE)) = CJoin.eJoinType.eCross, "", " ON " & strOn)
                colIn.Add(strRT, UCase(strRT))
            End If
        Next
        ChainedJoinSQL = strSQL
    End Function

    ''' <summary>
    ''' "A, B WHERE A.x *= B.y AND ...": the tables listed, the relations after WHERE.
    ''' </summary>
    Public Function ListedJoinSQL(ByVal JoinInfo As String, ByVal SQLStandardID As Integer) As String
        Dim vTable As Object, strTables As String = ""
        If JoinInfo = "" Then Return ""
        For Each vTable In GetJoinTables(JoinInfo)
            strTables = strTables & IIf(strTables = "", "", ", ") & modShema.SQLWrap(vTable, SQLStandardID)
        Next
        ListedJoinSQL = strTables & " WHERE " & Join(GetRelations(JoinInfo, SQLStandardID), " AND ")
    End Function
End Module

Partial Friend Class CJoinStyle1
    Private Function GenerateSQL(ByVal arrJoinInfo As Object) As String Implements _IJoinSyntax.GenerateSQL
        AssertReady()
        GenerateSQL = ChainedJoinSQL(arrJoinInfo, mlngSQLStandardID, Function(eJT) GetJoinKeyWord(eJT))
    End Function
End Class

Partial Friend Class CJoinStyle3
    ''' <summary>
    ''' "A, B WHERE A.x = B.y (+)": the outer joins marked on the relations.
    ''' </summary>
    Private Function GenerateSQL(ByVal arrJoinInfo As Object) As String Implements _IJoinSyntax.GenerateSQL
        AssertReady()
        GenerateSQL = ListedJoinSQL(arrJoinInfo, mlngSQLStandardID)
    End Function
End Class

Partial Friend Class CJoinStyleEscape
    ''' <summary>
    ''' The ODBC outer-join escape: "{oj A LEFT OUTER JOIN B ON A.x = B.y}".
    ''' </summary>
    Private Function GenerateSQL(ByVal arrJoinInfo As Object) As String Implements _IJoinSyntax.GenerateSQL
        AssertReady()
        GenerateSQL = "{oj " & ChainedJoinSQL(arrJoinInfo, mlngSQLStandardID, Function(eJT) GetJoinKeyWord(eJT)) & "}"
    End Function
End Class

Partial Friend Class CJoinStyle2
    ''' <summary>
    ''' "A, B WHERE A.x *= B.y AND ...": the tables listed, the relations after WHERE.
    ''' </summary>
    Private Function GenerateSQL(ByVal arrJoinInfo As Object) As String Implements _IJoinSyntax.GenerateSQL
        AssertReady()
        GenerateSQL = ListedJoinSQL(arrJoinInfo, mlngSQLStandardID)
    End Function
End Class
