' Shows progress in one shared status form, created on the first call and reused by later ones. A
' Value of -1 hides, closes and discards it, so the next call builds a fresh form.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module modSimpleStatus

    Private frmSimpleStatus As frmSimpleStatus

    Public Sub ShowSimpleProgress(ByVal Value As Integer, ByVal Max As Integer, ByVal Min As Integer, ByVal Title As String)

        If frmSimpleStatus Is Nothing Then frmSimpleStatus = New frmSimpleStatus

        If Value = -1 Then
            frmSimpleStatus.Hide()
            frmSimpleStatus.Close()
            frmSimpleStatus = Nothing
        Else
            ' The title and centring are applied only when the form is first shown; later titles
            ' still reach the caption below.
            If Not frmSimpleStatus.Visible Then
                frmSimpleStatus.Text = Title
                frmSimpleStatus.StartPosition = FormStartPosition.CenterScreen
                frmSimpleStatus.Show()
                Application.DoEvents()
            End If

            Dim dblPercent As Double

            With frmSimpleStatus.prgX
                .Minimum = Min
                .Maximum = Max
                ' The progress bar throws an exception for a Value outside Min to Max.
                .Value = Value
            End With

            ' The percentage is taken across the range from Min to Max. For example, Value 30,
            ' Min 0 and Max 120 give 25. An empty range counts as complete.
            If Max <> Min Then
                dblPercent = CInt(100 * ((CDbl(Value) - Min) / (CDbl(Max) - Min)))
            Else
                dblPercent = 100
            End If

            With frmSimpleStatus
                ' The front label is sized as a fraction of the back label, so a 200-pixel back at
                ' 25 percent gives 50 pixels.
                .lblPrgFront.Width = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(.lblPrgBack.Width) * (dblPercent / 100)))
                .Text = dblPercent & " % - " & Title
                .TopMost = True
            End With

            Application.DoEvents()
        End If

    End Sub

End Module
