Imports System.Windows
Imports System.Windows.Controls
Imports Evdavia.XLBI

Namespace Global.Evdavia.NET.WPFUI.Metro

    ''' <summary>
    ''' Edits one row set of the layout wizard: its rows in the row set grid, with Save, Back and
    ''' Help. Save writes the row set into the workbook when every calculation row parses.
    ''' </summary>
    Public Class RowSetEditor
        Inherits UserControl

        Public Event OnRowSetSave(ByVal sender As Object, ByVal e As RowSetEventArgs)
        Public Event OnBackClick(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ShowHelpFile(ByVal sender As Object, ByVal e As EventArgs)

        Private ReadOnly _workbook As Object
        Private ReadOnly _rowSet As RowSet
        Private ReadOnly _header As New TextBlock With {.FontSize = 16, .Margin = New Thickness(0, 0, 0, 6)}

        Public Sub New(ByVal Workbook As Object, ByVal RowSetToEdit As RowSet, ByVal Configuration As Global.ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration.RDAConfiguration)
            _workbook = Workbook
            _rowSet = RowSetToEdit
            Dim grid As New RowSetGrid
            Dim data As RowSetData = grid.DataSource
            For Each row As RowSetRowBase In _rowSet.Rows
                Dim calcRow As RowSetCalcRow = TryCast(row, RowSetCalcRow)
                data.RowSetItems.Add(New RowSetItem(row.ID, If(calcRow Is Nothing, row.RowCode, calcRow.Text), row.GetType().Name, If(calcRow Is Nothing, "", calcRow.Calculation), False))
            Next

            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
            buttons.Children.Add(MakeButton(MeldeRen.modResource.GetResValue("EVDAVIAWIZARD_ROWSET_SAVE", "Save"), Sub() SaveRowSetIfValid()))
            buttons.Children.Add(MakeButton(MeldeRen.modResource.GetResValue("EVDAVIAWIZARD_ROWSET_BACK", "Back"), Sub() RaiseEvent OnBackClick(Me, EventArgs.Empty)))
            buttons.Children.Add(MakeButton(MeldeRen.modResource.GetResValue("EVDAVIAWIZARD_ROWSET_HELP", "Help"), Sub() RaiseEvent ShowHelpFile(Me, EventArgs.Empty)))

            Dim panel As New DockPanel
            DockPanel.SetDock(_header, Dock.Top)
            DockPanel.SetDock(buttons, Dock.Bottom)
            panel.Children.Add(_header)
            panel.Children.Add(buttons)
            panel.Children.Add(grid)
            Content = panel
        End Sub

        Public Property Header As String
            Get
                Return _header.Text
            End Get
            Set(ByVal value As String)
                _header.Text = value
            End Set
        End Property

        Private Function MakeButton(ByVal Text As String, ByVal OnClick As Action) As Button
            Dim btn As New Button With {.Content = Text, .MinWidth = 75, .Margin = New Thickness(4)}
            AddHandler btn.Click, Sub(s, e) OnClick()
            Return btn
        End Function

        ''' <summary>
        ''' Saves the row set when each calculation row parses; otherwise shows the first error.
        ''' </summary>
        Public Sub SaveRowSetIfValid()
            For Each calcRow As RowSetCalcRow In _rowSet.Rows.OfType(Of RowSetCalcRow)()
                Dim result As ExpressionParser.ParseResult = _rowSet.ParseCalculation(calcRow.Calculation)
                If Not result.Success Then
                    MeldeRen.modCommon.AppErrorHandler(calcRow.Text & ": " & calcRow.Calculation)
                    Exit Sub
                End If
            Next
            _rowSet.SaveToWorkbook(_workbook)
            RaiseEvent OnRowSetSave(Me, New RowSetEventArgs(_rowSet))
        End Sub

    End Class

End Namespace
