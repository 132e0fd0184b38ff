' Sorts ListView rows by the text of one column, for use as a ListView's item sorter. Each pair of
' cells is compared as numbers if both parse as numbers, otherwise as dates if both parse as
' dates, otherwise as strings. Descending order swaps the operands instead of negating the result.
Option Strict Off

Imports System.Windows.Forms
Imports System.Runtime
Imports System
Public Class ListViewComparer
    Implements System.Collections.IComparer
    ''' <summary>
    ''' Zero-based index into SubItems, where index 0 is the item's own text.
    ''' </summary>
    Private m_ColumnNumber As Integer
    Private m_SortOrder As SortOrder

    ' Constructor.
    Public Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    ' Compare the items in the appropriate column
    ' for objects x and y.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim item_x As ListViewItem
        Dim item_y As ListViewItem
        Dim string_x As String
        Dim string_y As String
        Dim result As Integer


        ' Get the objects as ListViewItems.
        item_x = DirectCast(x, ListViewItem)
        item_y = DirectCast(y, ListViewItem)

        ' Get the corresponding sub-item values.
        If item_x.SubItems.Count <= m_ColumnNumber Then
            string_x = ""
        Else
            string_x = item_x.SubItems(m_ColumnNumber).Text
        End If
        If item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = item_y.SubItems(m_ColumnNumber).Text
        End If

        ' Compare them.
        If m_SortOrder = SortOrder.Ascending Then

            ' Numbers are tested before dates, so "2" and "10" compare as 2 < 10 rather than in
            ' string order. `And` evaluates both tests, with no short-circuit.
            If IsNumeric(string_x) And IsNumeric(string_y) Then
                result = CDbl(string_x).CompareTo(CDbl(string_y))
            ElseIf IsDate(string_x) And IsDate(string_y) Then
                result = DateTime.Parse(string_x).CompareTo(DateTime.Parse(string_y))
            Else
                ' This falls back to a case-sensitive, current-culture comparison. It is also used
                ' when only one of the two cells is numeric or a date.
                result = String.Compare(string_x, string_y)
            End If
        Else
            ' This branch mirrors the ascending one with the x and y values exchanged.
            If IsNumeric(string_x) And IsNumeric(string_y) Then
                result = CDbl(string_y).CompareTo(CDbl(string_x))
            ElseIf IsDate(string_x) And IsDate(string_y) Then
                result = DateTime.Parse(string_y).CompareTo(DateTime.Parse(string_x))
            Else
                result = String.Compare(string_y, string_x)
            End If

        End If
        Return result
    End Function

End Class
