''' <summary>
''' Fills a list view from a two-dimensional array, taking row 1 of each column as item text and row
''' 2 as its subitem; a non-array leaves the list empty, and both buttons only close the form.
''' </summary>
Public Class frmSelectDSN
    Public Sub Build(ByVal arrDSN)
        Dim l As Integer

        If IsArray(arrDSN) Then
            For l = 0 To arrDSN.GetUpperBound(1)
                Me.lvwDSN.Items.Add(arrDSN(1, l)).SubItems.Add(arrDSN(2, l))
            Next
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
