''' <summary>
''' Interaction logic for MacroVisualizer.xaml
''' </summary>

Public Class MacroVisualizer

End Class
