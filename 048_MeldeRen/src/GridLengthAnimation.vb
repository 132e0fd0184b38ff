Imports System.Windows
Imports System.Windows.Media.Animation

''' <summary>
''' Animates a GridLength (a row or column size) from FromValue to ToValue, keeping the unit of
''' FromValue; the formula builder swaps its two list columns with it.
''' </summary>
Public Class GridLengthAnimation
    Inherits AnimationTimeline

    Public Shared ReadOnly FromValueProperty As DependencyProperty = DependencyProperty.Register("FromValue", GetType(GridLength), GetType(GridLengthAnimation))
    Public Shared ReadOnly ToValueProperty As DependencyProperty = DependencyProperty.Register("ToValue", GetType(GridLength), GetType(GridLengthAnimation))

    Public Property FromValue As GridLength
        Get
            Return CType(GetValue(FromValueProperty), GridLength)
        End Get
        Set(value As GridLength)
            SetValue(FromValueProperty, value)
        End Set
    End Property

    Public Property ToValue As GridLength
        Get
            Return CType(GetValue(ToValueProperty), GridLength)
        End Get
        Set(value As GridLength)
            SetValue(ToValueProperty, value)
        End Set
    End Property

    Public Overrides ReadOnly Property TargetPropertyType As Type
        Get
            Return GetType(GridLength)
        End Get
    End Property

    Protected Overrides Function CreateInstanceCore() As Freezable
        Return New GridLengthAnimation
    End Function

    Public Overrides Function GetCurrentValue(defaultOriginValue As Object, defaultDestinationValue As Object, animationClock As AnimationClock) As Object
        Dim progress As Double = animationClock.CurrentProgress.GetValueOrDefault()
        Return New GridLength(FromValue.Value + (ToValue.Value - FromValue.Value) * progress, FromValue.GridUnitType)
    End Function

End Class
