' Exposes one observable list of strings for binding as GridData; the constructor calls a loader
' that adds nothing, so the list starts empty and stays empty unless a caller fills it.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Evdavia.Engines

Public Class cBlank
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private gStrFieldOne As New System.Collections.ObjectModel.ObservableCollection(Of String)


    ''' <summary>
    ''' The setter swaps in a new list without raising PropertyChanged.
    ''' </summary>
    Public Property GridData As ObservableCollection(Of String)
        Get
            Return gStrFieldOne
        End Get
        Set(value As ObservableCollection(Of String))
            gStrFieldOne = value
        End Set
    End Property


    Public Sub New()
        LoadData()
    End Sub


    Private Sub LoadData()

    End Sub


End Class
End Namespace
