''' <summary>
''' A row set row whose only own content is display text, given when it is constructed.
''' </summary>
Public Class RowSetTextRow
    Inherits RowSetRowBase
    Public Sub New(ByVal text As String)
        Me.Text = text
    End Sub

    Public Property Text As String
End Class
