' Stands in for Microsoft.VisualBasic.PowerPacks.RectangleShape of the Visual Basic Power Packs: a
' rectangle at Location with Size in its container's coordinates. Its back and fill stay
' transparent (the Power Packs' default styles), so only the border is drawn; BackColor and
' FillColor are kept for the styles that would show them.
Public Class RectangleShape
    Inherits Shape

    Private mBounds As New Rectangle(0, 0, 75, 23)

    Public Property BackColor As Color = SystemColors.Control

    Public Property FillColor As Color = Color.Black

    Public Property Location As Point
        Get
            Return mBounds.Location
        End Get
        Set(ByVal value As Point)
            mBounds.Location = value : Invalidate()
        End Set
    End Property

    Public Property Size As Size
        Get
            Return mBounds.Size
        End Get
        Set(ByVal value As Size)
            mBounds.Size = value : Invalidate()
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly Property Height As Integer
        Get
            Return mBounds.Height
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property Width As Integer
        Get
            Return mBounds.Width
        End Get
    End Property

    Friend Overrides Sub Draw(ByVal g As Graphics)
        Using p As Pen = BorderPen()
            g.DrawRectangle(p, mBounds.X, mBounds.Y, mBounds.Width - 1, mBounds.Height - 1)
        End Using
    End Sub

    Friend Overrides Function HitTest(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return mBounds.Contains(x, y)
    End Function

End Class
