Option Strict Off
Option Explicit On

Imports PLLIB

Friend Module modIMoveable
    ''' <summary>
    ''' Returns the new parent ID for a generic move, the ActionMove result otherwise, or 0 when no
    ''' destination is chosen. ParentBackLevel 1 uses the parent and 2 uses the grandparent. Any
    ''' other value leaves DestObj Nothing. A DestintaionObjectID of -1 means the user is asked, unless DestObj is Nothing.
    ''' </summary>
    Public Function MoveIMoveable(ByRef ObjMove As PLLIB.IMoveable, Optional ByVal ParentBackLevel As Integer = 1, Optional ByVal DestintaionObjectID As Integer = -1) As Integer
        Dim Farr As Object
        Dim [Cobj] As PLLIB.IBrowsable
        Dim DestObj As PLLIB.IBrowsable
        Dim SelectObj As PLLIB.IBrowsable
        Dim DestTypName As String
        Dim SrcParentObjId As Integer
        Dim DestID As Integer
        Dim Res As Integer
        Dim UseGeneric As Boolean
        Dim SQL As String
        [Cobj] = DirectCast(ObjMove, PLLIB.IBrowsable)
        With [Cobj]
            If ParentBackLevel = 1 Then

                DestObj = .Parent
            ElseIf ParentBackLevel = 2 Then
                DestObj = .Parent.Parent
            End If
        End With
        If Not DestObj Is Nothing Then
            SrcParentObjId = DestObj.ID
        Else
            ' -1 marks "no parent at that level" for ActionMove.
            SrcParentObjId = -1
        End If
        If DestintaionObjectID = -1 AndAlso DestObj Is Nothing Then
            Res = -1
        ElseIf DestintaionObjectID = -1 Then
            ' Builds a fresh object of the current parent's type, so the picker lists candidate
            ' parents of the same kind.
            DestTypName = TypeName(DestObj)
            SelectObj = DirectCast(XNewObject(DestTypName), PLLIB.IBrowsable)
            SelectObj.Refresh()
            Farr = UserSelectMultiple(SelectObj, True, 1, GLOB.AXLentAdmin.GetLabel("MOVE_FROM_TO", [Cobj].TypeName, DestObj.TypeName), , , mdiMain, , , New Object() {6000, 4000})
            If IsArray(Farr) Then
                ' Only the first selected ID is used. A non-array result means the selection was
                ' cancelled.
                Res = CInt(Farr(LBound(Farr)))
            Else
                Res = -1
            End If
        Else
            Res = DestintaionObjectID
        End If
        If Res <> -1 Then
            If ObjMove.UseGenericMoveAction Then
                ' The generic move rewrites the parent key column of this one row directly.
                ' Non-generic objects do their own move and also get the old parent ID.
                SQL = "UPDATE [" & ObjMove.SVDEntityName & "]" & vbNewLine & "SET [" & ObjMove.ParentKeyField & "] = " & Res & vbNewLine & "WHERE id = " & [Cobj].ID
                GData.ExecTransaction(SQL)
                MoveIMoveable = Res
            Else
                MoveIMoveable = ObjMove.ActionMove(SrcParentObjId, Res)
            End If
        Else
            MoveIMoveable = 0
        End If

    End Function

End Module
