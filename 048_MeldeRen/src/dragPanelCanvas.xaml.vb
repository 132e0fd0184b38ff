' Hosts a horizontal row of dragPanel controls on a canvas inside a scroll viewer, where the
' panels can be added, reordered by dragging, selected by clicking and removed. Each panel's
' 1-based PositionIndex, held as an attached property, mirrors its place in the canvas Children
' collection, and every slot's left edge is computed from that index. A left-button press starts a
' drag and captures the mouse. Entering another panel swaps the dragged panel step by step through
' the collection, and releasing the button or leaving the canvas animates it into its slot.
' Additions and removals renumber the panels first and then reposition them.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Public Class dragPanelCanvas
    Inherits UserControl

    ''' <summary>
    ''' Gap in pixels before, between and after the panels, used in every slot and canvas width
    ''' calculation.
    ''' </summary>
    Private Const SPACE_WIDTH As Double = 5

 
    ''' <summary>
    ''' Raised after a right-clicked panel has already been taken out of the canvas, so handlers
    ''' receive a panel that is no longer a child.
    ''' </summary>
    Public Event PanelRemoved(ByRef Panel As dragPanel)
    ''' <summary>
    ''' Raised by ClearChildren before the collection is emptied, so handlers can still read the
    ''' panels.
    ''' </summary>
    Public Event RemoveAllPanels()

    ''' <summary>
    ''' Read only by AddDragPanel, so changing it affects only panels added afterwards.
    ''' </summary>
    Public Property MetroMode As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MetroMode = False

    End Sub

    ''' <summary>
    ''' The canvas handlers are attached here rather than in XAML; MouseLeave ends a drag the same
    ''' way a button release does.
    ''' </summary>
    Private Sub dragPanelCanvas_Loaded(ByVal sender As Object, ByVal e As Windows.RoutedEventArgs) Handles Me.Loaded
        AddHandler svCanvas.MouseMove, AddressOf svCanvas_MouseMove
        AddHandler canvasDD.MouseMove, AddressOf canvasDD_MouseMove
        AddHandler canvasDD.MouseLeftButtonUp, AddressOf canvasDD_MouseLeftButtonUp
        AddHandler canvasDD.MouseLeave, AddressOf canvasDD_MouseLeave

    End Sub

  
    ''' <summary>
    ''' Writes each dragPanel's 1-based PositionIndex from its current collection order, e.g. the
    ''' third child gets 3. Slot layout and swapping rely on this, so it must run after any insert
    ''' or removal and before positioning.
    ''' </summary>
    Private Sub numberChildren()
        Dim iChild As Integer

        For iChild = 0 To canvasDD.Children.Count - 1

            If TypeOf canvasDD.Children(iChild) Is dragPanel Then
                AttachedProperties.SetPositionIndex(canvasDD.Children(iChild), iChild + 1)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Recomputes the canvas width and moves every panel except the one being dragged to its slot.
    ''' If PositionChild is given, the view is scrolled so that panel's slot is centred.
    ''' </summary>
    Private Sub positionChildren(Optional ByRef PositionChild As dragPanel = Nothing, Optional ByVal NoAnimation As Boolean = False)

        Dim Duration As TimeSpan = TimeSpan.FromSeconds(0.3)
        Dim ChildWidth As Double
        Dim ChildHeight As Double
        Dim EnlargementFactor As Double
        Dim DesiredPosition As Double
        Dim PositionIndex As Integer
        Dim xAnimation As DoubleAnimation
        Dim yAnimation As DoubleAnimation

        If canvasDD.Children.Count > 0 Then

            ' All slot maths uses the first child's size, so panels are assumed to share one
            ' width.
            ChildWidth = CType(canvasDD.Children.Item(0), dragPanel).Width
            ChildHeight = CType(canvasDD.Children.Item(0), dragPanel).Height

            ' Canvas width is n widths plus n+1 gaps; with four 24-wide panels that is 96 + 25 =
            ' 121, which is raised to the 150 minimum, while ten panels give 240 + 55 = 295.
            EnlargementFactor = (ChildWidth * canvasDD.Children.Count) + (SPACE_WIDTH * (canvasDD.Children.Count + 1))
            If EnlargementFactor < 150 Then EnlargementFactor = 150
            canvasDD.Width = EnlargementFactor

            DesiredPosition = 0
            PositionIndex = -1

            For Each DPChild As dragPanel In canvasDD.Children

                ' The dragged panel follows the mouse instead, so it is not snapped back while a
                ' drag is in progress.
                If DPChild IsNot AttachedProperties.GetSelectedChild(canvasDD) Then
                    PositionIndex = AttachedProperties.GetPositionIndex(DPChild)
                    ' Left edge of slot k is width*(k-1) + gap*k; for width 24 and index 3 that is
                    ' 48 + 15 = 63, with the first slot at 5.
                    DesiredPosition = (ChildWidth * (PositionIndex - 1)) + (SPACE_WIDTH * PositionIndex)
                    If DPChild Is PositionChild Then svCanvas.ScrollToHorizontalOffset(DesiredPosition - (svCanvas.ActualWidth / 2))
                    AttachedProperties.SetDesiredPosition(DPChild, New Point(DesiredPosition, 5))

                    ' With no animation, the local Canvas.Left and Canvas.Top values are set
                    ' directly; otherwise a 0.3 second animation runs to the same target.
                    If NoAnimation Then
                        Canvas.SetLeft(DPChild, DesiredPosition)
                        Canvas.SetTop(DPChild, 5)
                    Else
                        xAnimation = New DoubleAnimation(DesiredPosition, Duration)
                        yAnimation = New DoubleAnimation(5, Duration)
                        DPChild.BeginAnimation(Canvas.LeftProperty, xAnimation)
                        DPChild.BeginAnimation(Canvas.TopProperty, yAnimation)
                    End If

                End If
            Next

        Else
            canvasDD.Width = 150
        End If

    End Sub

    ''' <summary>
    ''' Places a newly inserted panel. If it sits last, only that panel is moved. Otherwise it and
    ''' every panel after it are moved, since the insert shifted their indices up by one. Expects
    ''' numberChildren to have run already and at least one child to exist.
    ''' </summary>
    Private Sub positionChild(ByRef PositionChild As dragPanel, Optional ByVal NoAnimation As Boolean = False, Optional ByVal ScrollIntoView As Boolean = False)

        Dim Duration As TimeSpan = TimeSpan.FromSeconds(0.3)
        Dim ChildWidth As Double
        Dim EnlargementFactor As Double
        Dim DesiredPosition As Double
        Dim PositionIndex As Integer

        ChildWidth = CType(canvasDD.Children.Item(0), dragPanel).Width
        EnlargementFactor = (ChildWidth * canvasDD.Children.Count) + (SPACE_WIDTH * (canvasDD.Children.Count + 1))
        If EnlargementFactor < 150 Then EnlargementFactor = 150
        canvasDD.Width = EnlargementFactor

        DesiredPosition = 0
        PositionIndex = -1

        PositionIndex = AttachedProperties.GetPositionIndex(PositionChild)

        ' Last slot: no other panel changed index, so only this one needs a new position.
        If PositionIndex = canvasDD.Children.Count Then

            DesiredPosition = (ChildWidth * (PositionIndex - 1)) + (SPACE_WIDTH * PositionIndex)
            If ScrollIntoView Then svCanvas.ScrollToHorizontalOffset(DesiredPosition - (svCanvas.ActualWidth / 2))
            AttachedProperties.SetDesiredPosition(PositionChild, New Point(DesiredPosition, 5))

            If NoAnimation Then
                Canvas.SetLeft(PositionChild, DesiredPosition)
                Canvas.SetTop(PositionChild, 5)
            Else
                'animate the child to the new position
                Dim xAnimation As New DoubleAnimation(DesiredPosition, Duration)
                Dim yAnimation As New DoubleAnimation(5, Duration)
                PositionChild.BeginAnimation(Canvas.LeftProperty, xAnimation)
                PositionChild.BeginAnimation(Canvas.TopProperty, yAnimation)
            End If


        Else
            Dim xAnimation As DoubleAnimation
            Dim yAnimation As DoubleAnimation
            Dim DPChild As dragPanel

            For I As Integer = PositionIndex To canvasDD.Children.Count

                DesiredPosition = (ChildWidth * (I - 1)) + (SPACE_WIDTH * I)

                DPChild = CType(canvasDD.Children.Item(I - 1), dragPanel)

                If ScrollIntoView Then
                    If DPChild Is PositionChild Then svCanvas.ScrollToHorizontalOffset(DesiredPosition - (svCanvas.ActualWidth / 2))
                End If

                AttachedProperties.SetDesiredPosition(DPChild, New Point(DesiredPosition, 5))

                If NoAnimation Then
                    Canvas.SetLeft(DPChild, DesiredPosition)
                    Canvas.SetTop(DPChild, 5)
                Else
                    xAnimation = New DoubleAnimation(DesiredPosition, Duration)
                    yAnimation = New DoubleAnimation(5, Duration)
                    DPChild.BeginAnimation(Canvas.LeftProperty, xAnimation)
                    DPChild.BeginAnimation(Canvas.TopProperty, yAnimation)
                End If
               
            Next

        End If

    End Sub

    ''' <summary>
    ''' Animates the panels in slots StartIndex through EndIndex, counting down when EndIndex is
    ''' smaller, and skips the panel being dragged. The swap logic and the button release call it
    ''' with only the range that changed.
    ''' </summary>
    Private Sub positionChildren(ByVal StartIndex As Integer, ByVal EndIndex As Integer)

        Dim Duration As TimeSpan = TimeSpan.FromSeconds(0.3)
        Dim xAnimation As DoubleAnimation
        Dim yAnimation As DoubleAnimation
        Dim ChildWidth As Double
        Dim DesiredPosition As Double
        Dim IndexIncrement As Integer = 1

        ChildWidth = CType(canvasDD.Children.Item(0), dragPanel).Width

        If EndIndex < StartIndex Then IndexIncrement = -1

        For I As Integer = StartIndex To EndIndex Step IndexIncrement

            DesiredPosition = (ChildWidth * (I - 1)) + (SPACE_WIDTH * I)
            Dim DPChild As dragPanel = CType(canvasDD.Children.Item(I - 1), dragPanel)

            If DPChild IsNot AttachedProperties.GetSelectedChild(canvasDD) Then
                AttachedProperties.SetDesiredPosition(DPChild, New Point(DesiredPosition, 5))

                xAnimation = New DoubleAnimation(DesiredPosition, Duration)
                yAnimation = New DoubleAnimation(5, Duration)
                DPChild.BeginAnimation(Canvas.LeftProperty, xAnimation)
                DPChild.BeginAnimation(Canvas.TopProperty, yAnimation)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Begins a drag and toggles the click selection. A press on an unselected panel selects it,
    ''' replacing any earlier selection. A press on the already selected panel clears the selection.
    ''' </summary>
    Private Sub dpChild_MouseLeftButtonDown(ByVal sender As Object, ByVal e As Windows.Input.MouseButtonEventArgs)
        Dim dpChild As dragPanel = CType(sender, dragPanel)
        Dim DesiredPosition As Point

        If AttachedProperties.GetSpecialSelectedChild(canvasDD) Is Nothing Then
            dpChild.PanelSelected = True
            AttachedProperties.SetSpecialSelectedChild(canvasDD, dpChild)
        Else
            If AttachedProperties.GetSpecialSelectedChild(canvasDD) Is dpChild Then
                ClearSpecialSelection()
            Else
                ClearSpecialSelection()
                dpChild.PanelSelected = True
                AttachedProperties.SetSpecialSelectedChild(canvasDD, dpChild)
            End If

        End If

        DesiredPosition = AttachedProperties.GetDesiredPosition(dpChild)
        ' Remembers where inside the panel it was grabbed, so the panel keeps that grip point
        ' under the cursor while moving.
        AttachedProperties.SetMouseOffset(dpChild, e.MouseDevice.GetPosition(dpChild))

        ' The panel is pinned at its target slot before its animations are removed below. An
        ' animation overrides local values, and once it is cleared these local values keep the
        ' panel where it was.
        Canvas.SetLeft(dpChild, DesiredPosition.X)
        Canvas.SetTop(dpChild, DesiredPosition.Y)

        ' Raised above the other panels while dragged; the button release resets it to 0.
        Canvas.SetZIndex(dpChild, 1)

        ' With hit testing off, the panels beneath the cursor still receive MouseEnter, which
        ' drives reordering.
        dpChild.IsHitTestVisible = False

        AttachedProperties.SetSelectedChild(canvasDD, sender)

        ' SubTree capture keeps mouse events flowing to the canvas and its children even when the
        ' pointer moves fast or leaves a panel.
        Mouse.Capture(canvasDD, CaptureMode.SubTree)

        dpChild.BeginAnimation(Canvas.LeftProperty, Nothing)
        dpChild.BeginAnimation(Canvas.TopProperty, Nothing)

    End Sub

    ''' <summary>
    ''' During a drag, moves the dragged panel into the slot of the panel the cursor entered by
    ''' swapping it with each neighbour in turn. For example, dragging slot 2 onto slot 5 swaps 2↔3,
    ''' 3↔4 and 4↔5. Panels 3 to 5 each move one slot left and the dragged panel ends with index 5.
    ''' </summary>
    Private Sub dpChild_MouseEnter(ByVal sender As Object, ByVal e As Windows.Input.MouseEventArgs)
        Dim dpSelected As dragPanel
        Dim dpChild As dragPanel
        Dim PositionIndex As Integer
        Dim ChildIndex As Integer

        If AttachedProperties.GetSelectedChild(canvasDD) IsNot Nothing Then
            dpSelected = CType(AttachedProperties.GetSelectedChild(canvasDD), dragPanel)
            dpChild = CType(sender, dragPanel)

            If dpChild IsNot dpSelected Then
                PositionIndex = AttachedProperties.GetPositionIndex(dpSelected)
                ChildIndex = AttachedProperties.GetPositionIndex(dpChild)

                If PositionIndex < ChildIndex Then

                    Dim child As UIElement
                    Dim nextChild As UIElement

                    For iChild As Integer = PositionIndex To ChildIndex - 1

                        child = canvasDD.Children.Item(iChild - 1)
                        nextChild = canvasDD.Children.Item(iChild)
                        SwapChildren(child, nextChild, iChild, iChild + 1)

                    Next
                Else
                    Dim child As UIElement
                    Dim nextChild As UIElement

                    ' Moving left works the same way, swapping with the previous neighbour until
                    ' the target index is reached.
                    For iChild As Integer = PositionIndex To ChildIndex + 1 Step -1

                        child = canvasDD.Children.Item(iChild - 1)
                        nextChild = canvasDD.Children.Item(iChild - 2)
                        SwapChildren(child, nextChild, iChild, iChild - 1)

                    Next

                End If

                ' Only the affected range is animated; the dragged panel is skipped there and
                ' keeps following the mouse.
                positionChildren(PositionIndex, ChildIndex)

            End If

        End If


    End Sub

    ''' <summary>
    ''' Exchanges two adjacent children in the collection and swaps their PositionIndex values,
    ''' using 1-based indexes. For [A,B,C] with B at 2 and C at 3: removing B and inserting it at 2
    ''' gives [A,C,B]. Removing C and inserting it at 1 then leaves [A,C,B], and B now has index 3.
    ''' </summary>
    Private Sub SwapChildren(ByRef child1 As UIElement, ByRef child2 As UIElement, ByVal child1Index As Integer, ByVal child2Index As Integer)

        canvasDD.Children.Remove(child1)
        canvasDD.Children.Insert(child2Index - 1, child1)

        canvasDD.Children.Remove(child2)
        canvasDD.Children.Insert(child1Index - 1, child2)

        AttachedProperties.SetPositionIndex(child1, child2Index)
        AttachedProperties.SetPositionIndex(child2, child1Index)

    End Sub

    ''' <summary>
    ''' A right click removes the panel at once, clearing the selection first if that panel held it,
    ''' then closes the gap by renumbering and repositioning the rest.
    ''' </summary>
    Private Sub dpChild_MouseRightButtonDown(ByVal sender As Object, ByVal e As Windows.Input.MouseButtonEventArgs)

        Dim dpChild As dragPanel = CType(sender, dragPanel)

        If AttachedProperties.GetSpecialSelectedChild(canvasDD) Is dpChild Then
            ClearSpecialSelection()
        End If

        canvasDD.Children.Remove(dpChild)
        RaiseEvent PanelRemoved(dpChild)
        dpChild = Nothing
        numberChildren()
        positionChildren()

    End Sub

    ''' <summary>
    ''' Ends a drag: the panel returns to normal z-order and hit testing, capture is released, and
    ''' the panel animates into the slot given by its current index. It does nothing when no drag is
    ''' active, and it does not read e, so MouseLeave can pass Nothing.
    ''' </summary>
    Private Sub canvasDD_MouseLeftButtonUp(ByVal sender As Object, ByVal e As Windows.Input.MouseButtonEventArgs)

        If AttachedProperties.GetSelectedChild(canvasDD) IsNot Nothing Then
            Dim dpChild As dragPanel = CType(AttachedProperties.GetSelectedChild(canvasDD), dragPanel)

            Canvas.SetZIndex(dpChild, 0)
            dpChild.IsHitTestVisible = True

            AttachedProperties.SetSelectedChild(canvasDD, Nothing)
            canvasDD.ReleaseMouseCapture()

            positionChildren(AttachedProperties.GetPositionIndex(dpChild), AttachedProperties.GetPositionIndex(dpChild))

        End If

    End Sub

    ''' <summary>
    ''' Probes the canvas one pixel at a time along the dragged panel's top edge, from left to right
    ''' edge, and stops at the first hit that is not the bare canvas. If that visual sits inside a
    ''' dragPanel, that panel is returned; otherwise the result is Nothing.
    ''' </summary>
    Private Function GetPanelUnderChild(ByRef dpChild As dragPanel) As dragPanel
        Dim wControl As UIElement
        Dim result As Windows.Media.HitTestResult = Nothing
        Dim chWidth As Double = dpChild.Width
        Dim pos As Double = 0

        GetPanelUnderChild = Nothing

        While pos <= chWidth
            result = VisualTreeHelper.HitTest(canvasDD, New Point(Canvas.GetLeft(dpChild) + pos, Canvas.GetTop(dpChild)))
            If result IsNot Nothing Then
                If result.VisualHit IsNot canvasDD Then
                    Exit While
                End If
            End If
            pos += 1
        End While

        If result IsNot Nothing Then
            If result.VisualHit IsNot Nothing Then
                wControl = CType(result.VisualHit, UIElement)
                If IsDragPanelChild(wControl) Then
                    wControl = CType(result.VisualHit, UIElement)
                    GetPanelUnderChild = GetDragPanel(wControl)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Climbs up to ten logical parents, looking for a type whose name contains "dragPanel".
    ''' Reaching the dragPanelCanvas itself counts as no match, so the result is True only for
    ''' content of a real panel.
    ''' </summary>
    Private Function IsDragPanelChild(ByRef Control As UIElement) As Boolean
        Dim ControlType As UIElement
        Dim I As Integer

        ControlType = Control

        'walk the control parents to find out if the control is a child of the dragPanel control.
        For I = 1 To 10
            ControlType = CType(ControlType, FrameworkElement).Parent

            If CType(ControlType, FrameworkElement).GetType().ToString.Contains("dragPanel") Then
                If CType(ControlType, FrameworkElement).GetType().ToString.Contains("dragPanelCanvas") Then
                    ControlType = Control
                End If

                Exit For
            End If
        Next

        If ControlType Is Control Then
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Walks up the logical parents, at most ten steps, to the first ancestor whose type name
    ''' contains "dragPanel" and returns it cast to dragPanel.
    ''' </summary>
    Private Function GetDragPanel(ByRef ChildControl As UIElement) As dragPanel
        Dim wControl As UIElement = ChildControl

        For I As Integer = 1 To 10
            wControl = CType(wControl, FrameworkElement).Parent
            If CType(wControl, FrameworkElement).GetType().ToString.Contains("dragPanel") Then
                Exit For
            End If
        Next
        GetDragPanel = CType(wControl, dragPanel)

    End Function

  
    ''' <summary>
    ''' Moves the dragged panel with the mouse once it has moved at least 2 pixels from the grip
    ''' point on either axis, so a plain click does not count as a drag.
    ''' </summary>
    Private Sub canvasDD_MouseMove(ByVal sender As Object, ByVal e As Windows.Input.MouseEventArgs)
        Try
            If AttachedProperties.GetSelectedChild(canvasDD) IsNot Nothing Then
                Dim dpChild As dragPanel = CType(AttachedProperties.GetSelectedChild(canvasDD), dragPanel)
                Dim MouseOffset As Point = AttachedProperties.GetMouseOffset(dpChild)
                Dim cvPosition As Point = e.MouseDevice.GetPosition(canvasDD)
                Dim dragPosistion As Point = e.MouseDevice.GetPosition(dpChild)
                Dim dX As Double = Math.Abs(MouseOffset.X - dragPosistion.X)
                Dim dY As Double = Math.Abs(MouseOffset.Y - dragPosistion.Y)

                If dX >= 2 Or dY >= 2 Then
                    ' A real drag drops any click selection made by the same press.
                    ClearSpecialSelection()

                    Dim YPosition As Double = cvPosition.Y - MouseOffset.Y
                    Dim XPosition As Double = cvPosition.X - MouseOffset.X

                    ' Vertical movement is applied only while the whole panel stays inside the
                    ' canvas height; horizontal movement is not limited.
                    If YPosition >= 0 And YPosition <= canvasDD.ActualHeight - dpChild.ActualHeight Then
                        Canvas.SetTop(dpChild, YPosition)
                    End If

                    Canvas.SetLeft(dpChild, XPosition)

                End If

            End If

        Catch ex As Exception
            ' Any exception is reported through the shared error handler with its message, so a
            ' failing move does not escape the event.
            modCommon.AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub canvasDD_MouseLeave(ByVal sender As Object, ByVal e As Windows.Input.MouseEventArgs)
        canvasDD_MouseLeftButtonUp(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Auto-scrolls during a drag when the pointer is within 20 pixels of either edge of the
    ''' viewer. It moves 6 pixels per mouse move within 10 pixels of the edge, otherwise 2, and
    ''' stops at the scroll limits.
    ''' </summary>
    Private Sub svCanvas_MouseMove(ByVal sender As Object, ByVal e As Windows.Input.MouseEventArgs)
        Dim ptPosition As Point

        If AttachedProperties.GetSelectedChild(canvasDD) IsNot Nothing Then

            ptPosition = e.MouseDevice.GetPosition(svCanvas)

            If ptPosition.X < 20 Then
                If svCanvas.HorizontalOffset > 0 Then
                    svCanvas.ScrollToHorizontalOffset(svCanvas.HorizontalOffset - IIf(ptPosition.X < 10, 6, 2))
                End If

            End If

            If ptPosition.X > svCanvas.ActualWidth - 20 Then
                If svCanvas.HorizontalOffset < svCanvas.ScrollableWidth Then
                    svCanvas.ScrollToHorizontalOffset(svCanvas.HorizontalOffset + IIf(ptPosition.X > svCanvas.ActualWidth - 10, 6, 2))
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears the click selection flag on the selected panel, if there is one, and forgets it.
    ''' </summary>
    Private Sub ClearSpecialSelection()
        Dim dpChild As dragPanel = CType(AttachedProperties.GetSpecialSelectedChild(canvasDD), dragPanel)

        If dpChild IsNot Nothing Then
            dpChild.PanelSelected = False
            AttachedProperties.SetSpecialSelectedChild(canvasDD, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Creates a panel, wires its mouse handlers and inserts it. In MetroMode the panel is 28 wide
    ''' and uses the given border brush, with gray when none is given. Otherwise it is 24 wide with
    ''' a gray border, and BorderBrush is ignored.
    ''' </summary>
    Public Sub AddDragPanel(ByVal Name As String, ByVal Text As String, ByVal Tooltip As String, ByVal Tag As String, ByRef BackgroundBrush As Brush, ByRef TextBrush As Brush, ByVal RawData As String, Optional ByVal NoAnimation As Boolean = False, Optional BorderBrush As System.Windows.Media.Brush = Nothing)
        Dim avNewPanel As New dragPanel
        avNewPanel.Name = Name
        avNewPanel.Text = Text
        avNewPanel.RawData = RawData

        If MetroMode = True Then
            avNewPanel.MetroMode = True
            avNewPanel.Width = 28
            avNewPanel.Height = 95
            If BorderBrush Is Nothing Then
                avNewPanel.BorderBrush = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Gray)
            Else
                avNewPanel.BorderBrush = BorderBrush
            End If
        Else
            avNewPanel.MetroMode = False
            avNewPanel.Width = 24
            avNewPanel.Height = 95
            avNewPanel.BorderBrush = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Gray)
        End If
        
        avNewPanel.ToolTip = Tooltip
        avNewPanel.Tag = Tag

        avNewPanel.BackgroundColor = BackgroundBrush
        avNewPanel.TextColor = TextBrush

        ' Starts off to the left of the visible area, so the animation into its slot slides it
        ' into view.
        Canvas.SetLeft(avNewPanel, svCanvas.HorizontalOffset - 120)
        Canvas.SetTop(avNewPanel, 100)
        Canvas.SetZIndex(avNewPanel, 0)

        AddHandler avNewPanel.MouseLeftButtonDown, AddressOf dpChild_MouseLeftButtonDown
        AddHandler avNewPanel.MouseEnter, AddressOf dpChild_MouseEnter
        AddHandler avNewPanel.MouseRightButtonDown, AddressOf dpChild_MouseRightButtonDown

        Dim selChild As dragPanel = CType(AttachedProperties.GetSpecialSelectedChild(canvasDD), dragPanel)

        ' With a click-selected panel, the new panel takes that panel's slot (index minus one is
        ' its zero-based place) and pushes it and later panels right. Otherwise the new panel is
        ' appended.
        If selChild IsNot Nothing Then
            canvasDD.Children.Insert(AttachedProperties.GetPositionIndex(selChild) - 1, avNewPanel)
        Else
            canvasDD.Children.Add(avNewPanel)
        End If

        numberChildren()
        ' Renumbering must come first, since positionChild reads the new index. The view is
        ' scrolled to centre the new panel.
        positionChild(avNewPanel, NoAnimation, True)

    End Sub

    ''' <summary>
    ''' Removes the first panel whose RawData equals the toggle button's second content value. If
    ''' none matches, it only renumbers and repositions.
    ''' </summary>
    Public Sub RemovePanel(ByRef button As Primitives.ToggleButton)
        Dim dpChild As dragPanel
        Dim RawData As String

        RawData = ToggleButtonExtra.GetContentTwo(button)

        For Each dpChild In canvasDD.Children
            If dpChild.RawData = RawData Then

                If AttachedProperties.GetSpecialSelectedChild(canvasDD) Is dpChild Then
                    ClearSpecialSelection()
                End If

                canvasDD.Children.Remove(dpChild)
                Exit For
            End If
        Next

        numberChildren()
        positionChildren()

    End Sub

    ''' <summary>
    ''' Same as the overload above, but matches on the panel's Name.
    ''' </summary>
    Public Sub RemovePanel(ByVal Name As String)
        Dim dpChild As dragPanel

        For Each dpChild In canvasDD.Children
            If dpChild.Name = Name Then

                If AttachedProperties.GetSpecialSelectedChild(canvasDD) Is dpChild Then
                    ClearSpecialSelection()
                End If

                canvasDD.Children.Remove(dpChild)
                Exit For
            End If
        Next

        numberChildren()
        positionChildren()

    End Sub

    ''' <summary>
    ''' Clears the selection, raises RemoveAllPanels, empties the canvas and resets it to its 150
    ''' minimum width.
    ''' </summary>
    Public Sub ClearChildren()
        ClearSpecialSelection()
        RaiseEvent RemoveAllPanels()
        canvasDD.Children.Clear()
        positionChildren()

    End Sub

    ''' <summary>
    ''' Exposes the live collection, so callers that change it directly bypass renumbering and
    ''' positioning.
    ''' </summary>
    Public ReadOnly Property Children() As UIElementCollection
        Get
            Return canvasDD.Children
        End Get
    End Property

    ''' <summary>
    ''' Replaces the template of the scroll viewer that holds the canvas.
    ''' </summary>
    Public Sub SetScrollViewerTemplate(ByRef ScrollTemplate As System.Windows.Controls.ControlTemplate)
        svCanvas.Template = ScrollTemplate
    End Sub

End Class
