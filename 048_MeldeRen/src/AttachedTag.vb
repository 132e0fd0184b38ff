' Registers an attached ObjectTag property of type Object, default Nothing, so any
' DependencyObject can carry one extra value, read and written through GetObjectTag and
' SetObjectTag.
Imports System.Windows


Public Class AttachedTag
    Public Shared ReadOnly ObjectTagProperty As DependencyProperty = _
          DependencyProperty.RegisterAttached("ObjectTag", _
          GetType(Object), GetType(AttachedTag), _
          New FrameworkPropertyMetadata(Nothing))

    Public Shared Function GetObjectTag(ByVal d As DependencyObject) As Object
        Return d.GetValue(ObjectTagProperty)
    End Function

    Public Shared Sub SetObjectTag(ByVal d As DependencyObject, ByVal value As Object)
        d.SetValue(ObjectTagProperty, value)
    End Sub
End Class
