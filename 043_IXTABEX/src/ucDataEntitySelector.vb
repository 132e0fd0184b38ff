' Shows data entities in a ListView so the user can pick one by its ID, and has a variant that
' lists "Pastel" names first. The constructor fills the list through the overridable Build, so a
' subclass's Build runs in its place. Each item's Tag holds the entity ID. SelectedObjectID reads
' and writes the selection through that Tag. A double-click raises SelectionMade, and clicking a
' column header sorts by that column and toggles the sort direction.
Imports FENVELIN

Public Class ucDataEntitySelector

    Public Event SelectionMade()
    ''' <summary>
    ''' The column currently sorted on, or Nothing before the first header click; while it is set,
    ''' its header text always carries a two-character "&gt; " or "&lt; " prefix.
    ''' </summary>
    Dim m_SortingColumn As ColumnHeader

    ''' <summary>
    ''' The Id and Name columns are added only when IncludeID is True. Empty search and order select
    ''' GetListOf(); any OrderByProperty selects GetListOf(SearchList, OrderByProperty) even when
    ''' SearchList is Nothing; otherwise GetSearchedListOf(SearchList) is used.
    ''' </summary>
    Friend Overridable Sub Build(ByRef objDataEntity As CDataEntity, Optional ByVal SearchList As Object = Nothing, Optional ByVal OrderByProperty As String = "", Optional ByVal IncludeID As Boolean = False)
        'Agregamos las columnas
        If IncludeID = True Then
            lstObjects.Columns.Add("Id")
            lstObjects.Columns.Add("Name", 330)
            lstObjects.FullRowSelect = True
            lstObjects.View = View.Details
        End If
        'Carga los objetos en el listview
        Dim theDataentity As Object
        Dim LVI As ListViewItem
        Dim theCollection As ArrayList

        'Añadimos los elementos
        If SearchList Is Nothing And OrderByProperty = "" Then
            theCollection = objDataEntity.GetListOf()
        ElseIf OrderByProperty <> "" Then
            theCollection = objDataEntity.GetListOf(SearchList, OrderByProperty)
        Else
            theCollection = objDataEntity.GetSearchedListOf(SearchList)
        End If
        For Each theDataentity In theCollection
            With lstObjects
                If IncludeID = True Then
                    LVI = .Items.Add(theDataentity.id)
                    LVI.SubItems.Add(theDataentity.name)
                Else
                    LVI = .Items.Add(theDataentity.name)
                End If
                ' The Tag holds the ID whichever columns are shown, so SelectedObjectID works in
                ' both layouts.
                LVI.Tag = theDataentity.ID
            End With
        Next

        'Seleccionamos el primer elemento
        If lstObjects.Items.Count > 0 Then
            lstObjects.Items(0).Selected = True
        End If
    End Sub


    ''' <summary>
    ''' Returns -1 when nothing is selected, so callers can tell "no choice" from a real ID.
    ''' </summary>
    Public Property SelectedObjectID() As Long
        Get
            If (lstObjects.SelectedItems.Count > 0) Then
                Return lstObjects.SelectedItems(0).Tag
            Else
                Return -1
            End If
        End Get
        Set(ByVal Value As Long)
            Dim LvI As ListViewItem
            ' Only the first item whose Tag matches is selected; if none matches, the selection is
            ' left unchanged.
            For Each LvI In lstObjects.Items
                If LvI.Tag = Value Then
                    LvI.Selected = True
                    Exit For
                End If
            Next
        End Set
    End Property

    Private Sub lstObjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstObjects.DoubleClick
        If lstObjects.SelectedItems.Count > 0 Then
            RaiseEvent SelectionMade()
        End If
    End Sub
    ''' <summary>
    ''' InitializeComponent must run before Build, because Build writes to lstObjects.
    ''' </summary>
    Public Sub New(ByRef objDataEntity As CDataEntity, Optional ByVal SearchList As Object = Nothing, Optional ByVal OrderByProperty As String = "", Optional ByVal IncludeID As Boolean = False)
        MyBase.New()
        'Ponemos el control visible
        Me.InitializeComponent()


        'Creamos la lista
        Me.Build(objDataEntity, SearchList, OrderByProperty, IncludeID)
    End Sub

    ''' <summary>
    ''' Example: clicking Name gives "&gt; Name", ascending. Clicking it again sees "&gt; ", so it
    ''' becomes "&lt; Name", descending. A third click makes it ascending again. Clicking a
    ''' different column strips the old prefix and starts that column ascending.
    ''' </summary>
    Private Sub lstObjects_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstObjects.ColumnClick
        Dim new_sorting_column As ColumnHeader = lstObjects.Columns(e.Column)
        Dim sort_order As System.Windows.Forms.SortOrder
        If Me.m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        Else
            If new_sorting_column.Equals(Me.m_SortingColumn) Then
                If Me.m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If

            Else
                sort_order = SortOrder.Ascending
            End If
            ' Removes the previous prefix before a new one is added; this relies on the prefix
            ' invariant of m_SortingColumn.
            Me.m_SortingColumn.Text = Me.m_SortingColumn.Text.Substring(2)
        End If
        Me.m_SortingColumn = new_sorting_column
        If (sort_order = SortOrder.Ascending) Then
            Me.m_SortingColumn.Text = "> " & Me.m_SortingColumn.Text
        Else
            Me.m_SortingColumn.Text = "< " & Me.m_SortingColumn.Text
        End If
        Me.lstObjects.ListViewItemSorter = New ListViewComparer(e.Column, sort_order)
        Me.lstObjects.Sort()
    End Sub
End Class
Public Class ucDataEntitySelectorAuditor
    Inherits ucDataEntitySelector
    ''' <summary>
    ''' Ignores IncludeID and always lists names only. Each branch fetches the list twice: first it
    ''' adds names matching "Pastel*", then all other names, so each group keeps the source order.
    ''' With a SearchList, OrderByProperty is not used.
    ''' </summary>
    Friend Overrides Sub Build(ByRef objDataEntity As CDataEntity, Optional ByVal SearchList As Object = Nothing, Optional ByVal OrderByProperty As String = "", Optional ByVal IncludeID As Boolean = False)
        Dim theDataentity As Object
        Dim LVI As ListViewItem
        If SearchList Is Nothing Then
            'Los pastel primero
            For Each theDataentity In objDataEntity.GetListOf(Nothing, OrderByProperty)
                With lstObjects
                    If theDataentity.name Like "Pastel*" Then
                        LVI = .Items.Add(theDataentity.name)
                        LVI.Tag = theDataentity.ID
                    End If
                End With
            Next

            For Each theDataentity In objDataEntity.GetListOf(Nothing, OrderByProperty)
                With lstObjects
                    If Not theDataentity.name Like "Pastel*" Then
                        LVI = .Items.Add(theDataentity.name)
                        LVI.Tag = theDataentity.ID
                    End If
                End With
            Next
        Else
            'Los pastel primero
            For Each theDataentity In objDataEntity.GetSearchedListOf(SearchList)
                With lstObjects
                    If theDataentity.name Like "Pastel*" Then
                        LVI = .Items.Add(theDataentity.name)
                        LVI.Tag = theDataentity.ID
                    End If
                End With
            Next

            For Each theDataentity In objDataEntity.GetSearchedListOf(SearchList)
                With lstObjects
                    If Not theDataentity.name Like "Pastel*" Then
                        LVI = .Items.Add(theDataentity.name)
                        LVI.Tag = theDataentity.ID
                    End If
                End With
            Next

        End If
        'Seleccionamos el primer elemento
        If lstObjects.Items.Count > 0 Then
            lstObjects.Items(0).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' IncludeID is fixed at False; the base constructor's call to Build runs this override.
    ''' </summary>
    Public Sub New(ByRef objDataEntity As CDataEntity, Optional ByVal SearchList As Object = Nothing, Optional ByVal OrderByProperty As String = "")
        MyBase.New(objDataEntity, SearchList, OrderByProperty, False)
    End Sub


End Class
