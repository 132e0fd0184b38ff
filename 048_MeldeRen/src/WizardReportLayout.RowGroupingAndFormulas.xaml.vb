' Drives the row side of the report layout wizard: three slide-out panels that choose up to three
' row grouping fields, a formula builder for row and column calculations, and a shared yes/no
' question overlay. Each panel follows the same cycle. A toggle button's Tag tells open from
' closed, and opening builds a fresh PropertySetterRows or WizardFormulaBuilder. The border's Tag
' keeps the position to return to and is set to Nothing on close, so the animation's Completed
' handler knows to drop the child. Destructive actions go through AskQuestion, which parks an
' action name in qcMain.Tag and its target in border1.Tag until QuestionConfirmed dispatches on
' that name. The formula builder learns what to edit from an ArrayList placed in
' canvasFormulaBuilder.Tag, or Nothing for a new formula.
#Region " Imports "

Imports System.Data
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Forms
Imports Button = System.Windows.Controls.Button
Imports ToggleButton = System.Windows.Controls.Primitives.ToggleButton
Imports MenuItem = System.Windows.Controls.MenuItem
Imports Cursors = System.Windows.Input.Cursors
Imports System.Windows.Controls


Imports Application = System.Windows.Application
Imports Control = System.Windows.Controls.Control
Imports UserControl = System.Windows.Controls.UserControl

#End Region

Partial Public Class WizardReportLayout
    Inherits UserControl
    Implements iMenuChild


#Region " Add Access to Rows Headers "

#Region " Row Grouping 1 "

    ''' <summary>
    ''' Slides the grouping 1 panel out or back in over 0.3 seconds by animating the border's Width
    ''' and Canvas.Left together. Opening builds a new setter control first, because its Width is
    ''' the target: with a setter 250 wide, Width grows to 250 while Left goes to 0 - 250 = -250, so
    ''' the panel grows leftward from its anchor. Tag keeps the left to return to (0.0). Closing
    ''' animates back to it and sets Tag to Nothing, which is the signal BorderRowGrouping1Animated
    ''' waits for.
    ''' </summary>
    Private Sub AnimateBorderRowGrouping1(ByVal Open As Boolean)

        Dim duration As Double = 0.3

        Dim daWidth As DoubleAnimation
        Dim daLeft As DoubleAnimation
        If Open Then
            Dim PropertySetter As PropertySetterRows = CreateRowGrouping1Control()
            Dim left As Double = 0.0
            daWidth = New DoubleAnimation(PropertySetter.Width, TimeSpan.FromSeconds(duration))
            daLeft = New DoubleAnimation(left - PropertySetter.Width, TimeSpan.FromSeconds(duration))
            borderRowGrouping1.Tag = left
        Else
            daWidth = New DoubleAnimation(0, TimeSpan.FromSeconds(duration))
            daLeft = New DoubleAnimation(borderRowGrouping1.Tag, TimeSpan.FromSeconds(duration))
            borderRowGrouping1.Tag = Nothing
        End If

        ' The handler is added to the animation just created, so each open or close gets its own
        ' single Completed callback.
        AddHandler daWidth.Completed, AddressOf BorderRowGrouping1Animated

        borderRowGrouping1.BeginAnimation(Border.WidthProperty, daWidth)

        borderRowGrouping1.BeginAnimation(Canvas.LeftProperty, daLeft)

    End Sub
    ''' <summary>
    ''' The setter is dropped after a close, so the next open builds a new one seeded from the
    ''' current RowGroupingField1.
    ''' </summary>
    Private Sub BorderRowGrouping1Animated(ByVal sender As Object, ByVal e As EventArgs)
        If IsNothing(borderRowGrouping1.Tag) Then
            'Animation is completed and the panel was closed
            borderRowGrouping1.Child = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the setter shown in the grouping 1 panel, seeded with RowGroupingField1, and hosts it
    ''' in the border. Only CloseClick and SetClick get handlers here, unlike groupings 2 and 3,
    ''' which also wire ClearClick.
    ''' </summary>
    Private Function CreateRowGrouping1Control() As PropertySetterRows
        Dim PropertySetter As New PropertySetterRows()
        PropertySetter.InitPropertySetter("RowGrouping1", RowGroupingField1, True)
        PropertySetter.Tag = "RowGrouping1"

        AddHandler PropertySetter.CloseClick, AddressOf RowGrouping1CloseClick
        AddHandler PropertySetter.SetClick, AddressOf RowGrouping1SetClick
        borderRowGrouping1.Child = PropertySetter
        borderRowGrouping1.RenderTransform = New ScaleTransform(1, 1)

        Return PropertySetter
    End Function
    Private Sub RowGrouping1CloseClick()
        CloseBorderRowGrouping1()
    End Sub
    ''' <summary>
    ''' Confirming a new first grouping clears every placed row and column (see RowGrouping1Set). So
    ''' when a field is already set and ddcvHostRows holds items, the change is asked about first
    ''' under the "RowGrouping1Set" action; otherwise the selection panel opens straight away.
    ''' </summary>
    Private Sub RowGrouping1SetClick(ByVal sender As Object)

        If String.IsNullOrEmpty(RowGroupingField1) Or ddcvHostRows.Children.Count = 0 Then
            OpenSelectionPanel(False, sender)
        Else
            AskQuestion(ModResource.GetResValue("SURE_CLEAR_SELECTED_ROWS_WIZARDREPORTLAYOUT_ROWGROUPING1SETCLICK", "Are you sure?\r\nThis will clear all selected Row items."), "RowGrouping1Set", sender)
        End If

    End Sub
    ''' <summary>
    ''' Asks before clearing only when there is something to lose; with an empty field or no placed
    ''' rows nothing happens. A Yes routes to RowGrouping1Clear with the setter as target.
    ''' </summary>
    Private Sub RowGrouping1ClearClick(ByVal sender As PropertySetterRows)

        If String.IsNullOrEmpty(RowGroupingField1) Or ddcvHostRows.Children.Count = 0 Then
        Else
            AskQuestion(ModResource.GetResValue("SURE_CLEAR_SELECTED_ROWS_WIZARDREPORTLAYOUT_ROWGROUPING1CLEARCLICK", "Are you sure?\r\nThis will clear all selected Row items."), "RowGrouping1Clear", sender)
        End If

    End Sub
    ''' <summary>
    ''' Tag "" means closed. An unset Tag also compares equal to "" under VB's late-bound string
    ''' comparison, so the first click opens the panel.
    ''' </summary>
    Private Sub btnRowGrouping1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnRowGrouping1.Click

        If btnRowGrouping1.Tag = "" Then
            OpenBorderRowGrouping1()
        Else
            CloseBorderRowGrouping1()
        End If

    End Sub

    ''' <summary>
    ''' Called from QuestionConfirmed after the user agreed. Besides opening the selection panel for
    ''' the setter, it empties the row and column layout by invoking the clear-all button's handler
    ''' directly with a fresh RoutedEventArgs.
    ''' </summary>
    Private Sub RowGrouping1Set(ByRef ObjectTag As Object)
        ToggleButtonsEnabled(btnRowGrouping1, False)
        OpenSelectionPanel(False, ObjectTag)
        btnClearAllRowsColumns_Click(btnClearAllRowsColumns, New RoutedEventArgs())
    End Sub
    ''' <summary>
    ''' ObjectTag is the PropertySetterRows passed to AskQuestion; SetTextboxValue is resolved at
    ''' run time because the parameter is typed Object. Clearing the first grouping also clears the
    ''' whole layout, the same way RowGrouping1Set does.
    ''' </summary>
    Private Sub RowGrouping1Clear(ByRef ObjectTag As Object)

        ObjectTag.SetTextboxValue("")

        RowGroupingField1 = ""
        btnClearAllRowsColumns_Click(btnClearAllRowsColumns, New RoutedEventArgs())
    End Sub

#End Region

#Region " Row Grouping 2 "

    ''' <summary>
    ''' The button doubles as Select and Clear, with its Tag as the mode: Nothing means Select.
    ''' Select tags the description element with "RowGrouping2" before handing it and the button to
    ''' the selection panel, then flips the button to Clear at once. Clear resets the field, its
    ''' display value and the description text, then returns to Select.
    ''' </summary>
    Private Sub btnSelectR2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSelectR2.Click

        If btnSelectR2.Tag = Nothing Then

            tbRowGroup2Desc.Tag = "RowGrouping2"
            OpenSelectionPanel(False, tbRowGroup2Desc, btnSelectR2)
            btnSelectR2.Content = ModResource.GetResValue("CLEAR_PROPERTYSETTER", "Clear")
            btnSelectR2.Tag = "X"

        Else

            tbRowGroup2Desc.Text = ModResource.GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")

            RowGroupingField2 = ""
            RowGroupingField2Display = ""


            btnSelectR2.Content = ModResource.GetResValue("SELECT_PROPERTYSETTER", "Select")
            btnSelectR2.Tag = Nothing

        End If

    End Sub

    ''' <summary>
    ''' "X" in the Tag marks the panel open for btnRowGrouping2_Click; ToggleButtonsEnabled gets
    ''' this button and False before the slide starts.
    ''' </summary>
    Private Sub OpenBorderRowGrouping2()
        btnRowGrouping2.Tag = "X"
        ToggleButtonsEnabled(btnRowGrouping2, False)
        AnimateBorderRowGrouping2(True)
    End Sub
    ''' <summary>
    ''' Any selection panel marked by a non-empty borderHeading.Tag is closed before this panel
    ''' slides away. The button's Tag and check state are then reset so the next click opens again.
    ''' </summary>
    Private Sub CloseBorderRowGrouping2()
        If borderHeading.Tag <> "" Then CloseSelectionPanel()
        AnimateBorderRowGrouping2(False)
        ToggleButtonsEnabled(btnRowGrouping2, True)
        btnRowGrouping2.Tag = ""
        btnRowGrouping2.IsChecked = False
    End Sub

    ''' <summary>
    ''' Same slide as grouping 1: 0.3 seconds, Width to the setter's width, Left to minus that
    ''' width. Tag holds 0.0 for the return and becomes Nothing after a close.
    ''' </summary>
    Private Sub AnimateBorderRowGrouping2(ByVal Open As Boolean)

        Dim duration As Double = 0.3

        Dim daWidth As DoubleAnimation
        Dim daLeft As DoubleAnimation
        If Open Then
            Dim PropertySetter As PropertySetterRows = CreateRowGrouping2Control()
            Dim left As Double = 0.0
            daWidth = New DoubleAnimation(PropertySetter.Width, TimeSpan.FromSeconds(duration))
            daLeft = New DoubleAnimation(left - PropertySetter.Width, TimeSpan.FromSeconds(duration))
            borderRowGrouping2.Tag = left
        Else
            daWidth = New DoubleAnimation(0, TimeSpan.FromSeconds(duration))
            daLeft = New DoubleAnimation(borderRowGrouping2.Tag, TimeSpan.FromSeconds(duration))
            borderRowGrouping2.Tag = Nothing
        End If

        AddHandler daWidth.Completed, AddressOf BorderRowGrouping2Animated

        borderRowGrouping2.BeginAnimation(Border.WidthProperty, daWidth)

        borderRowGrouping2.BeginAnimation(Canvas.LeftProperty, daLeft)

    End Sub
    Private Sub BorderRowGrouping2Animated(ByVal sender As Object, ByVal e As EventArgs)
        If IsNothing(borderRowGrouping2.Tag) Then
            'Animation is completed and the panel was closed
            borderRowGrouping2.Child = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Unlike grouping 1, this setter gets False as its third init argument plus a ClearClick
    ''' handler, so grouping 2 is cleared directly without a question.
    ''' </summary>
    Private Function CreateRowGrouping2Control() As PropertySetterRows
        Dim PropertySetter As New PropertySetterRows()
        PropertySetter.InitPropertySetter("RowGrouping2", RowGroupingField2, False)
        PropertySetter.Tag = "RowGrouping2"

        AddHandler PropertySetter.CloseClick, AddressOf RowGrouping2CloseClick
        AddHandler PropertySetter.SetClick, AddressOf RowGrouping2SetClick
        AddHandler PropertySetter.ClearClick, AddressOf RowGrouping2ClearClick
        borderRowGrouping2.Child = PropertySetter
        borderRowGrouping2.RenderTransform = New ScaleTransform(1, 1)

        Return PropertySetter
    End Function
    Private Sub RowGrouping2CloseClick()
        CloseBorderRowGrouping2()
    End Sub
    ''' <summary>
    ''' No confirmation here, since changing the second grouping does not touch the placed rows.
    ''' </summary>
    Private Sub RowGrouping2SetClick(ByVal sender As Object)
        OpenSelectionPanel(False, sender)
    End Sub
    ''' <summary>
    ''' Clears immediately, with no question asked, and leaves the layout untouched.
    ''' </summary>
    Private Sub RowGrouping2ClearClick(ByVal sender As PropertySetterRows)
        sender.SetTextboxValue("")
        RowGroupingField2 = ""
    End Sub
    ''' <summary>
    ''' Same Tag-based open/closed toggle as grouping 1.
    ''' </summary>
    Private Sub btnRowGrouping2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnRowGrouping2.Click

        If btnRowGrouping2.Tag = "" Then
            OpenBorderRowGrouping2()
        Else
            CloseBorderRowGrouping2()
        End If

    End Sub

#End Region

#Region " Row Grouping 3 "

    ''' <summary>
    ''' Mirrors btnSelectR2_Click for the third grouping, tagging the description element with
    ''' "RowGrouping3".
    ''' </summary>
    Private Sub btnSelectR3_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSelectR3.Click

        If btnSelectR3.Tag = Nothing Then

            tbRowGroup3Desc.Tag = "RowGrouping3"
            OpenSelectionPanel(False, tbRowGroup3Desc, btnSelectR3)
            btnSelectR3.Content = ModResource.GetResValue("CLEAR_PROPERTYSETTER", "Clear")
            btnSelectR3.Tag = "X"

        Else

            tbRowGroup3Desc.Text = ModResource.GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")

            RowGroupingField3 = ""
            RowGroupingField3Display = ""

            btnSelectR3.Content = ModResource.GetResValue("SELECT_PROPERTYSETTER", "Select")
            btnSelectR3.Tag = Nothing

        End If

    End Sub

    ''' <summary>
    ''' "X" marks the panel open for btnRowGrouping3_Click.
    ''' </summary>
    Private Sub OpenBorderRowGrouping3()
        btnRowGrouping3.Tag = "X"
        ToggleButtonsEnabled(btnRowGrouping3, False)
        AnimateBorderRowGrouping3(True)
    End Sub
    ''' <summary>
    ''' Same close order as grouping 2: selection panel first, then the slide, then the button
    ''' reset.
    ''' </summary>
    Private Sub CloseBorderRowGrouping3()
        If borderHeading.Tag <> "" Then CloseSelectionPanel()
        AnimateBorderRowGrouping3(False)
        ToggleButtonsEnabled(btnRowGrouping3, True)
        btnRowGrouping3.Tag = ""
        btnRowGrouping3.IsChecked = False
    End Sub

    ''' <summary>
    ''' Same slide as groupings 1 and 2, with Tag holding 0.0 while open and Nothing after a close.
    ''' </summary>
    Private Sub AnimateBorderRowGrouping3(ByVal Open As Boolean)

        Dim duration As Double = 0.3

        Dim daWidth As DoubleAnimation
        Dim daLeft As DoubleAnimation
        If Open Then
            Dim PropertySetter As PropertySetterRows = CreateRowGrouping3Control()
            Dim left As Double = 0.0
            daWidth = New DoubleAnimation(PropertySetter.Width, TimeSpan.FromSeconds(duration))
            daLeft = New DoubleAnimation(left - PropertySetter.Width, TimeSpan.FromSeconds(duration))
            borderRowGrouping3.Tag = left
        Else
            daWidth = New DoubleAnimation(0, TimeSpan.FromSeconds(duration))
            daLeft = New DoubleAnimation(borderRowGrouping3.Tag, TimeSpan.FromSeconds(duration))
            borderRowGrouping3.Tag = Nothing
        End If

        AddHandler daWidth.Completed, AddressOf BorderRowGrouping3Animated

        borderRowGrouping3.BeginAnimation(Border.WidthProperty, daWidth)

        borderRowGrouping3.BeginAnimation(Canvas.LeftProperty, daLeft)

    End Sub
    Private Sub BorderRowGrouping3Animated(ByVal sender As Object, ByVal e As EventArgs)
        If IsNothing(borderRowGrouping3.Tag) Then
            'Animation is completed and the panel was closed
            borderRowGrouping3.Child = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The label passed to the setter comes from a resource lookup with "RowGrouping3" as fallback,
    ''' while the setter's own Tag stays the fixed "RowGrouping3".
    ''' </summary>
    Private Function CreateRowGrouping3Control() As PropertySetterRows
        Dim PropertySetter As New PropertySetterRows()
        PropertySetter.InitPropertySetter(ModResource.GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_ROWGROUPING3", "RowGrouping3"), RowGroupingField3, False)
        PropertySetter.Tag = "RowGrouping3"

        AddHandler PropertySetter.CloseClick, AddressOf RowGrouping3CloseClick
        AddHandler PropertySetter.SetClick, AddressOf RowGrouping3SetClick
        AddHandler PropertySetter.ClearClick, AddressOf RowGrouping3ClearClick
        borderRowGrouping3.Child = PropertySetter
        borderRowGrouping3.RenderTransform = New ScaleTransform(1, 1)

        Return PropertySetter
    End Function
    Private Sub RowGrouping3CloseClick()
        CloseBorderRowGrouping3()
    End Sub
    Private Sub RowGrouping3SetClick(ByVal sender As Object)
        OpenSelectionPanel(False, sender)
    End Sub
    ''' <summary>
    ''' Like grouping 2, clears at once without confirmation and keeps the layout.
    ''' </summary>
    Private Sub RowGrouping3ClearClick(ByVal sender As PropertySetterRows)
        sender.SetTextboxValue("")
        RowGroupingField3 = ""
    End Sub
    Private Sub btnRowGrouping3_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnRowGrouping3.Click

        If btnRowGrouping3.Tag = "" Then
            OpenBorderRowGrouping3()
        Else
            CloseBorderRowGrouping3()
        End If

    End Sub

#End Region

#End Region


#Region " Rows - Formula Builder Stuff "

    ''' <summary>
    ''' The menu item's parent ContextMenu has the right-clicked ToggleButton as PlacementTarget,
    ''' which is how the handler finds the formula to edit. The five values go into the ArrayList in
    ''' the exact order CreateFormulaBuilder reads them back by index (0 formula, 1 Id, 2 Name, 3
    ''' IsPercentage read as reformattedF, 4 variance), so the two must change together.
    ''' </summary>
    Private Sub tbThisRow_ContextMenu_EditFormula_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim TButton As ToggleButton
        Dim MItem As MenuItem

        MItem = CType(sender, MenuItem)
        TButton = CType(CType(MItem.Parent, System.Windows.Controls.ContextMenu).PlacementTarget, ToggleButton)

        Dim tag As New ArrayList
        tag.Add(TButton.Content)
        tag.Add(TButton.GetValue(ToggleButtonExtra.ContentThreeProperty))
        tag.Add(TButton.GetValue(ToggleButtonExtra.ContentTwoProperty))
        tag.Add(TButton.GetValue(ToggleButtonExtra.IsPercentageProperty))
        tag.Add(TButton.GetValue(ToggleButtonExtra.IsVarianceProperty))
        canvasFormulaBuilder.Tag = tag

        ' True selects row mode: row calc parts, DataRows and CustomRows, and the row save
        ' handler.
        OpenFormulaBuilder(True)
    End Sub
    ''' <summary>
    ''' Only records the target button; the deletion itself runs in QuestionConfirmed under
    ''' "DeleteRowFormula".
    ''' </summary>
    Private Sub tbThisRow_ContextMenu_Delete_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim TButton As ToggleButton
        Dim MItem As MenuItem

        MItem = CType(sender, MenuItem)
        TButton = CType(CType(MItem.Parent, System.Windows.Controls.ContextMenu).PlacementTarget, ToggleButton)

        AskQuestion(ModResource.GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUT_DELETE_FORMULA", "Delete this Formula?"), "DeleteRowFormula", TButton)

    End Sub

    ''' <summary>
    ''' A new row formula needs a first row grouping; without RowGroupingField1 the menu item does
    ''' nothing. A Nothing Tag makes CreateFormulaBuilder start from empty strings and False flags.
    ''' </summary>
    Private Sub tbThisRow_ContextMenu_NewFormula_Click(ByVal sender As Object, ByVal e As EventArgs)

        If Not String.IsNullOrEmpty(RowGroupingField1) Then
            canvasFormulaBuilder.Tag = Nothing

            OpenFormulaBuilder(True)
        End If

    End Sub

#End Region

#Region " ddcvHost Context Menu "

    ''' <summary>
    ''' Column counterpart of the row edit handler: same ArrayList layout, but the builder opens in
    ''' column mode.
    ''' </summary>
    Private Sub tbThis_ContextMenu_EditFormula_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim TButton As ToggleButton
        Dim MItem As MenuItem

        MItem = CType(sender, MenuItem)
        TButton = CType(CType(MItem.Parent, System.Windows.Controls.ContextMenu).PlacementTarget, ToggleButton)

        Dim tag As New ArrayList
        tag.Add(TButton.Content)
        tag.Add(TButton.GetValue(ToggleButtonExtra.ContentThreeProperty))
        tag.Add(TButton.GetValue(ToggleButtonExtra.ContentTwoProperty))
        tag.Add(TButton.GetValue(ToggleButtonExtra.IsPercentageProperty))
        tag.Add(TButton.GetValue(ToggleButtonExtra.IsVarianceProperty))
        canvasFormulaBuilder.Tag = tag

        OpenFormulaBuilder(False)
    End Sub
    ''' <summary>
    ''' Deletion waits for confirmation under "DeleteFormula".
    ''' </summary>
    Private Sub tbThis_ContextMenu_Delete_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim TButton As ToggleButton
        Dim MItem As MenuItem

        MItem = CType(sender, MenuItem)
        TButton = CType(CType(MItem.Parent, System.Windows.Controls.ContextMenu).PlacementTarget, ToggleButton)

        AskQuestion(ModResource.GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUT_DELETE_FORMULA", "Delete this Formula?"), "DeleteFormula", TButton)

    End Sub

    ''' <summary>
    ''' Column formulas have no grouping precondition.
    ''' </summary>
    Private Sub tbThis_ContextMenu_NewFormula_Click(ByVal sender As Object, ByVal e As EventArgs)
        canvasFormulaBuilder.Tag = Nothing
        OpenFormulaBuilder(False)

    End Sub

    ''' <summary>
    ''' While the builder is up, the row grouping canvas is hidden and the top and bottom-left
    ''' buttons stop taking clicks. FormulaBuilderAnimated undoes all of this only after the closing
    ''' animation ends.
    ''' </summary>
    Private Sub OpenFormulaBuilder(Optional ByVal RowBuilder As Boolean = False)

        canvasFormulaBuilder.IsHitTestVisible = True
        canvasFormulaBuilder.Opacity = 1

        canvasRowGrouping.Opacity = 0
        gridBottomLeftButtons.Opacity = 0.4
        canvasTopButtons.IsHitTestVisible = False
        gridBottomLeftButtons.IsHitTestVisible = False

        AnimateFormulaBuilder(True, RowBuilder)
    End Sub
    Private Sub CloseFormulaBuilder()
        AnimateFormulaBuilder(False)
    End Sub

    ''' <summary>
    ''' Opening builds the builder first because its Height sets the slide. With Canvas.Top 400 and
    ''' a builder 200 high, height is 210: the border grows to 210 while Top runs from 610 to 190,
    ''' so the panel rises above its anchor. Tag saves 400. Closing shrinks the height to 0 and
    ''' moves Top back to that saved value over 0.5 seconds, then leaves Tag as Nothing for
    ''' FormulaBuilderAnimated.
    ''' </summary>
    Private Sub AnimateFormulaBuilder(ByVal Open As Boolean, Optional ByVal RowBuilder As Boolean = False)

        Dim duration As Double = 0.5

        Dim daHeight As DoubleAnimation
        Dim daTop As DoubleAnimation
        If Open Then
            Dim FormulaBuilder As WizardFormulaBuilder = CreateFormulaBuilder(RowBuilder)
            Dim height As Double = FormulaBuilder.Height + 10
            Dim top As Double = Canvas.GetTop(borderFormulaBuilder)
            daHeight = New DoubleAnimation(height, TimeSpan.FromSeconds(duration))
            daTop = New DoubleAnimation(top + height, top - height, TimeSpan.FromSeconds(duration))
            borderFormulaBuilder.Tag = top
            ' Only the opening Top animation is released on completion. The closing one keeps
            ' holding the saved top, which is what the next open reads through Canvas.GetTop.
            AddHandler daTop.Completed, AddressOf daDecreaseTop_Completed
        Else
            daHeight = New DoubleAnimation(0, TimeSpan.FromSeconds(duration))
            daTop = New DoubleAnimation(borderFormulaBuilder.Tag, TimeSpan.FromSeconds(duration))
            borderFormulaBuilder.Tag = Nothing
        End If

        AddHandler daHeight.Completed, AddressOf FormulaBuilderAnimated

        borderFormulaBuilder.BeginAnimation(Border.HeightProperty, daHeight)

        borderFormulaBuilder.BeginAnimation(Canvas.TopProperty, daTop)

    End Sub
    ''' <summary>
    ''' The slide's end value becomes the base value of Canvas.Top before the held Top animation
    ''' is removed, so the builder stays where the slide ended.
    ''' </summary>
    Private Sub daDecreaseTop_Completed(ByVal sender As Object, ByVal e As EventArgs)

        Canvas.SetTop(borderFormulaBuilder, Canvas.GetTop(borderFormulaBuilder))
        borderFormulaBuilder.BeginAnimation(Canvas.TopProperty, Nothing)

    End Sub

    ''' <summary>
    ''' Row or column mode decides which DataSource parts, item lists and save handler the builder
    ''' gets; both modes share the two slider sizes and the close handler. Tag entries are read by
    ''' position through late binding, in the order the context menu handlers add them.
    ''' </summary>
    Private Function CreateFormulaBuilder(ByVal RowBuilder As Boolean) As WizardFormulaBuilder
        Dim FormulaBuilder As New WizardFormulaBuilder(rootParent)
        Dim Id As String = ""
        Dim Name As String = ""
        Dim Formula As String = ""
        Dim reformattedF As Boolean = False
        Dim variance As Boolean = False

        If Not IsNothing(canvasFormulaBuilder.Tag) Then
            Formula = canvasFormulaBuilder.Tag(0)
            Id = canvasFormulaBuilder.Tag(1)
            Name = canvasFormulaBuilder.Tag(2)
            reformattedF = canvasFormulaBuilder.Tag(3)
            variance = canvasFormulaBuilder.Tag(4)
        End If

        If RowBuilder Then
            FormulaBuilder.InitBuilder(Name, Formula, Id, DataSource.GetRowCalcParts(Id), DataSource.DataRows, DataSource.CustomRows, sliderItemSize.Value, sliderItemSizeHeight.Value, True, reformattedF, variance)
            AddHandler FormulaBuilder.SaveClick, AddressOf RowFormulaBuilderSaveClick
        Else
            FormulaBuilder.InitBuilder(Name, Formula, Id, DataSource.GetCalcParts(Id), DataSource.DataColumns, DataSource.CustomColumns, sliderItemSize.Value, sliderItemSizeHeight.Value, False, reformattedF, variance)
            AddHandler FormulaBuilder.SaveClick, AddressOf FormulaBuilderSaveClick
        End If

        AddHandler FormulaBuilder.CloseClick, AddressOf FormulaBuilderCloseClick

        borderFormulaBuilder.Child = FormulaBuilder
        borderFormulaBuilder.RenderTransform = New ScaleTransform(1, 1)

        Return FormulaBuilder
    End Function
    ''' <summary>
    ''' The opening animation also raises Completed, but then Tag holds the saved top and nothing is
    ''' restored.
    ''' </summary>
    Private Sub FormulaBuilderAnimated(ByVal sender As Object, ByVal e As EventArgs)
        If IsNothing(borderFormulaBuilder.Tag) Then
            'Animation is completed and the panel was closed
            canvasFormulaBuilder.IsHitTestVisible = False
            canvasFormulaBuilder.Opacity = 0
            canvasRowGrouping.Opacity = 1
            gridBottomLeftButtons.Opacity = 1
            canvasTopButtons.IsHitTestVisible = True
            gridBottomLeftButtons.IsHitTestVisible = True
            borderFormulaBuilder.Child = Nothing
        End If
    End Sub
    Private Sub FormulaBuilderCloseClick()
        CloseFormulaBuilder()
    End Sub
    ''' <summary>
    ''' The formula is validated before anything closes. On failure the builder stays open with its
    ''' text and a generic message is shown. On success the builder starts closing and the save runs
    ''' under a wait cursor.
    ''' </summary>
    Private Sub FormulaBuilderSaveClick(ByVal Formula As String, ByVal Id As String, ByVal Name As String, ByVal NewFormula As Boolean, ByVal Percentage As Boolean, ByVal Variance As Boolean)
        Dim ErrorMessage As String = ""

        If DataSource.ParseCalculation(Formula, ErrorMessage) Then
            CloseFormulaBuilder()

            Me.Cursor = Cursors.Wait
            DataSource.SaveCalculation(Formula, Id, Name, NewFormula, Percentage, Variance)
            Me.Cursor = Cursors.Arrow
        Else
            ShowMessage(ModResource.GetResValue("REPORTDESIGNER_NEWFORMULA_INVALID_FORMULA_ENTERED", "The formula appears to be invalid. Please check your formula."))
        End If
    End Sub
    ''' <summary>
    ''' Row counterpart: validated by ParseRowCalculation and saved by SaveRowCalculation, which is
    ''' given no Variance argument.
    ''' </summary>
    Private Sub RowFormulaBuilderSaveClick(ByVal Formula As String, ByVal Id As String, ByVal Name As String, ByVal NewFormula As Boolean, ByVal Percentage As Boolean, ByVal Variance As Boolean)
        Dim ErrorMessage As String = ""

        If DataSource.ParseRowCalculation(Formula, ErrorMessage) Then
            CloseFormulaBuilder()

            Me.Cursor = Cursors.Wait
            DataSource.SaveRowCalculation(Formula, Id, Name, NewFormula, Percentage)
            Me.Cursor = Cursors.Arrow
        Else
            ShowMessage(ModResource.GetResValue("REPORTDESIGNER_NEWFORMULA_INVALID_FORMULA_ENTERED", "The formula appears to be invalid. Please check your formula."))
        End If
    End Sub

#End Region

#Region " QuestionMessage "

    ''' <summary>
    ''' The pending question lives in two tags: qcMain.Tag names the action to run on Yes, and
    ''' border1.Tag holds its target. The blocker rectangle and disabled buttons keep other input
    ''' away while the question fades in over one second.
    ''' </summary>
    Private Sub AskQuestion(ByVal Question As String, ByVal AnsweredTag As String, ByVal ObjectTag As Object)
        qcMain.AskQuestion(Question)
        qcMain.IsHitTestVisible = True
        qcMain.Tag = AnsweredTag
        border1.Tag = ObjectTag

        rectBlockerMessage.Visibility = Windows.Visibility.Visible
        ToggleButtonsEnabled()
        gridBottomLeftButtons.IsEnabled = False

        Dim daAppear As New DoubleAnimation(1, TimeSpan.FromSeconds(1))
        qcMain.BeginAnimation(UIElement.OpacityProperty, daAppear)

    End Sub
    ''' <summary>
    ''' The fade-out takes 0.2 seconds, but hit testing and the blocker are switched off at once, so
    ''' the page responds immediately.
    ''' </summary>
    Private Sub HideQuestion()
        Dim daDisappear As New DoubleAnimation(0, TimeSpan.FromSeconds(0.2))
        qcMain.BeginAnimation(UIElement.OpacityProperty, daDisappear)
        qcMain.IsHitTestVisible = False
        rectBlockerMessage.Visibility = Windows.Visibility.Collapsed
        ToggleButtonsEnabled(, True)
        gridBottomLeftButtons.IsEnabled = True
    End Sub
    Private Sub qcMain_NoClick() Handles qcMain.NoClick
        HideQuestion()
        QuestionDenied()
    End Sub
    ''' <summary>
    ''' Hiding comes before dispatching, so a question raised by the confirmed action is shown after
    ''' this one is hidden.
    ''' </summary>
    Private Sub qcMain_YesClick() Handles qcMain.YesClick
        HideQuestion()
        QuestionConfirmed()
    End Sub
    ''' <summary>
    ''' Both tags are copied and reset before the Select Case, so each answer is consumed once and
    ''' an action that asks a new question keeps its own tags. An unrecognised tag does nothing.
    ''' </summary>
    Private Sub QuestionConfirmed()
        Dim AnsweredTag As String = qcMain.Tag
        Dim ObjectTag As Object = border1.Tag
        qcMain.Tag = "" 'reset tag
        border1.Tag = Nothing 'reset tag

        Select Case AnsweredTag
            Case "DeleteFormula"
                Dim TButton As ToggleButton = ObjectTag
                ' A checked button is unchecked and run through its click handler first, as if the
                ' user had deselected it, before DeleteCalculation receives its ContentTwo value.
                If TButton.IsChecked Then
                    TButton.IsChecked = False
                    ToggleButton_Click(TButton, New RoutedEventArgs())
                End If
                DataSource.DeleteCalculation(ToggleButtonExtra.GetContentTwo(TButton))
            Case "DeleteRowFormula"
                Dim TButton As ToggleButton = ObjectTag
                ' Same deselect-then-delete order, through RowToggleButton_Click and
                ' DeleteRowCalculation.
                If TButton.IsChecked Then
                    TButton.IsChecked = False
                    RowToggleButton_Click(TButton, New RoutedEventArgs())
                End If
                DataSource.DeleteRowCalculation(ToggleButtonExtra.GetContentTwo(TButton))
            Case "RowGrouping1Set"
                RowGrouping1Set(ObjectTag)
            Case "RowGrouping1Clear"
                RowGrouping1Clear(ObjectTag)
        End Select

    End Sub
    ''' <summary>
    ''' Saying No only discards the pending action and target.
    ''' </summary>
    Private Sub QuestionDenied()
        qcMain.Tag = "" 'reset tag
        border1.Tag = Nothing 'reset tag
    End Sub

    ''' <summary>
    ''' Same overlay pattern as AskQuestion, but with mcMain in message mode; Tag defaults to ""
    ''' when the caller gives none.
    ''' </summary>
    Private Sub ShowMessage(ByVal Message As String, Optional ByVal Tag As String = "")

        mcMain.GoToMessageMode(Message)
        mcMain.IsHitTestVisible = True
        mcMain.Tag = Tag


        rectBlockerMessage.Visibility = Windows.Visibility.Visible
        ToggleButtonsEnabled()
        gridBottomLeftButtons.IsEnabled = False

        Dim daAppear As New DoubleAnimation(1, TimeSpan.FromSeconds(1))
        mcMain.BeginAnimation(UIElement.OpacityProperty, daAppear)

    End Sub

#End Region

End Class
