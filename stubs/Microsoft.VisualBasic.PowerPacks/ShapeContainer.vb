' Stands in for Microsoft.VisualBasic.PowerPacks.ShapeContainer and ShapeCollection of the Visual
' Basic Power Packs: a transparent control that fills its parent behind the parent's other
' controls, draws its shapes (first in the collection at the back) and raises Click on the
' front-most visible shape under the mouse.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms

Public Class ShapeContainer
    Inherits UserControl

    Private ReadOnly mShapes As ShapeCollection

    Public Sub New()
        mShapes = New ShapeCollection(Me)
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        BackColor = Color.Transparent
        Dock = DockStyle.Fill
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Shapes As ShapeCollection
        Get
            Return mShapes
        End Get
    End Property

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        MyBase.OnParentChanged(e)
        If Parent IsNot Nothing Then SendToBack()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = SmoothingMode.None
        For Each s As Shape In mShapes
            If s.Visible Then s.Draw(e.Graphics)
        Next
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        For i As Integer = mShapes.Count - 1 To 0 Step -1
            If mShapes(i).Visible AndAlso mShapes(i).HitTest(e.X, e.Y) Then
                mShapes(i).RaiseClick(EventArgs.Empty)
                Exit For
            End If
        Next
    End Sub

End Class

Public Class ShapeCollection
    Inherits Collection(Of Shape)

    Private ReadOnly mOwner As ShapeContainer

    Friend Sub New(ByVal Owner As ShapeContainer)
        mOwner = Owner
    End Sub

    Public Sub AddRange(ByVal Shapes As Shape())
        For Each s As Shape In Shapes
            Add(s)
        Next
    End Sub

    Friend Sub MoveTo(ByVal s As Shape, ByVal Position As Integer)
        Dim i As Integer = IndexOf(s)
        If i < 0 OrElse i = Position Then Return
        Items.RemoveAt(i)
        Items.Insert(Position, s)
        mOwner.Invalidate()
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Shape)
        If item.Parent IsNot Nothing AndAlso item.Parent IsNot mOwner Then item.Parent.Shapes.Remove(item)
        If Contains(item) Then Return
        MyBase.InsertItem(index, item)
        item.SetParent(mOwner)
        mOwner.Invalidate()
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim item As Shape = Me(index)
        MyBase.RemoveItem(index)
        item.SetParent(Nothing)
        mOwner.Invalidate()
    End Sub

    Protected Overrides Sub ClearItems()
        For Each s As Shape In Me
            s.SetParent(Nothing)
        Next
        MyBase.ClearItems()
        mOwner.Invalidate()
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Shape)
        Me(index).SetParent(Nothing)
        MyBase.SetItem(index, item)
        item.SetParent(mOwner)
        mOwner.Invalidate()
    End Sub

End Class
