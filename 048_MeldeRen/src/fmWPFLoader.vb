''' <summary>
''' Form that closes itself as soon as it is first shown.
''' </summary>
Public Class fmWPFLoader

    Private Sub fmWPFLoader_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        Me.Close()
    End Sub
End Class
