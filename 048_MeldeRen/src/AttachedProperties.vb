Imports System.Windows

Public Class AttachedProperties
    'Dependency properties cannot be plain variables. They must be registered.
    'This registration essentailly creates a Centralized storage system
    'that has a name, type and type of owner. These dependecy propeties will
    'be stored In the Dependencyobject of the owner.

    'Holds any intersting data (Tag property in WPF is of type Object so that is what we will use)
    Public Shared ReadOnly TagProperty As DependencyProperty = DependencyProperty.RegisterAttached("Tag",
                                                                                                    GetType(Object),
                                                                                                    GetType(AttachedProperties),
                                                                                                    New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None))

    'This method is essentially the Setter.
    Public Shared Sub SetTag(ByVal element As UIElement, ByVal value As Object)
        element.SetValue(TagProperty, value)
    End Sub

    'This methos is essentially the Getter
    Public Shared Function GetTag(ByVal element As UIElement) As Object
        Return element.GetValue(TagProperty)
    End Function

    'Holds the original position of an element (in point2D data-type form)
    Public Shared ReadOnly ReturnPositionProperty As DependencyProperty = DependencyProperty.RegisterAttached("ReturnPosition",
                                                                                                        GetType(Point),
                                                                                                        GetType(AttachedProperties),
                                                                                                        New FrameworkPropertyMetadata(New Point(0, 0), FrameworkPropertyMetadataOptions.None))

    Public Shared Sub SetReturnPosition(ByVal element As UIElement, ByVal value As Point)
        element.SetValue(ReturnPositionProperty, value)
    End Sub

    Public Shared Function GetReturnPosition(ByVal element As UIElement) As Point
        Dim objValue As Object = element.GetValue(ReturnPositionProperty)
        If objValue Is Nothing Then
            Return New Point()
        End If
        Return DirectCast(objValue, Point)
    End Function

    'Holds the desired position of an element (in point2D data-type form)
    Public Shared ReadOnly DesiredPositionProperty As DependencyProperty = DependencyProperty.RegisterAttached("DesiredPosition",
                                                                                GetType(Point),
                                                                                GetType(AttachedProperties),
                                                                                New FrameworkPropertyMetadata(New Point(0, 0), FrameworkPropertyMetadataOptions.None))

    Public Shared Sub SetDesiredPosition(ByVal element As UIElement, ByVal value As Point)
        element.SetValue(DesiredPositionProperty, value)
    End Sub

    Public Shared Function GetDesiredPosition(ByVal element As UIElement) As Point
        Dim objValue As Object = element.GetValue(DesiredPositionProperty)
        If objValue Is Nothing Then
            Return New Point()
        End If
        Return DirectCast(objValue, Point)
    End Function

    'Holds the mouse pointer offset that a dragged element had when it was selected (in point2D data-type form)
    Public Shared ReadOnly MouseOffsetProperty As DependencyProperty = DependencyProperty.RegisterAttached("MouseOffset",
                                                                                                                GetType(Point),
                                                                                                                GetType(AttachedProperties),
                                                                                                                New FrameworkPropertyMetadata(New Point(0, 0), FrameworkPropertyMetadataOptions.None))

    Public Shared Sub SetMouseOffset(ByVal element As UIElement, ByVal value As Point)
        element.SetValue(MouseOffsetProperty, value)
    End Sub

    Public Shared Function GetMouseOffset(ByVal element As UIElement) As Point
        Dim objValue As Object = element.GetValue(MouseOffsetProperty)
        If objValue Is Nothing Then
            Return New Point()
        End If
        Return DirectCast(objValue, Point)
    End Function

    'Holds the element a certain panel uses to keep track of a selected/foucused element
    Public Shared ReadOnly SelectedChildProperty As DependencyProperty = DependencyProperty.RegisterAttached("SelectedChild",
                                                                                                            GetType(UIElement),
                                                                                                            GetType(AttachedProperties),
                                                                                                            New FrameworkPropertyMetadata(Nothing,
                                                                                                                FrameworkPropertyMetadataOptions.None))
    Public Shared Sub SetSelectedChild(ByVal element As UIElement, ByVal value As UIElement)
        element.SetValue(SelectedChildProperty, value)
    End Sub

    Public Shared Function GetSelectedChild(ByVal element As UIElement) As UIElement
        Return CType(element.GetValue(SelectedChildProperty), UIElement)
    End Function

    'Holds the index that keeps track of where to an put an element when using an orderedpanel
    Public Shared ReadOnly PositionIndexProperty As DependencyProperty = DependencyProperty.RegisterAttached("PositionIndex", GetType(Integer),
                                                                                                                GetType(AttachedProperties),
                                                                                                                New FrameworkPropertyMetadata(-1, FrameworkPropertyMetadataOptions.None))

    Public Shared Sub SetPositionIndex(ByVal element As UIElement, ByVal value As Integer)
        element.SetValue(PositionIndexProperty, value)
    End Sub

    Public Shared Function GetPositionIndex(ByVal element As UIElement) As Integer
        Return CType(element.GetValue(PositionIndexProperty), Integer)
    End Function

    'Similar idea to selected child. Used for the same purpose but in the orderedpanel instead of the dragCanvas
    Public Shared ReadOnly SpecialSelectedChildProperty As DependencyProperty = DependencyProperty.RegisterAttached("SpecialSelectedChild",
                                                                                                            GetType(UIElement),
                                                                                                            GetType(AttachedProperties),
                                                                                                            New FrameworkPropertyMetadata(Nothing,
                                                                                                                FrameworkPropertyMetadataOptions.None))
    Public Shared Sub SetSpecialSelectedChild(ByVal element As UIElement, ByVal value As UIElement)
        element.SetValue(SpecialSelectedChildProperty, value)
    End Sub

    Public Shared Function GetSpecialSelectedChild(ByVal element As UIElement) As UIElement
        Return CType(element.GetValue(SpecialSelectedChildProperty), UIElement)
    End Function

    'DataTag is used to keep track of appropriate data to be displayed on the homepage in the orderedpanel.
    Public Shared ReadOnly DataTagProperty As DependencyProperty = DependencyProperty.RegisterAttached("DataTag", GetType(Object),
                                                                                                        GetType(AttachedProperties),
                                                                                                        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None))

    Public Shared Sub SetDataTag(ByVal element As UIElement, ByVal value As Object)
        element.SetValue(DataTagProperty, value)
    End Sub

    Public Shared Function GetDataTag(ByVal element As UIElement) As Object
        Return element.GetValue(DataTagProperty)
    End Function

    'Used to keep track of whether an element is being dragged or not
    Public Shared ReadOnly BeingDraggedProperty As DependencyProperty = DependencyProperty.RegisterAttached("BeingDragged", GetType(Boolean),
                                                                                                            GetType(AttachedProperties),
                                                                                                            New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.None))

    Public Shared Sub SetBeingDragged(ByVal element As UIElement, ByVal value As Boolean)
        element.SetValue(BeingDraggedProperty, value)
    End Sub

    Public Shared Function GetBeingDragged(ByVal element As UIElement) As Boolean
        Return CType(element.GetValue(BeingDraggedProperty), Boolean)
    End Function

End Class
