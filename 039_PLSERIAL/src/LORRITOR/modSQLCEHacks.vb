Namespace LORRITOR
Module modSQLCEHacks
    'Blob support 16-jun
    Public Function GetSQLCESafeValue(RecordSetToRead As ADOR.Recordset, FieldName As String) As Object
        If Not GData.IsConnectionForSQLCE Then
            GetSQLCESafeValue = RecordSetToRead(FieldName).Value
        Else
            If RecordSetToRead(FieldName).Type = ADOR.DataTypeEnum.adLongVarWChar Then
                Dim CurID As Integer
                CurID = RecordSetToRead("ID").Value
                GetSQLCESafeValue = BlobToString(RecordSetToRead(FieldName))
                'SQLCE can not handle multiple BLOB reading
                'No they can only ready 1 BLOB per record
                RecordSetToRead.Requery()
                Do While Not RecordSetToRead.EOF
                    If RecordSetToRead("ID").Value = CurID Then Exit Do
                    RecordSetToRead.MoveNext()
                Loop
            Else
                GetSQLCESafeValue = RecordSetToRead(FieldName).Value
            End If
        End If
    End Function
    'END Blob support 16-jun
    Public Sub SeekRecordsetByFieldValue(rst As ADODB.Recordset, FieldName As String, Value As Object)
        '9 Aug 2012, SQLCE cn not search on blobs
        rst.MoveFirst()
        If Not GData.IsConnectionForSQLCE Then
            rst.Find(" " & FieldName & " = " & Value)
        Else
            Do While Not rst.EOF
                If rst(FieldName).Value = Value Then Exit Do
                rst.MoveNext()
            Loop
        End If
    End Sub
    Public Function HasRecords(rst As ADODB.Recordset) As Boolean
        'SQLCE does not support RecordCount or RowCount
        If Not GData.IsConnectionForSQLCE Then
            HasRecords = rst.RecordCount > 0
        Else
            HasRecords = ((Not rst.BOF) And (Not rst.EOF))
        End If
    End Function
End Module
End Namespace
