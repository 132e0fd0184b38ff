' Builds and edits the report layout in the wizard: toggle buttons for data columns, left columns,
' calculated columns and row groups add or remove labelled drag panels on three hosts (ddcHost for
' columns, ddcHostLeft for left columns, ddcvHostRows for rows), and spacer tiles can be added or
' removed as well. The constructor wires the panel-removal handlers and sets rootParent, and both
' must be in place before any panel is added, because the add routines read brushes and
' foregrounds from rootParent.Resources. Each added panel's name is written back into its button's
' Tag, so a later uncheck can remove that panel by name. The layout is saved through DoSaveLayout
' before a run is requested, and the cReportLayout bound to borderData is the data source read by
' IsLeftColumn.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports Blacklight.Wpf.Controls
Imports MeldeRen.Evdavia.Engines

Partial Public Class WizardReportLayout
    Inherits UserControl
    Implements iMenuChild


    Private gIntLoadCompleteCount As Integer = 0
    ''' <summary>
    ''' Passed to every AddDragPanel call, so the canvases can tell panels restored while a layout
    ''' is loading from panels the user adds.
    ''' </summary>
    Private gBlnLoadingLayout As Boolean = False
    ''' <summary>
    ''' Shared so that all spacer names come from one generator; creating a new Random for each call
    ''' could repeat the same clock-based seed and give equal numbers.
    ''' </summary>
    Private Shared gRndSpacer As New Random

    Private thkColumnPanelMargin As New Thickness(2)
    Private thkRowPanelMargin As New Thickness(2)
    Private thkCollapsedPanelMargin As New Thickness(2)

    ''' <summary>
    ''' Backing stores for the public properties below; each setter writes its field directly, with
    ''' no validation and no change notification.
    ''' </summary>
    Private gStrPageField As String = ""
    Private gStrFilter As String = ""
    Private gStrSegmentField As String = ""
    Private gStrRowGroupingField1 As String = ""
    Private gStrRowGroupingField2 As String = ""
    Private gStrRowGroupingField3 As String = ""
    Private gStrPageFieldDisplay As String = ""
    Private gStrSegmentFieldDisplay As String = ""
    Private gStrRowGroupingField1Display As String = ""
    Private gStrRowGroupingField2Display As String = ""
    Private gStrRowGroupingField3Display As String = ""
    Private gStrReportingTreeField As String = ""

    Private gStrCurrentArea As String = "Columns"

    ''' <summary>
    ''' Reads borderData's DataContext and casts it. The result is Nothing when no context is set,
    ''' and CType throws InvalidCastException if the context is not a cReportLayout.
    ''' </summary>
    Public ReadOnly Property DataSource As cReportLayout
        Get
            Return CType(borderData.GetValue(FrameworkElement.DataContextProperty), cReportLayout)
        End Get
    End Property

    Public Property PageField As String
        Get
            Return gStrPageField
        End Get
        Set(value As String)
            gStrPageField = value
        End Set
    End Property

    Public Property Filter As String
        Get
            Return gStrFilter
        End Get
        Set(value As String)
            gStrFilter = value
        End Set
    End Property

    Public Property SegmentField As String
        Get
            Return gStrSegmentField
        End Get
        Set(value As String)
            gStrSegmentField = value
        End Set
    End Property

    Public Property RowGroupingField1 As String
        Get
            Return gStrRowGroupingField1
        End Get
        Set(value As String)
            gStrRowGroupingField1 = value
        End Set
    End Property

    Public Property RowGroupingField2 As String
        Get
            Return gStrRowGroupingField2
        End Get
        Set(value As String)
            gStrRowGroupingField2 = value
        End Set
    End Property

    Public Property RowGroupingField3 As String
        Get
            Return gStrRowGroupingField3
        End Get
        Set(value As String)
            gStrRowGroupingField3 = value
        End Set
    End Property

    Public Property PageFieldDisplay As String
        Get
            Return gStrPageFieldDisplay
        End Get
        Set(value As String)
            gStrPageFieldDisplay = value
        End Set
    End Property

    Public Property SegmentFieldDisplay As String
        Get
            Return gStrSegmentFieldDisplay
        End Get
        Set(value As String)
            gStrSegmentFieldDisplay = value
        End Set
    End Property

    Public Property RowGroupingField1Display As String
        Get
            Return gStrRowGroupingField1Display
        End Get
        Set(value As String)
            gStrRowGroupingField1Display = value
        End Set
    End Property

    Public Property RowGroupingField2Display As String
        Get
            Return gStrRowGroupingField2Display
        End Get
        Set(value As String)
            gStrRowGroupingField2Display = value
        End Set
    End Property

    Public Property RowGroupingField3Display As String
        Get
            Return gStrRowGroupingField3Display
        End Get
        Set(value As String)
            gStrRowGroupingField3Display = value
        End Set
    End Property

    Public Property ReportingTreeField As String
        Get
            Return gStrReportingTreeField
        End Get
        Set(value As String)
            gStrReportingTreeField = value
        End Set
    End Property

    ''' <summary>
    ''' Closing the layout asks the host to go back to the report-loading screen rather than the
    ''' main menu.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click

        RaiseEvent ButtonClicked("LoadReport", "")

    End Sub

    Private Sub btnMainMenu_Click(sender As Object, e As RoutedEventArgs) Handles btnMainMenu.Click

        RaiseEvent ButtonClicked("MainMenu", "")

    End Sub

    Private Sub btnRunReport_Click(sender As Object, e As RoutedEventArgs) Handles btnRunReport.Click

        ' A run is requested only when the save succeeds. The report definition filename is sent
        ' with the request so the host knows which saved definition to execute.
        If DoSaveLayout(True) Then
            RaiseEvent ButtonClicked("RunReport", Me.DataSource.GetReportDefinitionFilename)
        End If

    End Sub

    Public Sub New(ByRef myParent As WizardHome, Args As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Handlers are attached before anything else so removals on all three hosts are observed
        ' from the start; the left-column host gets no RemoveAllPanels handler.
        AddHandler ddcHost.PanelRemoved, AddressOf ddcHost_PanelRemoved
        AddHandler ddcHost.RemoveAllPanels, AddressOf ddcHost_RemoveAllPanels

        AddHandler ddcHostLeft.PanelRemoved, AddressOf ddcHostLeft_PanelRemoved

        AddHandler ddcvHostRows.PanelRemoved, AddressOf ddcvHostRows_PanelRemoved
        AddHandler ddcvHostRows.RemoveAllPanels, AddressOf ddcvHostRows_RemoveAllPanels

        ' Must be assigned before any panel is added, because AddPanel, AddPanelNew and the spacer
        ' routines take their brushes from rootParent.Resources.
        rootParent = myParent
        btnToggleTotals.IsEnabled = False

        ' Collapsed by default and shown only when reporting trees are available, so the selector
        ' never appears when that feature is off.
        ReportTreeSelector.Visibility = Visibility.Collapsed

        If Globals.ThisAddIn.ReportingTreesAvailable Then
            ReportTreeSelector.Visibility = Visibility.Visible
        End If

        If Globals.ThisAddIn.ThemeLoaded = True Then
            RemoveDefaultThemeFromDictionary(Me.Resources)
            qcMain.RemoveDefaultTheme()
            mcMain.RemoveDefaultTheme()
        End If

        Try
            gBlnNewReport = False

            ' An argument that starts with the three-character marker means a new report. The
            ' marker is stripped and the remainder becomes the filename, so an argument of just
            ' the marker gives an empty filename.
            If Left(Args, 3) = "╚╚╚" Then
                gBlnNewReport = True
                Args = Mid(Args, 4)
            End If

            gStrReportFilename = Args

            If gBlnNewReport Then
                tbSetFirst.Visibility = Visibility.Visible
            End If

        Catch ex As Exception
            ' Any failure while parsing the arguments is reported under the "LayoutNew" context
            ' instead of stopping construction.
            AppErrorHandler(ex.Message, "LayoutNew")
        End Try

    End Sub

    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic

        Return ""

    End Function

    ''' <summary>
    ''' Builds a DragDockPanel for a DragDockPanelHostCustom at a given size and position. The panel
    ''' is named "ddPanel" plus the button content after StripIllegalChars, and the name is stored
    ''' back in the button's Tag so the same button can later remove it.
    ''' </summary>
    Private Sub AddPanel(ByRef Host As DragDockPanelHostCustom,
                         ByVal Tag As String,
                         ByVal Width As Double,
                         ByVal Height As Double,
                         ByVal Left As Double,
                         ByVal Top As Double,
                         ByVal sender As Object)

        Dim btnSender = DirectCast(sender, Primitives.ToggleButton)
        Dim strPanelName = StripIllegalChars(btnSender.Content, False)
        Dim strExtra = ToggleButtonExtra.GetContentTwo(btnSender)

        'Create an instance of the DropShadowEffect class.
        Dim myDropShadowEffect As New DropShadowEffect()

        'Set the color of the shadow.
        myDropShadowEffect.Color = Color.FromArgb(1, 180, 180, 180)

        myDropShadowEffect.Opacity = 0.8

        'Set the depth of the shadow being cast.
        myDropShadowEffect.ShadowDepth = 4


        Dim ddpNew As New Blacklight.Wpf.Controls.DragDockPanel
        ddpNew.Name = "ddPanel" & strPanelName
        ddpNew.ToolTip = AddRemoveMessage(btnSender.ToolTip)
        ddpNew.Header = btnSender.Content
        ddpNew.Content = strExtra
        ddpNew.Width = Width
        ddpNew.Height = Height
        ' Row tags take the row margin and every other tag takes the column margin. A tag outside
        ' the five listed cases keeps the control's default style.
        If Tag = "RowGroup" Or Tag = "RowGroupCustom" Then
            ddpNew.Margin = thkRowPanelMargin
        Else
            ddpNew.Margin = thkColumnPanelMargin
        End If
        Select Case Tag
            Case "DataColumn"
                ddpNew.Style = Me.Resources("ReportLayoutDragDockPanelStandardResource")
            Case "LeftColumn"
                ddpNew.Style = Me.Resources("ReportLayoutDragDockPanelStandardResource")
            Case "CalcColumn"
                ddpNew.Style = Me.Resources("ReportLayoutDragDockPanelCustomResource")
            Case "RowGroup"
                ddpNew.Style = Me.Resources("ReportLayoutDragDockPanelStandardRowsResource")
            Case "RowGroupCustom"
                ddpNew.Style = Me.Resources("ReportLayoutDragDockPanelCustomRowsResource")
        End Select
        ddpNew.Foreground = rootParent.Resources("ReportLayoutSelectionStandardForeground")

        ddpNew.Effect = myDropShadowEffect


        ddpNew.Opacity = 0.92
        ddpNew.Tag = Tag

        AddHandler ddpNew.Click, AddressOf DragPanel_Click
        AddHandler ddpNew.RightClick, AddressOf DragPanel_RightClick


        Host.AddPanel(ddpNew, Left, Top)

        btnSender.Tag = ddpNew.Name

    End Sub


    ''' <summary>
    ''' Adds a panel to either canvas type. The background is the standard brush unless the tag is
    ''' CalcColumn or RowGroupCustom, which use the custom brush. A host of any other type gets no
    ''' panel, yet the button's Tag is still set to the panel name.
    ''' </summary>
    Private Sub AddPanelNew(ByRef Host As UIElement, ByVal Tag As String, ByVal sender As Object)


        Dim btnSender = DirectCast(sender, Primitives.ToggleButton)
        Dim strPanelName = StripIllegalChars(btnSender.Content, False)
        Dim strExtra = ToggleButtonExtra.GetContentTwo(btnSender)

        Dim br As Brush = rootParent.Resources("ReportLayoutSelectionStandardBackground")

        Select Case Tag
            Case "DataColumn"
                br = rootParent.Resources("ReportLayoutSelectionStandardBackground")
            Case "LeftColumn"
                br = rootParent.Resources("ReportLayoutSelectionStandardBackground")
            Case "RowGroup"
                br = rootParent.Resources("ReportLayoutSelectionStandardBackground")
            Case "CalcColumn"
                br = rootParent.Resources("ReportLayoutSelectionCustomBackground")
            Case "RowGroupCustom"
                br = rootParent.Resources("ReportLayoutSelectionCustomBackground")
        End Select

        'The foreground will not vary between standard and custom (unless inhibited fields need special treatment)
        Dim f As Object = rootParent.Resources("ReportLayoutSelectionStandardForeground")

        ' The two canvas types share no common type here, so each needs its own cast before
        ' AddDragPanel can be called.
        If TypeOf Host Is dragPanelCanvas Then
            DirectCast(Host, dragPanelCanvas).AddDragPanel("ddPanel" & strPanelName, btnSender.Content, AddRemoveMessage(btnSender.ToolTip), Tag, br, f, strExtra, gBlnLoadingLayout)
        ElseIf TypeOf Host Is dragPanelCanvasVert Then
            DirectCast(Host, dragPanelCanvasVert).AddDragPanel("ddPanel" & strPanelName, btnSender.Content, AddRemoveMessage(btnSender.ToolTip), Tag, br, f, strExtra, gBlnLoadingLayout)
        End If
        ' Uncheck handlers later pass this name to RemovePanel, so it must match the name given to
        ' the panel above.
        btnSender.Tag = "ddPanel" & strPanelName

    End Sub

    ''' <summary>
    ''' Adds a spacer tile to a DragDockPanelHostCustom. Row tags use the row spacer style and
    ''' margin, and all other tags use the column versions; unlike AddPanel, no button is involved,
    ''' so no Tag is written back.
    ''' </summary>
    Private Sub AddSpacerPanel(ByRef Host As DragDockPanelHostCustom, ByVal Tag As String, ByVal Width As Double, ByVal Height As Double, ByVal Left As Double, ByVal Top As Double, ByVal Text As String)

        'Create an instance of the DropShadowEffect class.
        Dim myDropShadowEffect As New DropShadowEffect()

        'Set the color of the shadow.
        myDropShadowEffect.Color = Color.FromArgb(1, 180, 180, 180)

        myDropShadowEffect.Opacity = 0.8

        'Set the depth of the shadow being cast.
        myDropShadowEffect.ShadowDepth = 4

        Dim r As Random = gRndSpacer
        Dim ddpNew As New Blacklight.Wpf.Controls.DragDockPanel
        ' Random.Next returns a non-negative Int32, so several spacers can live on one host under
        ' different names such as "ddPanelSp___Spacer" followed by digits.
        ddpNew.Name = "ddPanelSp" & "___" & "Spacer" & r.Next().ToString
        ddpNew.ToolTip = AddRemoveMessage(Text)
        ddpNew.Header = Text
        ddpNew.Width = Width
        ddpNew.Height = Height
        If Tag = "RowGroup" Or Tag = "RowGroupCustom" Then
            ddpNew.Margin = thkRowPanelMargin
            ddpNew.Style = Me.Resources("ReportLayoutDragDockPanelRowSpacerResource")
        Else
            ddpNew.Margin = thkColumnPanelMargin
            ddpNew.Style = Me.Resources("ReportLayoutDragDockPanelColumnSpacerResource")
        End If

        ddpNew.Effect = myDropShadowEffect
        ddpNew.Opacity = 0.92
        ddpNew.Tag = Tag

        AddHandler ddpNew.Click, AddressOf DragPanel_Click
        AddHandler ddpNew.RightClick, AddressOf DragPanel_RightClick

        Host.AddPanel(ddpNew, Left, Top)

    End Sub


    ''' <summary>
    ''' Canvas version of AddSpacerPanel. It uses the spacer tile background and an empty second
    ''' content line, and each call draws a fresh random suffix for the name.
    ''' </summary>
    Private Sub AddSpacerPanelNew(ByRef Host As UIElement, ByVal Tag As String, ByVal Text As String)

        Dim r As Random = gRndSpacer
        Dim f As Object = rootParent.Resources("ReportLayoutSelectionStandardForeground")
        If TypeOf Host Is dragPanelCanvas Then
            DirectCast(Host, dragPanelCanvas).AddDragPanel("ddPanelSp" & "___" & "Spacer" &
                r.Next().ToString, Text, AddRemoveMessage(Text), Tag, rootParent.Resources("ReportLayoutSpacerTileBackground"), f, "", gBlnLoadingLayout)
        ElseIf TypeOf Host Is dragPanelCanvasVert Then
            DirectCast(Host, dragPanelCanvasVert).AddDragPanel("ddPanelSp" & "___" & "Spacer" &
                r.Next().ToString, Text, AddRemoveMessage(Text), Tag, rootParent.Resources("ReportLayoutSpacerTileBackground"), f, "", gBlnLoadingLayout)
        End If
    End Sub


    ''' <summary>
    ''' Appends a blank line and the localized removal hint to a tooltip. For "Revenue" with the
    ''' default text this gives "Revenue", an empty line, then "Right Click to Remove".
    ''' </summary>
    Private Function AddRemoveMessage(source As String) As String

        Return source & vbCrLf & vbCrLf & GetResValue("RIGHTCLICK_TO_REMOVE_WIZARDREPORTLAYOUT", "Right Click to Remove")

    End Function

    ''' <summary>
    ''' Restores both size sliders and the tile size resources to the stored default values.
    ''' </summary>
    Private Sub ResetSizeChanges()

        ' Minimum and Maximum are set before Value, because a slider coerces its Value into the
        ' current range; setting Value first could clamp it against the old bounds.
        sliderItemSize.Minimum = dblMinItemWidth
        sliderItemSize.Maximum = dblMaxItemWidth
        sliderItemSizeHeight.Minimum = dblMinItemHeight
        sliderItemSizeHeight.Maximum = dblMaxItemHeight
        sliderItemSize.Value = dblValueItemWidth
        sliderItemSizeHeight.Value = dblValueItemHeight

        ' Column and row tiles share one width and one height, so both resource keys get the same
        ' value.
        Me.Resources("ColumnTBWidth") = dblValueItemWidth
        Me.Resources("RowTBWidth") = dblValueItemWidth

        Me.Resources("ColumnTBHeight") = dblValueItemHeight
        Me.Resources("RowTBHeight") = dblValueItemHeight

    End Sub

    ''' <summary>
    ''' Resizes the host chosen by Tag, then finds the named spacer on that same host and removes
    ''' it.
    ''' </summary>
    Private Sub RemoveSpacer(ByVal Name As String, ByVal Tag As String)

        ResizePanel(Tag)

        GetDDPHost(Tag).RemovePanel(GetPanel(GetDDPHost(Tag), Name))

    End Sub


    ''' <summary>
    ''' The clicked button has already changed its IsChecked state, so checked means add a
    ''' DataColumn panel and unchecked means remove the panel named in the button's Tag.
    ''' </summary>
    Private Sub ToggleButton_Click(sender As Object, e As RoutedEventArgs)

        ' The button is not a total/subtotal toggle

        'resets all toggles and leaves only the clicked one set, whatever the state
        'basically, like radio buttons, only one can be on at a time
        'and if you click the radio button again, you can't turn it off

        ResetToggles()

        Dim btnSender = DirectCast(sender, Primitives.ToggleButton)

        If btnSender.IsChecked Then
            AddPanelNew(ddcHost, "DataColumn", sender)
        Else
            ddcHost.RemovePanel(btnSender.Tag)
        End If

    End Sub

    ''' <summary>
    ''' Same add-or-remove pattern as ToggleButton_Click, but it targets the left-column host with
    ''' the LeftColumn tag.
    ''' </summary>
    Private Sub ToggleButtonTC_Click(sender As Object, e As RoutedEventArgs)
        ' The button is not a total/subtotal toggle

        'resets all toggles and leaves only the clicked one set, whatever the state
        'basically, like radio buttons, only one can be on at a time
        'and if you click the radio button again, you can't turn it off
        ResetToggles()

        Dim btnSender = DirectCast(sender, Primitives.ToggleButton)

        If btnSender.IsChecked Then
            AddPanelNew(ddcHostLeft, "LeftColumn", sender)
        Else
            ddcHostLeft.RemovePanel(btnSender.Tag)
        End If
    End Sub

    ''' <summary>
    ''' Returns True if the name matches a left column either in the saved layout or among the
    ''' panels currently on the left host. Both checks compare names after StripIllegalChars, and
    ''' panel names are compared with the "ddPanel" prefix added.
    ''' </summary>
    Private Function IsLeftColumn(ByVal Name As String) As Boolean

        IsLeftColumn = False
        For Each lc As ReportColumnSimple In Me.DataSource.LeftColumns
            If lc.Name = StripIllegalChars(Name, False) Then
                IsLeftColumn = True
                Exit For
            End If
        Next

        ' The second scan catches left columns added in this session that are not yet in
        ' DataSource.LeftColumns.
        For Each child As dragPanel In ddcHostLeft.Children
            If StripIllegalChars(child.Name, False) = "ddPanel" & StripIllegalChars(Name, False) Then
                IsLeftColumn = True
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Calculated columns go on the same host as data columns but are tagged CalcColumn, which
    ''' gives them the custom background.
    ''' </summary>
    Private Sub CustomToggleButton_Click(sender As Object, e As RoutedEventArgs)


        ' The button is not a total/subtotal toggle

        'resets all toggles and leaves only the clicked one set, whatever the state
        'basically, like radio buttons, only one can be on at a time
        'and if you click the radio button again, you can't turn it off
        ResetToggles()

        Dim btnSender = DirectCast(sender, Primitives.ToggleButton)

        If btnSender.IsChecked Then
            AddPanelNew(ddcHost, "CalcColumn", sender)
        Else
            ddcHost.RemovePanel(btnSender.Tag)
        End If


    End Sub

    ''' <summary>
    ''' Row-grouping buttons put standard-tagged panels on the vertical rows host.
    ''' </summary>
    Private Sub RowToggleButton_Click(sender As Object, e As RoutedEventArgs)

        ' The button is not a total/subtotal toggle

        'resets all toggles and leaves only the clicked one set, whatever the state
        'basically, like radio buttons, only one can be on at a time
        'and if you click the radio button again, you can't turn it off
        ResetToggles()
        Dim btnSender = DirectCast(sender, Primitives.ToggleButton)

        If btnSender.IsChecked Then
            AddPanelNew(ddcvHostRows, "RowGroup", sender)
        Else
            ddcvHostRows.RemovePanel(btnSender.Tag)
        End If

    End Sub

    ''' <summary>
    ''' Custom row groups share the rows host with standard row groups; only the RowGroupCustom tag
    ''' differs, which selects the custom background.
    ''' </summary>
    Private Sub RowCustomToggleButton_Click(sender As Object, e As RoutedEventArgs)


        ' The button is not a total/subtotal toggle

        'resets all toggles and leaves only the clicked one set, whatever the state
        'basically, like radio buttons, only one can be on at a time
        'and if you click the radio button again, you can't turn it off
        ResetToggles()

        Dim btnSender = DirectCast(sender, Primitives.ToggleButton)

        If btnSender.IsChecked Then
            AddPanelNew(ddcvHostRows, "RowGroupCustom", sender)
        Else
            ddcvHostRows.RemovePanel(btnSender.Tag)
        End If


    End Sub

    Private Sub ToggleButtonsEnabled(Optional ByVal sender As Object = Nothing, Optional ByVal Switch As Boolean = False)

    End Sub

End Class
