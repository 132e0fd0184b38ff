' Binding source for a checked list: an observable collection of name/checked items, with
' PropertyChanged raised when the collection is replaced or loaded. LoadDataSource appends three
' fixed, localized entries. A private routine builds items from a directives manager's file list
' and marks those whose base names were passed to SetSelectedValues. SetSelectedValues must
' therefore be called before that routine runs.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Public Class icsBackend
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Names to mark as checked. They are compared with file names stripped of their last
    ''' extension.
    ''' </summary>
    Private _selectedValues As String()

    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    Public Class CheckedListboxItem
        Public Sub New(ByVal name As String)
            Me.Name = name
            Me.Checked = False
        End Sub

        Public Sub New(ByVal name As String, ByVal isChecked As Boolean)
            Me.Name = name
            Me.Checked = isChecked
        End Sub
        Public Property Name As String
        Public Property Checked As Boolean
    End Class

    ''' <summary>
    ''' Starts out empty rather than Nothing, so LoadDataSource can add items straight away.
    ''' </summary>
    Private checkedListboxItemsProperty As ObservableCollection(Of CheckedListboxItem) = New ObservableCollection(Of CheckedListboxItem)()
    Public Property CheckedListboxItems() As ObservableCollection(Of CheckedListboxItem)
        Get
            Return checkedListboxItemsProperty
        End Get
        Set(ByVal value As ObservableCollection(Of CheckedListboxItem))
            checkedListboxItemsProperty = value
            NotifyPropertyChanged("CheckedListboxItems")
        End Set
    End Property

    Public Sub LoadDataSource()
        ' Appends without clearing, so calling LoadDataSource twice gives six items.
        CheckedListboxItems.Add(New CheckedListboxItem(GetResValue("ONE_ICSBACKEND_LOADDATASOURCE", "One"), True))
        CheckedListboxItems.Add(New CheckedListboxItem(GetResValue("TWO_ICSBACKEND_LOADDATASOURCE", "Two"), False))
        CheckedListboxItems.Add(New CheckedListboxItem(GetResValue("THREE_ICSBACKEND_LOADDATASOURCE", "Three"), True))
        NotifyPropertyChanged("CheckedListboxItems")
    End Sub

    Public Sub SetSelectedValues(ByVal values As String())
        _selectedValues = values
    End Sub

    Private Function GetAvaliableDirectives() As List(Of CheckedListboxItem)
        Dim items As List(Of CheckedListboxItem) = New List(Of CheckedListboxItem)()

        Dim mgr = New Global.Evdavia.NET.Publishing.PublishingDirectivesManager(GetPublishingDirectivePath())

        Dim files As String() = mgr.FileList()
        For Each file As String In files
            Dim filename As String = GetFileNameFromPath(file)

            ' Cuts the name at its last dot, so "report.v2.xml" becomes "report.v2". A name with
            ' no dot gives -1, and Substring then throws ArgumentOutOfRangeException.
            filename = filename.Substring(0, filename.LastIndexOf("."))
            ' LINQ Contains performs an exact, case-sensitive match. It throws
            ' ArgumentNullException if SetSelectedValues has not supplied an array.
            Dim isChecked As Boolean = _selectedValues.Contains(filename)

            items.Add(New CheckedListboxItem(filename, isChecked))
        Next

        Return items
    End Function
End Class
