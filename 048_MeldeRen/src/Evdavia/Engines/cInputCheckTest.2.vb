' Holds the settings for an input check as bindable properties: a title, a Boolean flag, a default
' value and a list of candidate values. Only replacing the values list raises PropertyChanged. The
' other three setters just store the new value.
Imports System.ComponentModel

Namespace Evdavia.Engines
    Public Class cInputCheckTest
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Construct Object
        ''' </summary>
        Public Sub New()

        End Sub

        Private _title As String
        Public Property Title() As String
            Set(ByVal value As String)
                _title = value
            End Set
            Get
                Return _title
            End Get
        End Property


        Private _allowCheck As Boolean
        Public Property allowCheck() As Boolean
            Set(ByVal value As Boolean)
                _allowCheck = value
            End Set
            Get
                Return _allowCheck
            End Get
        End Property


        Private _defaultValue As String
        Public Property defaultValue() As String
            Set(ByVal value As String)
                _defaultValue = value
            End Set
            Get
                Return _defaultValue
            End Get
        End Property


        Private _values As List(Of String)
        Public Property values() As List(Of String)
            Set(ByVal value As List(Of String))
                _values = value
                ' This is the only setter that notifies, so a bound view refreshes when a new list
                ' is assigned. Changing Title, allowCheck or defaultValue after binding, or adding
                ' items to the current list, raises nothing.
                Call NotifyChange("values")
            End Set
            Get
                Return _values
            End Get
        End Property
        ''' <summary>
        ''' Member is listed as a reqiured member of INotifyPropertyChanged
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Notify function for INotifyPropertyChanged
        ''' </summary>
        Private Sub NotifyChange(ByVal Info As String)
            ' Handlers receive the property name passed in. RaiseEvent does nothing when no
            ' handler is attached.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(Info))
        End Sub
    End Class
End Namespace
