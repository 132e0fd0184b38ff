' Lets a user build a formula as a row of tiles in the ddpHost panel and hands it back as one
' string. Each tile shows a header and carries hidden formula text, and saving joins those texts
' in child order. The owner must call InitBuilder before the control loads, because the Loaded
' handler reads the stored fields to rebuild tiles when editing an existing calculation. Every way
' of adding a tile (list toggles, stored parts, typed numbers) goes through the ToggleButton
' overload of AddPanel, and each add, remove or clear is followed by ResizeColumnDragPanel. The
' mcMain overlay's Tag records whether it shows a message or asks for a name, and that decides
' what its OK button does.
Imports System.Linq
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Effects
Imports System.Windows.Threading
Imports Blacklight.Wpf.Controls
Imports Evdavia.XLBI
Imports MeldeRen.Evdavia
Imports MeldeRen.Evdavia.Engines

''' <summary>
''' Holds the calculation's id, name, text and parts from InitBuilder until Loaded, and keeps tile
''' size and style in fields that every new tile reads.
''' </summary>
Public Class WizardFormulaBuilder
    Inherits UserControl
    Implements iMenuChild

    ''' <summary>
    ''' Lower bound for ddpHost.Width, applied in ResizeColumnDragPanel however few tiles there are.
    ''' </summary>
    Private Const ConstHostMinWidth As Double = 458
    Private Const ConstTileCollapsedWidth As Double = 20
    Private Const ConstTileCollapsedHeight As Double = 68
    Private Const ConstTileNormalWidth As Double = 64
    Private Const ConstTileNormalHeight As Double = 54
    ''' <summary>
    ''' A style prefix is joined to a suffix in AddPanel to form a resource key, e.g.
    ''' "DragDockPanelStyleColumns" &amp; "FunctionAutoResource".
    ''' </summary>
    Private Const ConstTileNormalStyle As String = "DragDockPanelStyleColumns"
    Private Const ConstTileCollapsedStyle As String = "DragDockPanelStyleColumnsCollapsed"
    ''' <summary>
    ''' Every new tile takes its width, height and style prefix from these three fields. The shown
    ''' code never changes them from their normal values.
    ''' </summary>
    Private gDblCurrentTileWidth As Double = ConstTileNormalWidth
    Private gDblCurrentTileHeight As Double = ConstTileNormalHeight
    Private gStrCurrentTileStyle As String = ConstTileNormalStyle
    Private gStrCalcId As String
    Private gStrCalcName As String
    ''' <summary>
    ''' Empty or Nothing means a new formula. Loaded then builds no tiles, and Save asks for a name
    ''' instead of saving at once.
    ''' </summary>
    Private gStrCalculation As String
    ''' <summary>
    ''' The part list from InitBuilder, kept so Loaded can pass it to LoadCalculation or
    ''' LoadRowCalculation.
    ''' </summary>
    Private gObjCalcParts As Object
    ''' <summary>
    ''' Picks which part types the load methods expect, and hides the variance option.
    ''' </summary>
    Private gBlnRowCalc As Boolean
    Private gBlnPercentage As Boolean
    Private gBlnVariance As Boolean
    Private gRndRandom As Random

    Public Event ButtonClicked(ByVal Operation As String, ByVal Args As String) Implements iMenuChild.ButtonClicked
    Public Event CloseClick()
    ''' <summary>
    ''' NewFormula is False when an existing calculation is saved under its stored id and name, and
    ''' True when the OK handler saves under a freshly generated id.
    ''' </summary>
    Public Event SaveClick(Formula As String, Id As String, Name As String, NewFormula As Boolean, Percentage As Boolean, Variance As Boolean)
    ''' <summary>
    ''' Source of the tile foreground brush in AddPanel, so it must not be Nothing once tiles are
    ''' added.
    ''' </summary>
    Private myRootParent As WizardHome

    Public ReadOnly Property DataSource() As cFormulaBuilder
        Get
            ' Reads gridData's DataContext and returns it as cFormulaBuilder. InitBuilder calls
            ' InitEngine on it, so the DataContext must already be set when InitBuilder runs.
            Return gridData.GetValue(Grid.DataContextProperty)
        End Get
    End Property

    Public Sub New(ByRef rootParent As WizardHome)
        InitializeComponent()

        Try
            myRootParent = rootParent

            ' When the add-in has loaded a theme, the default theme is stripped from this
            ' control's resources and from the mcMain overlay.
            If Globals.ThisAddIn.ThemeLoaded Then
                modCommon.RemoveDefaultThemeFromDictionary(Resources)
                mcMain.RemoveDefaultTheme()
            End If
            ' The generator uses the default time-dependent seed.
            ' This generator supplies the suffixes for tile names and for the ids of new formulas.
            gRndRandom = New Random()
        Catch ex As Exception
            ' Errors are reported here and not rethrown, so construction still finishes even if
            ' theme handling fails.
            modCommon.AppErrorHandler(ex.Message, "FormulaBuilderNew")
        End Try
    End Sub

    Public Sub InitMenuChild() Implements iMenuChild.InitMenuChild

    End Sub

    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
        ' An empty string is the help topic for this child.
        Return ""
    End Function

    ''' <summary>
    ''' Must run before Loaded. The engine is given the item lists first, then the calculation state
    ''' is stored for the Loaded handler.
    ''' </summary>
    Public Sub InitBuilder(CalculationId As String, CalculationName As String, Calculation As String, CalcParts As List(Of Object), StandardItems As Object, CustomItems As Object, ColumnWidth As Double, ColumnHeight As Double, RowCalculation As Boolean, Percentage As Boolean, Variance As Boolean)
        DataSource.InitEngine(StandardItems, CustomItems)
        gStrCalcId = CalculationId
        gStrCalcName = CalculationName
        gStrCalculation = Calculation
        gObjCalcParts = CalcParts
        gBlnRowCalc = RowCalculation
        gBlnPercentage = Percentage
        gBlnVariance = Variance
        ' Setting the sliders raises their ValueChanged handlers, which copy the sizes into the
        ' ColumnTBWidth and ColumnTBHeight resources.
        sliderItemSize.Value = ColumnWidth
        sliderItemSizeHeight.Value = ColumnHeight

        If gBlnRowCalc Then
            ' Row calculations offer no variance option, so its border is collapsed and border18
            ' is given a fixed margin instead.
            borderVariance.Visibility = Visibility.Collapsed
            border18.Margin = New Thickness(140.0, 12.3, 0.0, 0.0)
        End If
    End Sub

    Private Sub WizardFormulaBuilder_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'Load Calculation Parts if this is an edit
        If Not String.IsNullOrEmpty(gStrCalculation) Then
            ' Row calculations hold row groups and column calculations hold columns, so each kind
            ' has its own loader.
            If gBlnRowCalc Then
                LoadRowCalculation(gStrCalculation, gObjCalcParts)
            Else
                LoadCalculation(gStrCalculation, gObjCalcParts)
            End If
        End If

        '---------------------------------------------------------
        '---------------------------------------------------------
        'read resource values
        '---------------------------------------------------------
        '---------------------------------------------------------
        tbFormulaBuilder.Text = GetResValue("FORMULA_BUILDER_WIZARDFORMULABUILDER", "Formula Builder") 'Formula Builder
        ' The collapse and clear captions are set on both the main buttons and their "Extra"
        ' copies, using the same keys.
        btnCollapseToggle.Content = GetResValue("COLLAPSE_WIZARDFORMULABUILDER", "Collapse") 'Collapse
        btnCollapseToggleExtra.Content = GetResValue("COLLAPSE_WIZARDFORMULABUILDER", "Collapse") 'Collapse
        btnClearAll.Content = GetResValue("CLEAR_ALL_WIZARDFORMULABUILDER", "Clear All") 'Clear All
        btnClearAllExtra.Content = GetResValue("CLEAR_ALL_WIZARDFORMULABUILDER", "Clear All") 'Clear All
        lblFormula.Content = GetResValue("MY_FORMULA_WIZARDFORMULABUILDER", "My Formula") 'My Formula
        tbStandard.Text = GetResValue("STANDARD_ITEMS_WIZARDFORMULABUILDER", "Standard Items") 'Standard Items
        tbStandard_Copy.Text = GetResValue("FUNCTION_ITEMS_WIZARDFORMULABUILDER", "Function Items") 'Function Items
        tbCustom.Text = GetResValue("CALCULATED_ITEMS_WIZARDFORMULABUILDER", "Calculated Items") 'Calculated Items
        btnAddValue.Content = GetResValue("ADD_VALUE_WIZARDFORMULABUILDER", "Add Value") 'Add Value
        btnAddValue.ToolTip = GetResValue("ADD_VALUE_TOOLTIP_WIZARDFORMULABUILDER", "Add Numeric Value") 'Add Numeric Value
        txtValue.ToolTip = GetResValue("ADD_VALUE_TOOLTIP_WIZARDFORMULABUILDER", "Add Numeric Value") 'Add Numeric Value
        gsSelectionItems.ToolTip = GetResValue("TOGGLE_STANDARD_CUSTOM_ITEMS_WIZARDFORMULABUILDER", "Toggle Standard vs Custom Items") 'Toggle Standard vs Custom Items
        btnTogglePercentage.Content = GetResValue("IS_PERCENTAGE_WIZARDFORMULABUILDER", "is Percentage") 'is Percentage
        btnTogglePercentage.ToolTip = GetResValue("IS_PERCENTAGE_WIZARDFORMULABUILDER", "is Percentage") 'is Percentage
        ' The default text keeps its leading spaces.
        btnToggleVariance.Content = GetResValue("IS_VARIANCE_WIZARDFORMULABUILDER", "   is Variance") 'is Variance
        btnToggleVariance.ToolTip = GetResValue("IS_VARIANCE_WIZARDFORMULABUILDER", "   is Variance") 'is Variance
        btnTogglePercentageOld.Content = GetResValue("IS_PERCENT_SIGN_WIZARDFORMULABUILDER", "is %") 'is %
        btnTogglePercentageOld.ToolTip = GetResValue("IS_PERCENT_SIGN_WIZARDFORMULABUILDER", "is %") 'is %
        btnSave.Content = GetResValue("SAVE_WIZARDFORMULABUILDER", "Save") 'Save
        btnSave.ToolTip = GetResValue("SAVE_WIZARDFORMULABUILDER", "Save") 'Save
        btnClose.Content = GetResValue("CANCEL_WIZARDFORMULABUILDER", "Cancel") 'Cancel
        btnClose.ToolTip = GetResValue("CANCEL_WIZARDFORMULABUILDER", "Cancel") 'Cancel
        btnSave_Copy.Content = GetResValue("SAVE_WIZARDFORMULABUILDER", "Save") 'Save
        btnSave_Copy.ToolTip = GetResValue("SAVE_WIZARDFORMULABUILDER", "Save") 'Save
        btnClose_Copy.Content = GetResValue("CANCEL_WIZARDFORMULABUILDER", "Cancel") 'Cancel
        btnClose_Copy.ToolTip = GetResValue("CANCEL_WIZARDFORMULABUILDER", "Cancel") 'Cancel


    End Sub

    ''' <summary>
    ''' Turns each stored part into a tile. A StaticColumn becomes a DataItem and any other
    ''' ColumnBase becomes a CalcItem; each shows DesignDisplayName with Name as its formula text.
    ''' Any other part is treated as plain text, used as both header and formula text. Example:
    ''' parts {static "Sales", "+", calc "Margin"} give three tiles whose formula texts join to
    ''' SalesName + "+" + MarginName.
    ''' </summary>
    Private Sub LoadCalculation(Value As String, Parts As List(Of Object))
        gStrCalculation = Value
        Dim Name As String
        Dim Id As String
        Dim Type As Integer
        For Each Part As Object In Parts
            Name = ""
            Id = ""
            ' Type 3 is the default, for parts that are not columns.
            Type = 3

            If TypeOf Part Is ColumnBase Then
                Name = DirectCast(Part, ColumnBase).DesignDisplayName
                Id = DirectCast(Part, ColumnBase).Name
                If TypeOf Part Is StaticColumn Then
                    Type = 1
                Else
                    Type = 2
                End If
            Else
                ' Converts the part to a string, so non-column parts are expected to be text such
                ' as operators or numbers.
                Name = Part
            End If

            Select Case Type
                Case 1
                    AddPanel(ddpHost, "DataItem", Name, Id)
                Case 2
                    AddPanel(ddpHost, "CalcItem", Name, Id)
                Case 3
                    AddPanel(ddpHost, "FuncItem", Name, Name)
            End Select
            ' The host is resized and laid out after each tile, so the first tile's width is
            ' measurable for the next pass.
            ResizeColumnDragPanel()
            ddpHost.UpdateLayout()
            ' The percentage and variance toggles are restored from InitBuilder's flags inside the
            ' loop, so an empty part list leaves them as they were.
            If gBlnPercentage = True Then btnTogglePercentage.IsChecked = True Else btnTogglePercentage.IsChecked = False
            btnToggleVariance.IsChecked = gBlnVariance
        Next
    End Sub

    ''' <summary>
    ''' Same as LoadCalculation, but for row groups: the id comes from RowGroupBase.ID, a DataGroup
    ''' becomes a DataItem, and any other RowGroupBase is read as a CalcGroup.
    ''' </summary>
    Private Sub LoadRowCalculation(Value As String, Parts As List(Of Object))
        gStrCalculation = Value
        Dim Name As String
        Dim Id As String
        Dim Type As Integer
        For Each Part As Object In Parts
            Name = ""
            Id = ""
            Type = 3

            If TypeOf Part Is RowGroupBase Then
                Id = DirectCast(Part, RowGroupBase).ID
                If TypeOf Part Is DataGroup Then
                    Name = DirectCast(Part, DataGroup).Name
                    Type = 1
                Else
                    ' Precondition: a RowGroupBase that is not a DataGroup must be a CalcGroup, or
                    ' this cast throws.
                    Name = DirectCast(Part, CalcGroup).Name
                    Type = 2
                End If
            Else
                Name = Part
            End If

            Select Case Type
                Case 1
                    AddPanel(ddpHost, "DataItem", Name, Id)
                Case 2
                    AddPanel(ddpHost, "CalcItem", Name, Id)
                Case 3
                    AddPanel(ddpHost, "FuncItem", Name, Name)
            End Select
            ResizeColumnDragPanel()
            ddpHost.UpdateLayout()
            If gBlnPercentage = True Then btnTogglePercentage.IsChecked = True Else btnTogglePercentage.IsChecked = False
            btnToggleVariance.IsChecked = gBlnVariance
        Next
    End Sub

    Private Sub gsSelectionItems_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles gsSelectionItems.PreviewMouseDoubleClick
    End Sub

    ''' <summary>
    ''' Swaps the standard and custom item lists by animating columns 0 and 2 of gridSelectionItems
    ''' in opposite directions over 0.4 s. Tag "Custom" records which side is open. Handling the
    ''' preview event stops the splitter from starting a normal drag.
    ''' </summary>
    Private Sub gsSelectionItems_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles gsSelectionItems.PreviewMouseLeftButtonDown
        Dim aAnim As New GridLengthAnimation
        Dim bAnim As New GridLengthAnimation

        aAnim.Duration = TimeSpan.FromSeconds(0.4)
        bAnim.Duration = TimeSpan.FromSeconds(0.4)

        ' Only aAnim reports completion. Both animations last 0.4 s, so the headings return when
        ' both are done.
        AddHandler aAnim.Completed, Sub() GridSplitter_Moved()

        If gsSelectionItems.Tag = "Custom" Then
            ' Tag "Custom" means the custom list is open: column 0 grows back from 0.034* to
            ' 0.904*, column 2 shrinks, and the splitter's mirroring is removed.
            aAnim.FromValue = New GridLength(0.034, GridUnitType.Star)
            aAnim.ToValue = New GridLength(0.904, GridUnitType.Star)
            bAnim.FromValue = New GridLength(0.904, GridUnitType.Star)
            bAnim.ToValue = New GridLength(0.034, GridUnitType.Star)
            gsSelectionItems.Tag = ""
            gsSelectionItems.RenderTransform = Nothing
        Else
            ' Any other Tag value opens the custom list: column 0 shrinks to 0.034*, column 2
            ' grows to 0.904*, and the splitter is flipped horizontally.
            aAnim.FromValue = New GridLength(0.904, GridUnitType.Star)
            aAnim.ToValue = New GridLength(0.034, GridUnitType.Star)
            bAnim.FromValue = New GridLength(0.034, GridUnitType.Star)
            bAnim.ToValue = New GridLength(0.904, GridUnitType.Star)
            gsSelectionItems.Tag = "Custom"
            gsSelectionItems.RenderTransform = New ScaleTransform(-1, 1)
        End If
        ' The headings stay hidden while the columns move and are shown again by
        ' GridSplitter_Moved.
        tbStandard.Visibility = Visibility.Hidden
        tbCustom.Visibility = Visibility.Hidden
        ' Each animation starts from its explicit FromValue, so the layout follows Tag, not the
        ' current column widths.
        gridSelectionItems.ColumnDefinitions(0).BeginAnimation(ColumnDefinition.WidthProperty, aAnim)
        gridSelectionItems.ColumnDefinitions(2).BeginAnimation(ColumnDefinition.WidthProperty, bAnim)
        e.Handled = True
    End Sub

    Private Sub GridSplitter_Moved()
        tbStandard.Visibility = Visibility.Visible
        tbCustom.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' The sender is the list's ToggleButton: its Content becomes the tile header, and its
    ''' ContentTwo value becomes the formula text.
    ''' </summary>
    Private Sub ToggleButton_Click(sender As Object, e As RoutedEventArgs)
        SimulateVisualClick(sender)
        AddPanel(ddpHost, "DataItem", sender)
        ResizeColumnDragPanel()
    End Sub

    Private Sub ToggleButtonCalc_Click(sender As Object, e As RoutedEventArgs)
        SimulateVisualClick(sender)
        AddPanel(ddpHost, "CalcItem", sender)
        ResizeColumnDragPanel()
    End Sub

    Private Sub FunctionButton_Click(sender As Object, e As RoutedEventArgs)
        SimulateVisualClick(sender)
        AddPanel(ddpHost, "FuncItem", sender)
        ResizeColumnDragPanel()
    End Sub

    ''' <summary>
    ''' Leaves the clicked toggle checked for 0.1 s, then a timer clears it, so a click only flashes
    ''' the checked look. Each click creates its own timer, which carries the button in its Tag.
    ''' </summary>
    Private Sub SimulateVisualClick(button As Object)
        Dim dtTimer As DispatcherTimer

        dtTimer = New DispatcherTimer
        dtTimer.Interval = TimeSpan.FromSeconds(0.1)
        dtTimer.Tag = button
        AddHandler dtTimer.Tick, AddressOf dtTimer_Tick
        dtTimer.Start()
    End Sub

    Private Sub dtTimer_Tick(sender As Object, e As EventArgs)
        Dim timer As DispatcherTimer
        Dim Toggle As ToggleButton

        timer = DirectCast(sender, DispatcherTimer)
        ' Stopping on the first tick makes the timer fire once.
        timer.Stop()
        ' The Tag holds the clicked button, which must be a ToggleButton.
        Toggle = timer.Tag
        Toggle.IsChecked = False
    End Sub

    Private Sub lstDataItems_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lstDataItems.SelectionChanged
        ' Clearing the selection keeps the list from ever showing a selected row. The nested
        ' SelectionChanged this raises finds the index already at -1 and changes nothing more.
        lstDataItems.SelectedIndex = -1
    End Sub

    Private Sub lstCustomItems_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lstCustomItems.SelectionChanged
        lstCustomItems.SelectedIndex = -1
    End Sub

    Private Sub lstFunctions_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lstFunctions.SelectionChanged
        lstFunctions.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Builds one tile from a ToggleButton and adds it to Host. Header = Content, tooltip = ToolTip
    ''' plus a remove hint, tile Content = ContentTwo (the formula text GetCalculation joins). The
    ''' style is chosen by Tag. Any exception shows an error box and no tile is added.
    ''' </summary>
    Private Sub AddPanel(ByRef Host As DragDockPanelHostCustom, Tag As String, sender As Object)
        Dim width As Double
        Dim height As Double
        Dim left As Double
        Dim top As Double
        Dim effect As DropShadowEffect
        Dim newPanel As DragDockPanel
        Dim toggle As ToggleButton
        Dim panelName As String

        Try
            width = gDblCurrentTileWidth
            height = gDblCurrentTileHeight

            ' Start position passed to Host.AddPanel with the new tile.
            left = -50
            top = 0 - 10

            toggle = DirectCast(sender, ToggleButton)
            ' A WPF element Name must be a valid identifier, so the content goes through
            ' StripIllegalChars first.
            panelName = modCommon.StripIllegalChars(toggle.Content, False)

            effect = New DropShadowEffect
            ' Alpha 1 out of 255 makes this grey shadow colour almost fully transparent.
            effect.Color = Color.FromArgb(1, 180, 180, 180)
            effect.Opacity = 0.8
            effect.ShadowDepth = 4

            newPanel = New DragDockPanel
            ' The random number separates tiles that share the same content, e.g. "ddPanelSales" &
            ' 1234567.
            newPanel.Name = "ddPanel" & panelName & gRndRandom.Next().ToString
            newPanel.ToolTip = AddRemoveMessage(toggle.ToolTip)
            newPanel.Header = toggle.Content
            newPanel.Content = ToggleButtonExtra.GetContentTwo(toggle)
            newPanel.Width = width
            newPanel.Height = height
            newPanel.Margin = New Thickness(8.0, 5.0, 8.0, 5.0)

            ' An unknown Tag matches no case and leaves the default style.
            Select Case Tag
                Case "FuncItem"
                    newPanel.Style = Me.Resources(gStrCurrentTileStyle & "FunctionAutoResource")
                Case "DataItem"
                    newPanel.Style = Me.Resources(gStrCurrentTileStyle & "NormalAutoResource")
                Case "CalcItem"
                    newPanel.Style = Me.Resources(gStrCurrentTileStyle & "CustomAutoResource")
            End Select

            ' Looked up in the parent's resources, not this control's.
            newPanel.Foreground = myRootParent.Resources("ReportLayoutSelectorHeadingForeground")
            newPanel.Effect = effect
            newPanel.Opacity = 0.92
            ' Left click does nothing; right click removes the tile.
            AddHandler newPanel.Click, AddressOf DragPanel_Click
            AddHandler newPanel.RightClick, AddressOf DragPanel_RightClick
            Host.AddPanel(newPanel, left, top)
        Catch ex As Exception
            MsgBox(GetResValue("NEW_FORMULA_WIZARDFORMULABUILDER_MSGBOX_HEADR", "Error Adding Panel"), MsgBoxStyle.Critical, GetResValue("NEW_FORMULA_WIZARDFORMULABUILDER_MSGBOX_CONTENT", "Formula Builder"))
        End Try
    End Sub

    ''' <summary>
    ''' Wraps a design name and formula text in a temporary ToggleButton so stored parts go through
    ''' the same path as list clicks. Callers pass the same string twice for plain-text items.
    ''' </summary>
    Private Sub AddPanel(ByRef Host As DragDockPanelHostCustom, Tag As String, DesignName As String, Name As String)
        Dim toggle As New System.Windows.Controls.Primitives.ToggleButton
        toggle.Content = DesignName
        toggle.ToolTip = DesignName
        Call ToggleButtonExtra.SetContentTwo(toggle, Name)
        AddPanel(Host, Tag, toggle)
    End Sub

    Private Function AddRemoveMessage(source As String) As String

        ' The hint follows the item's own tooltip after a blank line. A Nothing source leaves just
        ' the line breaks and the hint.
        Return source & vbCrLf & vbCrLf & GetResValue("RIGHTCLICK_TO_REMOVE_WIZARDREPORTLAYOUT", "Right Click to Remove")

    End Function

    Private Sub DragPanel_Click(sender As Object, e As MouseButtonEventArgs)

    End Sub

    ''' <summary>
    ''' Removes the right-clicked tile, then recomputes the host width and scroll position for the
    ''' smaller count.
    ''' </summary>
    Private Sub DragPanel_RightClick(sender As Object, e As MouseButtonEventArgs)
        Dim Panel As DragDockPanel
        Panel = DirectCast(sender, DragDockPanel)
        ddpHost.RemovePanel(Panel)
        ResizeColumnDragPanel()
        ddpHost.UpdateLayout()
    End Sub

    ''' <summary>
    ''' Sets ddpHost.Width to (tile count + 2) × the first tile's outer width, but never below 458.
    ''' Example: a 64 px tile with 8 px side margins is 80 px wide; 5 tiles give 7 × 80 = 560, while
    ''' 3 tiles give 400, raised to 458. All tiles are assumed to be as wide as the first.
    ''' </summary>
    Private Sub ResizeColumnDragPanel()
        ' With no tiles this starting value is used, and it is raised to the minimum below.
        Dim hostWidth As Double = 183.2
        Dim panel As DragDockPanel
        Dim columnWidth As Double
        Dim buffer As Double = 0.55

        If ddpHost.Children.Count > 0 Then
            panel = DirectCast(ddpHost.Children(0), DragDockPanel)
            columnWidth = panel.Width + panel.Margin.Left + panel.Margin.Right
            hostWidth = (ddpHost.Children.Count + 2) * columnWidth
        End If

        'This logic is to prevent a flicker in the scrolling
        'The LastChildFill="False" is specified in the DragDockPanelHost.XAML file to make this work
        If hostWidth < ConstHostMinWidth Then hostWidth = ConstHostMinWidth
        ddpHost.Width = hostWidth
        ' More tiles raise the share of the border width subtracted from the scroll offset: 0.55
        ' up to 7 tiles, then 0.75, 0.9 and 1 above 7, 16 and 25 tiles.
        If ddpHost.Children.Count > 7 Then buffer = 0.75
        If ddpHost.Children.Count > 16 Then buffer = 0.9
        If ddpHost.Children.Count > 25 Then buffer = 1
        ' Fewer than 6 tiles scroll back to the start; otherwise the view moves near the end,
        ' where the newest tile is.
        If ddpHost.Children.Count < 6 Then
            scrollColumns.ScrollToLeftEnd()
        Else
            scrollColumns.ScrollToHorizontalOffset(GetScrollPosition(ddpHost, borderColumns, buffer, False))
        End If

    End Sub

    ''' <summary>
    ''' Returns the count × one tile's outer size, minus the border's size × Buffer; with no tiles
    ''' it returns 0. Example: 10 tiles of 80 px with a 600 px border and Buffer 0.75 give 800 − 450
    ''' = 350. The border needs an explicit Width or Height, since an unset size is NaN and would
    ''' make the result NaN.
    ''' </summary>
    Private Function GetScrollPosition(ByRef HostPanel As DragDockPanelHostCustom, SurroundingBorder As Border, Buffer As Double, Vertical As Boolean) As Double
        Dim itemDimension As Double
        Dim panel As DragDockPanel
        Dim scrollLength As Double = 0

        If HostPanel.Children.Count > 0 Then
            panel = DirectCast(HostPanel.Children(0), DragDockPanel)
            If Vertical Then
                itemDimension = panel.Height + panel.Margin.Top + panel.Margin.Bottom
            Else
                itemDimension = panel.Width + panel.Margin.Left + panel.Margin.Right
            End If
            panel = Nothing
            scrollLength = HostPanel.Children.Count * itemDimension
            If Vertical Then
                scrollLength -= SurroundingBorder.Height * Buffer
            Else
                scrollLength -= SurroundingBorder.Width * Buffer
            End If
        End If

        Return scrollLength

    End Function

    ''' <summary>
    ''' While the left button is held, each mouse move inside the left or right edge strip scrolls 5
    ''' px that way, so tiles can be dragged past the visible area.
    ''' </summary>
    Private Sub borderColumns_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles borderColumns.PreviewMouseMove
        If e.LeftButton = MouseButtonState.Pressed Then
            If e.MouseDevice.GetPosition(borderColumns).X < rectColumnLeft.Width Then
                scrollColumns.ScrollToHorizontalOffset(scrollColumns.HorizontalOffset - 5)
            End If
            If e.MouseDevice.GetPosition(borderColumns).X > borderColumns.Width - rectColumnRight.Width Then
                scrollColumns.ScrollToHorizontalOffset(scrollColumns.HorizontalOffset + 5)
            End If
        End If
    End Sub

    Private Sub scrollColumns_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs) Handles scrollColumns.PreviewMouseWheel
        ' The wheel scrolls only when there is room to scroll: wheel up moves the offset by +20
        ' and wheel down by −20.
        If scrollColumns.ScrollableWidth > 0 Then
            scrollColumns.ScrollToHorizontalOffset(scrollColumns.HorizontalOffset + IIf(e.Delta > 0, 20, -20))
        End If
    End Sub

    Private Sub btnCollapseToggle_Click(sender As Object, e As RoutedEventArgs) Handles btnCollapseToggle.Click

    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        ' Leaving the builder is left to the owner that handles CloseClick.
        RaiseEvent CloseClick()
    End Sub

    ''' <summary>
    ''' An empty row only shows a message. A new formula first asks for a name, and the save then
    ''' happens in mcMain_OkClick. An existing formula saves at once under its stored id and name.
    ''' IsChecked.Value needs both toggles to be True or False, not Nothing.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As RoutedEventArgs) Handles btnSave.Click
        If ddpHost.Children.Count = 0 Then
            ShowMessage(GetResValue("REPORTDESIGNER_NEWFORMULA_BLANKFORMULA_SAVEBTN", "You cannot save a blank formula.")) 'You cannot save a blank formula.
            Exit Sub
        End If
        If String.IsNullOrEmpty(gStrCalculation) Then 'A new formula needs a name before it is saved
            GetInput(GetResValue("REPORTDESIGNER_ENTER_NEWFORMULA_LABEL", "Enter New Formula Name:")) 'Enter New Formula Name:
        Else
            RaiseEvent SaveClick(GetCalculation(), gStrCalcId, gStrCalcName, False, btnTogglePercentage.IsChecked.Value, btnToggleVariance.IsChecked.Value)
        End If
    End Sub

    ''' <summary>
    ''' Shows the overlay as a message: it fades in over 1 s, takes clicks, and is tagged "Message"
    ''' so OK just closes it.
    ''' </summary>
    Private Sub ShowMessage(Message As String)
        mcMain.GoToMessageMode(Message)
        mcMain.IsHitTestVisible = True
        mcMain.Tag = "Message"
        Dim aAnim As New DoubleAnimation(1, TimeSpan.FromSeconds(1))
        mcMain.BeginAnimation(OpacityProperty, aAnim)
    End Sub

    ''' <summary>
    ''' Same as ShowMessage, but the overlay asks for input, is tagged "Input", and puts focus in
    ''' its text box.
    ''' </summary>
    Private Sub GetInput(Message As String)
        mcMain.GoToInputMode(Message)
        mcMain.IsHitTestVisible = True
        mcMain.Tag = "Input"
        Dim aAnim As New DoubleAnimation(1, TimeSpan.FromSeconds(1))
        mcMain.BeginAnimation(OpacityProperty, aAnim)
        mcMain.tbInput.Focus()
    End Sub

    ''' <summary>
    ''' Hit testing is turned off at once, so clicks reach the builder while the overlay fades out
    ''' over 0.2 s. Tag is left as it was.
    ''' </summary>
    Private Sub HideInputBox()
        Dim aAnim As New DoubleAnimation(0, TimeSpan.FromSeconds(0.2))
        mcMain.BeginAnimation(OpacityProperty, aAnim)
        mcMain.IsHitTestVisible = False
    End Sub

    Private Sub mcMain_CancelClick() Handles mcMain.CancelClick
        HideInputBox()
    End Sub

    ''' <summary>
    ''' A message overlay just closes. An input overlay with an empty name stays open and saves
    ''' nothing. A non-empty name is saved as a new formula, with an id made from the name plus a
    ''' random number, e.g. GetSafeID("Gross Margin" &amp; 1234).
    ''' </summary>
    Private Sub mcMain_OkClick(Input As String) Handles mcMain.OkClick
        Dim safeId As String

        If mcMain.Tag = "Message" Then ' If we show the message and user clicks on OK, we want to Hide Message control and exit procedure
            HideInputBox()
        Else
            'Here - set the Id for the new calculation
            If Not String.IsNullOrEmpty(Input) Then
                HideInputBox()
                safeId = SafeIDMaker.GetSafeID(Input & gRndRandom.Next())
                RaiseEvent SaveClick(GetCalculation(), safeId, Input, True, btnTogglePercentage.IsChecked.Value, btnToggleVariance.IsChecked.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Joins every tile's formula text in the host's child order, with no separators, so each
    ''' operator must be its own tile. Example: texts "A", "-", "B" give "A-B". No tiles give "".
    ''' </summary>
    Private Function GetCalculation() As String
        Dim strCalc As String = ""
        Dim panel As DragDockPanel

        For Each panel In ddpHost.Children
            strCalc += panel.Content
        Next

        Return strCalc

    End Function

    Private Sub sliderItemSize_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sliderItemSize.ValueChanged
        ' Stores the slider value in this control's resources under ColumnTBWidth. InitBuilder
        ' sets it from ColumnWidth.
        Me.Resources("ColumnTBWidth") = sliderItemSize.Value
    End Sub

    Private Sub sliderItemSizeHeight_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sliderItemSizeHeight.ValueChanged
        ' Same as the width slider, using the ColumnTBHeight key.
        Me.Resources("ColumnTBHeight") = sliderItemSizeHeight.Value
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As RoutedEventArgs) Handles btnClearAll.Click
        ' Removes every tile. The resize that follows returns the host to its minimum width and
        ' scrolls to the start.
        ddpHost.Children.Clear()
        ResizeColumnDragPanel()
        ddpHost.UpdateLayout()
    End Sub

    ''' <summary>
    ''' Lets through only digit keys from the main row (names like "D7") or the number pad
    ''' ("NumPad7"), plus Decimal and OemPeriod. Every other key is marked handled. Example: "F5"
    ''' also has two characters, but it fails the "D" check.
    ''' </summary>
    Private Sub txtValue_KeyDown(sender As Object, e As KeyEventArgs) Handles txtValue.KeyDown
        Dim AddOkay As Boolean = False
        Dim key As String

        key = e.Key.ToString
        If key.Length = 2 Then
            If key.Substring(0, 1) = "D" And IsNumeric(key.Substring(1, 1)) Then
                AddOkay = True
            End If
        ElseIf key.Length = 7 Then
            If key.Substring(0, 6) = "NumPad" And IsNumeric(key.Substring(6, 1)) Then
                AddOkay = True
            End If
        End If
        If key = "Decimal" Then AddOkay = True
        If key = "OemPeriod" Then AddOkay = True

        If AddOkay = False Then e.Handled = True

        ' Return is marked handled like any other key, then adds the typed value as if Add Value
        ' were clicked.
        If e.Key = System.Windows.Input.Key.Return Then btnAddValue_Click(btnAddValue, New RoutedEventArgs)
    End Sub

    Private Sub txtValue_PreviewTextInput(sender As Object, e As TextCompositionEventArgs) Handles txtValue.PreviewTextInput
        ' A digit key can type a symbol, depending on Shift and the keyboard layout, so the typed
        ' text is checked too.
        If Not (e.Text.Length = 1 AndAlso (Char.IsDigit(e.Text(0)) OrElse e.Text = "." OrElse e.Text = ",")) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Adds the typed text as a FuncItem tile whose header, tooltip and formula text are all the
    ''' same text, then clears the box. Empty text adds nothing.
    ''' </summary>
    Private Sub btnAddValue_Click(sender As Object, e As RoutedEventArgs) Handles btnAddValue.Click
        Dim Value As String

        Value = txtValue.Text
        If String.IsNullOrEmpty(Value) Then Exit Sub
        Dim Toggle As New ToggleButton
        Toggle.Content = Value
        Toggle.SetValue(ToggleButtonExtra.ContentTwoProperty, Value)
        Toggle.ToolTip = Value
        AddPanel(ddpHost, "FuncItem", Toggle)
        ResizeColumnDragPanel()
        txtValue.Text = ""
    End Sub

    ''' <summary>
    ''' The toggle's checked state is read when the formula is saved, in btnSave_Click and
    ''' mcMain_OkClick.
    ''' </summary>
    Private Sub btnTogglePercentage_Click(sender As Object, e As RoutedEventArgs) Handles btnTogglePercentage.Click
        If btnTogglePercentage.IsChecked.GetValueOrDefault = True Then

        Else

        End If
    End Sub
End Class
