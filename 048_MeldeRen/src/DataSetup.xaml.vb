''' <summary>
''' Toggles two list-item width resources between a small and a large value on button clicks,
''' keeping each button's current state in its Tag.
''' </summary>
Public Class DataSetup

    Private Const SmallValue As Double = 70
    Private Const LargeValue As Double = 102
    Private Const SmallValueCustom As Double = 78
    Private Const LargeValueCustom As Double = 102

    Private Sub btnItemSize_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnItemSize.Click
        ' An empty Tag means the small width is in effect, so a click widens items to 102 and
        ' marks the Tag LARGE.
        If btnItemSize.Tag = "" Then
            Me.Resources("ListboxItemWidth") = LargeValue
            btnItemSize.Tag = "LARGE"
        Else
            Me.Resources("ListboxItemWidth") = SmallValue
            btnItemSize.Tag = ""
        End If
    End Sub

    Private Sub btnCustomItemSize_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnCustomItemSize.Click
        ' This works the same way for the custom width, switching between 78 and 102.
        If btnCustomItemSize.Tag = "" Then
            Me.Resources("ListboxItemWidthCustom") = LargeValueCustom
            btnCustomItemSize.Tag = "LARGE"
        Else
            Me.Resources("ListboxItemWidthCustom") = SmallValueCustom
            btnCustomItemSize.Tag = ""
        End If
    End Sub

End Class
