Option Strict Off
Option Explicit On

''' <summary>
''' Writing edited fields back to a browsable object's row, and deleting an object with its children.
''' </summary>
Friend Module modIEditableExtensions

    Sub msub_IEditable_Update(ByRef Fields As Collection, ByRef Ibrowse As PLLIB.IBrowsable, Optional ByVal DirectActionUpdate As Boolean = False, Optional ByVal NoRequery As Boolean = False, Optional ByVal BaseTableName As String = "", Optional ByRef DataObj As CData = Nothing, Optional UseDBTransaction As Boolean = True)
        Dim lngFieldIndex As Integer
        Dim rs As ADODB.Recordset
        Dim BUpdated As Boolean
        Dim bUseTrans As Boolean
        Dim OriginalID As Integer
        Dim origrs As ADODB.Recordset

        On Error GoTo Err
        If DataObj Is Nothing Then DataObj = GData

        OriginalID = Ibrowse.ID()
        origrs = Ibrowse.RawData
        If UseDBTransaction Then
            DataObj.Connection().BeginTrans()
            bUseTrans = True
        End If

        If DirectActionUpdate Then
            ' The caller's recordset is closed and a fresh single-row copy selected by id is edited.
            BUpdated = True
            rs = DataObj.GetUpdateableRecordset("SELECT * FROM " & IIf(BaseTableName > "", BaseTableName, origrs.Properties("Unique Table").Value) & " WHERE id = " & origrs.Fields("id").Value, "")
            origrs.Close()
        Else
            rs = origrs
        End If

        For lngFieldIndex = 1 To Fields.Count
            Select Case Fields(lngFieldIndex).EditMethod
                Case enumEditMethod.eReadOnly, enumEditMethod.eReadOnlyMulti, enumEditMethod.eCommandButton, enumEditMethod.eNotSupportedByConsole
                Case Else
                    BUpdated = True
                    ' A name starting with "ME." sets that property on the object itself, not a column.
                    If Left(Fields(lngFieldIndex).Name, 3) = "ME." Then
                        CallByName(Ibrowse, Mid(Fields(lngFieldIndex).Name, 4), CallType.Set, Fields(lngFieldIndex).Value)
                    Else
                        rs.Fields(Fields(lngFieldIndex).Name).Value = Fields(lngFieldIndex).Value
                    End If
            End Select
        Next

        If BUpdated Then
            rs.Update()
            If Not NoRequery Then rs.Requery()
        End If

        If UseDBTransaction Then
            DataObj.Connection().CommitTrans()
            bUseTrans = False
        End If

        If Not DirectActionUpdate Then Ibrowse.SSeek(OriginalID)
        Exit Sub

Err:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        If bUseTrans Then DataObj.Connection().RollbackTrans()
        PopError(CError.RaiseActions.eRaiseAndClear)
    End Sub

    Public Sub DeleteIBrowsableAndChildren(ByRef O As PLLIB.IBrowsable, Optional ByRef DataObj As CData = Nothing)
        Dim Deletable As PLLIB.IDeletable
        Dim TABLE_NAME_STR As String
        If DataObj Is Nothing Then DataObj = GData

        ' Children go first, when their collection can delete.
        If Not O.Children Is Nothing Then
            With O.Children
                .Refresh()
                If TypeOf O.Children Is PLLIB.IDeletable Then Deletable = DirectCast(O.Children, PLLIB.IDeletable)
                If Not Deletable Is Nothing Then
                    While Not .EOF
                        Deletable.Delete()
                        If Not .EOF And Not .BOF Then .MoveNext()
                    End While
                End If
            End With
        End If

        TABLE_NAME_STR = CStr(O.RawData.Properties("Unique Table").Value)
        If Len(Trim(TABLE_NAME_STR)) > 0 Then
            DataObj.ExecTransaction(DataObj.GetDeleteSQL(TABLE_NAME_STR) & " WHERE id = " & CStr(O.ID))
            O.Refresh()
        Else
            O.RawData.Delete()
        End If
    End Sub
End Module
