Imports System.Collections

Public Class ucListViewItemSorter
    Implements IComparer

    ''' <summary>
    ''' Defaults to 0, so the parameterless constructor sorts by each item's own text, SubItems(0).
    ''' </summary>
    Private col As Integer = 0

    Public Sub New()

    End Sub

    Public Sub New(ByVal column As Integer)
        Me.col = column
    End Sub

    ''' <summary>
    ''' Both arguments must be ListViewItems having a subitem at col, or the cast or index throws;
    ''' order is ascending and culture-sensitive.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        ' This compares the column's text, so "10" sorts before "9".
        Return [String].Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text)

    End Function

End Class
