' Holds the declared state of the WizardReportLayout WPF user control: report bookkeeping fields,
' fixed sizing constants for items and panels, two events, and Friend WithEvents references to its
' named visual elements. The class derives from UserControl and implements iMenuChild, exposing
' ButtonClicked through that interface and BringFormToFront as an event of its own. Each
' WithEvents field starts as Nothing, and handlers attached to it with a Handles clause only fire
' once an object has been assigned. Assigning a different object moves those handlers to the new
' one.
Imports System.Windows


Partial Public Class WizardReportLayout
    Inherits System.Windows.Controls.UserControl
    Implements iMenuChild

#Region "Declarations"
    ''' <summary>
    ''' Integer field, so it starts at 0 when the control is constructed, and nothing in its
    ''' declaration resets it.
    ''' </summary>
    Private gIntRowItemDelegateCounter As Integer
    ''' <summary>
    ''' Starts as Nothing until assigned, so calling an instance member such as Length on it first
    ''' throws NullReferenceException.
    ''' </summary>
    Private gStrReportFilename As String
    ''' <summary>
    ''' Starts False, so a freshly constructed control reads as not holding a new report until
    ''' something sets it.
    ''' </summary>
    Private gBlnNewReport As Boolean

    ''' <summary>
    ''' The only integral sizing constant; mixed with the Double sizes below in arithmetic, it
    ''' widens to Double.
    ''' </summary>
    Private Const intBuffer As Int32 = 8
    ''' <summary>
    ''' The default width equals dblMaxItemWidth at 100, so an item at the default already sits at
    ''' the top of the 62 to 100 width range.
    ''' </summary>
    Private Const dblValueItemWidth As Double = 100
    ''' <summary>
    ''' Lower bound of the width range; with the maximum at 100, the usable span is 38.
    ''' </summary>
    Private Const dblMinItemWidth As Double = 62
    Private Const dblMaxItemWidth As Double = 100
    ''' <summary>
    ''' The height default, minimum and maximum are all 30, so any value clamped between
    ''' dblMinItemHeight and dblMaxItemHeight comes out as 30: a requested 45 becomes 30, and a
    ''' requested 10 becomes 30.
    ''' </summary>
    Private Const dblValueItemHeight As Double = 30
    Private Const dblMinItemHeight As Double = 30
    Private Const dblMaxItemHeight As Double = 30
    ''' <summary>
    ''' Matches dblColumnPanelWidth, so the left and main column panels share a width of 20.
    ''' </summary>
    Private Const dblLeftColumnPanelWidth As Double = 20
    Private Const dblColumnPanelWidth As Double = 20
    ''' <summary>
    ''' The expanded column panel height of 66 is 2 less than dblCollapsedColumnPanelHeight at 68,
    ''' while both states keep a width of 20.
    ''' </summary>
    Private Const dblColumnPanelHeight As Double = 66
    Private Const dblRowPanelWidth As Double = 90
    Private Const dblRowPanelHeight As Double = 22
    ''' <summary>
    ''' Of the collapsed sizes, only the column panel height differs from its expanded counterpart
    ''' (68 against 66); the column width and both row panel sizes of 90 by 22 are the same in
    ''' either state.
    ''' </summary>
    Private Const dblCollapsedColumnPanelWidth As Double = 20
    Private Const dblCollapsedColumnPanelHeight As Double = 68
    Private Const dblCollapsedRowPanelWidth As Double = 90
    Private Const dblCollapsedRowPanelHeight As Double = 22


    ''' <summary>
    ''' Declared without New, so the list is Nothing until created, and any Add or Count on it
    ''' before then throws NullReferenceException.
    ''' </summary>
    Private gLstGroupMarkers As List(Of String)
    ''' <summary>
    ''' A separate Int32 list with no declared link to gLstGroupMarkers, so nothing here keeps their
    ''' lengths in step.
    ''' </summary>
    Private gLstGroupMarkersIndex As List(Of Int32)

    ''' <summary>
    ''' Boolean that starts False when the control is constructed.
    ''' </summary>
    Private gBlnLoading As Boolean


#End Region

    ''' <summary>
    ''' Not declared WithEvents, so no Handles clause can bind to events of the WizardHome it holds;
    ''' it is Nothing until assigned.
    ''' </summary>
    Private rootParent As WizardHome
    ''' <summary>
    ''' The Implements clause binds this event to iMenuChild.ButtonClicked, so a caller holding the
    ''' control only as iMenuChild can attach a handler, whose signature comes from
    ''' iMenuChild.ButtonClickedEventHandler; RaiseEvent with no handlers attached does nothing.
    ''' </summary>
    Public Event ButtonClicked As iMenuChild.ButtonClickedEventHandler Implements iMenuChild.ButtonClicked


    ''' <summary>
    ''' Not part of iMenuChild, so only code that holds the control as WizardReportLayout can
    ''' subscribe to it.
    ''' </summary>
    Public Event BringFormToFront As BringFormToFrontEventHandler

    ''' <summary>
    ''' Typed as this same class; because it is WithEvents, Handles clauses naming userControl
    ''' follow whichever instance is assigned, and reassigning it detaches them from the previous
    ''' instance.
    ''' </summary>
    Friend WithEvents userControl As WizardReportLayout
    Friend WithEvents canvas As System.Windows.Controls.Canvas
    Friend WithEvents border4 As System.Windows.Controls.Border
    Friend WithEvents textBlock As System.Windows.Controls.TextBlock
    Friend WithEvents borderData As System.Windows.Controls.Border
    Friend WithEvents gridLayout As System.Windows.Controls.Grid
    Friend WithEvents border1 As System.Windows.Controls.Border
    Friend WithEvents gridBoard As System.Windows.Controls.Grid
    Friend WithEvents gridColumnsGroup As System.Windows.Controls.Grid
    Friend WithEvents borderColumns As System.Windows.Controls.Border
    ''' <summary>
    ''' Both column hosts, ddcHost here and ddcHostLeft, are dragPanelCanvas instances, while the
    ''' rows host ddcvHostRows uses the separate dragPanelCanvasVert type.
    ''' </summary>
    Friend WithEvents ddcHost As dragPanelCanvas
    Friend WithEvents lblColumns As System.Windows.Controls.Label
    Friend WithEvents rectColumnLeft As System.Windows.Shapes.Rectangle
    Friend WithEvents border7 As System.Windows.Controls.Border
    Friend WithEvents btnAddSpacer As System.Windows.Controls.Button
    Friend WithEvents border6 As System.Windows.Controls.Border
    Friend WithEvents btnTestSegments As System.Windows.Controls.Button
    Friend WithEvents border8 As System.Windows.Controls.Border
    Friend WithEvents btnClearAllMeasureColumns As System.Windows.Controls.Button
    Friend WithEvents border18 As System.Windows.Controls.Border
    ''' <summary>
    ''' As a ToggleButton, its IsChecked is a nullable Boolean that can only be Nothing when
    ''' IsThreeState is set.
    ''' </summary>
    Friend WithEvents btnToggleTotals As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents rectColumnRight As System.Windows.Shapes.Rectangle
    Friend WithEvents loadAnimColumns As LoadingAnimation
    Friend WithEvents gridBreadCrumbs As System.Windows.Controls.Grid
    Friend WithEvents borderColumns1 As System.Windows.Controls.Border
    Friend WithEvents tbReportName As System.Windows.Controls.TextBlock
    Friend WithEvents gridTextColumnsGroup As System.Windows.Controls.Grid
    Friend WithEvents borderLeftColumns As System.Windows.Controls.Border
    Friend WithEvents ddcHostLeft As dragPanelCanvas
    Friend WithEvents lblTextColumns As System.Windows.Controls.TextBlock
    Friend WithEvents rectLeftColumnLeft As System.Windows.Shapes.Rectangle
    Friend WithEvents rectLeftColumnRight As System.Windows.Shapes.Rectangle
    Friend WithEvents gridRowsGroup As System.Windows.Controls.Grid
    Friend WithEvents borderRows As System.Windows.Controls.Border
    Friend WithEvents ddcvHostRows As dragPanelCanvasVert
    Friend WithEvents lblRows As System.Windows.Controls.Label
    Friend WithEvents border3 As System.Windows.Controls.Border
    Friend WithEvents btnClearAllRowsColumns As System.Windows.Controls.Button
    Friend WithEvents border2 As System.Windows.Controls.Border
    Friend WithEvents btnAddSpacerRows As System.Windows.Controls.Button
    ''' <summary>
    ''' topGroupBy, SecondGroupBy and ThirdGroupBy are each declared with a description TextBlock
    ''' and a select Button, but their toggle buttons are numbered out of order: 1, then 4 and 2,
    ''' then 5 and 3.
    ''' </summary>
    Friend WithEvents topGroupBy As System.Windows.Controls.Border
    Friend WithEvents tbGroupBy1 As System.Windows.Controls.TextBlock
    Friend WithEvents tbRowGroup1Desc As System.Windows.Controls.TextBlock
    Friend WithEvents borderSelect1 As System.Windows.Controls.Border
    Friend WithEvents btnSelectR1 As System.Windows.Controls.Button
    Friend WithEvents border12 As System.Windows.Controls.Border
    Friend WithEvents btnRowGrouping1 As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents SecondGroupBy As System.Windows.Controls.Border
    Friend WithEvents tbRowGrouping2 As System.Windows.Controls.TextBlock
    Friend WithEvents borderRowGrouping2Value As System.Windows.Controls.Border
    Friend WithEvents tbRowGroup2Desc As System.Windows.Controls.TextBlock
    Friend WithEvents borderSelect2 As System.Windows.Controls.Border
    Friend WithEvents btnSelectR2 As System.Windows.Controls.Button
    Friend WithEvents border15 As System.Windows.Controls.Border
    Friend WithEvents btnRowGrouping4 As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents border13 As System.Windows.Controls.Border
    Friend WithEvents btnRowGrouping2 As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents ThirdGroupBy As System.Windows.Controls.Border
    Friend WithEvents tbThenGroupBy As System.Windows.Controls.TextBlock
    Friend WithEvents tbRowGroup3Desc As System.Windows.Controls.TextBlock
    Friend WithEvents borderSelect3 As System.Windows.Controls.Border
    Friend WithEvents btnSelectR3 As System.Windows.Controls.Button
    Friend WithEvents border16 As System.Windows.Controls.Border
    Friend WithEvents btnRowGrouping5 As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents border14 As System.Windows.Controls.Border
    Friend WithEvents btnRowGrouping3 As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents rectRowTop As System.Windows.Shapes.Rectangle
    Friend WithEvents rectRowBottom As System.Windows.Shapes.Rectangle
    Friend WithEvents loadAnimRows As LoadingAnimation
    Friend WithEvents loadIconRows As LoadingIcon
    Friend WithEvents borderDetails As System.Windows.Controls.Border
    Friend WithEvents txtInfo As System.Windows.Controls.TextBox
    Friend WithEvents border9 As System.Windows.Controls.Border
    Friend WithEvents btnSaveLayout As System.Windows.Controls.Button
    Friend WithEvents border9_Copy As System.Windows.Controls.Border
    Friend WithEvents btnRunReport As System.Windows.Controls.Button
    ''' <summary>
    ''' A plain Button with no IsChecked state, unlike btnToggleCollapsed, btnToggleCollapsedRows
    ''' and btnToggleCollapsedText, which are ToggleButtons.
    ''' </summary>
    Friend WithEvents btnToggleCollapsedAll As System.Windows.Controls.Button
    Friend WithEvents btnGroupingCustom As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents btnQuartersCustom As System.Windows.Controls.Primitives.ToggleButton
    ''' <summary>
    ''' CheckBox.IsChecked is a nullable Boolean, so comparing it with True gives Nothing rather
    ''' than False when it is unset.
    ''' </summary>
    Friend WithEvents cbSubtotalsBottom As System.Windows.Controls.CheckBox
    Friend WithEvents tbSearch As System.Windows.Controls.TextBlock
    Friend WithEvents txtFilter As System.Windows.Controls.TextBox
    Friend WithEvents btnCancelSearch As System.Windows.Controls.Button
    Friend WithEvents btnOkSearch As System.Windows.Controls.Button
    Friend WithEvents border As System.Windows.Controls.Border
    Friend WithEvents canvasTabs As System.Windows.Controls.Canvas
    Friend WithEvents tcRowColumns As System.Windows.Controls.TabControl
    Friend WithEvents tiTextColumns As System.Windows.Controls.TabItem
    Friend WithEvents lstDataItemsText As System.Windows.Controls.ListBox
    Friend WithEvents tiColumns As System.Windows.Controls.TabItem
    Friend WithEvents lstDataItems As System.Windows.Controls.ListBox
    Friend WithEvents lstCustomItems As System.Windows.Controls.ListBox
    Friend WithEvents tiRows As System.Windows.Controls.TabItem
    Friend WithEvents lstRowDataItems As System.Windows.Controls.ListBox
    Friend WithEvents lstRowCustomItems As System.Windows.Controls.ListBox
    Friend WithEvents tbSetFirst As System.Windows.Controls.TextBlock
    Friend WithEvents borderGroupingButton As System.Windows.Controls.Border
    Friend WithEvents btnGrouping As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents borderQuartersButton As System.Windows.Controls.Border
    Friend WithEvents btnQuarters As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents gridBottomLeftButtons As System.Windows.Controls.Grid
    ''' <summary>
    ''' WPF coerces Slider.Value into the range from Minimum to Maximum, so a value set outside that
    ''' range is held at the nearer bound.
    ''' </summary>
    Friend WithEvents sliderItemSize As System.Windows.Controls.Slider
    Friend WithEvents sliderItemSizeHeight As System.Windows.Controls.Slider
    Friend WithEvents btnLargeButtons As System.Windows.Controls.Button
    Friend WithEvents btnSmallButtons As System.Windows.Controls.Button
    Friend WithEvents btnToggleCollapsed As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents btnToggleCollapsedRows As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents btnToggleCollapsedText As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents btnLoad As System.Windows.Controls.Button
    Friend WithEvents gridSelect As System.Windows.Controls.Grid
    Friend WithEvents rectBlocker As System.Windows.Shapes.Rectangle
    Friend WithEvents borderHeading As System.Windows.Controls.Border
    ''' <summary>
    ''' Five selection TextBlocks, numbered 1 to 5, are declared here in sequence.
    ''' </summary>
    Friend WithEvents txtSelectField1 As System.Windows.Controls.TextBlock
    Friend WithEvents txtSelectField2 As System.Windows.Controls.TextBlock
    Friend WithEvents txtSelectField3 As System.Windows.Controls.TextBlock
    Friend WithEvents txtSelectField4 As System.Windows.Controls.TextBlock
    Friend WithEvents txtSelectField5 As System.Windows.Controls.TextBlock
    Friend WithEvents btnCloseSelection As System.Windows.Controls.Button
    Friend WithEvents lstDataItemsSelect As System.Windows.Controls.ListBox
    Friend WithEvents lstRowDataItemsSelect As System.Windows.Controls.ListBox
    Friend WithEvents canvasFormulaBuilder As System.Windows.Controls.Canvas
    Friend WithEvents rectBlockerFB As System.Windows.Shapes.Rectangle
    Friend WithEvents borderFormulaBuilder As System.Windows.Controls.Border
    Friend WithEvents rectBlockerMessage As System.Windows.Shapes.Rectangle
    ''' <summary>
    ''' mcMain is a MessageControl and qcMain a QuestionControl, declared beside the
    ''' rectBlockerMessage rectangle.
    ''' </summary>
    Friend WithEvents mcMain As MessageControl
    Friend WithEvents qcMain As QuestionControl
    Friend WithEvents canvasTopButtons As System.Windows.Controls.Canvas
    Friend WithEvents border5 As System.Windows.Controls.Border
    Friend WithEvents btnTestPageField As System.Windows.Controls.Button
    Friend WithEvents canvasRowGrouping As System.Windows.Controls.Canvas
    Friend WithEvents borderRowGrouping1 As System.Windows.Controls.Border
    Friend WithEvents borderRowGrouping2 As System.Windows.Controls.Border
    Friend WithEvents borderRowGrouping3 As System.Windows.Controls.Border
    Friend WithEvents borderPageField As System.Windows.Controls.Border
    Friend WithEvents borderSegments As System.Windows.Controls.Border
    Friend WithEvents borderFilter As System.Windows.Controls.Border
    Friend WithEvents borderValues As System.Windows.Controls.Border
    ''' <summary>
    ''' A ListBox whose item list sits alongside the add and delete buttons and the txtNewValue
    ''' TextBox.
    ''' </summary>
    Friend WithEvents lstValues As System.Windows.Controls.ListBox
    Friend WithEvents btnAddValue As System.Windows.Controls.Button
    Friend WithEvents btnDeleteValue As System.Windows.Controls.Button
    Friend WithEvents border17 As System.Windows.Controls.Border
    Friend WithEvents txtNewValue As System.Windows.Controls.TextBox
    Friend WithEvents btnOk As System.Windows.Controls.Button
    Friend WithEvents borderGrouping As System.Windows.Controls.Border
    Friend WithEvents ReportFilterSelector As System.Windows.Controls.Border
    Friend WithEvents tbReportFilter As System.Windows.Controls.TextBlock
    Friend WithEvents tbPageFieldDesc As System.Windows.Controls.TextBlock
    Friend WithEvents borderSelect4 As System.Windows.Controls.Border
    Friend WithEvents btnSelectPageField As System.Windows.Controls.Button
    Friend WithEvents DataFilterSelector As System.Windows.Controls.Border
    Friend WithEvents borderFilterButton As System.Windows.Controls.Border
    Friend WithEvents btnFilter As System.Windows.Controls.Button
    Friend WithEvents ColumnGroupSelector As System.Windows.Controls.Border
    Friend WithEvents tbGroupBy As System.Windows.Controls.TextBlock
    Friend WithEvents tbGroupColumnsDesc As System.Windows.Controls.TextBlock
    Friend WithEvents borderSelect5 As System.Windows.Controls.Border
    Friend WithEvents btnSelectColumnGroup As System.Windows.Controls.Button
    Friend WithEvents DataFilterSelector1 As System.Windows.Controls.Border
    Friend WithEvents tbDataFilterDesc As System.Windows.Controls.TextBlock
    Friend WithEvents borderSelect6 As System.Windows.Controls.Border
    Friend WithEvents btnSelectDataFilter As System.Windows.Controls.Button
    ''' <summary>
    ''' A plain Button despite its name, so it has no IsChecked state of its own.
    ''' </summary>
    Friend WithEvents btnDataFilterValuesToggle As System.Windows.Controls.Button
    Friend WithEvents HeadingBacker As System.Windows.Controls.Border
    Friend WithEvents ReportTreeSelector As System.Windows.Controls.Border
    Friend WithEvents tbReportingTree As System.Windows.Controls.TextBlock
    Friend WithEvents tbReportingTreeDesc As System.Windows.Controls.TextBlock
    Friend WithEvents borderSelect7 As System.Windows.Controls.Border
    Friend WithEvents btnSelectReportingTree As System.Windows.Controls.Button
    Friend WithEvents diskIcon As DiskIcon
    Friend WithEvents btnClose As System.Windows.Controls.Button
    ''' <summary>
    ''' The last of the WithEvents element references; like the others, it stays Nothing until an
    ''' element is assigned.
    ''' </summary>
    Friend WithEvents btnMainMenu As System.Windows.Controls.Button

End Class
