' Holds the report layout wizard's field-selection state and turns field toggle buttons into drag
' panels on three hosts: ddcHost for data and calculated columns, ddcHostLeft for left columns,
' and ddcvHostRows for row groupings. Each toggle handler calls ResetToggles first, then either
' adds a panel through AddPanelNew or removes one from the matching host. The panel's name is
' "ddPanel" plus the toggle's stripped content, and it is written back into the toggle's Tag.
' Spacer panels get a random numeric suffix from one shared Random. The constructor prepares the
' hosts and theme and detects a new report. ReturnHelpTopic and GetSelectedButton read the current
' tab, editor and button-tag state to answer the host and the editing code.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Effects
Imports MeldeRen.Evdavia.Engines
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Blacklight.Wpf.Controls
Imports System.Text.RegularExpressions

Partial Public Class WizardReportLayoutMetro
    Inherits UserControl
    Implements iMenuChild

    Private gIntLoadCompleteCount As Short = 0
    ''' <summary>
    ''' Forwarded unchanged as an argument to every AddDragPanel call in AddPanelNew and
    ''' AddSpacerPanelNew, so each panel request carries the value this flag has at the moment the
    ''' panel is added.
    ''' </summary>
    Private gBlnLoadingLayout As Boolean = False
    Private gBlnLoadingTabControl As Boolean = False
    ''' <summary>
    ''' Shared so that all instances draw from one generator. Creating several Random objects in
    ''' quick succession can give them the same time-based seed under .NET Framework, which would
    ''' repeat spacer name suffixes.
    ''' </summary>
    Private Shared gRndSpacer As New Random()

    ''' <summary>
    ''' AddPanel and AddSpacerPanel give the row margin to RowGroup and RowGroupCustom tags and the
    ''' column margin to every other tag.
    ''' </summary>
    Private thkColumnPanelMargin As New Thickness(2)
    Private thkRowPanelMargin As New Thickness(2)
    Private thkCollapsedPanelMargin As New Thickness(2)

    ''' <summary>
    ''' These backing fields start as empty strings, so a getter read before any set returns ""
    ''' rather than Nothing.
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
    Private gBlnRemovingFilter As Boolean = False

    Public ReadOnly Property DataSource() As cReportLayoutMetro
        Get
            ' Reads borderData's DataContext and converts it implicitly to cReportLayoutMetro.
            ' IsLeftColumn and the Run Report handler dereference the result, so a DataContext
            ' must be set before either runs.
            Return borderData.GetValue(FrameworkElement.DataContextProperty)
        End Get
    End Property

    Public Property PageField() As String
        Get
            Return gStrPageField
        End Get
        Set(ByVal value As String)
            gStrPageField = value
        End Set
    End Property
    Public Property Filter() As String
        Get
            Return gStrFilter
        End Get
        Set(ByVal value As String)
            gStrFilter = value
        End Set
    End Property
    Public Property SegmentField() As String
        Get
            Return gStrSegmentField
        End Get
        Set(ByVal value As String)
            gStrSegmentField = value
        End Set
    End Property
    Public Property RowGroupingField1() As String
        Get
            Return gStrRowGroupingField1
        End Get
        Set(ByVal value As String)
            gStrRowGroupingField1 = value
        End Set
    End Property
    Public Property RowGroupingField2() As String
        Get
            Return gStrRowGroupingField2
        End Get
        Set(ByVal value As String)
            gStrRowGroupingField2 = value
        End Set
    End Property
    Public Property RowGroupingField3() As String
        Get
            Return gStrRowGroupingField3
        End Get
        Set(ByVal value As String)
            gStrRowGroupingField3 = value
        End Set
    End Property
    Public Property PageFieldDisplay() As String
        Get
            Return gStrPageFieldDisplay
        End Get
        Set(ByVal value As String)
            gStrPageFieldDisplay = value
        End Set
    End Property
    Public Property SegmentFieldDisplay() As String
        Get
            Return gStrSegmentFieldDisplay
        End Get
        Set(ByVal value As String)
            gStrSegmentFieldDisplay = value
        End Set
    End Property
    Public Property RowGroupingField1Display() As String
        Get
            Return gStrRowGroupingField1Display
        End Get
        Set(ByVal value As String)
            gStrRowGroupingField1Display = value
        End Set
    End Property
    Public Property RowGroupingField2Display() As String
        Get
            Return gStrRowGroupingField2Display
        End Get
        Set(ByVal value As String)
            gStrRowGroupingField2Display = value
        End Set
    End Property
    Public Property RowGroupingField3Display() As String
        Get
            Return gStrRowGroupingField3Display
        End Get
        Set(ByVal value As String)
            gStrRowGroupingField3Display = value
        End Set
    End Property
    Public Property ReportingTreeField() As String
        Get
            Return gStrReportingTreeField
        End Get
        Set(ByVal value As String)
            gStrReportingTreeField = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so Nothing stands for "not set", apart from True and False.
    ''' </summary>
    Public Property ShowDetailRows As Boolean?
    Public Property ShowSubtotalsAtBottom As Boolean?

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        RaiseEvent ButtonClicked("LoadReport", "")
    End Sub

    Private Sub btnMainMenu_Click(sender As Object, e As RoutedEventArgs) Handles btnMainMenu.Click
        RaiseEvent ButtonClicked("MainMenu", "")
    End Sub

    Private Sub btnRunReport_Click(sender As Object, e As RoutedEventArgs) Handles btnRunReport.Click
        ' DoSaveLayout(True) is called first, and the report runs only if it returns True. A
        ' failed save raises no event, and the definition filename is read after the save.
        If DoSaveLayout(True) Then
            RaiseEvent ButtonClicked("RunReport", DataSource.GetReportDefinitionFilename())
        End If
    End Sub

    ''' <summary>
    ''' InitializeComponent must run before anything else, because the named hosts, borders and tabs
    ''' used below are created there.
    ''' </summary>
    Public Sub New(ByRef myParent As WizardHomeMetro, ByVal Args As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ddcHost.MetroMode = True
        ddcHostLeft.MetroMode = True
        ddcvHostRows.MetroMode = True

        ' Kept for later use: the AddPanel methods take their foreground and background brushes
        ' from rootParent's resources, not from this control's.
        rootParent = myParent

        Dim RTS As System.Windows.Controls.Border = ReportTreeSelector
        ' The reporting tree selector starts collapsed. Nothing in this constructor makes it
        ' visible again.
        RTS.Visibility = Visibility.Collapsed
        Dim Available As Boolean = Globals.ThisAddIn.ReportingTreesAvailable

        ' With a theme loaded, the default theme entries are removed from this control's own
        ' Resources and from qcMain and mcMain. Without a theme, all three keep their defaults.
        If Globals.ThisAddIn.ThemeLoaded Then
            'Strip Resources for Color Theme
            modCommon.RemoveDefaultThemeFromDictionary(Resources)
            qcMain.RemoveDefaultTheme()
            mcMain.RemoveDefaultTheme()
        End If

        Try

            gBlnNewReport = False
            ' A leading three-character marker flags a new report and is stripped. Mid$(Args, 4)
            ' keeps the text from the fourth character on, so marker + "Sales.xml" becomes
            ' "Sales.xml". Left on a shorter string returns the whole string, so a short Args
            ' simply fails the test.
            If Left(Args, 3) = "╚╚╚" Then
                gBlnNewReport = True
                Args = Mid$(Args, 4)
            End If

            ' Stored for both new and existing reports, after any marker has been removed.
            gStrReportFilename = Args

            If gBlnNewReport Then

                ' A new report shows tbSetFirst and hides the rows tab control.
                tbSetFirst.Visibility = Visibility.Visible
                tcRows.Visibility = Visibility.Collapsed
            End If
        Catch ex As Exception
            ' Any exception is reported under the "LayoutNew" context, and the constructor still
            ' completes, so the control exists even if setup stopped partway.
            modCommon.AppErrorHandler(ex.Message, "LayoutNew")
        End Try

    End Sub

    ''' <summary>
    ''' Picks the help topic key from nested UI state. Any tcLayout tab other than 0 gives ROW_SETS.
    ''' On tab 0, a visible horizontal grouping list takes precedence over tcRowColumns. For
    ''' example, tab 0 with the list hidden, tcRowColumns at 2 and borderGrouping holding a child
    ''' gives COLUMNS_MULTIPLE.
    ''' </summary>
    Public Function ReturnHelpTopic() As String Implements iMenuChild.ReturnHelpTopic
        Dim strHelpTopic As String = ""

        If tcLayout.SelectedIndex = 0 Then
            If lstHorizontalGroupByItemsSelect.Visibility = Visibility.Visible Then
                strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_COLUMNS_GROUPING")
            Else
                Select Case tcRowColumns.SelectedIndex
                    Case 0
                        strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_LAYOUT_OPTIONS")
                    Case 1
                        strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_TEXT_COLUMNS")
                    Case 2
                        ' With no editor open, the topic depends only on the columns sub-tab:
                        ' index 0 means standard, and any other index means calculated.
                        If borderFormulaBuilder.Child Is Nothing And borderGrouping.Child Is Nothing Then
                            If tcColumns.SelectedIndex = 0 Then
                                strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_COLUMNS_STANDARD")
                            Else
                                strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_COLUMNS_CALCULATED")
                            End If
                        Else
                            If Not borderFormulaBuilder.Child Is Nothing Then
                                strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_COLUMNS_CALCULATED_EDITOR")
                            End If

                            ' Checked after the formula builder, so if both borders hold a child,
                            ' the grouping topic overwrites the editor topic.
                            If Not borderGrouping.Child Is Nothing Then
                                strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_COLUMNS_MULTIPLE")
                            End If
                        End If
                    Case 3
                        If borderFormulaBuilder.Child Is Nothing Then
                            ' Only index 1 maps to calculated rows; every other index, including
                            ' -1, falls back to standard rows.
                            If tcRows.SelectedIndex = 1 Then
                                strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_ROWS_CALCULATED")
                            Else
                                strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_ROWS_STANDARD")
                            End If
                        Else
                            strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_ROWS_CALCULATED_EDITOR")
                        End If
                    ' Covers index 0 as well as -1 (nothing selected) and any extra tabs, all
                    ' mapped to layout options.
                    Case Else
                        strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_LAYOUT_OPTIONS")
                End Select
            End If
        Else
            strHelpTopic = modHelpTopics.GetHelpTopicValue("LAYOUT_GENERATOR_EDIT_LAYOUT_ROW_SETS")
        End If

        Return strHelpTopic

    End Function


    ''' <summary>
    ''' Builds a DragDockPanel directly at the given size and position on a DragDockPanelHostCustom.
    ''' The panel's Header is the toggle's raw content and its Content is the second content value.
    ''' The name uses the stripped content, so the name can differ from the header text.
    ''' </summary>
    Private Sub AddPanel(ByRef Host As DragDockPanelHostCustom,
                         ByVal Tag As String,
                         ByVal Width As Double,
                         ByVal Height As Double,
                         ByVal Left As Double,
                         ByVal Top As Double, sender As Object)

        ' Add new panel
        Dim d As ToggleButton = sender
        Dim ColumnName As String = modCommon.StripIllegalChars(d.Content, False)
        Dim ColumnNameDisplay As String = ToggleButtonExtra.GetContentTwo(d)

        Dim newEffect = New Effects.DropShadowEffect()
        newEffect.Color = Color.FromArgb(&H1, &HB4, &HB4, &HB4)
        newEffect.Opacity = 0.8
        newEffect.ShadowDepth = 4

        Dim ddp As New DragDockPanel
        ddp.Name = "ddPanel" & ColumnName
        ddp.ToolTip = AddRemoveMessage(d.ToolTip)
        ddp.Header = d.Content
        ddp.Content = ColumnNameDisplay

        ' Make sure the correct margin thickness is applied
        ddp.Width = Width
        ddp.Height = Height
        If Tag = "RowGroup" Or Tag = "RowGroupCustom" Then
            ddp.Margin = thkRowPanelMargin
        Else
            ddp.Margin = thkColumnPanelMargin
        End If

        ' DataColumn and LeftColumn share the standard style. A tag not listed here leaves the
        ' panel's Style unset.
        Select Case Tag
            Case "DataColumn"
                ddp.Style = Me.Resources("ReportLayoutDragDockPanelStandardResource")
            Case "LeftColumn"
                ddp.Style = Me.Resources("ReportLayoutDragDockPanelStandardResource")
            Case "CalcColumn"
                ddp.Style = Me.Resources("ReportLayoutDragDockPanelCustomResource")
            Case "RowGroup"
                ddp.Style = Me.Resources("ReportLayoutDragDockPanelStandardRowsResource")
            Case "RowGroupCustom"
                ddp.Style = Me.Resources("ReportLayoutDragDockPanelCustomRowsResource")

        End Select
        ddp.Foreground = rootParent.Resources("ReportLayoutSelectionStandardForeground")
        ddp.Effect = newEffect
        ddp.Opacity = 0.92
        ddp.Tag = Tag


        ' Capture the click event to go back and change the context of the editing controls.
        AddHandler ddp.Click, AddressOf DragPanel_Click
        AddHandler ddp.RightClick, AddressOf DragPanel_RightClick

        Host.AddPanel(ddp, Left, Top)

        ' Records on the toggle the name given to its panel, tying the button to the panel it
        ' created.
        d.Tag = ddp.Name

    End Sub
    ''' <summary>
    ''' The panel-adding path used by every toggle click handler. It picks brushes by tag and
    ''' dispatches on the host's runtime type. A host that is neither canvas type receives no panel,
    ''' but the toggle's Tag is still set below.
    ''' </summary>
    Private Sub AddPanelNew(ByRef Host As System.Windows.UIElement,
                         ByVal Tag As String, sender As Object)

        ' Add new panel
        Dim d As ToggleButton = sender
        Dim ColumnName As String = modCommon.StripIllegalChars(d.Content, False)
        Dim ColumnNameDisplay As String = ToggleButtonExtra.GetContentTwo(d)

        ' The theme background and gray border stay in effect only for a tag not matched below;
        ' every listed tag replaces both with one solid colour.
        Dim backColor As Brush = rootParent.Resources("ReportLayoutSelectionStandardBackground")
        Dim borderColor As Brush = New SolidColorBrush(Colors.Gray)
        Dim foreColor As Brush
        Select Case Tag
            Case "DataColumn"
                backColor = New SolidColorBrush(Color.FromRgb(38, 118, 234))
                borderColor = backColor
            Case "LeftColumn"
                backColor = New SolidColorBrush(Color.FromRgb(38, 118, 234))
                borderColor = backColor
            Case "RowGroup"
                backColor = New SolidColorBrush(Color.FromRgb(0, 157, 24))
                borderColor = backColor
            Case "CalcColumn"
                backColor = New SolidColorBrush(Color.FromRgb(112, 164, 241))
                borderColor = backColor
            Case "RowGroupCustom"
                backColor = New SolidColorBrush(Color.FromRgb(125, 192, 52))
                borderColor = backColor
        End Select

        foreColor = New SolidColorBrush(Colors.White)
        If TypeOf Host Is dragPanelCanvas Then
            ' The horizontal canvas receives the tag's border brush as its last argument, while
            ' the vertical canvas below receives Nothing there.
            DirectCast(Host, dragPanelCanvas).AddDragPanel("ddPanel" & ColumnName, d.Content, AddRemoveMessage(d.ToolTip), Tag, backColor, foreColor, ColumnNameDisplay, gBlnLoadingLayout, borderColor)
        ElseIf TypeOf Host Is dragPanelCanvasVert Then
            DirectCast(Host, dragPanelCanvasVert).AddDragPanel("ddPanel" & ColumnName, d.Content, AddRemoveMessage(d.ToolTip), Tag, backColor, foreColor, ColumnNameDisplay, gBlnLoadingLayout, Nothing)
        End If
        ' Set whatever the host type was, using the same name format as the panel.
        d.Tag = "ddPanel" & ColumnName

    End Sub
    ''' <summary>
    ''' Spacer counterpart of AddPanel. It takes plain text instead of a toggle, and it chooses both
    ''' margin and style from whether the tag is a row tag.
    ''' </summary>
    Private Sub AddSpacerPanel(ByRef Host As DragDockPanelHostCustom,
                               ByVal Tag As String,
                               ByVal Width As Double,
                               ByVal Height As Double,
                               ByVal Left As Double,
                               ByVal Top As Double,
                               ByVal Text As String)

        ' Add new panel

        Dim newEffect = New Effects.DropShadowEffect()
        newEffect.Color = Color.FromArgb(&H1, &HB4, &HB4, &HB4)
        newEffect.Opacity = 0.8
        newEffect.ShadowDepth = 4

        Dim R As Random = gRndSpacer

        Dim ddp As New DragDockPanel
        ' R.Next returns a non-negative Int32, so names look like "ddPanelSp___Spacer" followed by
        ' a number from 0 up to Int32.MaxValue - 1.
        ddp.Name = "ddPanelSp___Spacer" & R.Next.ToString
        ddp.ToolTip = AddRemoveMessage(Text)
        ddp.Header = Text

        ' Make sure the correct margin thickness is applied
        ddp.Width = Width
        ddp.Height = Height
        If Tag = "RowGroup" Or Tag = "RowGroupCustom" Then
            ddp.Margin = thkRowPanelMargin
            ddp.Style = Me.Resources("ReportLayoutDragDockPanelRowSpacerResource")
        Else
            ddp.Margin = thkColumnPanelMargin
            ddp.Style = Me.Resources("ReportLayoutDragDockPanelColumnSpacerResource")
        End If

        ddp.Effect = newEffect
        ddp.Opacity = 0.92
        ddp.Tag = Tag

        ' Capture the click event to go back and change the context of the editing controls.
        AddHandler ddp.Click, AddressOf DragPanel_Click
        AddHandler ddp.RightClick, AddressOf DragPanel_RightClick
        Host.AddPanel(ddp, Left, Top)

    End Sub
    ''' <summary>
    ''' Spacer counterpart of AddPanelNew. Only one branch runs, so R.Next is called once per
    ''' spacer. The vertical canvas gets the green brush both as its second brush argument and as
    ''' its final argument, since spacerBorderColor is the same object.
    ''' </summary>
    Private Sub AddSpacerPanelNew(ByRef Host As System.Windows.UIElement,
                               ByVal Tag As String,
                               ByVal Text As String)

        ' Add new panel
        Dim R As Random = gRndSpacer
        Dim backColor As Brush
        Dim borderColor As Brush
        Dim foreColor As Brush
        Dim spacerBorderColor As Brush

        backColor = New SolidColorBrush(Color.FromRgb(38, 118, 234))
        borderColor = New SolidColorBrush(Color.FromRgb(0, 157, 24))
        foreColor = New SolidColorBrush(Colors.White)
        spacerBorderColor = borderColor


        If TypeOf Host Is dragPanelCanvas Then
            DirectCast(Host, dragPanelCanvas).AddDragPanel("ddPanelSp___Spacer" & R.Next.ToString, Text, AddRemoveMessage(Text), Tag, foreColor, backColor, "", gBlnLoadingLayout, backColor)
        ElseIf TypeOf Host Is dragPanelCanvasVert Then
            DirectCast(Host, dragPanelCanvasVert).AddDragPanel("ddPanelSp___Spacer" & R.Next.ToString, Text, AddRemoveMessage(Text), Tag, foreColor, borderColor, "", gBlnLoadingLayout, spacerBorderColor)
        End If

    End Sub
    ''' <summary>
    ''' Appends a blank line and the localized removal hint, falling back to "Right Click to
    ''' Remove". For example, "Revenue" becomes "Revenue", CRLF, CRLF, "Right Click to Remove". The
    ''' toggles' ToolTip objects are converted to String on the way in.
    ''' </summary>
    Private Function AddRemoveMessage(ByVal source As String) As String

        Return source & vbCrLf & vbCrLf & GetResValue("RIGHTCLICK_TO_REMOVE_WIZARDREPORTLAYOUT", "Right Click to Remove")

    End Function

    ''' <summary>
    ''' Rows and columns are reset to one shared item width and one shared item height.
    ''' </summary>
    Private Sub ResetSizeChanges()

        Me.Resources("ColumnTBWidth") = dblValueItemWidth
        Me.Resources("RowTBWidth") = dblValueItemWidth
        Me.Resources("ColumnTBHeight") = dblValueItemHeight
        Me.Resources("RowTBHeight") = dblValueItemHeight

    End Sub
    ''' <summary>
    ''' ResizePanel runs before the removal. GetDDPHost(Tag) resolves the host from the tag twice,
    ''' once to find the named panel and once to remove it.
    ''' </summary>
    Private Sub RemoveSpacer(ByVal Name As String, ByVal Tag As String)
        ResizePanel(Tag)
        GetDDPHost(Tag).RemovePanel(GetPanel(GetDDPHost(Tag), Name))

    End Sub

    ''' <summary>
    ''' ResetToggles always runs before the add or remove. An IsChecked of Nothing counts as False
    ''' in a VB If, so an indeterminate toggle takes the removal branch.
    ''' </summary>
    Private Sub ToggleButton_Click(sender As Object, e As RoutedEventArgs)

        ' Reset all toggles back to their original state
        ResetToggles()

        ' Grab the current toggle defined for this label
        Dim d As ToggleButton = sender
        If d.IsChecked Then
            AddPanelNew(ddcHost, "DataColumn", sender)
        Else
            ' Remove the panel
            ddcHost.RemovePanel(d)

        End If

    End Sub
    Private Sub ToggleButtonTC_Click(sender As Object, e As RoutedEventArgs)

        ' Reset all toggles back to their original state
        ResetToggles()

        ' Grab the current toggle defined for this label
        Dim d As ToggleButton = sender
        If d.IsChecked Then
            AddPanelNew(ddcHostLeft, "LeftColumn", sender)
        Else
            ' Remove the panel
            ddcHostLeft.RemovePanel(d)
        End If

    End Sub
    ''' <summary>
    ''' Returns True if the name matches either a saved left column or a panel currently on
    ''' ddcHostLeft. For example, for content "Cust Name" that strips to X, either L.Name = X or a
    ''' child named "ddPanel" &amp; X gives True. Every child of ddcHostLeft must be a dragPanel, or
    ''' DirectCast throws.
    ''' </summary>
    Private Function IsLeftColumn(ByVal Name As String) As Boolean
        Dim BlnReturn = False
        For Each L As ReportColumnSimple In DataSource.LeftColumns
            If L.Name = StripIllegalChars(Name, False) Then
                BlnReturn = True
                Exit For
            End If
        Next
        For Each E In ddcHostLeft.Children
            If StripIllegalChars(DirectCast(E, dragPanel).Name, False) = "ddPanel" & StripIllegalChars(Name, False) Then
                BlnReturn = True
                Exit For
            End If
        Next

        Return BlnReturn
    End Function
    Private Sub CustomToggleButton_Click(sender As Object, e As RoutedEventArgs)
        ' Reset all toggles back to their original state
        ResetToggles()

        ' Grab the current toggle defined for this label
        Dim d As ToggleButton = sender
        If d.IsChecked Then
            AddPanelNew(ddcHost, "CalcColumn", sender)
        Else
            ' Remove the panel
            ddcHost.RemovePanel(d)

        End If

    End Sub

    ''' <summary>
    ''' Same add/remove pattern as the column handlers, but targets the vertical rows host with the
    ''' RowGroup tag.
    ''' </summary>
    Private Sub RowToggleButton_Click(sender As Object, e As RoutedEventArgs)
        ' Reset all toggles back to their original state
        ResetToggles()

        ' Grab the current toggle defined for this label
        Dim d As ToggleButton = sender
        If d.IsChecked Then
            AddPanelNew(ddcvHostRows, "RowGroup", sender)
        Else
            ' Remove the panel
            ddcvHostRows.RemovePanel(d)

        End If

    End Sub
    ''' <summary>
    ''' Custom row groupings share the rows host with standard ones and differ only in tag and
    ''' colour.
    ''' </summary>
    Private Sub RowCustomToggleButton_Click(sender As Object, e As RoutedEventArgs)
        ' Reset all toggles back to their original state
        ResetToggles()

        ' Grab the current toggle defined for this label
        Dim d As ToggleButton = sender
        If d.IsChecked Then
            AddPanelNew(ddcvHostRows, "RowGroupCustom", sender)
        Else
            ' Remove the panel
            ddcvHostRows.RemovePanel(d)

        End If

    End Sub

    Private Sub ToggleButtonsEnabled(ByVal sender As Object, ByVal Switch As Boolean)

    End Sub

    ''' <summary>
    ''' Reads the "X" marker kept in the buttons' Tag values. When both grouping Tags equal "", the
    ''' answer is from the quarters pair: Quarters if btnQuarters is marked, otherwise
    ''' QuartersCustom. Otherwise btnGrouping's Tag "X" gives Grouping, and anything else gives
    ''' GroupingCustom. For example, btnGrouping "" with btnGroupingCustom "X" gives GroupingCustom.
    ''' </summary>
    Private Function GetSelectedButton() As eContextButton
        If btnGrouping.Tag = "" And btnGroupingCustom.Tag = "" Then
            If btnQuarters.Tag = "X" Then
                Return eContextButton.Quarters
            Else
                Return eContextButton.QuartersCustom
            End If
        Else

            If btnGrouping.Tag = "X" Then
                Return eContextButton.Grouping
            Else
                Return eContextButton.GroupingCustom
            End If
        End If
    End Function
    ''' <summary>
    ''' "Custom" here means a grouping button is selected, not the Custom suffix. QuartersCustom
    ''' returns False, while both Grouping and GroupingCustom return True.
    ''' </summary>
    Private Function IsCustomItemSelected() As Boolean

        Select Case GetSelectedButton()
            Case eContextButton.Quarters
                Return False
            Case eContextButton.QuartersCustom
                Return False
            Case Else
                Return True
        End Select

    End Function
End Class
