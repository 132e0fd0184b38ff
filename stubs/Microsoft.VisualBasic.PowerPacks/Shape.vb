' Stands in for Microsoft.VisualBasic.PowerPacks.Shape of the Visual Basic Power Packs: a shape
' drawn by its ShapeContainer, with a border (colour, width, dash style), visibility, z-order
' and a Click that the container raises when the mouse hits the shape.
Public MustInherit Class Shape
    Inherits Component

    Private mParent As ShapeContainer
    Private mBorderColor As Color = SystemColors.WindowText
    Private mBorderStyle As DashStyle = DashStyle.Solid
    Private mBorderWidth As Integer = 1
    Private mVisible As Boolean = True

    Public Event Click As EventHandler

    Public Property Name As String

    Public Property Parent As ShapeContainer
        Get
            Return mParent
        End Get
        Set(ByVal value As ShapeContainer)
            If value Is mParent Then Return
            If mParent IsNot Nothing Then mParent.Shapes.Remove(Me)
            If value IsNot Nothing Then value.Shapes.Add(Me)
        End Set
    End Property

    Friend Sub SetParent(ByVal value As ShapeContainer)
        mParent = value
    End Sub

    Public Property BorderColor As Color
        Get
            Return mBorderColor
        End Get
        Set(ByVal value As Color)
            mBorderColor = value : Invalidate()
        End Set
    End Property

    Public Property BorderStyle As DashStyle
        Get
            Return mBorderStyle
        End Get
        Set(ByVal value As DashStyle)
            mBorderStyle = value : Invalidate()
        End Set
    End Property

    Public Property BorderWidth As Integer
        Get
            Return mBorderWidth
        End Get
        Set(ByVal value As Integer)
            mBorderWidth = value : Invalidate()
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal value As Boolean)
            mVisible = value : Invalidate()
        End Set
    End Property

    ''' <summary>Puts the shape behind the other shapes of its container.</summary>
    Public Sub SendToBack()
        If mParent Is Nothing Then Return
        mParent.Shapes.MoveTo(Me, 0)
    End Sub

    ''' <summary>Puts the shape in front of the other shapes of its container.</summary>
    Public Sub BringToFront()
        If mParent Is Nothing Then Return
        mParent.Shapes.MoveTo(Me, mParent.Shapes.Count - 1)
    End Sub

    Public Sub Invalidate()
        If mParent IsNot Nothing Then mParent.Invalidate()
    End Sub

    Protected Function BorderPen() As Pen
        Return New Pen(mBorderColor, Math.Max(1, mBorderWidth)) With {.DashStyle = mBorderStyle}
    End Function

    Friend MustOverride Sub Draw(ByVal g As Graphics)

    Friend MustOverride Function HitTest(ByVal x As Integer, ByVal y As Integer) As Boolean

    Friend Sub RaiseClick(ByVal e As EventArgs)
        RaiseEvent Click(Me, e)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso mParent IsNot Nothing Then mParent.Shapes.Remove(Me)
        MyBase.Dispose(disposing)
    End Sub

End Class
