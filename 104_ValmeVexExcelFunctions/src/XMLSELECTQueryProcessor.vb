Imports ValmeVex.Data.MemoryDB
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration

''' <summary>
''' Runs a configuration query (select, columns, from, where) against the in-memory database.
''' Condition values may hold UI variables such as $UIVALUE(SELECTEDCOMPANY): each name in
''' variableNames is replaced by the value at the same index of variableValues.
''' </summary>
Friend Class XMLSELECTQueryProcessor

    Friend Shared Function Execute(ByVal query As ConfigQuery, ByVal db As Database, ByVal variableNames As String(), ByVal variableValues As String()) As IResultSet
        ' Each clause returns the next grammar object, so the query is built late-bound.
        Dim q As Object = db.SELECT
        If query.SELECTCONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(query.SELECTCONFIG.TOPN) Then q = q.TOP(CInt(query.SELECTCONFIG.TOPN))
            If String.Equals(query.SELECTCONFIG.DISTINCT, "true", StringComparison.OrdinalIgnoreCase) Then q = q.DISTINCT
        End If
        If query.SELECTColumns Is Nothing OrElse query.SELECTColumns.Length = 0 Then
            ' No columns listed selects every column of the FROM table.
            q = q.COLUMNS(db.GetTable(query.FROM.TableName).ColumnNames)
        Else
            For Each col As ConfigSELECTColumn In query.SELECTColumns
                If String.Equals(col.Aggregate, "SUM", StringComparison.OrdinalIgnoreCase) Then
                    q = q.SUM(col.Name)
                Else
                    q = q.COLUMN(col.Name)
                End If
                If Not String.IsNullOrEmpty(col.AliasName) Then q = q.AS(col.AliasName)
            Next
        End If
        q = q.FROM(query.FROM.TableName)

        If query.WHEREConditions IsNot Nothing AndAlso query.WHEREConditions.Length > 0 Then
            q = q.WHERE
            Dim first As Boolean = True
            For Each cond As ConfigSELECTWHERECONDITION In query.WHEREConditions
                Dim value As String = If(cond.Value, "")
                If variableNames IsNot Nothing Then
                    For i As Integer = 0 To variableNames.Length - 1
                        value = value.Replace(variableNames(i), variableValues(i))
                    Next
                End If
                If Not first Then q = q.AND
                first = False
                ' With onlyifisnotempty the condition applies only when its value is not empty.
                If String.Equals(cond.OnlyIfISNOTEMPTY, "true", StringComparison.OrdinalIgnoreCase) Then q = q.ONLYIF(value <> "")
                q = q.COLUMN(cond.ColumnName)
                If String.Equals(cond.Comparator, "IN", StringComparison.OrdinalIgnoreCase) Then
                    q = q.IN(CType(value.Split(","c), Object()))
                Else
                    q = q.EQUALSTO(value)
                End If
            Next
        End If
        Return CType(q.Execute(), IResultSet)
    End Function
End Class
