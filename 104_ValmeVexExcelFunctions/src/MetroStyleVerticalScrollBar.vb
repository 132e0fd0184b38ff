''' <summary>
''' The thumb of MetroStyleList's scroll bar: a flat bar in ScrollBarColor that the list moves along its track.
''' </summary>
Friend Class MetroStyleVerticalScrollBar
    Inherits UserControl

    Private mclrScrollBarColor As Color

    Public Property ScrollBarColor As Color
        Get
            Return mclrScrollBarColor
        End Get
        Set(value As Color)
            mclrScrollBarColor = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Not mclrScrollBarColor.IsEmpty Then
            Using b As New SolidBrush(mclrScrollBarColor)
                e.Graphics.FillRectangle(b, 0, 0, Width, Height)
            End Using
        End If
    End Sub
End Class
