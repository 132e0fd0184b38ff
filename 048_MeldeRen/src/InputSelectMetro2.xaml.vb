Imports System.Data
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class InputSelectMetro2

    Sub New()
        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Builds a 100-row, two-column table whose cells each hold a one-item Tuple; for example, row
    ''' 3 column 2 holds "Row3C2". AcceptChanges marks every row as unchanged.
    ''' </summary>
    Private Shared Function GetDummyData() As DataTable
        Dim dtSelection As New DataTable("SelectionItems")
        dtSelection.Columns.Add(New DataColumn("Column1", GetType(Tuple(Of String))))
        dtSelection.Columns.Add(New DataColumn("Column2", GetType(Tuple(Of String))))

        For i As Integer = 1 To 100
            Dim NewRow As DataRow = dtSelection.NewRow
            NewRow.Item("Column1") = New Tuple(Of String)("Row" & i & "C1")
            NewRow.Item("Column2") = New Tuple(Of String)("Row" & i & "C2")
            dtSelection.Rows.Add(NewRow)
        Next
        dtSelection.AcceptChanges()
        Return dtSelection
    End Function

    Private Sub dataGrid1_AutoGeneratingColumn(sender As Object, e As DataGridAutoGeneratingColumnEventArgs)
        Dim dgc As New DataRowColumn(e.PropertyName)
        dgc.Header = e.Column.Header
        dgc.CellTemplate = DirectCast(Me.Resources("MyDataTemplate"), DataTemplate)
        e.Column = DirectCast(dgc, DataGridColumn)
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Each caption uses its resource text, with the given default as fallback.
        lblDescription.Content = GetResValue("SELECT_A_VALUE_INPUTSELECT", "Select a Value")
        btnOK.Content = GetResValue("OK_INPUTSELECT", "OK")
        btnCancel.Content = GetResValue("CANCEL_INPUTSELECT", "Cancel")
    End Sub

End Class

''' <summary>
''' To have the grid column binding we need to have access to 
''' the current DataRow.
''' </summary>
Public Class DataRowColumn
    Inherits DataGridTemplateColumn

    Public Sub New(column As String)
        Me.ColumnName = column
    End Sub

    Private m_ColumnName As String
    Public Property ColumnName() As String
        Get
            Return m_ColumnName
        End Get
        Private Set(value As String)
            m_ColumnName = value
        End Set
    End Property

    Protected Overrides Function GenerateElement(cell As DataGridCell, dataItem As Object) As FrameworkElement
        ' The item must be a DataRowView, or DirectCast throws. Indexing by ColumnName gives the
        ' cell value, which becomes the cell's DataContext and the item passed to the base
        ' template.
        Dim semanticData As Object = DirectCast(dataItem, DataRowView)(ColumnName)
        cell.DataContext = semanticData
        Return MyBase.GenerateElement(cell, semanticData)
    End Function
End Class
