Public Class ExcelSafeRangeBatcher
    'Excel will error on a Union call into a function if the space between each range is char > 255, so keep each under 220
    Private mlstBatches As New List(Of String)
    Public Sub AddRange(rangeAsString As String)
        Dim astr() = Split(rangeAsString, ",")
        ' Later calls keep filling the last batch, so one batch can hold pieces from several
        ' calls.
        If mlstBatches.Count = 0 Then mlstBatches.Add("")
        For Each s In astr
            ' The check ignores the separator added next, so a batch may pass 220 by that much.
            If Len(mlstBatches(mlstBatches.Count - 1) & s) > 220 Then mlstBatches.Add("")
            If mlstBatches(mlstBatches.Count - 1) <> "" Then mlstBatches(mlstBatches.Count - 1) &= LanguageSpecifics.GetRangeSeparator
            mlstBatches(mlstBatches.Count - 1) &= s
        Next
    End Sub
    Public ReadOnly Property RangeBatchesList As List(Of String)
        Get
            Return mlstBatches
        End Get
    End Property
End Class
