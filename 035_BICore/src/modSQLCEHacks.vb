' Works around SQL CE when reading ADO recordsets and falls back to plain ADO calls on other
' connections. On SQL CE, long text fields are read through BlobToString, and the row is then
' found again by its ID. Searching is a forward scan instead of Find, and emptiness is judged by
' BOF and EOF instead of RecordCount.
Option Explicit On

Imports ADOR
Imports ADODB

Module modSQLCEHacks

    Public Function GetSQLCESafeValue(ByVal RecordSetToRead As ADOR.Recordset, ByVal FieldName As String) As Object

        If GData.IsConnectionForSQLCE() = False Then
            GetSQLCESafeValue = RecordSetToRead.Fields(FieldName).Value
        Else
            If RecordSetToRead.Fields(FieldName).Type = ADOR.DataTypeEnum.adLongVarWChar Then
                ' The recordset must have an ID field. The current row's ID is saved before the
                ' read so the position can be restored after Requery.
                Dim varCurrentRowID As Integer = RecordSetToRead.Fields("ID").Value
                GetSQLCESafeValue = BlobToString(RecordSetToRead.Fields(FieldName))
                ' Requery resets the position. The loop steps forward until the saved ID is found,
                ' or stops at EOF if that row is gone.
                RecordSetToRead.Requery()
                Do While RecordSetToRead.EOF = False
                    If RecordSetToRead.Fields("ID").Value = varCurrentRowID Then
                        Exit Do
                    End If
                    RecordSetToRead.MoveNext()
                Loop
            Else
                GetSQLCESafeValue = RecordSetToRead.Fields(FieldName).Value
            End If
        End If

    End Function

    Public Sub SeekRecordsetByFieldValue(ByVal rst As ADODB.Recordset, ByVal FieldName As String, ByVal Value As Object)

        ' An empty recordset is left as it is, since MoveFirst would fail on it.
        If rst.BOF And rst.EOF Then Exit Sub
        rst.MoveFirst()
        If GData.IsConnectionForSQLCE() = False Then
            ' The criterion is built from the raw value. For example, FieldName "ID" and Value 5
            ' give " ID = 5".
            rst.Find(" " & FieldName & " = " & Value, 0, ADODB.SearchDirectionEnum.adSearchForward)
        Else
            ' When there is no match, the scan ends at EOF.
            Do While rst.EOF = False
                If rst.Fields(FieldName).Value = Value Then
                    Exit Do
                End If
                rst.MoveNext()
            Loop
        End If

    End Sub

    Public Function HasRecords(ByVal rst As ADODB.Recordset) As Boolean

        If GData.IsConnectionForSQLCE() = False Then
            HasRecords = rst.RecordCount > 0
        Else
            HasRecords = (rst.BOF = False And rst.EOF = False)
        End If

    End Function

End Module
