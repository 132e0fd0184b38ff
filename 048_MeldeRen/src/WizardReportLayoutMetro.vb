' Runs the report-layout wizard's slide-out panels and overlays: the editors for row groupings 2
' and 3, the data-filter selector, the formula builder for column and row calculations, and the
' yes/no question and message overlays. Each editor is built new when opened, set as the Child of
' its border and animated in. While the panel is open, the border's Tag holds its resting
' position. Closing sets the Tag to Nothing, and the Completed handler removes the child only in
' that case. Question and message handlers store a string tag on the overlay, and the Yes, No or
' OK handler later dispatches on it. Context-menu handlers pass a toggle's values to the formula
' builder as a five-item ArrayList in canvasFormulaBuilder.Tag.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl

#Region "Public Parameters"

    ''' <summary>
    ''' Opening grows the border's width from its current value to the editor's Width and moves
    ''' Canvas.Left to rest minus that width, so the right edge stays fixed while the panel extends
    ''' leftwards. For example, with a Width of 250 the Left animates to 0 - 250 = -250.
    ''' </summary>
    Private Sub AnimateBorderRowGrouping2(ByVal Open As Boolean)

        Dim dblDuration As Double = 0.3

        Dim daOwnWidth, daOwnLeft As DoubleAnimation

        If Open = True Then

            Dim Group2Control As PropertySetterRows = CreateRowGrouping2Control()

            Dim dblOwnRestLeft As Double = 0


            daOwnWidth = New DoubleAnimation(Group2Control.Width, TimeSpan.FromSeconds(dblDuration))
            daOwnLeft = New DoubleAnimation(dblOwnRestLeft - Group2Control.Width, TimeSpan.FromSeconds(dblDuration))
            ' A non-Nothing Tag marks the panel as open and stores the Left to return to on close;
            ' BorderRowGrouping2Animated reads this marker.
            borderRowGrouping2.Tag = dblOwnRestLeft

        Else

            daOwnWidth = New DoubleAnimation(0, TimeSpan.FromSeconds(dblDuration))
            ' Tag must still hold the Double stored on open, or CDbl fails; Tag is cleared only
            ' after it has been read.
            daOwnLeft = New DoubleAnimation(CDbl(borderRowGrouping2.Tag), TimeSpan.FromSeconds(dblDuration))
            borderRowGrouping2.Tag = Nothing

        End If

        ' A handler is attached to every new animation, and it can tell an open from a close only
        ' by the Tag set above.
        AddHandler daOwnWidth.Completed, AddressOf BorderRowGrouping2Animated

        borderRowGrouping2.BeginAnimation(FrameworkElement.WidthProperty, daOwnWidth)
        borderRowGrouping2.BeginAnimation(Canvas.LeftProperty, daOwnLeft)

    End Sub

    ''' <summary>
    ''' Runs when the width animation finishes; the child is dropped only after a close, so
    ''' reopening before a close finishes leaves the editor in place.
    ''' </summary>
    Private Sub BorderRowGrouping2Animated(sender As Object, e As EventArgs)

        If IsNothing(borderRowGrouping2.Tag) Then

            borderRowGrouping2.Child = Nothing

        End If

    End Sub

    Private Function CreateRowGrouping2Control() As PropertySetterRows

        ' A new editor is created on each open and filled with the current RowGroupingField2, so
        ' any value already chosen shows again.
        Dim Group2Control As New PropertySetterRows()
        ' MODRESOURCE NOZIP "EVDAVIAWIZARD_REPORTLAYOUT_ROWGROUPING2" ? "RowGrouping2"
        Group2Control.InitPropertySetter("RowGrouping2", RowGroupingField2, False)
        ' The Tag "RowGrouping2" goes on the editor, and RowGrouping2SetClick passes the editor
        ' itself to OpenSelectionPanel.
        Group2Control.Tag = "RowGrouping2"
        AddHandler Group2Control.CloseClick, AddressOf RowGrouping2CloseClick
        AddHandler Group2Control.SetClick, AddressOf RowGrouping2SetClick
        AddHandler Group2Control.ClearClick, AddressOf RowGrouping2ClearClick
        borderRowGrouping2.Child = Group2Control
        ' The identity ScaleTransform replaces any earlier render transform on the border.
        borderRowGrouping2.RenderTransform = New ScaleTransform(1, 1)
        Return Group2Control

    End Function

    Private Sub RowGrouping2CloseClick()

        CloseBorderRowGrouping2()

    End Sub

    Private Sub RowGrouping2SetClick(ByVal sender As Object)


        ' The sender, which is the PropertySetterRows editor, becomes the selection target; no
        ' button is passed, unlike the btnSelect handlers.
        OpenSelectionPanel(gridSelect_SelectionTypes.RowGrouping, sender, Nothing)

    End Sub

    Private Sub RowGrouping2ClearClick(ByVal sender As PropertySetterRows)

        sender.SetTextboxValue("")
        ' Both the editor's text and the stored field are emptied; the panel stays open.
        RowGroupingField2 = ""

    End Sub

    Private Sub btnRowGrouping2_Click(ByVal sender As System.Object, ByVal e As RoutedEventArgs) Handles btnRowGrouping2.Click

        ' A Tag of "" marks the panel as closed; OpenBorderRowGrouping2 and
        ' CloseBorderRowGrouping2 switch it.
        If btnRowGrouping2.Tag = "" Then

            OpenBorderRowGrouping2()

        Else

            CloseBorderRowGrouping2()

        End If

    End Sub


#End Region

    ''' <summary>
    ''' Two-state button: with Tag Nothing a click starts a selection, and with Tag "X" it clears
    ''' the chosen grouping.
    ''' </summary>
    Private Sub btnSelectR3_Click(ByVal sender As System.Object, ByVal e As RoutedEventArgs) Handles btnSelectR3.Click

        If btnSelectR3.Tag = Nothing Then

            ' The Tag "RowGrouping3" goes on the description text block before it is handed to
            ' OpenSelectionPanel as the target.
            tbRowGroup3Desc.Tag = "RowGrouping3"

            OpenSelectionPanel(gridSelect_SelectionTypes.RowGrouping, tbRowGroup3Desc, btnSelectR3)

            ' The button switches to "Clear" as soon as the panel opens, before any field has been
            ' chosen.
            btnSelectR3.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
            btnSelectR3.Tag = "X"

        Else

            ' Clearing resets the text block, the field and its display value together, then
            ' returns the button to its "Select" state.
            tbRowGroup3Desc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
            RowGroupingField3 = ""
            RowGroupingField3Display = ""
            btnSelectR3.Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
            btnSelectR3.Tag = Nothing

        End If

    End Sub

    Private Sub OpenBorderRowGrouping3()

        ' The Tag "X" makes the next btnRowGrouping3 click close the panel.
        btnRowGrouping3.Tag = "X"
        ToggleButtonsEnabled(btnRowGrouping3, False)
        AnimateBorderRowGrouping3(True)

    End Sub

    Private Sub CloseBorderRowGrouping3()

        ' A non-empty borderHeading.Tag means a selection panel is still open; that panel is
        ' closed first, before the editor it may be filling slides away.
        If borderHeading.Tag <> "" Then
            CloseSelectionPanel(gridSelect_SelectionTypes.OthersMaybeTheseAreColumns, False)
        End If

        AnimateBorderRowGrouping3(False)
        ToggleButtonsEnabled(btnRowGrouping3, True)
        btnRowGrouping3.Tag = ""
        ' The toggle is unchecked here because closing can also come from the editor's own close
        ' button, not only from this toggle.
        btnRowGrouping3.IsChecked = False

    End Sub

    ''' <summary>
    ''' Same geometry as AnimateBorderRowGrouping2: width animates to the editor's Width and Left to
    ''' 0 minus that Width, and the Tag holds 0 while the panel is open.
    ''' </summary>
    Private Sub AnimateBorderRowGrouping3(ByVal Open As Boolean)

        Dim dblDuration As Double = 0.3

        Dim daOwnWidth, daOwnLeft As DoubleAnimation

        If Open = True Then

            Dim Group3Control As PropertySetterRows = CreateRowGrouping3Control()

            Dim dblOwnRestLeft As Double = 0

            daOwnWidth = New DoubleAnimation(Group3Control.Width, TimeSpan.FromSeconds(dblDuration))
            daOwnLeft = New DoubleAnimation(dblOwnRestLeft - Group3Control.Width, TimeSpan.FromSeconds(dblDuration))

            borderRowGrouping3.Tag = dblOwnRestLeft

        Else

            daOwnWidth = New DoubleAnimation(0, TimeSpan.FromSeconds(dblDuration))
            ' Reading the stored Left before clearing the Tag matters; BorderRowGrouping3Animated
            ' treats a Nothing Tag as a finished close.
            daOwnLeft = New DoubleAnimation(CDbl(borderRowGrouping3.Tag), TimeSpan.FromSeconds(dblDuration))
            borderRowGrouping3.Tag = Nothing

        End If

        AddHandler daOwnWidth.Completed, AddressOf BorderRowGrouping3Animated

        borderRowGrouping3.BeginAnimation(FrameworkElement.WidthProperty, daOwnWidth)
        borderRowGrouping3.BeginAnimation(Canvas.LeftProperty, daOwnLeft)

    End Sub

    Private Sub BorderRowGrouping3Animated(sender As Object, e As EventArgs)

        ' The child is removed only after a close; an open animation leaves the Tag set and keeps
        ' the editor.
        If IsNothing(borderRowGrouping3.Tag) Then

            borderRowGrouping3.Child = Nothing

        End If

    End Sub

    Private Function CreateRowGrouping3Control() As PropertySetterRows

        Dim Group3Control As New PropertySetterRows()

        ' Unlike group 2, the heading text comes through GetResValue; the editor starts with the
        ' current RowGroupingField3.
        Group3Control.InitPropertySetter(GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_ROWGROUPING3", "RowGrouping3"), RowGroupingField3, False)
        Group3Control.Tag = "RowGrouping3"

        AddHandler Group3Control.CloseClick, AddressOf RowGrouping3CloseClick
        AddHandler Group3Control.SetClick, AddressOf RowGrouping3SetClick
        AddHandler Group3Control.ClearClick, AddressOf RowGrouping3ClearClick

        borderRowGrouping3.Child = Group3Control
        borderRowGrouping3.RenderTransform = New ScaleTransform(1, 1)

        Return Group3Control

    End Function

    Private Sub RowGrouping3CloseClick()

        CloseBorderRowGrouping3()

    End Sub

    Private Sub RowGrouping3SetClick(ByVal sender As Object)

        OpenSelectionPanel(gridSelect_SelectionTypes.RowGrouping, sender, Nothing)

    End Sub

    Private Sub RowGrouping3ClearClick(ByVal sender As PropertySetterRows)

        ' The text box and RowGroupingField3 are emptied, while RowGroupingField3Display is left
        ' unchanged.
        sender.SetTextboxValue("")
        RowGroupingField3 = ""

    End Sub

    Private Sub btnRowGrouping3_Click(ByVal sender As System.Object, ByVal e As RoutedEventArgs) Handles btnRowGrouping3.Click

        ' A Tag of "" marks the panel as closed, and "X" (set in OpenBorderRowGrouping3) marks it
        ' as open.
        If btnRowGrouping3.Tag = "" Then

            OpenBorderRowGrouping3()

        Else

            CloseBorderRowGrouping3()

        End If

    End Sub


    Private Sub tbThisRow_ContextMenu_EditFormula_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' this opens up the formulabuilder in edit mode, where you can make a selection

        Try

            ' The toggle is found through MenuItem, then its ContextMenu, then PlacementTarget; a
            ' menu used on anything other than a ToggleButton fails the cast and goes to
            ' AppErrorHandler.
            Dim tgleActiveToggle As ToggleButton = CType(CType(CType(sender, MenuItem).Parent, ContextMenu).PlacementTarget, ToggleButton)
            ' Order matters: CreateFormulaBuilder reads the list by index as ID, model, formula
            ' name, percentage and variance.
            Dim Values As New ArrayList
            Values.Add(tgleActiveToggle.Content)
            Values.Add(tgleActiveToggle.GetValue(ToggleButtonExtra.ContentThreeProperty))
            Values.Add(tgleActiveToggle.GetValue(ToggleButtonExtra.ContentTwoProperty))
            Values.Add(tgleActiveToggle.GetValue(ToggleButtonExtra.IsPercentageProperty))
            Values.Add(tgleActiveToggle.GetValue(ToggleButtonExtra.IsVarianceProperty))
            canvasFormulaBuilder.Tag = Values
            ' True opens the row variant, which uses row calculation parts and saves through
            ' RowFormulaBuilderSaveClick.
            OpenFormulaBuilder(True)

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub
    Private Sub tbThisRow_ContextMenu_Delete_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' asks to confirm delete, raises an event (deletecalculation) when ok is pressed
        Try

            Dim tgleActiveToggle As ToggleButton = CType(CType(CType(sender, MenuItem).Parent, ContextMenu).PlacementTarget, ToggleButton)
            AskQuestion(GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUT_DELETE_CALCULATION", "Delete this Calculation?"), "DeleteRowFormula", tgleActiveToggle)
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub
    Private Sub tbThisRow_ContextMenu_NewFormula_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' makes sure there's one row grouping, then opens the formulabuilder row in 'new' mode, so you
        ' can select any row available

        Try

            ' With no first row grouping the click does nothing and shows no message.
            If Not String.IsNullOrEmpty(RowGroupingField1) Then
                ' A Nothing Tag makes CreateFormulaBuilder start from empty strings and False
                ' flags, which is the builder's new mode.
                canvasFormulaBuilder.Tag = Nothing
                OpenFormulaBuilder(True)
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub
    Private Sub tbThis_ContextMenu_EditFormula_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' this opens up the formulabuilder in edit mode, where you can make a selection

        Try

            ' Same extraction as the row version; only the False passed to OpenFormulaBuilder
            ' differs, which picks column data and the column save handler.
            Dim tgleActiveToggle As ToggleButton = CType(CType(CType(sender, MenuItem).Parent, ContextMenu).PlacementTarget, ToggleButton)
            Dim Values As New ArrayList
            Values.Add(tgleActiveToggle.Content)
            Values.Add(tgleActiveToggle.GetValue(ToggleButtonExtra.ContentThreeProperty))
            Values.Add(tgleActiveToggle.GetValue(ToggleButtonExtra.ContentTwoProperty))
            Values.Add(tgleActiveToggle.GetValue(ToggleButtonExtra.IsPercentageProperty))
            Values.Add(tgleActiveToggle.GetValue(ToggleButtonExtra.IsVarianceProperty))
            canvasFormulaBuilder.Tag = Values
            OpenFormulaBuilder(False)

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub
    Private Sub tbThis_ContextMenu_Delete_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' asks to confirm delete, raises an event (deletecalculation) when ok is pressed
        Try

            Dim tgleActiveToggle As ToggleButton = CType(CType(CType(sender, MenuItem).Parent, ContextMenu).PlacementTarget, ToggleButton)
            ' "DeleteFormula" is dispatched in QuestionConfirmed, and the toggle travels through
            ' border1.Tag.
            AskQuestion(GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUT_DELETE_CALCULATION", "Delete this Calculation?"), "DeleteFormula", tgleActiveToggle)

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub
    Private Sub tbThis_ContextMenu_NewFormula_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' opens the formulabuilder in 'new' mode

        Try

            canvasFormulaBuilder.Tag = Nothing
            OpenFormulaBuilder(False)

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the formula canvas and its blocker and hides the row-grouping canvas. It also stops
    ''' clicks on the top buttons; FormulaBuilderAnimated undoes these steps after a close.
    ''' </summary>
    Private Sub OpenFormulaBuilder(Optional ByVal RowBuilder As Boolean = False)

        canvasFormulaBuilder.IsHitTestVisible = True
        canvasFormulaBuilder.Opacity = 1
        ' The blocker is collapsed as soon as a close starts, while the other settings are
        ' restored only when the close animation ends.
        rectBlockerFB.Visibility = Windows.Visibility.Visible

        canvasRowGrouping.Opacity = 0
        canvasTopButtons.IsHitTestVisible = False

        AnimateFormulaBuilder(True, RowBuilder)

    End Sub

    Private Sub CloseFormulaBuilder()

        rectBlockerFB.Visibility = Windows.Visibility.Collapsed
        AnimateFormulaBuilder(False)

    End Sub

    ''' <summary>
    ''' Opening animates Height from 0 to the builder's Height + 10 and slides Top from rest + that
    ''' amount to rest - that amount. For example, with a rest Top of 400 and a builder Height of
    ''' 190, the amount is 200 and Top moves from 600 to 200.
    ''' </summary>
    Private Sub AnimateFormulaBuilder(ByVal Open As Boolean, Optional ByVal RowBuilder As Boolean = False)

        Dim dblDuration As Double = 0.5

        Dim daOwnHeight As DoubleAnimation

        If Open = True Then

            ' Uses the builder's set Height property, not a measured size, so the builder must
            ' have an explicit Height.
            Dim dblOwnHeight As Double = CreateFormulaBuilder(RowBuilder).Height + 10
            Dim dblOwnRestTop As Double = Canvas.GetTop(borderFormulaBuilder)

            daOwnHeight = New DoubleAnimation(dblOwnHeight, TimeSpan.FromSeconds(dblDuration))
            Dim daOwnTop As New DoubleAnimation(dblOwnRestTop + dblOwnHeight, dblOwnRestTop - dblOwnHeight, TimeSpan.FromSeconds(dblDuration))

            ' The rest Top is saved for the close animation, and a non-Nothing Tag tells
            ' FormulaBuilderAnimated the builder is open.
            borderFormulaBuilder.Tag = dblOwnRestTop

            ' Only the opening slide gets this handler, which fixes the end position as a local
            ' value so a later close animates from there.
            AddHandler daOwnTop.Completed, AddressOf daDecreaseTop_Completed
            borderFormulaBuilder.BeginAnimation(Canvas.TopProperty, daOwnTop)

        Else

            daOwnHeight = New DoubleAnimation(0, TimeSpan.FromSeconds(dblDuration))
            ' Closing slides Top back to the saved rest position while the height shrinks to 0.
            Dim daOwnTop As New DoubleAnimation(CDbl(borderFormulaBuilder.Tag), TimeSpan.FromSeconds(dblDuration))
            borderFormulaBuilder.BeginAnimation(Canvas.TopProperty, daOwnTop)
            borderFormulaBuilder.Tag = Nothing

        End If

        AddHandler daOwnHeight.Completed, AddressOf FormulaBuilderAnimated

        borderFormulaBuilder.BeginAnimation(FrameworkElement.HeightProperty, daOwnHeight)

    End Sub

    Private Sub daDecreaseTop_Completed(sender As Object, e As EventArgs)

        ' The slide's end value becomes the local value before the Top animation is removed, so
        ' the builder stays where the slide ended.
        Canvas.SetTop(borderFormulaBuilder, Canvas.GetTop(borderFormulaBuilder))
        borderFormulaBuilder.BeginAnimation(Canvas.TopProperty, Nothing)

    End Sub

    Private Function CreateFormulaBuilder(ByVal RowBuilder As Boolean) As WizardFormulaBuilderMetro

        ' A new builder is created on every open, so its handlers are attached to a new instance
        ' each time.
        Dim wzformulabuilder As New WizardFormulaBuilderMetro(rootParent)

        Dim fModel As String = ""
        Dim fRCFormulaName As String = ""
        Dim fID As String = ""
        Dim fPercentage As Boolean = False
        Dim fVariance As Boolean = False

        ' A Tag set by the edit handlers is read by position; a list shorter than five items
        ' throws here.
        If Not IsNothing(canvasFormulaBuilder.Tag) Then

            fID = canvasFormulaBuilder.Tag(0)
            fModel = canvasFormulaBuilder.Tag(1)
            fRCFormulaName = canvasFormulaBuilder.Tag(2)
            fPercentage = canvasFormulaBuilder.Tag(3)
            fVariance = canvasFormulaBuilder.Tag(4)

        End If

        If RowBuilder = True Then
            ' The row path uses row calculation parts, DataRows and CustomRows, and passes True
            ' for the row mode.
            wzformulabuilder.InitBuilder(fRCFormulaName, fID, fModel, DataSource.GetRowCalcParts(fModel), DataSource.DataRows, DataSource.CustomRows, dblValueItemWidth, dblValueItemHeight, True, fPercentage, fVariance)
            AddHandler wzformulabuilder.SaveClick, AddressOf RowFormulaBuilderSaveClick
        Else
            wzformulabuilder.InitBuilder(fRCFormulaName, fID, fModel, DataSource.GetCalcParts(fModel), DataSource.DataColumns, DataSource.CustomColumns, dblValueItemWidth, dblValueItemHeight, False, fPercentage, fVariance)
            AddHandler wzformulabuilder.SaveClick, AddressOf FormulaBuilderSaveClick
        End If

        AddHandler wzformulabuilder.CloseClick, AddressOf FormulaBuilderCloseClick

        borderFormulaBuilder.Child = wzformulabuilder
        ' As with the grouping editors, an identity ScaleTransform replaces any earlier transform.
        borderFormulaBuilder.RenderTransform = New ScaleTransform(1, 1)

        Return wzformulabuilder

    End Function

    Private Sub FormulaBuilderAnimated(sender As Object, e As EventArgs)

        ' Runs for both open and close height animations; a Nothing Tag means a close has
        ' finished, so the layout goes back to its pre-builder state and the builder is released.
        If IsNothing(borderFormulaBuilder.Tag) Then

            canvasFormulaBuilder.IsHitTestVisible = False
            canvasFormulaBuilder.Opacity = 0

            canvasRowGrouping.Opacity = 1
            canvasTopButtons.IsHitTestVisible = True

            borderFormulaBuilder.Child = Nothing

        End If

    End Sub

    Private Sub FormulaBuilderCloseClick()

        CloseFormulaBuilder()

    End Sub

    Private Sub FormulaBuilderSaveClick(ByVal Formula As String, ByVal Id As String, ByVal Name As String, ByVal NewFormula As Boolean, ByVal Percentage As Boolean, ByVal Variance As Boolean)

        ' check formula/calculation
        Dim message As String = ""
        ' An invalid formula shows a message and returns, leaving the builder open so the user can
        ' correct it.
        If Not DataSource.ParseCalculation(Formula, message) Then
            ' ShowMessage is called with no tag, so the OK click only hides the message.
            ShowMessage(GetResValue("REPORTDESIGNER_NEWFORMULA_INVALID_CALCULATION_ENTERED", "The calculation appears to be invalid. Please check your calculation."))
            Exit Sub
        End If
        ' The builder starts closing before the save, and the wait cursor covers only the
        ' SaveCalculation call.
        CloseFormulaBuilder()
        Me.Cursor = Cursors.Wait
        DataSource.SaveCalculation(Formula, Id, Name, NewFormula, Percentage, Variance)
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub RowFormulaBuilderSaveClick(ByVal Formula As String, ByVal Id As String, ByVal Name As String, ByVal NewFormula As Boolean, ByVal Percentage As Boolean, ByVal Variance As Boolean)

        ' check formula/calculation
        Dim message As String = ""
        ' Same flow as FormulaBuilderSaveClick, with row parsing and SaveRowCalculation; Variance
        ' is received but not passed on.
        If Not DataSource.ParseRowCalculation(Formula, message) Then
            ShowMessage(GetResValue("REPORTDESIGNER_NEWFORMULA_INVALID_CALCULATION_ENTERED", "The calculation appears to be invalid. Please check your calculation."))
            Exit Sub
        End If
        CloseFormulaBuilder()
        Me.Cursor = Cursors.Wait
        DataSource.SaveRowCalculation(Formula, Id, Name, NewFormula, Percentage)
        Me.Cursor = Cursors.Arrow

    End Sub

    Private Sub AskQuestion(ByVal Question As String, ByVal AnsweredTag As String, ByVal ObjectTag As Object)

        ' The question is not answered here: this returns straight after showing it, and the
        ' answer arrives later through qcMain_YesClick or qcMain_NoClick.
        qcMain.AskQuestion(Question, "", "Yes", "No")
        FinishQuestion(AnsweredTag, ObjectTag)

    End Sub

    Private Sub AskQuestion(ByVal Header As String, ByVal Question As String, ByVal AnsweredTag As String, ByVal ObjectTag As Object, Optional ByVal YesButtonText As String = "Yes", Optional ByVal NoButtonText As String = "No")

        qcMain.AskQuestion(Question, Header, YesButtonText, NoButtonText)
        FinishQuestion(AnsweredTag, ObjectTag)

    End Sub

    ''' <summary>
    ''' Shared by both AskQuestion overloads. It stores the dispatch key on qcMain and the related
    ''' object on border1, then blocks the rest of the UI and fades the question in.
    ''' </summary>
    Private Sub FinishQuestion(ByVal AnsweredTag As String, ByVal ObjectTag As Object)

        ' Hit testing is turned on at once, even though the fade-in takes one second.
        qcMain.IsHitTestVisible = True
        qcMain.Tag = AnsweredTag
        border1.Tag = ObjectTag

        rectBlockerMessage.Visibility = Windows.Visibility.Visible

        ToggleButtonsEnabled(Nothing, False)

        Dim daOwnOpacity As New DoubleAnimation(dblMaxItemWidth, TimeSpan.FromSeconds(1))

        qcMain.BeginAnimation(UIElement.OpacityProperty, daOwnOpacity)

    End Sub

    Private Sub HideQuestion()

        Dim daOwnOpacity As New DoubleAnimation(0, TimeSpan.FromSeconds(0.2))

        qcMain.BeginAnimation(UIElement.OpacityProperty, daOwnOpacity)
        ' Hit testing is turned off at once, so clicks cannot reach the question during its 0.2
        ' second fade-out.
        qcMain.IsHitTestVisible = False

        rectBlockerMessage.Visibility = Windows.Visibility.Collapsed

        ToggleButtonsEnabled(Nothing, True)

    End Sub

    ''' <summary>
    ''' HideQuestion runs first; an exception in either step goes to AppErrorHandler.
    ''' </summary>
    Private Sub qcMain_NoClick() Handles qcMain.NoClick

        Try
            HideQuestion()
            QuestionDenied()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    Private Sub qcMain_YesClick() Handles qcMain.YesClick

        Try
            HideQuestion()
            QuestionConfirmed()

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    Private Sub QuestionConfirmed()

        ' Both tags are read and cleared before the dispatch, so a new question raised inside a
        ' branch is not wiped afterwards.
        Dim AnsweredTag As String = CType(qcMain.Tag, String)
        Dim ObjectTag As Object = border1.Tag

        qcMain.Tag = ""
        border1.Tag = Nothing

        Select Case AnsweredTag

            Case "DeleteFormula"

                Dim tgleActiveToggle As ToggleButton = CType(ObjectTag, ToggleButton)
                ' A checked toggle is unchecked and sent through ToggleButton_Click, the same
                ' handler a user click runs, before its calculation is deleted.
                If tgleActiveToggle.IsChecked Then
                    tgleActiveToggle.IsChecked = False
                    ToggleButton_Click(tgleActiveToggle, New RoutedEventArgs)
                End If
                ' The key passed to DeleteCalculation is the toggle's ContentTwo value, the same
                ' value CreateFormulaBuilder uses as the formula name.
                DataSource.DeleteCalculation(ToggleButtonExtra.GetContentTwo(tgleActiveToggle))
            Case "DeleteRowFormula"

                Dim tgleActiveToggle As ToggleButton = CType(ObjectTag, ToggleButton)
                If tgleActiveToggle.IsChecked Then
                    tgleActiveToggle.IsChecked = False

                    ' Row toggles go through RowToggleButton_Click and DeleteRowCalculation
                    ' instead of the column versions.
                    RowToggleButton_Click(tgleActiveToggle, New RoutedEventArgs)
                End If
                DataSource.DeleteRowCalculation(ToggleButtonExtra.GetContentTwo(tgleActiveToggle))

            Case "RowGrouping1Set"

                RowGrouping1Set(ObjectTag)

            Case "RowGrouping1Clear"

                RowGrouping1Clear(ObjectTag)

        End Select

    End Sub

    ''' <summary>
    ''' Denying only clears the stored tags, so the pending action is dropped.
    ''' </summary>
    Private Sub QuestionDenied()

        qcMain.Tag = ""
        border1.Tag = Nothing

    End Sub

    ''' <summary>
    ''' A non-empty Tag chooses a follow-up action in mcMain_OkClick; the default "" makes OK only
    ''' close the message.
    ''' </summary>
    Private Sub ShowMessage(ByVal Message As String, Optional ByVal Tag As String = "")

        mcMain.GoToMessageMode(Message)
        mcMain.IsHitTestVisible = True
        mcMain.Tag = Tag
        rectBlockerMessage.Visibility = Windows.Visibility.Visible

        ToggleButtonsEnabled(Nothing, False)

        Dim daOwnOpacity As New DoubleAnimation(dblMaxItemWidth, TimeSpan.FromSeconds(1))

        mcMain.BeginAnimation(UIElement.OpacityProperty, daOwnOpacity)

    End Sub

    Private Sub HideMessage()

        Dim daOwnOpacity As New DoubleAnimation(0, TimeSpan.FromSeconds(0.2))

        mcMain.BeginAnimation(UIElement.OpacityProperty, daOwnOpacity)
        mcMain.IsHitTestVisible = False
        rectBlockerMessage.Visibility = Windows.Visibility.Collapsed

        ToggleButtonsEnabled(Nothing, True)

    End Sub

    Private Sub mcMain_OkClick(ByVal Input As String) Handles mcMain.OkClick


        HideMessage()

        ' A Tag that is Nothing or empty means there is no follow-up action.
        If mcMain.Tag Is Nothing OrElse String.IsNullOrEmpty(CType(mcMain.Tag, String)) Then
            Exit Sub
        Else
            Select Case CType(mcMain.Tag, String)
                ' Resets the first row grouping, clears all rows and columns, and shows the "set
                ' first" hint while hiding the row list.
                Case "RowSetMissing"
                    RowGroupingField1 = Nothing
                    btnClearAllRowsColumns_Click(btnClearAllRowsColumns, New RoutedEventArgs())
                    tbRowGroup1Desc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
                    tbRowGroup1Desc.ToolTip = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
                    tbSetFirst.Visibility = Windows.Visibility.Visible
                    tcRows.Visibility = Windows.Visibility.Collapsed
                Case "OpenRowGrouping1"
                    ' These cases reuse the button click handlers to open the matching selector
                    ' after the message is dismissed.
                    btnSelectR1_Click(btnSelectR1, New RoutedEventArgs())
                Case "OpenFilterSetter"
                    btnSelectDataFilter_Click(btnSelectDataFilter, New RoutedEventArgs())

            End Select
        End If

    End Sub

    Private Sub btnSelectDataFilter_Click(ByVal sender As System.Object, ByVal e As RoutedEventArgs) Handles btnSelectDataFilter.Click

        ' Same two-state pattern as btnSelectR3: a Tag of Nothing opens selection with
        ' tbDataFilterDesc (Tag "Filter") as the target, and "X" clears the filter.
        If btnSelectDataFilter.Tag = Nothing Then

            tbDataFilterDesc.Tag = "Filter"

            OpenSelectionPanel(gridSelect_SelectionTypes.RowGrouping, tbDataFilterDesc, btnSelectDataFilter)

            btnSelectDataFilter.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
            btnSelectDataFilter.Tag = "X"

        Else

            tbDataFilterDesc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
            Filter = ""

            btnSelectDataFilter.Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
            btnSelectDataFilter.Tag = Nothing

        End If

    End Sub

    Private Sub OpenBorderFilter()

        ' The Tag "X" marks the filter panel as open; CloseBorderFilter sets it back to "".
        btnFilter.Tag = "X"
        ToggleButtonsEnabled(btnFilter, False)
        AnimateBorderFilter(True)

    End Sub

    Private Sub CloseBorderFilter()

        ' An open selection panel is closed before the filter panel animates shut, as in
        ' CloseBorderRowGrouping3.
        If borderHeading.Tag <> "" Then
            CloseSelectionPanel(gridSelect_SelectionTypes.OthersMaybeTheseAreColumns, False)
        End If

        AnimateBorderFilter(False)
        ToggleButtonsEnabled(btnFilter, True)
        btnFilter.Tag = ""
    End Sub
End Class
