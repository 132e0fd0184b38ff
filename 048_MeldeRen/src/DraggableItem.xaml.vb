''' <summary>
''' Builds the item only by calling InitializeComponent, which loads its XAML-defined layout; it
''' adds no behaviour of its own.
''' </summary>
Public Class DraggableItem

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
