' Switches the report-layout panel hosts between collapsed and expanded tiles, colours collapsed
' column tiles by group markers taken from data column names, and runs a fading selection overlay
' through which a field is picked for the page field, segments, filter or row groupings. Opening
' the overlay stores the target control in rectBlocker.Tag and the calling button in
' canvasTopButtons.Tag. ToggleButtonSelect_Click later calls CloseSelectionPanel, which reads the
' checked toggle button, and then writes the chosen field into the property named by the target's
' Tag. Several Tag values act as shared flags: borderHeading.Tag is "X" while the overlay is open,
' and gridSelect.Tag carries the rows/columns choice to the animation handlers.
Imports System.Windows
Imports System.Windows.Input
Imports Blacklight.Wpf.Controls
Imports System.Windows.Media
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls

Partial Public Class WizardReportLayout
    Inherits UserControl

#Region "Collapse Panels methods"
    ''' <summary>
    ''' Resizes and restyles every panel in Host for the collapsed state (switch True) or the
    ''' expanded state, then scales the host itself; Host.Tag becomes "X" while collapsed and empty
    ''' otherwise. Vertical selects the row-host layout (90x22 tiles, height scaled by 2.4) instead
    ''' of the column layout (20-wide tiles, width scaled by 2.8). The host is divided on collapse
    ''' and multiplied on expand, so calls must alternate: a 280-wide column host goes to 100 and
    ''' back to 280, but two collapses in a row leave it near 35.7.
    ''' </summary>
    Private Sub ToggleCollapsed(ByRef Host As DragDockPanelHostCustom, switch As Boolean, Optional Vertical As Boolean = False)
        Host.Tag = IIf(switch, "X", "")
        For Each ddp As DragDockPanel In Host.Children
            ' Spacer panels are recognised by name rather than by Tag, and they get their own
            ' spacer styles in both states.
            Dim IsSpacer As Boolean = ddp.Name.Contains("ddPanelSp___Spacer")
            If switch = True Then
                If Vertical = True Then
                    ddp.Width = 90
                    ddp.Height = 22
                Else
                    ddp.Width = 20
                    ddp.Height = dblCollapsedColumnPanelHeight
                End If
                If IsSpacer = True Then
                    If Vertical = True Then
                        ddp.Style = Resources("DragDockPanelStyleColumnsCollapsedRowsSpacer")
                    Else
                        ddp.Style = Resources("DragDockPanelStyleColumnsCollapsedSpacer")
                    End If
                Else
                    ' A panel whose Tag matches none of these cases keeps its current Style; only
                    ' its size and margin change.
                    Select Case CStr(ddp.Tag)
                        Case "DataColumn", "LeftColumn"
                            ddp.Style = Resources("DragDockPanelStyleColumnsCollapsed")
                        Case "CalcColumn"
                            ddp.Style = Resources("DragDockPanelStyleColumnsCollapsedCustom")
                        Case "RowGroup"
                            ddp.Style = Resources("DragDockPanelStyleColumnsCollapsedRows")
                        Case "RowGroupCustom"
                            ddp.Style = Resources("DragDockPanelStyleColumnsCollapsedCustomRows")
                    End Select
                End If
                ddp.Margin = thkCollapsedPanelMargin
            Else
                ' Expanding first resets every panel to the column height, and row-group panels
                ' then override it back to 22 below.
                ddp.Height = dblColumnPanelHeight
                Select Case CStr(ddp.Tag)
                    Case "DataColumn", "CalcColumn"
                        ddp.Width = 20
                    Case "LeftColumn"
                        ddp.Width = 20

                    Case "RowGroup", "RowGroupCustom"
                        ddp.Width = 90
                        ddp.Height = 22
                End Select
                If IsSpacer = True Then
                    ddp.Style = Resources("DragDockPanelStyleSpacerTile")
                Else
                    Select Case CStr(ddp.Tag)
                        Case "DataColumn", "RowGroup", "LeftColumn"
                            ddp.Style = Resources("DragDockPanelStyleColumns")
                        Case "CalcColumn", "RowGroupCustom"
                            ddp.Style = Resources("DragDockPanelStyleCalcColumns")
                    End Select
                End If
                ' Only row-group and data/calc column panels get a margin here. LeftColumn panels
                ' and any other Tag keep the margin they had, which after a collapse is
                ' thkCollapsedPanelMargin.
                Select Case CStr(ddp.Tag)
                    Case "RowGroup", "RowGroupCustom"
                        ddp.Margin = thkRowPanelMargin
                    Case "DataColumn", "CalcColumn"
                        ddp.Margin = thkColumnPanelMargin
                End Select
            End If
        Next
        If Vertical Then
            If switch Then
                Host.Height = Host.Height / 2.4
            Else
                Host.Height = Host.Height * 2.4
            End If
        Else
            If switch Then
                Host.Width = Host.Width / 2.8
            Else
                Host.Width = Host.Width * 2.8
            End If
        End If
        ' Forces an immediate measure and arrange so the new sizes are in effect before the caller
        ' continues.
        Host.UpdateLayout()
    End Sub

    Private Sub btnToggleCollapsedAll_Click(sender As Object, e As RoutedEventArgs) Handles btnToggleCollapsedAll.Click

    End Sub
    ''' <summary>
    ''' Rebuilds the group marker list from the data source's column names. A name ending in "12"
    ''' contributes itself minus those two characters ("Sales12" gives "Sales"), and a name
    ''' containing "_12_" contributes itself with every "_12_" removed ("Q_12_Rev" gives "QRev").
    ''' Duplicates are kept. ApplyGroupingColour reads both lists, so this must run first.
    ''' </summary>
    Private Sub LoadGroupMarkers()
        gLstGroupMarkers = New List(Of String)
        gLstGroupMarkersIndex = New List(Of Integer)
        For Each col In DataSource.DataColumns
            Dim strTemp As String = col.Name
            ' Names shorter than two characters cannot end in "12".
            If strTemp.EndsWith("12", System.StringComparison.Ordinal) Then
                Dim strGroupMarker As String = strTemp.Substring(0, strTemp.Length - 2)
                gLstGroupMarkers.Add(strGroupMarker)
            ElseIf strTemp.Contains("_12_") Then
                Dim strGroupMarker As String = strTemp.Replace("_12_", "")
                gLstGroupMarkers.Add(strGroupMarker)
            End If
        Next
        ' The index list holds only 0..Count-1, so each marker's index equals its position; three
        ' markers give 0, 1, 2.
        For iGM As Integer = 0 To gLstGroupMarkers.Count - 1
            gLstGroupMarkersIndex.Add(iGM)
        Next
    End Sub
    ''' <summary>
    ''' Picks the collapsed column style for a tile from its text. The first marker whose removal,
    ''' together with all underscores, leaves a numeric string decides the colour through that
    ''' marker's index. With markers "Sales" and "Cost", the text "Cost_4" leaves "4" for index 1,
    ''' so the style becomes DragDockPanelStyleColumnsCollapsedYellow. With no match, or an index of
    ''' 6 or more, the suffix stays empty and the plain DragDockPanelStyleColumnsCollapsed is used.
    ''' </summary>
    Private Sub ApplyGroupingColour(ByVal TBContent As String, ByRef DDPanel As DragDockPanel)
        Dim StyleName As String = "DragDockPanelStyleColumnsCollapsed"
        Dim Suffix As String = ""
        For iGM As Integer = 0 To gLstGroupMarkers.Count - 1
            Dim strGroup As String = gLstGroupMarkers(iGM)
            If IsNumeric(TBContent.Replace(strGroup, "").Replace("_", "")) = True Then
                Select Case gLstGroupMarkersIndex(iGM)
                    Case 0 : Suffix = "Green"
                    Case 1 : Suffix = "Yellow"
                    Case 2 : Suffix = "Red"
                    Case 3 : Suffix = "Purple"
                    Case 4 : Suffix = "Turq"
                    Case 5 : Suffix = "Orange"
                    Case 6 : Suffix = ""
                End Select
                If Suffix = "" Then
                    Exit For
                End If
                Exit For
            End If
        Next
        DDPanel.Style = Resources(StyleName & Suffix)
    End Sub
#End Region

    Private Sub btnClearAllMeasureColumns_Click(sender As Object, e As RoutedEventArgs) Handles btnClearAllMeasureColumns.Click
        ' ClearChildren empties the measure column host. Afterwards the cursor is set to the
        ' arrow, not restored to whatever cursor was showing before.
        Me.Cursor = Cursors.Wait
        ddcHost.ClearChildren()
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub btnClearAllRowsColumns_Click(sender As Object, e As RoutedEventArgs) Handles btnClearAllRowsColumns.Click
        Me.Cursor = Cursors.Wait
        ddcvHostRows.ClearChildren()
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Shows the field selection overlay for a target. PSetter (a PropertySetter or TextBlock whose
    ''' Tag names the property to set) is parked in rectBlocker.Tag for ToggleButtonSelect_Click.
    ''' SetButton goes into canvasTopButtons.Tag so that a cancelled close can restore its caption.
    ''' Rows picks tab 2 and the row item list; otherwise tab 1 and the data item list are used. The
    ''' top buttons, the row-clear button and the spacer button stay disabled until
    ''' CloseSelectionPanel re-enables them.
    ''' </summary>
    Private Sub OpenSelectionPanel(Rows As Boolean, ByRef PSetter As Object, Optional ByRef SetButton As Button = Nothing)
        Dim ropacityAnimation As Media.Animation.DoubleAnimation
        gridSelect.IsHitTestVisible = True
        rectBlocker.Tag = PSetter
        ' An "X" here marks the overlay as open; the CloseBorder methods test it so they can close
        ' the overlay along with their border.
        borderHeading.Tag = "X"
        btnClearAllRowsColumns.IsHitTestVisible = False
        btnAddSpacerRows.IsHitTestVisible = False
        canvasTopButtons.Tag = SetButton
        canvasTopButtons.IsEnabled = False
        If Rows = True Then
            tcRowColumns.SelectedIndex = 2
        Else
            tcRowColumns.SelectedIndex = 1
        End If

        ' The fade to full opacity takes 300 ms. The Rows flag is stored in gridSelect.Tag so the
        ' completion handler knows which list to reveal.
        ropacityAnimation = New Media.Animation.DoubleAnimation(1, TimeSpan.FromMilliseconds(300))
        AddHandler ropacityAnimation.Completed, AddressOf daOpacity_Completed
        gridSelect.Tag = Rows
        gridSelect.BeginAnimation(UIElement.OpacityProperty, ropacityAnimation)
    End Sub
    ''' <summary>
    ''' Runs when the opening fade finishes: it reveals the list chosen by the Rows flag, scrolls it
    ''' to the top, then clears the flag. A Tag of Nothing converts to False, which selects the data
    ''' item list.
    ''' </summary>
    Private Sub daOpacity_Completed(sender As Object, e As EventArgs)
        If CBool(gridSelect.Tag) = True Then
            lstRowDataItemsSelect.Visibility = Visibility.Visible
            Dim sv As ScrollViewer = GetScrollViewer(lstRowDataItemsSelect)
            sv.ScrollToTop()
        Else
            lstDataItemsSelect.Visibility = Visibility.Visible
            Dim sv As ScrollViewer = GetScrollViewer(lstDataItemsSelect)
            sv.ScrollToTop()
        End If
        gridSelect.Tag = Nothing
    End Sub
    ''' <summary>
    ''' Hides the overlay, re-enables the controls that OpenSelectionPanel disabled, and returns a
    ''' two-element array. Element 0 is the checked button's ContentTwo value and element 1 is its
    ''' Content; both are empty when nothing is checked or when Cancel is True. If several buttons
    ''' are checked, the last one in list order wins. Every toggle button found is unchecked, so the
    ''' next opening starts with no selection.
    ''' </summary>
    Private Function CloseSelectionPanel(Optional Rows As Boolean = False, Optional Cancel As Boolean = False) As String()
        Dim rOpacityAnimation As Media.Animation.DoubleAnimation
        Dim strProperty(1) As String
        strProperty(0) = "" : strProperty(1) = ""
        gridSelect.IsHitTestVisible = False
        borderHeading.Tag = ""
        btnClearAllRowsColumns.IsHitTestVisible = True
        btnAddSpacerRows.IsHitTestVisible = True
        canvasTopButtons.IsEnabled = True
        ' On cancel, the calling button goes back to its Select caption and its Tag is cleared, so
        ' its next click opens the overlay again instead of clearing.
        If Cancel = True Then
            If Not canvasTopButtons.Tag Is Nothing Then
                DirectCast(canvasTopButtons.Tag, Button).Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
                DirectCast(canvasTopButtons.Tag, Button).Tag = Nothing
            End If
        Else
            If Rows = True Then
                lstRowDataItemsSelect.Visibility = Visibility.Hidden
                For Each item In lstRowDataItemsSelect.Items
                    Dim tbSelected As ToggleButton = GetToggleButton(item, lstRowDataItemsSelect)
                    If IsNothing(tbSelected) = False Then
                        If tbSelected.IsChecked = True Then
                            strProperty(0) = tbSelected.GetValue(ToggleButtonExtra.ContentTwoProperty)
                            strProperty(1) = tbSelected.Content
                        End If
                        tbSelected.IsChecked = False
                    End If
                Next
            Else
                lstDataItemsSelect.Visibility = Visibility.Hidden
                For Each item In lstDataItemsSelect.Items
                    Dim tbSelected As ToggleButton = GetToggleButton(item, lstDataItemsSelect)
                    If IsNothing(tbSelected) = False Then
                        If tbSelected.IsChecked = True Then
                            strProperty(0) = tbSelected.GetValue(ToggleButtonExtra.ContentTwoProperty)
                            strProperty(1) = tbSelected.Content
                        End If
                        tbSelected.IsChecked = False
                    End If
                Next
            End If
        End If
        ' The 200 ms fade out starts only after the selection has been read, and the returned
        ' array does not wait for the fade to finish.
        rOpacityAnimation = New Media.Animation.DoubleAnimation(0, TimeSpan.FromMilliseconds(200))
        AddHandler rOpacityAnimation.Completed, AddressOf daOpacityClose_Completed
        gridSelect.Tag = Rows
        gridSelect.BeginAnimation(UIElement.OpacityProperty, rOpacityAnimation)
        Return strProperty
    End Function
    ''' <summary>
    ''' After the fade out, hides the list named by the flag left in gridSelect.Tag, then clears the
    ''' flag.
    ''' </summary>
    Private Sub daOpacityClose_Completed(sender As Object, e As EventArgs)
        If CBool(gridSelect.Tag) = True Then
            lstRowDataItemsSelect.Visibility = Visibility.Hidden
        Else
            lstDataItemsSelect.Visibility = Visibility.Hidden
        End If
        gridSelect.Tag = Nothing
    End Sub
    ''' <summary>
    ''' Shortens names longer than 20 characters to their first 18 characters followed by "...",
    ''' giving 21 characters in all. A 25-character name becomes 18 characters plus the ellipsis,
    ''' while a name of exactly 20 characters is returned unchanged.
    ''' </summary>
    Private Function TrimLongGroupingName(Name As String) As String
        Dim intMAXLENGTH As Integer = 20
        Dim strReturn As String = ""
        If Len(Name) > intMAXLENGTH Then
            strReturn = Left(Name, intMAXLENGTH - 2) & "..."
        Else
            strReturn = Name
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' Handles a pick in the column item list. It closes the overlay, then writes the display text
    ''' to the target saved in rectBlocker.Tag: either through a PropertySetter, or into a TextBlock
    ''' with the trimmed text as content and the full text as tooltip. rectBlocker.Tag must hold one
    ''' of these two types, because anything else fails the TextBlock cast. objSetter is typed
    ''' Object, so its members are bound at run time.
    ''' </summary>
    Private Sub ToggleButtonSelect_Click(sender As Object, e As RoutedEventArgs)
        Dim StrProperty As String = ""
        Dim StrPropertyDisplay As String = ""

        Dim strSelectPanelContent() As String = CloseSelectionPanel(False)
        StrProperty = strSelectPanelContent(0) : StrPropertyDisplay = strSelectPanelContent(1)

        Dim objSetter As Object
        Dim blnSettedProperty As Boolean = False
        If TypeOf (rectBlocker.Tag) Is PropertySetter Then
            objSetter = CType(rectBlocker.Tag, PropertySetter)
            objSetter.SetTextboxValue(StrPropertyDisplay)
        Else
            objSetter = CType(rectBlocker.Tag, TextBlock)
            objSetter.Text = TrimLongGroupingName(StrPropertyDisplay)
            objSetter.Tooltip = StrPropertyDisplay
        End If
        blnSettedProperty = True
        ' The target's Tag names which report property receives the field. Filter stores only the
        ' field and no display text, and a Tag outside these cases leaves every property
        ' unchanged.
        Select Case CStr(objSetter.Tag)
            Case "PageField" : PageField = StrProperty : PageFieldDisplay = StrPropertyDisplay
            Case "Filter" : Filter = StrProperty
            Case "Segments" : SegmentField = StrProperty : SegmentFieldDisplay = StrPropertyDisplay
            Case "RowGrouping1"
                RowGroupingField1 = StrProperty : RowGroupingField1Display = StrPropertyDisplay
                ' Choosing the first row grouping also reloads the data source's group set for
                ' that field, switches to the row tab and re-enables the row grouping 1 button.
                DataSource.ReloadGroupSet(RowGroupingField1, RowGroupingField1Display)
                tcRowColumns.SelectedIndex = 2
                tbSetFirst.Visibility = Visibility.Collapsed
                ToggleButtonsEnabled(btnRowGrouping1, True)
            Case "RowGrouping2" : RowGroupingField2 = StrProperty : RowGroupingField2Display = StrPropertyDisplay
            Case "RowGrouping3" : RowGroupingField3 = StrProperty : RowGroupingField3Display = StrPropertyDisplay
        End Select
        ' Only a PropertySetter target is told to close; a TextBlock target has nothing to close.
        If blnSettedProperty = True And TypeOf (rectBlocker.Tag) Is PropertySetter Then objSetter.CloseMe()
    End Sub
    Private Sub RowToggleButtonSelect_Click(sender As Object, e As RoutedEventArgs)


    End Sub

    ''' <summary>
    ''' Acts as a Select/Clear toggle keyed on the button's Tag. Nothing opens the overlay for the
    ''' page field description and switches the caption to Clear straight away; any other value
    ''' resets the page field and its display text to none. A cancelled overlay returns the button
    ''' to the Select state through canvasTopButtons.Tag.
    ''' </summary>
    Private Sub btnSelectPageField_Click(sender As Object, e As RoutedEventArgs) Handles btnSelectPageField.Click
        If btnSelectPageField.Tag = Nothing Then
            Me.tbPageFieldDesc.Tag = "PageField"
            OpenSelectionPanel(False, Me.tbPageFieldDesc, Me.btnSelectPageField)
            Me.btnSelectPageField.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
            btnSelectPageField.Tag = "X"
        Else
            tbPageFieldDesc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
            PageField = ""
            PageFieldDisplay = ""
            btnSelectPageField.Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
            btnSelectPageField.Tag = Nothing
        End If
    End Sub
    Private Sub btnTemp_Click(sender As Object, e As RoutedEventArgs)
        OpenBorderPageField()
    End Sub
    ''' <summary>
    ''' btnTestPageField.Tag is "X" while the page field border is open and empty once it is closed;
    ''' btnTestPageField_Click reads it to decide which way to go.
    ''' </summary>
    Private Sub OpenBorderPageField()
        btnTestPageField.Tag = "X"
        ToggleButtonsEnabled(btnTestPageField, False)
        AnimateBorderPageField(True)
    End Sub
    ''' <summary>
    ''' Closes the selection overlay first if it is open, because the overlay may be targeting the
    ''' PropertySetter inside this border.
    ''' </summary>
    Private Sub CloseBorderPageField()
        If borderHeading.Tag <> "" Then
            CloseSelectionPanel(False)
        End If
        AnimateBorderPageField(False)
        ToggleButtonsEnabled(btnTestPageField, True)
        btnTestPageField.Tag = ""
    End Sub
    ''' <summary>
    ''' Opening builds a fresh PropertySetter into borderPageField and grows the border's height to
    ''' the control's Height over 0.3 s; closing shrinks it to 0. borderPageField.Tag is "X" while
    ''' open and Nothing while closing, which tells BorderPageFieldAnimated whether to drop the
    ''' child.
    ''' </summary>
    Private Sub AnimateBorderPageField(Open As Boolean)
        Dim sngADSeconds As Double = 0.3
        Dim dAnimation As Media.Animation.DoubleAnimation = Nothing
        Dim ctlPageFieldCTL As PropertySetter
        If Open = True Then
            ctlPageFieldCTL = CreatePageFieldControl()
            dAnimation = New Media.Animation.DoubleAnimation(ctlPageFieldCTL.Height, TimeSpan.FromSeconds(sngADSeconds))
            borderPageField.Tag = "X"
        Else
            dAnimation = New Media.Animation.DoubleAnimation(0, TimeSpan.FromSeconds(sngADSeconds))
            borderPageField.Tag = Nothing
        End If
        AddHandler dAnimation.Completed, AddressOf BorderPageFieldAnimated
        borderPageField.BeginAnimation(FrameworkElement.HeightProperty, dAnimation)
    End Sub
    ''' <summary>
    ''' The child is removed only after a closing animation, so it stays visible while shrinking;
    ''' after an opening animation the Tag is "X" and nothing happens.
    ''' </summary>
    Private Sub BorderPageFieldAnimated(sender As Object, e As EventArgs)
        If IsNothing(borderPageField.Tag) Then
            borderPageField.Child = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The control is initialised with the localized title and the current PageField. Its Tag
    ''' "PageField" routes a later selection to PageField in ToggleButtonSelect_Click. A new
    ''' instance with new handlers is made each time the border opens.
    ''' </summary>
    Private Function CreatePageFieldControl() As PropertySetter
        Dim PFControl As New PropertySetter
        PFControl.InitPropertySetter(GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_PAGEFIELD", "Report Filter"), Me.PageField, False, Nothing)
        PFControl.Tag = "PageField"
        AddHandler PFControl.CloseClick, AddressOf PageFieldCloseClick
        AddHandler PFControl.SetClick, AddressOf PageFieldSetClick
        AddHandler PFControl.ClearClick, AddressOf PageFieldClearClick
        borderPageField.Child = PFControl
        borderPageField.RenderTransform = New ScaleTransform(1, 1)
        Return PFControl
    End Function
    Private Sub PageFieldCloseClick()
        CloseBorderPageField()
    End Sub
    ''' <summary>
    ''' Opens the overlay with the PropertySetter itself as target and no calling button.
    ''' canvasTopButtons.Tag is therefore Nothing, so a cancel has no caption to reset.
    ''' </summary>
    Private Sub PageFieldSetClick(sender As Object)
        OpenSelectionPanel(False, sender)
    End Sub
    ''' <summary>
    ''' Clears only PageField; PageFieldDisplay keeps its previous value.
    ''' </summary>
    Private Sub PageFieldClearClick(sender As PropertySetter)
        sender.SetTextboxValue("")
        PageField = ""
    End Sub
    Private Sub btnTestPageField_Click(sender As Object, e As RoutedEventArgs)
        If btnTestPageField.Tag = "" Then OpenBorderPageField() Else CloseBorderPageField()
    End Sub

    ''' <summary>
    ''' Works as the same Select/Clear toggle as the page field button, but for the segment field.
    ''' The target's Tag "Segments" makes ToggleButtonSelect_Click write SegmentField and
    ''' SegmentFieldDisplay.
    ''' </summary>
    Private Sub btnSelectColumnGroup_Click(sender As Object, e As RoutedEventArgs) Handles btnSelectColumnGroup.Click

        If btnSelectColumnGroup.Tag = Nothing Then
            Me.tbGroupColumnsDesc.Tag = "Segments"
            OpenSelectionPanel(False, Me.tbGroupColumnsDesc, Me.btnSelectColumnGroup)
            Me.btnSelectColumnGroup.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
            btnSelectColumnGroup.Tag = "X"
        Else
            tbGroupColumnsDesc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
            SegmentField = ""
            SegmentFieldDisplay = ""
            btnSelectColumnGroup.Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
            btnSelectColumnGroup.Tag = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Mirrors the page field border for segments, with btnTestSegments.Tag as the open flag and
    ''' borderSegments as the host.
    ''' </summary>
    Private Sub OpenBorderSegments()
        btnTestSegments.Tag = "X"
        ToggleButtonsEnabled(btnTestSegments, False)
        AnimateBorderSegments(True)
    End Sub
    Private Sub CloseBorderSegments()
        If borderHeading.Tag <> "" Then
            CloseSelectionPanel(False)
        End If
        AnimateBorderSegments(False)
        ToggleButtonsEnabled(btnTestSegments, True)
        btnTestSegments.Tag = ""
    End Sub
    Private Sub AnimateBorderSegments(Open As Boolean)
        Dim sngADSeconds As Double = 0.3
        Dim dAnimation As Media.Animation.DoubleAnimation = Nothing
        Dim ctlSegmentsCTL As PropertySetter
        If Open = True Then
            ctlSegmentsCTL = CreateSegmentsControl()
            dAnimation = New Media.Animation.DoubleAnimation(ctlSegmentsCTL.Height, TimeSpan.FromSeconds(sngADSeconds))
            borderSegments.Tag = "X"
        Else
            dAnimation = New Media.Animation.DoubleAnimation(0, TimeSpan.FromSeconds(sngADSeconds))
            borderSegments.Tag = Nothing
        End If
        AddHandler dAnimation.Completed, AddressOf BorderSegmentsAnimated
        borderSegments.BeginAnimation(FrameworkElement.HeightProperty, dAnimation)
    End Sub
    Private Sub BorderSegmentsAnimated(sender As Object, e As EventArgs)
        If IsNothing(borderSegments.Tag) Then
            borderSegments.Child = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Built like the page field control, but seeded with SegmentField and tagged "Segments" so a
    ''' selection lands in the segment properties.
    ''' </summary>
    Private Function CreateSegmentsControl() As PropertySetter
        Dim SegmentsControl As New PropertySetter
        SegmentsControl.InitPropertySetter(GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_GROUPBY", "Group By"), Me.SegmentField, False, Nothing)
        SegmentsControl.Tag = "Segments"
        AddHandler SegmentsControl.CloseClick, AddressOf SegmentsCloseClick
        AddHandler SegmentsControl.SetClick, AddressOf SegmentsSetClick
        AddHandler SegmentsControl.ClearClick, AddressOf SegmentsClearClick
        borderSegments.Child = SegmentsControl
        borderSegments.RenderTransform = New ScaleTransform(1, 1)
        Return SegmentsControl
    End Function
    Private Sub SegmentsCloseClick()
        CloseBorderSegments()
    End Sub
    Private Sub SegmentsSetClick(sender As Object)
        OpenSelectionPanel(False, sender)
    End Sub
    ''' <summary>
    ''' Clears only SegmentField; SegmentFieldDisplay is left as it was.
    ''' </summary>
    Private Sub SegmentsClearClick(sender As PropertySetter)
        sender.SetTextboxValue("")
        SegmentField = ""
    End Sub
    Private Sub btnTestSegments_Click(sender As Object, e As RoutedEventArgs)
        If btnTestSegments.Tag = "" Then OpenBorderSegments() Else CloseBorderSegments()
    End Sub

    ''' <summary>
    ''' The Tag is set before either path, so the eventual selection is routed to the first row
    ''' grouping. The overlay opens straight away only when no first row grouping is set or the row
    ''' host is empty. Otherwise the change goes through AskQuestion with the "RowGrouping1Set" key
    ''' and the description block as target.
    ''' </summary>
    Private Sub btnSelectR1_Click(sender As Object, e As RoutedEventArgs) Handles btnSelectR1.Click
        tbRowGroup1Desc.Tag = "RowGrouping1"
        If String.IsNullOrEmpty(RowGroupingField1) = True Or Me.ddcvHostRows.Children.Count = 0 Then
            OpenSelectionPanel(False, tbRowGroup1Desc, btnSelectR1)
        Else
            AskQuestion(GetResValue("SURE_CLEAR_SELECTED_ROWS_WIZARDREPORTLAYOUT_BTNTESTPAGEFIELD_CLICK", "Are you sure?" & vbCrLf & "This will clear all selected Row items."), "RowGrouping1Set", tbRowGroup1Desc)
        End If
    End Sub
    Private Sub OpenBorderRowGrouping1()
        btnRowGrouping1.Tag = "X"
        ToggleButtonsEnabled(btnRowGrouping1, False)
        AnimateBorderRowGrouping1(True)
    End Sub
    ''' <summary>
    ''' Besides the shared close steps, this method unchecks btnRowGrouping1 so the toggle shows the
    ''' border as closed.
    ''' </summary>
    Private Sub CloseBorderRowGrouping1()
        If borderHeading.Tag <> "" Then
            CloseSelectionPanel(False)
        End If
        AnimateBorderRowGrouping1(False)
        ToggleButtonsEnabled(btnRowGrouping1, True)
        btnRowGrouping1.Tag = ""
        btnRowGrouping1.IsChecked = False
    End Sub
End Class
