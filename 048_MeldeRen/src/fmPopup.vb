''' <summary>
''' Creates the form only by running InitializeComponent to set up its controls, with no further
''' logic of its own.
''' </summary>
Public Class fmPopup

    Public Sub New()
        InitializeComponent()

    End Sub

End Class
