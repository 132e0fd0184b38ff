' Holds one item of a report layout: its name, display name, tag, calculation text and three flags
' for sign switching, percentage and variance. OriginalName keeps the name passed to the
' constructor while Name may be edited afterwards, so comparing the two shows whether the item was
' renamed. Only SwitchSign raises PropertyChanged; every other setter just stores its value, so
' bound views pick up changes to those only when they read them again.
Imports System.ComponentModel

Namespace Evdavia.Engines
Public Class cReportLayoutItemData
    Implements INotifyPropertyChanged
    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private gStrOriginalName As String
    Private gStrName As String
    Private gStrDisplayName As String
    Private gStrTag As String
    Private gStrCalculation As String
    Private gBlnSwitchSign As Boolean
    Private gBlnPercentage As Boolean
    Private gBlnVariance As Boolean

    ''' <summary>
    ''' Calculation defaults to an empty string and each flag to False; Name feeds both OriginalName
    ''' and Name, so a new item starts unrenamed.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal DisplayName As String, ByVal Tag As String, Optional ByVal Calculation As String = "", Optional ByVal SwitchSign As Boolean = False, Optional ByVal Percentage As Boolean = False, Optional ByVal Variance As Boolean = False)
        Me.OriginalName = Name
        Me.Name = Name
        Me.DisplayName = DisplayName
        Me.Tag = Tag
        Me.Calculation = Calculation
        ' This raises PropertyChanged during construction, but no handler can be attached yet, so
        ' the event reaches nobody.
        Me.SwitchSign = SwitchSign
        Me.Percentage = Percentage
        Me.Variance = Variance

    End Sub

    ''' <summary>
    ''' The Name setter leaves this untouched; only a direct assignment moves it away from the
    ''' constructor's name.
    ''' </summary>
    Public Property OriginalName() As String
        Get
            Return Me.gStrOriginalName
        End Get
        Set(ByVal value As String)
            Me.gStrOriginalName = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.gStrName
        End Get
        Set(ByVal value As String)
            Me.gStrName = value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return Me.gStrDisplayName
        End Get
        Set(ByVal value As String)
            Me.gStrDisplayName = value
        End Set
    End Property

    Public Property Tag() As String
        Get
            Return Me.gStrTag
        End Get
        Set(ByVal value As String)
            Me.gStrTag = value
        End Set
    End Property

    Public Property Calculation() As String
        Get
            Return Me.gStrCalculation
        End Get
        Set(ByVal value As String)
            Me.gStrCalculation = value
        End Set
    End Property

    Public Property SwitchSign() As Boolean
        Get
            Return Me.gBlnSwitchSign
        End Get
        Set(ByVal value As Boolean)
            Me.gBlnSwitchSign = value
            ' The event carries the property name as a literal string, so renaming SwitchSign
            ' means changing this text to match.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("SwitchSign"))
        End Set
    End Property

    Public Property Percentage() As Boolean
        Get
            Return Me.gBlnPercentage
        End Get
        Set(ByVal value As Boolean)
            Me.gBlnPercentage = value
        End Set
    End Property

    Public Property Variance() As Boolean
        Get
            Return Me.gBlnVariance
        End Get
        Set(ByVal value As Boolean)
            Me.gBlnVariance = value
        End Set
    End Property
End Class
End Namespace
