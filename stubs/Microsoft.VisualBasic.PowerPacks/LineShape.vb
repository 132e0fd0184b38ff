' Stands in for Microsoft.VisualBasic.PowerPacks.LineShape of the Visual Basic Power Packs: a line
' from (X1, Y1) to (X2, Y2) in its container's coordinates, drawn with the border pen.
Public Class LineShape
    Inherits Shape

    Private mX1, mY1, mX2, mY2 As Integer

    Public Property X1 As Integer
        Get
            Return mX1
        End Get
        Set(ByVal value As Integer)
            mX1 = value : Invalidate()
        End Set
    End Property

    Public Property Y1 As Integer
        Get
            Return mY1
        End Get
        Set(ByVal value As Integer)
            mY1 = value : Invalidate()
        End Set
    End Property

    Public Property X2 As Integer
        Get
            Return mX2
        End Get
        Set(ByVal value As Integer)
            mX2 = value : Invalidate()
        End Set
    End Property

    Public Property Y2 As Integer
        Get
            Return mY2
        End Get
        Set(ByVal value As Integer)
            mY2 = value : Invalidate()
        End Set
    End Property

    Friend Overrides Sub Draw(ByVal g As Graphics)
        Using p As Pen = BorderPen()
            g.DrawLine(p, mX1, mY1, mX2, mY2)
        End Using
    End Sub

    ''' <summary>True within half the border width plus two pixels of the line.</summary>
    Friend Overrides Function HitTest(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim dx As Double = mX2 - mX1, dy As Double = mY2 - mY1
        Dim len2 As Double = dx * dx + dy * dy
        Dim t As Double = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((x - mX1) * dx + (y - mY1) * dy) / len2)))
        Dim px As Double = mX1 + t * dx - x, py As Double = mY1 + t * dy - y
        Return Math.Sqrt(px * px + py * py) <= BorderWidth / 2.0 + 2
    End Function

End Class
