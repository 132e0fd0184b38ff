' Groups a named set of what-if items under a single value that drives all of them, plus an
' opacity and a grid height for display. Setting Value copies it into every child item. It then
' announces Data as changed, so views bound to the row and views bound to each child both refresh.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Evdavia.Engines

    Public Class cWhatIfGridDataEntity
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Event InnerSliderChanged(ByRef sender As Object)

        Private gName As String
        Public Property Name() As String
            Get
                Return gName
            End Get
            Set(ByVal value As String)
                gName = value
            End Set
        End Property

        Private gData As ObservableCollection(Of cWhatIfEntityData)
        Public Property Data() As ObservableCollection(Of cWhatIfEntityData)
            Get
                Return gData
            End Get
            Set(ByVal value As ObservableCollection(Of cWhatIfEntityData))
                gData = value
            End Set
        End Property

        Private gValue As Double
        Public Property Value As Double
            Get
                Return gValue
            End Get
            Set(value As Double)
                gValue = value
                ' Data is read here, so it must be assigned before Value. The constructor keeps
                ' that order, and if Data is Nothing the loop throws.
                UpdateChildren(value)
                ' The notification names Data, not Value, because UpdateChildren has just replaced
                ' the Data collection.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Data"))
            End Set
        End Property


        Private gOpacity As Double
        Public Property Opacity As Double
            Get
                Return gOpacity
            End Get
            Set(value As Double)
                gOpacity = value

            End Set
        End Property

        Private gGridHeight As Double
        Public Property GridHeight As Double
            Get
                Return gGridHeight
            End Get
            Set(value As Double)
                gGridHeight = value
            End Set
        End Property


        ''' <summary>
        ''' Each child's own setter raises its PropertyChanged. Data then becomes a new collection
        ''' holding the same child objects in the same order, so the collection the caller passed in
        ''' is no longer referenced.
        ''' </summary>
        Private Sub UpdateChildren(ByVal NewValue As Double)
            'Loops through the child elements and updates the values
            Dim newCollection As New ObservableCollection(Of cWhatIfEntityData)
            For Each child As cWhatIfEntityData In Data
                child.Value = NewValue
                newCollection.Add(child)
            Next
            Data = newCollection
        End Sub

        Public Sub New(ByVal Name As String, ByVal Data As ObservableCollection(Of cWhatIfEntityData), ByVal Value As Double, ByVal Opacity As Double, ByVal GridHeight As Double)
            Me.Name = Name
            Me.Data = Data
            ' Must follow the Data assignment, because the Value setter walks Data.
            Me.Value = Value
            Me.Opacity = Opacity
            Me.GridHeight = GridHeight
        End Sub
    End Class
End Namespace
