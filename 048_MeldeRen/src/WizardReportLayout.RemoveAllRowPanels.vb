' Closes every open row panel in the report layout: the grouping and quarter borders are closed
' when their button Tag is non-empty, each checked row toggle in the standard and custom lists is
' unchecked and passed to ClickToggleButton, and the info text is cleared.
Imports System
Imports System.Windows
Imports System.Windows.Controls

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters


Imports System.Windows.Shapes

Imports Microsoft.Win32

Partial Public Class WizardReportLayout
    Inherits System.Windows.Controls.UserControl
    Implements iMenuChild

#Region " Controls "

#End Region

    Private Sub ddcvHostRows_RemoveAllPanels()
        If Not btnGrouping.Tag = "" Then
            CloseBorderGrouping()
        End If

        If Not btnQuarters.Tag = "" Then
            CloseBorderGroupingQ()
        End If

        ' Items with no toggle, or with an unchecked one, are skipped, so ClickToggleButton runs
        ' only for panels that are open.
        For Each itemData In lstRowDataItems.Items
            Dim p2 As System.Windows.Controls.Primitives.ToggleButton = GetToggleButton(itemData, "RowGroup")
            If Not IsNothing(p2) Then
                If p2.IsChecked = True Then
                    ' The toggle is set off before ClickToggleButton is called, so that call
                    ' receives it already unchecked.
                    p2.IsChecked = False
                    ClickToggleButton(p2, "RowGroup")
                End If
            End If
        Next

        For Each itemData In Me.lstRowCustomItems.Items
            Dim p2 As System.Windows.Controls.Primitives.ToggleButton = GetToggleButton(itemData, "RowGroupCustom")
            If Not IsNothing(p2) Then
                If p2.IsChecked = True Then
                    p2.IsChecked = False
                    ClickToggleButton(p2, "RowGroupCustom")
                End If
            End If
        Next

        txtInfo.Text = ""
    End Sub

End Class
