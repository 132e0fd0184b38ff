' Builds a calculation formula from tiles placed in a drag-and-dock host: tiles come from clicked
' list buttons, typed numeric values, or the parts of an existing calculation loaded when the
' control first appears. InitBuilder must run before the Loaded event, because Loaded reads the
' calculation, parts and flags that InitBuilder stores in the class fields. Each tile keeps its
' formula text in its Content, and GetCalculation joins those texts in the host's child order.
' Saving either raises SaveClick at once for an existing calculation, or first asks for a name
' through the mcMain overlay and raises SaveClick from its OK handler.
Imports Evdavia.XLBI
Imports Blacklight.Wpf.Controls
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading


Public Class WizardFormulaBuilderMetro
  Inherits UserControl
  Implements iMenuChild

#Region "Membervariables"

  ''' <summary>
  ''' Tile sizes and style names for the normal and collapsed layouts; the minimum host width keeps
  ''' the tile strip from shrinking below the visible area when few tiles exist.
  ''' </summary>
  Private Const ConstHostMinWidth As Double = 458
  Private Const ConstTileCollapsedWidth As Double = 20
  Private Const ConstTileCollapsedHeight As Double = 68
  Private Const ConstTileNormalWidth As Double = 56
  Private Const ConstTileNormalHeight As Double = 49
  Private Const ConstTileNormalStyle As String = "DragDockPanelStyleColumns"
  Private Const ConstTileCollapsedStyle As String = "DragDockPanelStyleColumnsCollapsed"

  ''' <summary>
  ''' Current tile size and style, starting at the normal layout; AddPanel reads them for every tile
  ''' it creates, so tiles already in the host keep the size they were created with.
  ''' </summary>
  Private gDblCurrentTileWidth As Double = ConstTileNormalWidth
  Private gDblCurrentTileHeight As Double = ConstTileNormalHeight
  Private gStrCurrentTileStyle As String = ConstTileNormalStyle
  ''' <summary>
  ''' Identity, text and options of the calculation being edited, set by InitBuilder; an empty
  ''' gStrCalculation marks a new calculation, which makes Save ask for a name.
  ''' </summary>
  Private gStrCalcId As String
  Private gStrCalcName As String
  Private gStrCalculation As String
  Private gObjCalcParts As Object
  Private gBlnRowCalc As Boolean
  Private gBlnPercentage As Boolean
  Private gBlnVariance As Boolean

  Private gRndRandom As Random

  Public Event ButtonClicked As iMenuChild.ButtonClickedEventHandler Implements iMenuChild.ButtonClicked
  Public Event CloseClick()
  ''' <summary>
  ''' Formula is the concatenated tile text; NewFormula is True only when the name came from the
  ''' input overlay and the Id was generated here.
  ''' </summary>
  Public Event SaveClick(Formula As String, Id As String, Name As String, NewFormula As Boolean, Percentage As Boolean, Variance As Boolean)

  Private myRootParent As WizardHomeMetro

#End Region


#Region "Properties"

  ''' <summary>
  ''' The engine is whatever object is bound as gridData's DataContext, converted late-bound to the
  ''' engine type on return.
  ''' </summary>
  Public ReadOnly Property DataSource As MeldeRen.Evdavia.Engines.cFormulaBuilderMetro
    Get
      Return gridData.GetValue(Grid.DataContextProperty)
    End Get
  End Property

#End Region

#Region "Constructor & Destructor"

  ''' <summary>
  ''' InitializeComponent runs before the Try so the named controls such as mcMain exist when the
  ''' theme is stripped.
  ''' </summary>
  Public Sub New(ByRef rootParent As WizardHomeMetro)
    MyBase.New()

    Me.InitializeComponent()

    Try


      'set the parent so that we have code access
      myRootParent = rootParent

      'If any custom theming is loaded - remove it
      'This is to set the default theme settings
      If Globals.ThisAddIn.ThemeLoaded Then
        ' The control's own resource dictionary is edited and assigned back, so the theme removal
        ' takes effect before any tile looks up its brushes.
        Dim resourceList As ResourceDictionary = Me.Resources
        RemoveDefaultThemeFromDictionary(resourceList)
        Me.Resources = resourceList


        mcMain.RemoveDefaultTheme()
      End If

      'Added to work around issue with components with the same name when using FindName
      gRndRandom = New Random()



    Catch ex As Exception
      AppErrorHandler(ex.Message, "FormulaBuilderNew")
    End Try

  End Sub


#End Region

#Region "Public Procedures"

  Public Sub InitMenuChild() Implements iMenuChild.InitMenuChild

  End Sub

  Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
    Return ""
  End Function


  ''' <summary>
  ''' Seeds the engine with the standard and custom items, stores the calculation to be drawn on
  ''' Loaded, and chooses colours; it must be called before the control loads, since Loaded reads
  ''' these fields.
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

    ' Setting the sliders raises their ValueChanged handlers when the value changes, which writes
    ' the ColumnTBWidth and ColumnTBHeight resources.
    sliderItemSize.Value = ColumnWidth
    sliderItemSizeHeight.Value = ColumnHeight


    ' Row calculations get a green brush pair and no variance button, column calculations a blue
    ' pair; AddPanel reads these brushes by key when each tile is made, so they must be in place
    ' before any tile is added.
    If gBlnRowCalc Then
      btnToggleVariance.Visibility = Windows.Visibility.Collapsed

      Me.Resources("PrimaryColorBrush") = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(0, 157, 24))
      Me.Resources("SecondaryColorBrush") = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(125, 192, 52))

    Else
      Me.Resources("PrimaryColorBrush") = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(38, 118, 234))
      Me.Resources("SecondaryColorBrush") = New Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(112, 164, 241))

    End If

  End Sub

#End Region

#Region "Private Procedures And Event Handlers"

  Private Sub WizardFormulaBuilder_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    'Load initial calculation
    If Not String.IsNullOrEmpty(gStrCalculation) Then
      ' Row and column calculations store different part types, so each has its own loader; both
      ' add tiles in the order of the stored parts list.
      If gBlnRowCalc Then
        LoadRowCalculation(gStrCalculation, gObjCalcParts)
      Else
        LoadCalculation(gStrCalculation, gObjCalcParts)
      End If
    End If

    tbFormulaBuilder.Text = GetResValue("EVDAVIAWIZARD_CALCULATOR", "Calculator")
    btnCollapseToggle.Content = GetResValue("COLLAPSE_WIZARDFORMULABUILDER", "Collapse")

    btnCollapseToggleExtra.Content = GetResValue("COLLAPSE_WIZARDFORMULABUILDER", "Collapse")
    btnClearAll.Content = GetResValue("CLEAR_ALL_WIZARDFORMULABUILDER", "Clear All").ToLower()
    lblFormula.Content = GetResValue("EVDAVIAWIZARD_CALCULATION_AREA", "Calculation Area")

    If gBlnRowCalc Then
      tiAccount.Header = GetResValue("EVDAVIAWIZARD_ACCOUNT_ROWS", "account rows")
      tiCalculation.Header = GetResValue("EVDAVIAWIZARD_CALCULATION_ROWS", "calculation rows")
    Else
      tiAccount.Header = GetResValue("EVDAVIAWIZARD_FORMULA_COLUMNS", "formula columns")
      tiCalculation.Header = GetResValue("EVDAVIAWIZARD_ACCOUNT_COLUMNS", "calculation columns")

    End If
    btnAddValue.Content = GetResValue("EVDAVIAWIZARD_ADDVALUE", "add value")
    btnAddValue.ToolTip = GetResValue("EVDAVIAWIZARD_ADDVALUE_TOOLTIP", "add value")
    txtValue.ToolTip = GetResValue("EVDAVIAWIZARD_ADDVALUE_TOOLTIP", "enter value")
    btnTogglePercentage.Content = GetResValue("EVDAVIAWIZARD_TOGGLEPERCENTAGE_SET", "set %")
    btnTogglePercentage.ToolTip = GetResValue("EVDAVIAWIZARD_TOGGLEPERCENTAGE_SET_TOOLTIP", "set %")

    btnToggleVariance.Content = GetResValue("EVDAVIAWIZARD_SETVARIANCE", "set variance")
    btnToggleVariance.ToolTip = GetResValue("EVDAVIAWIZARD_SETVARIANCE_TOOLTIP", "set variance")

    btnSave.Content = GetResValue("FORMULABUILDER_SAVE", "Save").ToLower()
    btnSave.ToolTip = GetResValue("FORMULABUILDER_SAVE", "Save").ToLower()
    btnClose.Content = GetResValue("FORMULABUILDER_CANCEL", "Cancel").ToLower()
    btnClose.ToolTip = GetResValue("FORMULABUILDER_CANCEL", "Cancel").ToLower()
    tbFormulaBuilder.Text = GetResValue("FORMULABUILDER_CALCULATOR", "Calculator")

    lblFormula.Content = GetResValue("FORMULABUILDER_LABELFORMULA", "Calculation Area")
  End Sub

  ''' <summary>
  ''' Rebuilds the tiles of a column calculation: a StaticColumn becomes a data tile, any other
  ''' ColumnBase a calculated tile, and every other part is turned into text and becomes a function
  ''' tile whose formula text is that same text.
  ''' </summary>
  Private Sub LoadCalculation(Value As String, Parts As List(Of Object))

    gStrCalculation = Value

    Dim lStrDesignName As String
    Dim lStrId As String
    Dim lIntType As Integer

    ' The percentage and variance toggles are set inside the loop, so an empty parts list leaves
    ' them at their XAML state.
    For Each lObjPart In Parts
      lStrDesignName = ""
      lStrId = ""
      lIntType = 3

      If TypeOf lObjPart Is ColumnBase Then
        lStrDesignName = TryCast(lObjPart, ColumnBase).DesignDisplayName
        lStrId = TryCast(lObjPart, ColumnBase).Name

        If TypeOf lObjPart Is StaticColumn Then
          lIntType = 1
        Else
          lIntType = 2
        End If
      Else
        ' Non-column parts such as operators are converted late-bound to a string for both the
        ' caption and the formula text.
        lStrDesignName = lObjPart
      End If


      Select Case lIntType
        Case 1
          AddPanel(ddpHost, "DataItem", lStrDesignName, lStrId)
        Case 2
          AddPanel(ddpHost, "CalcItem", lStrDesignName, lStrId)
        Case 3
          AddPanel(ddpHost, "FuncItem", lStrDesignName, lStrDesignName)
      End Select

      ' Resizing after each tile keeps the host wide enough for the next one; UpdateLayout forces
      ' measurement so the next resize and scroll use laid-out sizes.
      ResizeColumnDragPanel()

      ddpHost.UpdateLayout()

      If gBlnPercentage Then
        btnTogglePercentage.IsChecked = True
      Else
        btnTogglePercentage.IsChecked = False
      End If

      btnToggleVariance.IsChecked = gBlnVariance

    Next


  End Sub

  ''' <summary>
  ''' Same as LoadCalculation for row calculations, but each row also passes its RowCode, which
  ''' AddPanel uses as the tile's formula text instead of the ID.
  ''' </summary>
  Private Sub LoadRowCalculation(Value As String, Parts As List(Of Object))

    gStrCalculation = Value

    Dim lStrDesignName As String
    Dim lStrId As String
    Dim lStrRowCode As String
    Dim lIntType As Integer

    For Each lObjPart In Parts
      lStrDesignName = ""
      lStrId = ""
      lStrRowCode = ""
      lIntType = 3

      ' A RowSetDataRow becomes a data tile; any other RowSetRowBase is read as a RowSetCalcRow
      ' and becomes a calculated tile.
      If TypeOf lObjPart Is RowSetRowBase Then
        lStrId = TryCast(lObjPart, RowSetRowBase).ID
        lStrRowCode = TryCast(lObjPart, RowSetRowBase).RowCode

        If TypeOf lObjPart Is RowSetDataRow Then
          lStrDesignName = TryCast(lObjPart, RowSetDataRow).Text
          lIntType = 1
        Else
          lStrDesignName = TryCast(lObjPart, RowSetCalcRow).Text
          lIntType = 2
        End If
      Else
        ' Any part that is not a row is treated as a function tile, with its text serving as both
        ' caption and formula text.
        lStrDesignName = lObjPart
      End If


      Select Case lIntType
        Case 1
          AddPanel(ddpHost, "DataItem", lStrDesignName, lStrId, lStrRowCode)
        Case 2
          AddPanel(ddpHost, "CalcItem", lStrDesignName, lStrId, lStrRowCode)
        Case 3
          AddPanel(ddpHost, "FuncItem", lStrDesignName, lStrDesignName)
      End Select

      ResizeColumnDragPanel()

      ddpHost.UpdateLayout()

      If gBlnPercentage Then
        btnTogglePercentage.IsChecked = True
      Else
        btnTogglePercentage.IsChecked = False
      End If

      btnToggleVariance.IsChecked = gBlnVariance

    Next


  End Sub

  ''' <summary>
  ''' List buttons add a tile built from their own Content and attached properties; the button is
  ''' unchecked again shortly afterwards so it only flashes.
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
  ''' Each click gets its own timer carrying the button in Tag; after 0.1 seconds the tick handler
  ''' stops that timer and unchecks the button, so the toggle reads as a momentary press.
  ''' </summary>
  Private Sub SimulateVisualClick(button As Object)

    Dim lDtTimerValue As New DispatcherTimer() With {
      .Interval = TimeSpan.FromSeconds(0.1),
      .Tag = button
    }


    AddHandler lDtTimerValue.Tick, AddressOf dtTimer_Tick

    lDtTimerValue.Start()

  End Sub

  ''' <summary>
  ''' The Tag must hold a ToggleButton, since it is cast directly.
  ''' </summary>
  Private Sub dtTimer_Tick(sender As Object, e As EventArgs)

    Dim lDtTiTimer As DispatcherTimer


    lDtTiTimer = sender

    lDtTiTimer.Stop()
    CType(lDtTiTimer.Tag, ToggleButton).IsChecked = False

  End Sub

  ''' <summary>
  ''' Clearing the selection right away means the lists never keep a highlighted item, and the same
  ''' item can be picked again.
  ''' </summary>
  Private Sub lstDataItems_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles lstDataItems.SelectionChanged
    lstDataItems.SelectedIndex = -1
  End Sub

  Private Sub lstCustomItems_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles lstCustomItems.SelectionChanged
    lstCustomItems.SelectedIndex = -1
  End Sub

  Private Sub lstFunctions_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles lstFunctions.SelectionChanged
    lstFunctions.SelectedIndex = -1
  End Sub

  ''' <summary>
  ''' Creates one tile from a toggle button: the caption is the button Content, the tooltip gets the
  ''' remove hint, and the formula text comes from the button's attached ContentTwo, or for
  ''' row-calculation data and calc tiles from ContentThree wrapped in @ signs.
  ''' </summary>
  Private Sub AddPanel(ByRef Host As DragDockPanelHostCustom, Tag As String, sender As Object)

    Try
      Dim lDblWidth As Double
      Dim lDblHeight As Double

      Dim lDblLeft As Double
      Dim lDblTop As Double

      Dim lTbButton As ToggleButton
      Dim lStrDesignName As String
      Dim lStrContent As String

      Dim lDDPNew As DragDockPanel

      lDblWidth = gDblCurrentTileWidth
      lDblHeight = gDblCurrentTileHeight

      ' Fixed start position handed to the host for every new tile.
      lDblLeft = -50
      lDblTop = -10

      lTbButton = sender
      lStrDesignName = StripIllegalChars(CStr(lTbButton.Content), False)
      lStrContent = ToggleButtonExtra.GetContentTwo(lTbButton)
      ' In row mode a data or calc tile with row code R10 gets formula text @R10@; function tiles
      ' always keep ContentTwo.
      If Tag <> "FuncItem" Then
        If gBlnRowCalc Then
          lStrContent = ToggleButtonExtra.GetContentThree(lTbButton)
          lStrContent = "@" & lStrContent & "@"
        End If
      End If
      ' Segoe WP at 11 points and an 8 by 5 margin are fixed here; ResizeColumnDragPanel and
      ' GetScrollPosition add the left and right margins to the tile width.
      lDDPNew = New DragDockPanel() With {.Name = "ddPanel" & lStrDesignName & gRndRandom.Next.ToString(),
                                          .ToolTip = AddRemoveMessage(lTbButton.ToolTip),
                                          .Header = lTbButton.Content,
                                          .Content = lStrContent,
                                          .Width = lDblWidth,
                                          .Height = lDblHeight,
                                          .FontFamily = New FontFamily("Segoe WP"),
                                          .FontSize = 11.0,
                                          .Margin = New Thickness(8, 5, 8, 5)}

      ' With the normal style this looks up DragDockPanelStyleColumnsCustomAutoResource; function
      ' tiles are white with the primary colour as border and text, data tiles filled with the
      ' primary colour, calc tiles with the secondary colour.
      Select Case Tag
        Case "FuncItem"
          lDDPNew.Style = Resources(gStrCurrentTileStyle + "CustomAutoResource")
          lDDPNew.Background = New Media.SolidColorBrush(Media.Colors.White)
          lDDPNew.BorderBrush = Resources("PrimaryColorBrush")
          lDDPNew.Foreground = Resources("PrimaryColorBrush")
        Case "DataItem"
          lDDPNew.Style = Resources(gStrCurrentTileStyle + "CustomAutoResource")
          lDDPNew.Background = Resources("PrimaryColorBrush")
          lDDPNew.BorderBrush = Resources("PrimaryColorBrush")
          lDDPNew.Foreground = New Media.SolidColorBrush(Media.Colors.White)
        Case "CalcItem"
          lDDPNew.Style = Resources(gStrCurrentTileStyle + "CustomAutoResource")
          lDDPNew.Background = Resources("SecondaryColorBrush")
          lDDPNew.BorderBrush = Resources("SecondaryColorBrush")
          lDDPNew.Foreground = New Media.SolidColorBrush(Media.Colors.White)
      End Select

      ' Right-click on a tile removes it; see DragPanel_RightClick.
      AddHandler lDDPNew.Click, AddressOf DragPanel_Click
      AddHandler lDDPNew.RightClick, AddressOf DragPanel_RightClick

      Host.AddPanel(lDDPNew, lDblLeft, lDblTop)

    Catch ex As Exception
      MsgBox(GetResValue("NEW_FORMULA_WIZARDFORMULABUILDER_MSGBOX_HEADR", "Error Adding Panel"), vbCritical, GetResValue("FORMULABUILDER_CALCULATOR", "Calculator"))
    End Try

  End Sub
  ''' <summary>
  ''' Wraps stored text in a temporary toggle button so loaded parts go through the same
  ''' tile-building path as clicked buttons; Name becomes ContentTwo and RowCode ContentThree.
  ''' </summary>
  Private Sub AddPanel(ByRef Host As DragDockPanelHostCustom, Tag As String, DesignName As String, Name As String, Optional RowCode As String = "")


    Dim lBtnNew As New ToggleButton()

    lBtnNew.Content = DesignName
    lBtnNew.ToolTip = DesignName
    ToggleButtonExtra.SetContentTwo(lBtnNew, Name)
    ToggleButtonExtra.SetContentThree(lBtnNew, RowCode)

    AddPanel(Host, Tag, lBtnNew)

  End Sub
  ''' <summary>
  ''' Appends a blank line and the localized right-click-to-remove hint to a tooltip.
  ''' </summary>
  Private Function AddRemoveMessage(source As String) As String


    Return source & vbNewLine & vbNewLine & GetResValue("RIGHTCLICK_TO_REMOVE_WIZARDREPORTLAYOUT", "Right Click to Remove")

  End Function

  Private Sub DragPanel_Click(sender As Object, e As MouseButtonEventArgs)


  End Sub

  ''' <summary>
  ''' Removes the clicked tile, then resizes and relayouts so the host width and scroll position
  ''' match the new count.
  ''' </summary>
  Private Sub DragPanel_RightClick(sender As Object, e As MouseButtonEventArgs)

    Dim lDDPToRemove As DragDockPanel

    lDDPToRemove = sender
    ddpHost.RemovePanel(lDDPToRemove)
    ResizeColumnDragPanel()
    ddpHost.UpdateLayout()

  End Sub

  ''' <summary>
  ''' Sizes the tile host from the first tile and sets the scroll position. With 56-wide tiles and
  ''' 8+8 margins each slot is 72; five tiles give (5+2)*72 = 504, three give 360, raised to the 458
  ''' minimum; an empty host starts at 183.2 and is also raised to 458.
  ''' </summary>
  Private Sub ResizeColumnDragPanel()

    Dim lDblAdjustWidth As Double
    Dim lDblAdjustHeight As Double
    Dim lDDPTemp As DragDockPanel

    Dim lDblTotalWidth As Double = 183.2
    Dim lDblItemWidth As Double
    Dim lDblPercentScreen As Double = 0.55


    ' Every slot is assumed as wide as the first tile; the two extra slots leave free room to drop
    ' a tile after the last one.
    If ddpHost.Children.Count > 0 Then
      lDDPTemp = ddpHost.Children(0)

      lDblItemWidth = lDDPTemp.Width + lDDPTemp.Margin.Left + lDDPTemp.Margin.Right

      lDblTotalWidth = (ddpHost.Children.Count + 2) * lDblItemWidth

    End If

    If lDblTotalWidth < ConstHostMinWidth Then lDblTotalWidth = ConstHostMinWidth


    ddpHost.Width = lDblTotalWidth


    ' The more tiles there are, the larger the share of the border width subtracted from the
    ' scroll target: above 7 tiles 0.75, above 16 0.9, above 25 the whole width.
    If ddpHost.Children.Count > 7 Then
      lDblPercentScreen = 0.75
    End If
    If ddpHost.Children.Count > 16 Then
      lDblPercentScreen = 0.9
    End If
    If ddpHost.Children.Count > 25 Then
      lDblPercentScreen = 1
    End If

    ' Below six tiles everything is shown from the left edge; otherwise the view moves toward the
    ' end of the strip, where the newest tile was added.
    If ddpHost.Children.Count < 6 Then
      scrollColumns.ScrollToLeftEnd()
    Else
      scrollColumns.ScrollToHorizontalOffset(GetScrollPosition(ddpHost, borderColumns, lDblPercentScreen, False))
    End If

  End Sub

  ''' <summary>
  ''' Returns the scroll offset that keeps the end of the tile row in view: total size of all tiles
  ''' minus Buffer times the border size, along the chosen axis. Ten 72-wide tiles in a 400-wide
  ''' border with Buffer 0.75 give 720 - 300 = 420; an empty host returns 0.
  ''' </summary>
  Private Function GetScrollPosition(ByRef HostPanel As DragDockPanelHostCustom, SurroundingBorder As Border, Buffer As Double, Vertical As Boolean) As Double

    Dim lDblReturnValue As Double = 0
    Dim lDDPReference As DragDockPanel
    Dim lDblSize As Double

    If HostPanel.Children.Count > 0 Then
      lDDPReference = HostPanel.Children(0)

      If Vertical Then
        lDblSize = lDDPReference.Height + lDDPReference.Margin.Top + lDDPReference.Margin.Bottom
      Else
        lDblSize = lDDPReference.Width + lDDPReference.Margin.Left + lDDPReference.Margin.Right
      End If

      lDDPReference = Nothing

      ' All tiles are taken to be the size of the first one, as in ResizeColumnDragPanel.
      lDblReturnValue = HostPanel.Children.Count * lDblSize

      If Vertical Then
        lDblReturnValue = lDblReturnValue - (SurroundingBorder.Height * Buffer)
      Else
        lDblReturnValue = lDblReturnValue - (SurroundingBorder.Width * Buffer)
      End If

    End If

    Return lDblReturnValue

  End Function

  ''' <summary>
  ''' While the left button is held, for example during a tile drag, moving inside the left or right
  ''' edge strip scrolls the tile row by 5 pixels per mouse move, so tiles can be dragged past the
  ''' visible part.
  ''' </summary>
  Private Sub borderColumns_PreviewMouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles borderColumns.PreviewMouseMove

    If e.LeftButton = MouseButtonState.Pressed Then
      If e.MouseDevice.GetPosition(borderColumns).X < rectColumnLeft.Width Then
        scrollColumns.ScrollToHorizontalOffset(scrollColumns.HorizontalOffset - 5)
      End If
      If e.MouseDevice.GetPosition(borderColumns).X > borderColumns.Width - rectColumnRight.Width Then
        scrollColumns.ScrollToHorizontalOffset(scrollColumns.HorizontalOffset + 5)
      End If

    End If

  End Sub

  ''' <summary>
  ''' The tile row only scrolls sideways, so the wheel is mapped to it: a positive delta adds 20 to
  ''' the horizontal offset, a negative one subtracts 20.
  ''' </summary>
  Private Sub scrollColumns_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs) Handles scrollColumns.PreviewMouseWheel

    If scrollColumns.ScrollableWidth > 0 Then
      scrollColumns.ScrollToHorizontalOffset(scrollColumns.HorizontalOffset + IIf(e.Delta > 0, 20, -20))
    End If

  End Sub


  Private Sub btnCollapseToggle_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnCollapseToggle.Click

  End Sub

  Private Sub btnClose_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnClose.Click

    RaiseEvent CloseClick()

  End Sub

  ''' <summary>
  ''' An empty tile host cannot be saved; an existing calculation saves straight away with its
  ''' stored id and name, and a new one first opens the name prompt, whose OK handler raises
  ''' SaveClick.
  ''' </summary>
  Private Sub btnSave_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSave.Click
    If ddpHost.Children.Count = 0 Then
      ShowMessage(GetResValue("REPORTDESIGNER_NEWFORMULA_BLANKCALC_SAVEBTN", "You cannot save a blank calculation."))
    Else
      ' gStrCalculation is empty only for a calculation that has not been saved before; the
      ' formula sent in both cases is rebuilt from the tiles, not taken from this field.
      If String.IsNullOrEmpty(gStrCalculation) Then
        GetInput(GetResValue("REPORTDESIGNER_ENTER_NEWCALC_LABEL", "Enter New Calculation Name:"))

      Else
        RaiseEvent SaveClick(GetCalculation, gStrCalcId, gStrCalcName, False, btnTogglePercentage.IsChecked, btnToggleVariance.IsChecked)
      End If
    End If


  End Sub

  ''' <summary>
  ''' Shows the overlay as a message box; Tag "Message" tells the OK handler to only close it. The
  ''' overlay fades in over one second and accepts clicks at once.
  ''' </summary>
  Private Sub ShowMessage(Message As String)

    mcMain.GoToMessageMode(Message)
    mcMain.IsHitTestVisible = True
    mcMain.Tag = "Message"

    Dim lDAOpacity As New DoubleAnimation(1, CType(TimeSpan.FromSeconds(1), Duration))

    mcMain.BeginAnimation(Panel.OpacityProperty, lDAOpacity)

  End Sub

  ''' <summary>
  ''' Shows the overlay as a name prompt with an empty default and focuses its text box; Tag "Input"
  ''' makes OK raise SaveClick.
  ''' </summary>
  Private Sub GetInput(Message As String)

    mcMain.GoToInputMode(Message, "")
    mcMain.IsHitTestVisible = True
    mcMain.Tag = "Input"

    Dim lDAOpacity As New DoubleAnimation(1, CType(TimeSpan.FromSeconds(1), Duration))

    mcMain.BeginAnimation(Panel.OpacityProperty, lDAOpacity)

    mcMain.tbInput.Focus()

  End Sub

  ''' <summary>
  ''' Fades the overlay out over 0.2 seconds but stops it taking clicks immediately, so the tiles
  ''' under it are usable during the fade.
  ''' </summary>
  Private Sub HideInputBox()

    Dim lDAOpacity As New DoubleAnimation(0, CType(TimeSpan.FromSeconds(0.2), Duration))

    mcMain.BeginAnimation(Panel.OpacityProperty, lDAOpacity)

    mcMain.IsHitTestVisible = False

  End Sub

  Private Sub mcMain_CancelClick() Handles mcMain.CancelClick

    HideInputBox()

  End Sub

  ''' <summary>
  ''' OK on a message only closes the overlay; on the name prompt an empty name does nothing and
  ''' leaves the prompt open.
  ''' </summary>
  Private Sub mcMain_OkClick(Input As String) Handles mcMain.OkClick

    If mcMain.Tag = "Message" Then
      HideInputBox()
      Exit Sub
    End If

    If Not String.IsNullOrEmpty(Input) Then
      HideInputBox()
      ' A random number is appended to the name before it goes to SafeIDMaker, so two new
      ' calculations with the same name still get different ids.
      Dim lStrId = SafeIDMaker.GetSafeID(Input & gRndRandom.Next)
      RaiseEvent SaveClick(GetCalculation, lStrId, Input, True, btnTogglePercentage.IsChecked, btnToggleVariance.IsChecked)
    End If

  End Sub

  ''' <summary>
  ''' Joins the formula texts of the tiles in host child order with nothing between them; tiles with
  ''' texts C1, + and 2 give C1+2, and an empty host gives an empty string.
  ''' </summary>
  Private Function GetCalculation() As String

    Dim lDDPPanel As DragDockPanel
    Dim lStrCalculation As String

    lStrCalculation = ""

    For Each lDDPPanel In ddpHost.Children
      lStrCalculation = lStrCalculation + lDDPPanel.Content
    Next

    Return lStrCalculation

  End Function

  ''' <summary>
  ''' The slider values go into resources by key, so anything bound to ColumnTBWidth or
  ''' ColumnTBHeight resizes live.
  ''' </summary>
  Private Sub sliderItemSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles sliderItemSize.ValueChanged

    Me.Resources("ColumnTBWidth") = sliderItemSize.Value

  End Sub

  Private Sub sliderItemSizeHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles sliderItemSizeHeight.ValueChanged

    Me.Resources("ColumnTBHeight") = sliderItemSizeHeight.Value

  End Sub
  ''' <summary>
  ''' Removes every tile, after which the host falls back to its minimum width and scrolls to the
  ''' left.
  ''' </summary>
  Private Sub btnClearAll_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnClearAll.Click
    ddpHost.Children.Clear()
    ResizeColumnDragPanel()
    ddpHost.UpdateLayout()
  End Sub

  ''' <summary>
  ''' Lets through only digit keys from the main row or the number pad and the two decimal-point
  ''' keys; every other key is marked handled. Enter also adds the typed value as a tile.
  ''' </summary>
  Private Sub txtValue_KeyDown(sender As Object, e As Input.KeyEventArgs) Handles txtValue.KeyDown

    Dim lBlnOk As Boolean = False

    Dim lStrKey As String

    lStrKey = e.Key.ToString

    ' Key names are matched by shape: D5 is D plus one digit, NumPad7 is NumPad plus one digit.
    If lStrKey.Length = 2 Then
      If (lStrKey.Substring(0, 1) = "D") And IsNumeric(lStrKey.Substring(1, 1)) Then
        lBlnOk = True
      End If
    ElseIf lStrKey.Length = 7 Then
      If (lStrKey.Substring(0, 6) = "NumPad") And IsNumeric(lStrKey.Substring(6, 1)) Then
        lBlnOk = True
      End If
    End If

    If lStrKey = "Decimal" Then lBlnOk = True
    If lStrKey = "OemPeriod" Then lBlnOk = True

    If Not lBlnOk Then
      e.Handled = True
    End If


    ' Enter is checked after the filter, so it still adds the value even though it was marked
    ' handled above.
    If e.Key = Key.Enter Then
      btnAddValue_Click(btnAddValue, New RoutedEventArgs)
    End If

  End Sub

  Private Sub txtValue_PreviewTextInput(sender As Object, e As TextCompositionEventArgs) Handles txtValue.PreviewTextInput
    ' A digit key can type a symbol, depending on Shift and the keyboard layout, so the typed
    ' text is checked too.
    If Not (e.Text.Length = 1 AndAlso (Char.IsDigit(e.Text(0)) OrElse e.Text = "." OrElse e.Text = ",")) Then e.Handled = True
  End Sub

  ''' <summary>
  ''' A typed number becomes a function tile whose caption and formula text are both the typed text;
  ''' an empty box adds nothing, and the box is cleared after a tile is added.
  ''' </summary>
  Private Sub btnAddValue_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnAddValue.Click

    Dim lStrValue As String
    Dim lTbNewValue As ToggleButton

    lStrValue = txtValue.Text
    If String.IsNullOrEmpty(lStrValue) Then Exit Sub

    lTbNewValue = New ToggleButton
    lTbNewValue.Content = lStrValue
    'This line of code added because lTbNewValue.Content will be translated.
    lTbNewValue.SetValue(ToggleButtonExtra.ContentTwoProperty, lStrValue)
    lTbNewValue.ToolTip = lStrValue

    ' Typed values use the function-tile path, so in row mode they are not wrapped in @ signs.
    AddPanel(ddpHost, "FuncItem", lTbNewValue)

    ResizeColumnDragPanel()

    txtValue.Text = ""


  End Sub

  Private Sub btnTogglePercentage_Click(sender As Object, e As RoutedEventArgs) Handles btnTogglePercentage.Click

    If btnTogglePercentage.IsChecked Then

    End If

  End Sub


#End Region

End Class
