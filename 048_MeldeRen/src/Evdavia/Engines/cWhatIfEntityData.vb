' Represents one bindable item in the what-if grid, which is either a group row or a single
' group-column cell. Each item carries its row and column position, a label, a numeric value, the
' analysis object it stands for and three opacity settings. Value is the only property that raises
' PropertyChanged, so a bound view is told about value changes and about nothing else.
Imports System.ComponentModel

Namespace Evdavia.Engines

    Public Class cWhatIfEntityData
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Row position. cWhatIf sets it to the group's index in Groups.
        ''' </summary>
        Private gItemIndex As Integer

        Public Property ItemIndex As Integer
            Get
                Return gItemIndex
            End Get
            Set(value As Integer)
                gItemIndex = value
            End Set
        End Property

        ''' <summary>
        ''' Column position within the row. cWhatIf uses 0 for group items.
        ''' </summary>
        Private gItemColumnIndex As Integer

        Public Property ItemColumnIndex As Integer
            Get
                Return gItemColumnIndex
            End Get
            Set(value As Integer)
                gItemColumnIndex = value
            End Set
        End Property

        Private gName As String

        Public Property Name As String
            Get
                Return gName
            End Get
            Set(value As String)
                gName = value
            End Set
        End Property


        Private gValue As Double

        Public Property Value As Double
            Get
                Return gValue
            End Get
            Set(value As Double)
                gValue = value

                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
            End Set
        End Property

        ''' <summary>
        ''' Holds a WhatIFGrouping or a WhatIFColumn when built by cWhatIf. It is typed as Object,
        ''' so readers convert it back to the type they expect.
        ''' </summary>
        Private gObjectTag As Object

        Public Property ObjectTag As Object
            Get
                Return gObjectTag
            End Get
            Set(value As Object)
                gObjectTag = value
            End Set
        End Property

        ''' <summary>
        ''' None of the three opacity values is set by the constructor, so each starts at 0.
        ''' </summary>
        Private gSliderOpacity As Double
        Public Property SliderOpacity As Double
            Get
                Return gSliderOpacity
            End Get
            Set(value As Double)
                gSliderOpacity = value
            End Set
        End Property

        Private gTextOpacity As Double
        Public Property TextOpacity As Double
            Get
                Return gTextOpacity
            End Get
            Set(value As Double)
                gTextOpacity = value
            End Set
        End Property

        Private gBackingOpacity As Double
        Public Property BackingOpacity As Double
            Get
                Return gBackingOpacity
            End Get
            Set(value As Double)
                gBackingOpacity = value
            End Set
        End Property


        Public Sub New(ByVal ItemIndex As Integer, ByVal ItemColumnIndex As Integer, ByVal Name As String, ByVal Value As Double,
                       ByVal ObjectTag As Object)
            Me.ItemIndex = ItemIndex
            Me.ItemColumnIndex = ItemColumnIndex
            Me.Name = Name
            ' Assigned through the property, so the constructor raises PropertyChanged. Nothing
            ' can have subscribed at that point, so the event reaches no handler.
            Me.Value = Value
            Me.ObjectTag = ObjectTag
        End Sub
    End Class
End Namespace
