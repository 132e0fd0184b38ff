Imports System.ComponentModel
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic.Compatibility.VB6

<ProvideProperty("Index", GetType(Microsoft.VisualBasic.PowerPacks.RectangleShape))> _
Friend Class RectangleShapeArray
    Inherits BaseControlArray
    Implements IExtenderProvider

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New(Container)
    End Sub

    Public Function CanExtend(ByVal Target As Object) As Boolean Implements System.ComponentModel.IExtenderProvider.CanExtend
        If TypeOf Target Is RectangleShape Then
            Return BaseCanExtend(Target)
        End If
    End Function

    Public Function GetIndex(ByVal o As RectangleShape) As Short
        Return BaseGetIndex(o)
    End Function

    Public Sub SetIndex(ByVal o As RectangleShape, ByVal Index As Short)
        BaseSetIndex(o, Index, False)
    End Sub

    Public Function ShouldSerializeIndex(ByVal o As RectangleShape) As Boolean
        Return BaseShouldSerializeIndex(o)
    End Function

    Public Sub ResetIndex(ByVal o As RectangleShape)
        BaseResetIndex(o)
    End Sub

    Public Sub Load(ByVal Index As Short)
        MyBase.Load(Index)
        Item(0).Parent.Shapes.Add(Item(Index))
    End Sub

    Public Sub Unload(ByVal Index As Short)
        Item(0).Parent.Shapes.Remove(Item(Index))
        MyBase.Unload(Index)
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Short) As RectangleShape
        Get
            Item = CType(BaseGetItem(Index), RectangleShape)
        End Get
    End Property

    Public Event Click As EventHandler

    Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
        Dim ctl As RectangleShape = CType(o, RectangleShape)
        If Not IsNothing(ClickEvent) Then
            AddHandler ctl.Click, ClickEvent
        End If
    End Sub

    Protected Overrides Function GetControlInstanceType() As System.Type
        Return GetType(RectangleShape)
    End Function
End Class
