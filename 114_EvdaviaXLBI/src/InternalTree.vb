''' <summary>
''' Holds a forest of generic nodes whose top-level nodes sit in Nodes, each TreeNode owning its own
''' child list. NodesToList flattens the whole structure depth-first, putting each node before its
''' children. TreeNode computes its depth from its parent once at construction but does not link
''' itself into the parent or the tree, so callers add it to the right Nodes list themselves.
''' TreeNodeList is a List whose Add and Remove simply forward to the base list.
''' </summary>
Public Class Tree(Of T)
    Private mlst As List(Of TreeNode(Of T))
    Public Sub New()

        mlst = New List(Of TreeNode(Of T))
    End Sub

    Public ReadOnly Property Nodes As List(Of TreeNode(Of T))
        Get
            Return mlst
        End Get
    End Property

    ''' <summary>
    ''' Recursive pre-order walk, so roots R1 (with children C1 and C2) and R2 give R1, C1, C2, R2.
    ''' </summary>
    Private Function GetNodesAsList(nodesList As List(Of TreeNode(Of T))) As List(Of TreeNode(Of T))

        Dim stLst As New List(Of TreeNode(Of T))

        For Each node In nodesList

            stLst.Add(node)
            Dim lst As List(Of TreeNode(Of T)) = GetNodesAsList(node.Nodes)
            stLst.AddRange(lst)

        Next

        Return stLst

    End Function

    Public Function NodesToList() As List(Of TreeNode(Of T))

        Return GetNodesAsList(Me.Nodes)

    End Function
End Class

Public Class TreeNode(Of T)
    Private mobjValue As T
    Private mlstNodes As List(Of TreeNode(Of T))
    Private mstrText As String
    Private mnodParent As TreeNode(Of T)
    Private mintNodeLevel As Integer

    Public Sub New(nodeValue As T, parent As TreeNode(Of T), tree As Tree(Of T))

        mobjValue = nodeValue

        mnodParent = parent

        mlstNodes = New List(Of TreeNode(Of T))

        If parent Is Nothing Then
            mintNodeLevel = 1
        Else
            ' The level is fixed here, with a root at 1 and its child at 2, and it is not
            ' recomputed if the node is later placed elsewhere.
            mintNodeLevel = parent.NodeLevel + 1
        End If

    End Sub

    Public ReadOnly Property Parent As TreeNode(Of T)
        Get
            Return mnodParent
        End Get
    End Property

    Public ReadOnly Property Nodes As List(Of TreeNode(Of T))
        Get
            Return mlstNodes
        End Get
    End Property

    ReadOnly Property Value As T
        Get
            Return mobjValue
        End Get
    End Property

    Public Property ID() As String
        Get
            Return mstrText
        End Get
        Set(ByVal Value As String)
            mstrText = Value
        End Set
    End Property

    Public ReadOnly Property NodeLevel As Integer
        Get
            Return mintNodeLevel
        End Get
    End Property
End Class

Public Class TreeNodeList(Of T)
    Inherits List(Of T)

    Public Overloads Sub Add(item As T)
        MyBase.Add(item)
    End Sub

    Public Overloads Sub Remove(item As T)
        MyBase.Remove(item)
    End Sub
End Class
