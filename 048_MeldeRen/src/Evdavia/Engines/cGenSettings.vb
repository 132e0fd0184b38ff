' Exposes an observable string list as GridData and loads it lazily. InitEngine calls LoadData
' only on its first call, guarded by a flag set beforehand; LoadData adds nothing, so the list
' stays empty.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Evdavia.Engines

Public Class cGenSettings
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private gStrFieldOne As New System.Collections.ObjectModel.ObservableCollection(Of String)
    Private gBlnInitStarted As Boolean

    ''' <summary>
    ''' The setter swaps in a new list without raising PropertyChanged, so a bound view keeps the
    ''' old one until it reads GridData again.
    ''' </summary>
    Public Property GridData As ObservableCollection(Of String)
        Get
            Return gStrFieldOne
        End Get
        Set(value As ObservableCollection(Of String))
            gStrFieldOne = value
        End Set
    End Property

    Public Sub InitEngine()
        If Not gBlnInitStarted Then
            gBlnInitStarted = True
            LoadData()
        End If
    End Sub


    '*******************************************************************************************
    'Procedure:     LoadData       
    '*******************************************************************************************

    Private Sub LoadData()

    End Sub

End Class
End Namespace
