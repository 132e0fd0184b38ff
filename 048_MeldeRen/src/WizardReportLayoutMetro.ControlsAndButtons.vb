' Handles the layout wizard's buttons and category radio buttons: clearing one layout option,
' filtering the data item list by category, opening grouping, forwarding calculation buttons to
' the formula handlers, clearing text columns and raising help requests. A category click empties
' the text filter and runs ExecuteFilter, stores the radio's Content in spGroupItems.Tag, then
' sets or removes a predicate on lstDataItems. After that it queues
' LoadMeasureColumnsFilterDispatcher on ddcHost's dispatcher at Background priority.
' spGroupItems.Tag is shared state: CategoryFilterColumnItems reads it as the chosen category, and
' the value "NOEVENT" makes the next category click do nothing.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports Evdavia.XLBI

Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class attach to these elements' events.
    ''' </summary>
    Friend WithEvents userControl As MeldeRen.WizardReportLayoutMetro
    Friend WithEvents canvas As System.Windows.Controls.Canvas
    Friend WithEvents border4 As System.Windows.Controls.Border
    Friend WithEvents layoutDesign As System.Windows.Controls.TabItem
    Friend WithEvents borderData As System.Windows.Controls.Border
    Friend WithEvents gridLayout As System.Windows.Controls.Grid
    Friend WithEvents border1 As System.Windows.Controls.Border
    Friend WithEvents gridBoard As System.Windows.Controls.Grid
    Friend WithEvents gridColumnsGroup As System.Windows.Controls.Grid
    Friend WithEvents borderColumns As System.Windows.Controls.Border
    Friend WithEvents ddcHost As MeldeRen.dragPanelCanvas
    Friend WithEvents lblColumns As System.Windows.Controls.Label
    Friend WithEvents ColumnGroupSelector As System.Windows.Controls.Border
    Friend WithEvents tbGroupColumnsDesc As System.Windows.Controls.TextBlock
    Friend WithEvents tbGroupBy As System.Windows.Controls.TextBlock
    Friend WithEvents btnSelectColumnGroup As System.Windows.Controls.Button
    Friend WithEvents btnClearColumnGroup As System.Windows.Controls.Button
    Friend WithEvents rectColumnLeft As System.Windows.Shapes.Rectangle
    Friend WithEvents rectColumnRight As System.Windows.Shapes.Rectangle
    Friend WithEvents loadAnimColumns As MeldeRen.LoadingAnimation
    Friend WithEvents gridBreadCrumbs As System.Windows.Controls.Grid
    Friend WithEvents borderColumns1 As System.Windows.Controls.Border
    Friend WithEvents tbReportName As System.Windows.Controls.TextBlock
    Friend WithEvents gridTextColumnsGroup As System.Windows.Controls.Grid
    Friend WithEvents borderLeftColumns As System.Windows.Controls.Border
    Friend WithEvents ddcHostLeft As MeldeRen.dragPanelCanvas
    Friend WithEvents lblTextColumns As System.Windows.Controls.TextBlock
    Friend WithEvents rectLeftColumnLeft As System.Windows.Shapes.Rectangle
    Friend WithEvents rectLeftColumnRight As System.Windows.Shapes.Rectangle
    Friend WithEvents gridRowsGroup As System.Windows.Controls.Grid
    Friend WithEvents borderRows As System.Windows.Controls.Border
    Friend WithEvents lblRows As System.Windows.Controls.Label
    Friend WithEvents SecondGroupBy As System.Windows.Controls.Border
    Friend WithEvents tbRowGrouping2 As System.Windows.Controls.TextBlock
    Friend WithEvents borderRowGrouping2Value As System.Windows.Controls.Border
    Friend WithEvents tbRowGroup2Desc As System.Windows.Controls.TextBlock
    Friend WithEvents borderSelect2 As System.Windows.Controls.Border
    Friend WithEvents btnSelectR2 As System.Windows.Controls.Button
    Friend WithEvents border15 As System.Windows.Controls.Border
    Friend WithEvents btnRowGrouping4 As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents border13 As System.Windows.Controls.Border
    Friend WithEvents btnRowGrouping2 As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents ThirdGroupBy As System.Windows.Controls.Border
    Friend WithEvents tbThenGroupBy As System.Windows.Controls.TextBlock
    Friend WithEvents tbRowGroup3Desc As System.Windows.Controls.TextBlock
    Friend WithEvents borderSelect3 As System.Windows.Controls.Border
    Friend WithEvents btnSelectR3 As System.Windows.Controls.Button
    Friend WithEvents border16 As System.Windows.Controls.Border

    ' ----------------------------------------------------------------- '
    Private Sub btnLayoutClear_Click(sender As Object, e As RoutedEventArgs)
        'necessary to set the items to 0 to disable the save rule that places the item in the report
        Try
            ' OriginalSource is taken to be the clicked Button; any other type fails the
            ' conversion and lands in the Catch. Its DataContext is the option item bound to that
            ' button.
            Dim control As Button = e.OriginalSource
            Dim source As Evdavia.Engines.cReportOptionItemDataMetro = control.DataContext

            'NOTE: column order selector for list data items (aka text columns and rows)
            If source.LookupType = ParameterLookup.LookupTypes.cbigINTEGERGRID Then
                ' An integer-grid lookup is cleared by saving an empty string. Every other lookup
                ' type is cleared by saving an empty integer list.
                source.Save("")
            Else
                source.Save(New List(Of Integer)())
            End If
        Catch ex As Exception
            ' Errors are reported by message only and not rethrown, so the option keeps whatever
            ' value it had before the failure.
            AppErrorHandler(ex.Message)
        End Try
    End Sub
    ' ------------------------------------------------------------- '
    Private Sub rbColumnGrouping_Click(sender As Object, e As RoutedEventArgs)
        ' "NOEVENT" marks one click to ignore. The tag is reset to Nothing, so only that single
        ' click is skipped and the current filter stays as it is.
        If spGroupItems.Tag = "NOEVENT" Then
            spGroupItems.Tag = Nothing
            Return
        End If

        'clear text field filter
        txtFilter.Text = ""
        ' The text box is emptied and ExecuteFilter is run before the category filter changes, so
        ' a leftover search text is not kept when the category changes.
        ExecuteFilter()

        Dim radio As RadioButton = DirectCast(e.OriginalSource, RadioButton)
        Dim radioContent As String = radio.Content
        Dim tagValue As String = radio.Tag
        ' The radio's Content becomes the category key that CategoryFilterColumnItems compares
        ' against. Its Tag only decides the branch. For example, Tag "all" removes the filter and
        ' shows every item, while Content "Sales" with any other Tag keeps only items whose
        ' Category equals "Sales".
        spGroupItems.Tag = radioContent
        If tagValue = "all" Then
            RemoveCategoryFilter()
        Else
            FilterColumnsByCategory()
        End If


    End Sub
    ' ------------------------------------------------------------- '
    Private Sub FilterColumnsByCategory()
        'NOTE: applies the filter on the  list data items (aka text columns and rows, and column rowset group selector
        Me.Cursor = Cursors.Wait
        ' Setting Filter makes the view test each item through CategoryFilterColumnItems right
        ' away. The wait cursor covers this synchronous refresh.
        lstDataItems.Items.Filter = New Predicate(Of Object)(AddressOf CategoryFilterColumnItems)
        Me.Cursor = Cursors.Arrow
        Dim d As New TheDelegate(AddressOf LoadMeasureColumnsFilterDispatcher)
        ' The measure column reload is queued at Background priority rather than called directly,
        ' so it runs after the current click handling has finished.
        ddcHost.Dispatcher.BeginInvoke(d, Windows.Threading.DispatcherPriority.Background)
    End Sub
    ' ------------------------------------------------------------- '
    Private Sub RemoveCategoryFilter()
        'NOTE: removes the filter on the  list data items (aka text columns and rows, and column rowset group selector
        Me.Cursor = Cursors.Wait
        ' The check avoids resetting Filter when no category filter is set.
        If lstDataItems.Items.Filter IsNot Nothing Then
            lstDataItems.Items.Filter = Nothing
        End If
        Me.Cursor = Cursors.Arrow
        Dim d As New TheDelegate(AddressOf LoadMeasureColumnsFilterDispatcher)
        ddcHost.Dispatcher.BeginInvoke(d, Windows.Threading.DispatcherPriority.Background)
    End Sub
    ' ------------------------------------------------------------- '
    Private Function CategoryFilterColumnItems(param As Object) As Boolean
        'NOTE: filters on the  list data items (aka text columns and rows, and column rowset group selector
        Try
            ' A missing or empty category keeps every item. This happens, for example, right after
            ' a "NOEVENT" click has reset the tag to Nothing.
            If String.IsNullOrEmpty(spGroupItems.Tag) Then
                Return True
            End If
            ' TryCast gives Nothing for an item of another type. Reading Category on it then falls
            ' into the Catch, which reports the error, and the function returns its default False,
            ' so that item is hidden.
            Dim item As Evdavia.Engines.cReportLayoutItemDataMetro = TryCast(param, Evdavia.Engines.cReportLayoutItemDataMetro)
            If item.Category = spGroupItems.Tag Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Function
    ' ------------------------------------------------------------- '
    Private Sub btnAddMultiple_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnAddMultiple.Click
        ' Opens the grouping border with False as its argument.
        OpenBorderGrouping(False)
    End Sub
    ' ------------------------------------------------------------- '
    Private Function DoesRowSetExist(ByVal rowsetName As String) As Boolean
        ' Looks the rowset up by name in the workbook currently active in the add-in's Excel
        ' application.
        Dim existingRowset As RowSet = (New RowSetManager(Globals.ThisAddIn.Application.ActiveWorkbook)).GetExistingRowset(rowsetName)
        ' A rowset counts as missing only when it has both no name and no rows. A named empty
        ' rowset, or a nameless one that has rows, counts as existing. The non-short-circuit And
        ' evaluates both sides.
        If (existingRowset.Name Is Nothing And existingRowset.Rows.Count = 0) Then
            Return False
        Else
            Return True
        End If
    End Function
    ' ------------------------------------------------------------- '
    Private Sub btnAddRowCalculation_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnAddRowCalculation.Click
        ' Reuses the row context menu's New Formula handler, passing the button as sender with
        ' fresh EventArgs.
        tbThisRow_ContextMenu_NewFormula_Click(sender, New EventArgs())
    End Sub
    ' ------------------------------------------------------------- '
    Private Sub btnAddColumnCalculation_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnAddColumnCalculation.Click
        ' Same as the row button, but through the column context menu's New Formula handler.
        tbThis_ContextMenu_NewFormula_Click(sender, New EventArgs())
    End Sub
    ' ------------------------------------------------------------- '
    Private Sub btnClearAllTextColumns_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnClearAllTextColumns.Click
        Me.Cursor = Cursors.Wait
        ' The wait cursor is shown only while ClearChildren runs on the left text-column host.
        ddcHostLeft.ClearChildren()
        Me.Cursor = Cursors.Arrow
    End Sub
    ' ------------------------------------------------------------- '
    Private Sub ddcHostLeft_RemoveAllPanels()
        ' Visits each text data item and looks up its "LeftColumn" toggle. Items without a toggle
        ' are skipped.
        For Each item As Object In lstDataItemsText.Items
            Dim btnFocused As ToggleButton
            btnFocused = GetToggleButton(item, "LeftColumn")
            If Not IsNothing(btnFocused) Then
                If btnFocused.IsChecked Then
                    btnFocused.IsChecked = False
                    ' The toggle is unchecked first and then ClickToggleButton is called, so each
                    ' checked toggle goes through the same handling as a user click.
                    ClickToggleButton(btnFocused, "LeftColumn")
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' All four help buttons raise ButtonClicked with the same key and an empty second argument, so
    ''' the listener cannot tell which section asked for help.
    ''' </summary>
    Private Sub btnColumnsHelp_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnColumnsHelp.Click
        RaiseEvent ButtonClicked("LAYOUT_GENERATOR_HELP", "")
    End Sub
    Private Sub btnRowsHelp_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnRowsHelp.Click
        RaiseEvent ButtonClicked("LAYOUT_GENERATOR_HELP", "")
    End Sub
    Private Sub btnTextColumnsHelp_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnTextColumnsHelp.Click
        RaiseEvent ButtonClicked("LAYOUT_GENERATOR_HELP", "")
    End Sub
    Private Sub btnLayoutOptionsHelp_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnLayoutOptionsHelp.Click
        RaiseEvent ButtonClicked("LAYOUT_GENERATOR_HELP", "")
    End Sub

End Class
