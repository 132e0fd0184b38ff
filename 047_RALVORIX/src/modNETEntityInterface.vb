' Builds entity objects from tree node tags and adds tree nodes for entities.
' GetAEntityObjectFromNode splits a node's Tag with CTreeObjIdentifier into a class id and unique
' id, and GetAEntityObject sets those on an AEntityNodeObject and reads its Item with the
' connection string. ShowAIEntityTreeNode loads an entity, links it to the entity of its parent
' node's parent, and then adds either its children under ParentNode or a single node for itself at
' the top of the tree. The tags written there take the form ClsID.UniqueIdentifier, which is what
' GetAEntityObjectFromNode reads back later.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ALLIB

Module modNETEntityInterface

    Public Function GetAEntityObjectFromNode(ByRef NodeX As TreeNode, ConnectionString As String) As IAEntity

        Dim identifer As New CTreeObjIdentifier(NodeX.Tag)

        GetAEntityObjectFromNode = GetAEntityObject(identifer.ClassID, identifer.UniqueID, ConnectionString)

    End Function


    Public Function GetAEntityObject(ByVal ClassID As String, ByVal UniqueID As Object, ConnectionString As String) As IAEntity
        'Returns a NETEntityObject object from a classid 

        Dim AE As New AEntityNodeObject
        With AE
            .UniqueIdentifier = UniqueID
            .BaseType = ClassID

            ' Item resolves the entity using the class id and unique id set just above, so both
            ' must be assigned before it is read.
            GetAEntityObject = .Item(ConnectionString)
        End With

    End Function


    Public Sub ShowAIEntityTreeNode(ByRef TheTree As TreeView, _
                                        ByVal NodeIdentifier As CTreeObjIdentifier, _
                                        Optional ByVal ShowChildren As Boolean = False, _
                                        Optional ByRef ParentNode As TreeNode = Nothing, _
                                         Optional ConnectionString As String = "")

        Dim strClassID As String = NodeIdentifier.ClassID
        Dim vntNumber As Object = NodeIdentifier.UniqueID

        Dim AEntityObject As IAEntity = GetAEntityObject(strClassID, vntNumber, ConnectionString)

        If Not AEntityObject Is Nothing Then

            With AEntityObject

                'set the parent
                If Not ParentNode Is Nothing Then
                    ' The entity's Parent comes from the grandparent of ParentNode, so no parent
                    ' is set when ParentNode is a top-level node.
                    If Not ParentNode.Parent Is Nothing Then
                        .Parent = GetAEntityObjectFromNode(ParentNode.Parent, ConnectionString)
                    End If
                End If


                'Display all the Children
                If ShowChildren Then
                    If TypeOf AEntityObject Is IAFilterChildren Then
                        If CType(AEntityObject, IAFilterChildren).CanBeFiltered Then
                            ' The user types the filter before the children are read; InputBox
                            ' returns an empty string when cancelled, and that empty string
                            ' becomes the criteria.
                            CType(AEntityObject, IAFilterChildren).FilterCriteria = InputBox("Enter Filter")
                        End If
                    End If
                    If Not .Children Is Nothing Then
                        For Each ChildEntityObject As IAEntity In .Children

                            ' Throwing here stops the loop, but nodes already added for earlier
                            ' children stay in the tree.
                            If ChildEntityObject.ClsID Is Nothing Then
                                Throw New Exception("Class ID for object " & ChildEntityObject.Name & " is nothing.")
                            End If


                            ' Child nodes are added under ParentNode, so ShowChildren requires a
                            ' ParentNode; key and tag both hold ClsID.UniqueIdentifier, for
                            ' example class A1 with id 7 gives A1.7.
                            AddTreeNode(ParentNode.Nodes, ChildEntityObject.ClsID & "." & ChildEntityObject.UniqueIdentifier, _
                                                ChildEntityObject.Name, _
                                                ChildEntityObject.ClsID & "." & ChildEntityObject.UniqueIdentifier, _
                                                "Key : " & ChildEntityObject.UniqueIdentifier & " : Type : " & ChildEntityObject.TypeName, ChildEntityObject.TypeKEY)
                        Next
                    End If
                Else
                    ' For a top-level node the key comes from the loaded entity, while the tag is
                    ' built from the requested class id and number passed in through
                    ' NodeIdentifier.
                    AddTreeNode(TheTree.Nodes, .ClsID & "." & .UniqueIdentifier, _
                                                 .Name, _
                                                 strClassID & "." & vntNumber, _
                                                 "Key : " & .UniqueIdentifier & " : Type : " & .TypeName, .TypeKEY)
                End If


            End With

        End If

        AEntityObject = Nothing

    End Sub

    Public Function RefAIEntityTreeNode()
        Dim vntClsName As String

        Return vntClsName

    End Function

End Module
