' Backs a report-layout wizard that edits an XLBI report definition stored in the active Excel
' workbook. InitEngine records the file name and whether the report is new, then ConfigureSetup
' builds the column set, reads the stored definition, parameters and row set, and fills the
' observable collections and string fields that a view binds to. The save and delete methods for
' calculations write to the workbook first and then mirror the change in CustomColumns or
' CustomRows. SaveLayout rebuilds a whole definition from the current field and collection values,
' stores it and raises LayoutSaved or LayoutSaveError. Most loaders read gObjCS, gObjReportDef or
' gobjPS, so they depend on the order in which ConfigureSetup calls them.
Imports System.ComponentModel
Imports Evdavia

Namespace Evdavia.Engines
    Public Class cReportLayoutMetro
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Raised only by the seven option and tooltip setters further down; changes to the field
        ''' names, the grouping fields and the collection references are not announced through it.
        ''' </summary>
        Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raised by SaveLayout after a successful save, unless it was called with Silent set.
        ''' </summary>
        Public Event LayoutSaved()
        ''' <summary>
        ''' Raised by SaveLayout whenever SaveReportDefinition fails, even in silent mode, and
        ''' carries the exception message that SaveReportDefinition caught.
        ''' </summary>
        Public Event LayoutSaveError(ErrorMessage As String)

        ''' <summary>
        ''' Late-bound Excel application and workbook, taken from the add-in host in ConfigureSetup.
        ''' Every ColumnSet, RowSetManager and ReportManager in this class is built on gObjWB, so
        ''' gObjWB is Nothing if acquiring Excel failed.
        ''' </summary>
        Private gObjXLApp As Object
        Private gObjWB As Object

        ''' <summary>
        ''' Column set of the first sheet, created by InitColumns; the calculation methods and
        ''' SaveReportDefinition read it, so ConfigureSetup has to run before any of them.
        ''' </summary>
        Private gObjCS As XLBI.ColumnSet
        ''' <summary>
        ''' Row group set built by ReloadGroupSet and InitGroupSet; LoadGroupSet does nothing while
        ''' it is Nothing.
        ''' </summary>
        Private gObjGS As XLBI.RowGroupSet
        ''' <summary>
        ''' Parameter set created by InitLayoutOptions; LoadGroupByFields reads it and so must run
        ''' after that step.
        ''' </summary>
        Private gobjPS As XLBI.ParameterSet

        ''' <summary>
        ''' Holds the definition read by InitReportDefinition for an existing report, and is
        ''' replaced by SaveReportDefinition with the definition it just saved; for a new report it
        ''' stays Nothing until the first save.
        ''' </summary>
        Private gObjReportDef As XLBI.ReportDefinition

        ''' <summary>
        ''' Name under which the definition is looked up and saved; SetReportDefinitionFilename can
        ''' change it before the next SaveLayout.
        ''' </summary>
        Private gStrReportDefFilename As String

        ''' <summary>
        ''' When True, ConfigureSetup skips reading the stored definition and the load steps that
        ''' depend on it.
        ''' </summary>
        Private gBlnNewReport As Boolean

        ''' <summary>
        ''' Items for the view: TextColumns and DataColumns come from the column set's static
        ''' columns, and CustomColumns from its calculated columns.
        ''' </summary>
        Private gStrTextColumns As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
        Private gStrDataColumns As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
        Private gStrCustomColumns As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
        ''' <summary>
        ''' Data rows and calculated rows of the row set named by RowGroupingField1, or of gObjGS
        ''' when LoadGroupSet fills them.
        ''' </summary>
        Private gStrDataRows As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
        Private gStrCustomRows As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)

        ''' <summary>
        ''' Ordered layout lists that SaveReportDefinition turns into measure columns, left columns
        ''' and custom group order items, and that the load methods rebuild from gObjReportDef.
        ''' </summary>
        Private gStrMeasureColumns As ObjectModel.ObservableCollection(Of ReportColumnSimple)
        Private gStrLeftColumns As ObjectModel.ObservableCollection(Of ReportColumnSimple)
        Private gStrRows As ObjectModel.ObservableCollection(Of ReportColumnSimple)

        ''' <summary>
        ''' One item per parameter of gobjPS; their selected values become the saved report
        ''' parameters.
        ''' </summary>
        Private gStrLayoutOptions As ObjectModel.ObservableCollection(Of cReportOptionItemDataMetro)
        ''' <summary>
        ''' Lower-case column categories found by LoadColumns, without the empty category.
        ''' </summary>
        Private gStrCategories As ObjectModel.ObservableCollection(Of String)

        ''' <summary>
        ''' Row-set names of a workbook, rebuilt by RefreshRowSets.
        ''' </summary>
        Private gRowSets As ObjectModel.ObservableCollection(Of NET.WpfUI.Publishing.RowSetsMeta)

        ''' <summary>
        ''' Name and display-name pairs of every parameter without a month lookup, filled by
        ''' LoadGroupByFields and used as the last lookup in GetDisplayNameFromName.
        ''' </summary>
        Private gGroupByFields As ObjectModel.ObservableCollection(Of Tuple(Of String, String))

        ''' <summary>
        ''' Field names stored in the definition; an empty string means the field is not used, and
        ''' SaveReportDefinition then leaves it out.
        ''' </summary>
        Private gStrPageField As String = ""
        Private gStrSegmentField As String = ""
        Private gStrFilterField As String = ""

        ' 3 repeats for now, possible to enhance here
        Private gStrRowGroupingField1 As String = ""
        Private gStrRowGroupingField2 As String = ""
        Private gStrRowGroupingField3 As String = ""

        ''' <summary>
        ''' Display texts for the fields above, filled through GetDisplayNameFromName when a layout
        ''' loads; SaveReportDefinition does not store them.
        ''' </summary>
        Private gStrPageFieldDisplay As String = ""
        Private gStrSegmentFieldDisplay As String = ""

        ' 3 repeats for now, possible to enhance here
        Private gStrRowGroupingField1Display As String = ""
        Private gStrRowGroupingField2Display As String = ""
        Private gStrRowGroupingField3Display As String = ""

        ''' <summary>
        ''' Tree name without the .tre suffix; SaveReportDefinition adds the suffix back when
        ''' saving.
        ''' </summary>
        Private gStrReportingTreeField As String = ""
        ''' <summary>
        ''' Set by LoadExtraFields, together with InvalidReportingTree, when the stored tree no
        ''' longer exists.
        ''' </summary>
        Public Property ReportingTreeMissingMsg As String = ""
        ''' <summary>
        ''' Values for FilterField; SaveReportDefinition writes each one as a filter value, and
        ''' LoadExtraFields appends the stored ones.
        ''' </summary>
        Private gCollFilterValues As ObjectModel.Collection(Of String)

        ''' <summary>
        ''' Backing fields for the seven properties that raise PropertyChanged.
        ''' </summary>
        Private mblnShowDetailRows As Boolean = False

        Private mblnShowSubtotalsAtBottom As Boolean = False

        Private mblnExcludeZeroDetailRows As Boolean = False

        Private mblnShowDetailEnabled As Boolean = False

        Private mstrShowDetailWarningToolTipText As String = ""

        Private mstrShowDetailToolTipText As String = ""

        ''' <summary>
        ''' Set from the configuration in the constructor; ShowDetailEnabled only becomes True when
        ''' this is True.
        ''' </summary>
        Private mblnShowDetailSupported As Boolean = False

        ''' <summary>
        ''' These collection properties hand out the live instances, so a caller that adds or
        ''' removes items changes what SaveReportDefinition stores; assigning a new collection
        ''' raises no PropertyChanged.
        ''' </summary>
        Public Property CustomColumns As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            Get
                Return gStrCustomColumns
            End Get
            Set(value As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro))
                gStrCustomColumns = value
            End Set
        End Property

        Public Property TextColumns As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            Get
                Return gStrTextColumns
            End Get
            Set(value As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro))
                gStrTextColumns = value
            End Set
        End Property

        Public Property DataColumns As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            Get
                Return gStrDataColumns
            End Get
            Set(value As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro))
                gStrDataColumns = value
            End Set
        End Property

        Public Property DataRows As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            Get
                Return gStrDataRows
            End Get
            Set(value As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro))
                gStrDataRows = value
            End Set
        End Property

        Public Property CustomRows As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            Get
                Return gStrCustomRows
            End Get
            Set(value As ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro))
                gStrCustomRows = value
            End Set
        End Property

        Public Property MeasureColumns As ObjectModel.ObservableCollection(Of ReportColumnSimple)
            Get
                Return gStrMeasureColumns
            End Get
            Set(value As ObjectModel.ObservableCollection(Of ReportColumnSimple))
                gStrMeasureColumns = value
            End Set
        End Property

        Public Property LeftColumns As ObjectModel.ObservableCollection(Of ReportColumnSimple)
            Get
                Return gStrLeftColumns
            End Get
            Set(value As ObjectModel.ObservableCollection(Of ReportColumnSimple))
                gStrLeftColumns = value
            End Set
        End Property

        Public Property Rows As ObjectModel.ObservableCollection(Of ReportColumnSimple)
            Get
                Return gStrRows
            End Get
            Set(value As ObjectModel.ObservableCollection(Of ReportColumnSimple))
                gStrRows = value
            End Set
        End Property

        Public Property LayoutOptions As ObjectModel.ObservableCollection(Of cReportOptionItemDataMetro)
            Get
                Return gStrLayoutOptions
            End Get
            Set(value As ObjectModel.ObservableCollection(Of cReportOptionItemDataMetro))
                gStrLayoutOptions = value
            End Set
        End Property

        Public Property Categories As ObjectModel.ObservableCollection(Of String)
            Get
                Return gStrCategories
            End Get
            Set(value As ObjectModel.ObservableCollection(Of String))
                gStrCategories = value
            End Set
        End Property

        Public Property RowSets As ObjectModel.ObservableCollection(Of NET.WpfUI.Publishing.RowSetsMeta)
            Get
                Return gRowSets
            End Get
            Set(value As ObjectModel.ObservableCollection(Of NET.WpfUI.Publishing.RowSetsMeta))
                gRowSets = value
            End Set
        End Property

        Public Property GroupByFields As ObjectModel.ObservableCollection(Of Tuple(Of String, String))
            Get
                Return gGroupByFields
            End Get
            Set(value As ObjectModel.ObservableCollection(Of Tuple(Of String, String)))
                gGroupByFields = value
            End Set
        End Property

        ''' <summary>
        ''' The string properties from here to ReportingTreeField set only their backing field and
        ''' raise no PropertyChanged, including when LoadExtraFields assigns them.
        ''' </summary>
        Public Property PageField() As String
            Get
                Return gStrPageField
            End Get
            Set(value As String)
                gStrPageField = value
            End Set
        End Property

        Public Property FilterField() As String
            Get
                Return gStrFilterField
            End Get
            Set(value As String)
                gStrFilterField = value
            End Set
        End Property

        Public Property FilterValues() As ObjectModel.Collection(Of String)
            Get
                Return gCollFilterValues
            End Get
            Set(value As ObjectModel.Collection(Of String))
                gCollFilterValues = value
            End Set
        End Property

        Public Property SegmentField() As String
            Get
                Return gStrSegmentField
            End Get
            Set(value As String)
                gStrSegmentField = value
            End Set
        End Property

        ''' <summary>
        ''' RowGroupingField1 also names the row set that every row-calculation method reads from
        ''' the workbook, so changing it switches which row set they edit.
        ''' </summary>
        Public Property RowGroupingField1() As String
            Get
                Return gStrRowGroupingField1
            End Get
            Set(value As String)
                gStrRowGroupingField1 = value
            End Set
        End Property

        Public Property RowGroupingField2() As String
            Get
                Return gStrRowGroupingField2
            End Get
            Set(value As String)
                gStrRowGroupingField2 = value
            End Set
        End Property

        Public Property RowGroupingField3() As String
            Get
                Return gStrRowGroupingField3
            End Get
            Set(value As String)
                gStrRowGroupingField3 = value
            End Set
        End Property

        Public Property PageFieldDisplay() As String
            Get
                Return gStrPageFieldDisplay
            End Get
            Set(value As String)
                gStrPageFieldDisplay = value
            End Set
        End Property

        Public Property SegmentFieldDisplay() As String
            Get
                Return gStrSegmentFieldDisplay
            End Get
            Set(value As String)
                gStrSegmentFieldDisplay = value
            End Set
        End Property

        Public Property RowGroupingField1Display() As String
            Get
                Return gStrRowGroupingField1Display
            End Get
            Set(value As String)
                gStrRowGroupingField1Display = value
            End Set
        End Property

        Public Property RowGroupingField2Display() As String
            Get
                Return gStrRowGroupingField2Display
            End Get
            Set(value As String)
                gStrRowGroupingField2Display = value
            End Set
        End Property

        Public Property RowGroupingField3Display() As String
            Get
                Return gStrRowGroupingField3Display
            End Get
            Set(value As String)
                gStrRowGroupingField3Display = value
            End Set
        End Property

        Public Property ReportingTreeField() As String
            Get
                Return gStrReportingTreeField
            End Get
            Set(value As String)
                gStrReportingTreeField = value
            End Set
        End Property

        ''' <summary>
        ''' Set True by LoadExtraFields when the stored reporting tree is missing; nothing in this
        ''' class sets it back to False.
        ''' </summary>
        Private gBlnInvalidReportingTree As Boolean = False
        Public Property InvalidReportingTree() As Boolean
            Get
                Return gBlnInvalidReportingTree
            End Get
            Set(value As Boolean)
                gBlnInvalidReportingTree = value
            End Set
        End Property

        ''' <summary>
        ''' Bound to the show-detail option; SaveReportDefinition copies it into the definition, and
        ''' it is forced to False whenever the option is disabled.
        ''' </summary>
        Public Property ShowDetailRows As Boolean
            Get
                Return mblnShowDetailRows
            End Get
            Set(value As Boolean)
                mblnShowDetailRows = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ShowDetailRows"))
            End Set
        End Property

        Public Property ShowSubtotalsAtBottom As Boolean
            Get
                Return mblnShowSubtotalsAtBottom
            End Get
            Set(value As Boolean)
                mblnShowSubtotalsAtBottom = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ShowSubtotalsAtBottom"))
            End Set
        End Property

        Public Property ExcludeZeroDetailRows() As Boolean
            Get
                Return mblnExcludeZeroDetailRows
            End Get
            Set(value As Boolean)
                mblnExcludeZeroDetailRows = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ExcludeZeroDetailRows"))
            End Set
        End Property

        ''' <summary>
        ''' False when the configuration does not support the option, or when
        ''' DoesTotalAccountDetailViaNamedPipeExceedMaxSize reports too much account data.
        ''' </summary>
        Public Property ShowDetailEnabled() As Boolean
            Get
                Return mblnShowDetailEnabled
            End Get
            Set(value As Boolean)
                mblnShowDetailEnabled = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ShowDetailEnabled"))
            End Set
        End Property

        Public Property ShowDetailSupported() As Boolean
            Get
                Return mblnShowDetailSupported
            End Get
            Set(value As Boolean)
                mblnShowDetailSupported = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ShowDetailSupported"))
            End Set
        End Property

        Public Property ShowDetailWarningToolTipText() As String
            Get
                Return mstrShowDetailWarningToolTipText
            End Get
            Set(value As String)
                mstrShowDetailWarningToolTipText = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ShowDetailWarningToolTipText"))
            End Set
        End Property

        Public Property ShowDetailToolTipText() As String
            Get
                Return mstrShowDetailToolTipText
            End Get
            Set(value As String)
                mstrShowDetailToolTipText = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ShowDetailToolTipText"))
            End Set
        End Property

        ''' <summary>
        ''' The collections are created before anything else so that LoadDummyData and every later
        ''' loader can fill them without null checks; the show-detail state is then settled from the
        ''' configuration before any report is opened.
        ''' </summary>
        Public Sub New()
            gStrTextColumns = New ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            gStrDataColumns = New ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            gStrCustomColumns = New ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            gStrDataRows = New ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            gStrCustomRows = New ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro)
            gStrMeasureColumns = New ObjectModel.ObservableCollection(Of ReportColumnSimple)
            gStrLeftColumns = New ObjectModel.ObservableCollection(Of ReportColumnSimple)
            gStrRows = New ObjectModel.ObservableCollection(Of ReportColumnSimple)
            gStrLayoutOptions = New ObjectModel.ObservableCollection(Of cReportOptionItemDataMetro)
            gStrCategories = New ObjectModel.ObservableCollection(Of String)
            gCollFilterValues = New ObjectModel.Collection(Of String)
            gRowSets = New ObjectModel.ObservableCollection(Of NET.WpfUI.Publishing.RowSetsMeta)
            gGroupByFields = New ObjectModel.ObservableCollection(Of Tuple(Of String, String))

            ' In design mode sample items fill the lists; the configuration lookup below still
            ' runs afterwards.
            If IsInDesignMode() Then
                LoadDummyData()
            End If

            Dim rdaConfig = GetRDAConfiguration()
            ShowDetailSupported = rdaConfig.LayoutGenerator.SupportShowDetail

            ' Three outcomes: supported with too many accounts gives a disabled option and the
            ' too-much-data tooltip; supported within the size limit gives an enabled option and
            ' the slowdown tooltip; not supported disables the option and clears ShowDetailRows.
            ' In each branch that sets the tooltips, both tooltip properties receive the same
            ' text.
            If ShowDetailSupported Then
                If DoesTotalAccountDetailViaNamedPipeExceedMaxSize() Then
                    ShowDetailWarningToolTipText = GetResValue("EVDAVIAWIZARD_SHOWACCOUNTDETAIL_TOOMUCHDATA_TOOLTIP", "This option is disabled as there are too many accounts.")
                    ShowDetailToolTipText = GetResValue("EVDAVIAWIZARD_SHOWACCOUNTDETAIL_TOOMUCHDATA_TOOLTIP", "This option is disabled as there are too many accounts.")
                    ShowDetailEnabled = False
                Else
                    ShowDetailWarningToolTipText = GetResValue("EVDAVIAWIZARD_SHOWACCOUNTDETAIL_TOOLTIP", "Selecting this option may slow down the layout generation.")
                    ShowDetailToolTipText = GetResValue("EVDAVIAWIZARD_SHOWACCOUNTDETAIL_TOOLTIP", "Selecting this option may slow down the layout generation.")
                    ShowDetailEnabled = True
                End If
            Else
                ShowDetailEnabled = False
                ShowDetailRows = False
            End If
        End Sub

        ''' <summary>
        ''' Sample content for a designer: six test items in each of the text, data and calculated
        ''' column lists, six current and six balance rows (the balance rows pass True in the
        ''' switch-sign slot), and three calculated rows.
        ''' </summary>
        Private Sub LoadDummyData()

            FillCollection(gStrTextColumns, "DataItem")
            FillCollection(gStrDataColumns, "DataItem")
            FillCollection(gStrCustomColumns, "CalcItem")

            gStrDataRows.Add(New cReportLayoutItemDataMetro("Current01", "Curr 01", "Orange", "", False, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Current02", "Curr 02", "Orange", "", False, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Current03", "Curr 03", "Orange", "", False, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Current04", "Curr 04", "Orange", "", False, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Current05", "Curr 05", "Orange", "", False, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Current06", "Curr 06", "Orange", "", False, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Balance01", "Bal 01", "Red", "", True, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Balance02", "Bal 02", "Red", "", True, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Balance03", "Bal 03", "Red", "", True, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Balance04", "Bal 04", "Red", "", True, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Balance05", "Bal 05", "Red", "", True, False, False, "", ""))
            gStrDataRows.Add(New cReportLayoutItemDataMetro("Balance06", "Bal 06", "Red", "", True, False, False, "", ""))

            gStrCustomRows.Add(New cReportLayoutItemDataMetro("GP", "Gross Profit", "Red", "", False, False, False, "", ""))
            gStrCustomRows.Add(New cReportLayoutItemDataMetro("NP", "Nett Profit", "Red", "", False, False, False, "", ""))
            gStrCustomRows.Add(New cReportLayoutItemDataMetro("Other", "Other", "Red", "", False, False, False, "", ""))
            LoadLayoutOptionDummyData()

        End Sub

        Private Sub LoadLayoutOptionDummyData()

        End Sub

        ''' <summary>
        ''' Appends six items named Test01 to Test06, with Tag in the third constructor slot, where
        ''' the loaders put DataItem or CalcItem.
        ''' </summary>
        Private Sub FillCollection(ByRef collSet As Collections.ObjectModel.ObservableCollection(Of cReportLayoutItemDataMetro), Tag As String)
            collSet.Add(New cReportLayoutItemDataMetro("Test01", "Test01", Tag, "", False, False, False, "", ""))
            collSet.Add(New cReportLayoutItemDataMetro("Test02", "Test02", Tag, "", False, False, False, "", ""))
            collSet.Add(New cReportLayoutItemDataMetro("Test03", "Test03", Tag, "", False, False, False, "", ""))
            collSet.Add(New cReportLayoutItemDataMetro("Test04", "Test04", Tag, "", False, False, False, "", ""))
            collSet.Add(New cReportLayoutItemDataMetro("Test05", "Test05", Tag, "", False, False, False, "", ""))
            collSet.Add(New cReportLayoutItemDataMetro("Test06", "Test06", Tag, "", False, False, False, "", ""))
        End Sub

        ''' <summary>
        ''' Appends six sample tiles that alternate between Normal and Spacer, starting with Normal.
        ''' </summary>
        Private Sub FillTileCollection(ByRef collSet As Collections.ObjectModel.ObservableCollection(Of ReportColumnSimple))
            collSet.Add(New ReportColumnSimple("Test01", ReportColumnSimple.eReportColumnSimpleType.Normal))
            collSet.Add(New ReportColumnSimple("Test02", ReportColumnSimple.eReportColumnSimpleType.Spacer))
            collSet.Add(New ReportColumnSimple("Test03", ReportColumnSimple.eReportColumnSimpleType.Normal))
            collSet.Add(New ReportColumnSimple("Test04", ReportColumnSimple.eReportColumnSimpleType.Spacer))
            collSet.Add(New ReportColumnSimple("Test05", ReportColumnSimple.eReportColumnSimpleType.Normal))
            collSet.Add(New ReportColumnSimple("Test06", ReportColumnSimple.eReportColumnSimpleType.Spacer))
        End Sub

        Public Sub InitEngine()

        End Sub

        ''' <summary>
        ''' The file name and the new-report flag must be stored before ConfigureSetup runs, because
        ''' it reads gBlnNewReport to decide which stored parts to load and receives the file name
        ''' as the definition name.
        ''' </summary>
        Public Sub InitEngine(ReportFileName As String, NewReport As Boolean)
            gStrReportDefFilename = ReportFileName
            gBlnNewReport = NewReport

            'results all list of column objects
            ConfigureSetup(ReportFileName)

        End Sub

        ''' <summary>
        ''' Runs the loading stages in a fixed order, each in its own Try, so a failure is reported
        ''' and the next stage still runs. Order matters: the column lists must exist before display
        ''' names are looked up, the stored definition must be read before layout options and row
        ''' grouping, and the parameter set must exist before the group-by fields. A failed early
        ''' stage usually makes later stages fail as well, each with its own message.
        ''' </summary>
        Public Sub ConfigureSetup(workBookFile As String)

            ' Get Current ExcelApplication Object

            Try
                ' Excel comes from the add-in's host application; if this fails, gObjWB stays
                ' Nothing and the later stages that use it throw into their own Catch blocks.
                gObjXLApp = Globals.ThisAddIn.Application
                gObjXLApp.Visible = True
                gObjWB = gObjXLApp.ActiveWorkbook
            Catch excep As Exception
                MsgBox(
                    GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_GETEXCELERROR", "Error Aquiring Excel (Configure Setup)"),
                    vbOKOnly + vbExclamation,
                    GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_GETEXCELERROR_TITLE", "Excel Error"))
            End Try
            Try
                InitColumns()
                LoadColumns()
                ' When the option is supported but disabled because of size, setting True and then
                ' False leaves ShowDetailRows False while raising PropertyChanged twice, so a
                ' bound control is notified even if the value was already False.
                If ShowDetailSupported AndAlso Not ShowDetailEnabled Then
                    ShowDetailRows = True
                    ShowDetailRows = False
                End If
            Catch ex As Exception
                AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADCOLUMNSERROR_TITLE", "Error Loading Columns"))
            End Try

            ' Only an existing report has a stored definition to read; for a new report
            ' gObjReportDef stays Nothing.
            If Not gBlnNewReport Then
                Try
                    InitReportDefinition(workBookFile)
                Catch ex As Exception
                    AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADLAYOUTERROR_TITLE", "Error Loading Layout Definition"))
                End Try
            End If
            Try
                InitLayoutOptions()
            Catch ex As Exception
                ' A timeout is reported with the message from GetRDABridgeTimeOutError instead of
                ' the exception text.
                If TypeOf ex Is TimeoutException Then
                    AppErrorHandler(GetRDABridgeTimeOutError.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADLAYOUTOPTIONSERROR_TITLE", "Error Loading Layout Options"))
                Else
                    AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADLAYOUTOPTIONSERROR_TITLE", "Error Loading Layout Options"))
                End If
            End Try
            ' Runs only when the column set has data columns; with none, RowGroupingField1 and the
            ' row lists are left as they are. If gObjCS is Nothing because InitColumns failed, the
            ' check itself throws and the Catch reports it.
            Try
                ' Try to init, just in case, load if needed.
                If gObjCS.DataColumns.Length > 0 Then
                    InitRowSet()
                    LoadRowSet()
                End If
            Catch ex As Exception
                AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADROWSETSERROR_TITLE", "Error Loading Row Set"))
            End Try
            Try
                ' Also runs for new reports, using the parameter set that InitLayoutOptions just
                ' created; it must come before LoadExtraFields, whose display-name lookups fall
                ' back on GroupByFields.
                LoadGroupByFields()
            Catch ex As Exception
                AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADGROUPBYERROR_TITLE", "Error Loading Group By fields"))
            End Try
            If Not gBlnNewReport Then
                Try
                    ' These read gObjReportDef, so they run only for an existing report; one Try
                    ' covers all five, so a failure skips the remaining ones.
                    LoadLayoutOptions()
                    LoadMeasureColumns()
                    LoadLeftColumns()
                    LoadRows()
                    LoadExtraFields()
                Catch ex As Exception
                    AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADLAYOUTDATAERROR_TITLE", "Error Loading Layout Data"))
                End Try
            End If
        End Sub

        Public Function GetReportDefinitionFilename() As String
            Return gStrReportDefFilename
        End Function

        ''' <summary>
        ''' Only changes the name used by the next SaveReportDefinition; nothing is reloaded.
        ''' </summary>
        Public Sub SetReportDefinitionFilename(ByVal Name As String)
            gStrReportDefFilename = Name
        End Sub

        ''' <summary>
        ''' Returns Nothing for an empty or Nothing formula; otherwise the column set splits the
        ''' formula into its parts.
        ''' </summary>
        Public Function GetCalcParts(Calculation As String) As List(Of Object)
            If String.IsNullOrEmpty(Calculation) Then
                Return Nothing
            Else
                Return gObjCS.GetCalculationElements(Calculation)
            End If
        End Function

        ''' <summary>
        ''' Row version of GetCalcParts: the formula is resolved against the row set named by
        ''' RowGroupingField1, read fresh from the workbook on each call.
        ''' </summary>
        Public Function GetRowCalcParts(Calculation As String) As List(Of Object)
            If String.IsNullOrEmpty(Calculation) Then
                Return Nothing
            Else
                Return New XLBI.RowSetManager(gObjWB).GetExistingRowset(RowGroupingField1).GetCalculationElements(Calculation)
            End If
        End Function

        ''' <summary>
        ''' Returns False at once for an empty formula and leaves Errors untouched. When the parse
        ''' fails, Errors becomes the heading text followed by one line per error in the form Type
        ''' (ErrorData), each ending in a line break; on success Errors is not changed.
        ''' </summary>
        Public Function ParseCalculation(Calculation As String, ByRef Errors As String) As Boolean
            If String.IsNullOrEmpty(Calculation) Then Return False

            ' The two flags are combined with Or, so the parser is told that the formula uses both
            ' the design-time current value and the run-time result of columns.
            Dim PR As XLBI.ExpressionParser.ParseResult = gObjCS.ParseCalculation(Calculation, XLBI.ColumnCalculationParser.ColumnPropertyUsedInCalc.DesignTimeCurrentValue Or XLBI.ColumnCalculationParser.ColumnPropertyUsedInCalc.RunTimeResult)

            If Not PR.Success Then
                Dim Err As String = GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_PARSEERROR_STARTTEXT", "Formula Parse Error(s):") & vbCrLf
                For Each ThisError As XLBI.ExpressionParser.ParseError In PR.Errors
                    Err = Err & ThisError.Type.ToString & " (" & ThisError.ErrorData & ")" & vbCrLf
                Next
                Errors = Err
            End If

            Return PR.Success

        End Function

        ''' <summary>
        ''' Row counterpart of ParseCalculation with the same Errors format; the row set of
        ''' RowGroupingField1 parses the formula without any column-property flags.
        ''' </summary>
        Public Function ParseRowCalculation(Calculation As String, ByRef Errors As String) As Boolean
            If String.IsNullOrEmpty(Calculation) Then Return False

            Dim PR As XLBI.ExpressionParser.ParseResult = New XLBI.RowSetManager(gObjWB).GetExistingRowset(RowGroupingField1).ParseCalculation(Calculation)

            If Not PR.Success Then
                Dim Err As String = GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_PARSEERROR_STARTTEXT", "Formula Parse Error(s):") & vbCrLf
                For Each ThisError As XLBI.ExpressionParser.ParseError In PR.Errors
                    Err = Err & ThisError.Type.ToString & " (" & ThisError.ErrorData & ")" & vbCrLf
                Next
                Errors = Err
            End If

            Return PR.Success

        End Function

        ''' <summary>
        ''' Removes the calculated column whose Name equals Id from the column set and saves it,
        ''' then drops the matching item from CustomColumns. An unknown Id changes nothing. Any
        ''' exception is shown in a message box and not rethrown; if Save throws, the CustomColumns
        ''' item is not removed.
        ''' </summary>
        Public Sub DeleteCalculation(Id As String)

            Try
                ' Exit For follows the delete so the loop stops before it enumerates the
                ' collection it has just changed.
                For Each CalcCol As XLBI.CalcColumn In gObjCS.CalcColumns
                    If CalcCol.Name = Id Then
                        gObjCS.DeleteCalcColumn(CalcCol)
                        gObjCS.Save()
                        Exit For
                    End If
                Next
                For i As Integer = 0 To CustomColumns.Count - 1
                    If CustomColumns(i).Name = Id Then
                        CustomColumns.RemoveAt(i)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.Message, vbOKOnly + vbExclamation, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_FORMULADELETEERROR", "Error Deleting Formula"))
            End Try
        End Sub

        ''' <summary>
        ''' Row counterpart of DeleteCalculation: the row is located by ID first and deleted after
        ''' the loop, then the row set is written back and the CustomRows item whose Name equals Id
        ''' is removed. An ID with no matching row leaves the workbook unchanged but still removes a
        ''' matching list item.
        ''' </summary>
        Public Sub DeleteRowCalculation(Id As String)

            Try
                Dim RowSet As XLBI.RowSet = New XLBI.RowSetManager(gObjWB).GetExistingRowset(RowGroupingField1)
                Dim Row As XLBI.RowSetRowBase = Nothing

                For i As Integer = 0 To RowSet.Rows.Count - 1
                    If RowSet.Rows(i).ID = Id Then
                        Row = RowSet.Rows(i)
                        Exit For
                    End If
                Next
                If Row IsNot Nothing Then
                    RowSet.DeleteRow(Row)
                    RowSet.SaveToWorkbook(gObjWB)
                End If
                For i As Integer = 0 To CustomRows.Count - 1
                    If CustomRows(i).Name = Id Then
                        CustomRows.RemoveAt(i)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.Message, vbOKOnly + vbExclamation, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_ROWFORMULADELETEERROR", "Error Deleting Row Formula"))
            End Try
        End Sub

        ''' <summary>
        ''' Creates or updates a calculated column in the column set, saves it, then mirrors the
        ''' result into CustomColumns. Percentage is stored as the number format 0.00%, which
        ''' LoadColumns reads back as the percentage flag; any other format, or an empty one, means
        ''' not a percentage. Errors go to a message box and are not rethrown.
        ''' </summary>
        Public Sub SaveCalculation(Calculation As String, Id As String, Name As String, NewFormula As Boolean, Percentage As Boolean, Variance As Boolean)
            Debug.Assert(NewFormula OrElse Not String.IsNullOrEmpty(Id), "Must access existing or create new column")

            Try
                If NewFormula Then
                    ' A new column gets Id as its internal name and Name as both its alias and its
                    ' design display name, and it handles division by zero.
                    Dim CalcCol As XLBI.CalcColumn = gObjCS.GetNewCalcColumn()
                    CalcCol.Name = Id
                    CalcCol.AliasName = Name
                    CalcCol.DesignDisplayNameCalc = Name
                    CalcCol.Calculation = Calculation
                    CalcCol.HandleDivByZero = True
                    If Percentage Then
                        CalcCol.CustomDefaultNumberFormat = "0.00%"
                    Else
                        CalcCol.CustomDefaultNumberFormat = ""
                    End If
                    CalcCol.IsVariance = Variance
                    gObjCS.AddCalculatedColumn(CalcCol)
                    gObjCS.Save()
                Else
                    ' The update path changes only the formula, the format and the variance flag;
                    ' the stored names stay as they were, while the CustomColumns item is rebuilt
                    ' with the Name passed in. An Id that is not found changes neither store.
                    For Each ThisCol As XLBI.CalcColumn In gObjCS.CalcColumns
                        If ThisCol.Name = Id Then
                            ThisCol.Calculation = Calculation
                            If Percentage Then
                                ThisCol.CustomDefaultNumberFormat = "0.00%"
                            Else
                                ThisCol.CustomDefaultNumberFormat = ""
                            End If
                            ThisCol.IsVariance = Variance
                            gObjCS.Save()
                            Exit For
                        End If
                    Next
                End If

                ' The list item is replaced rather than edited, so the ObservableCollection raises
                ' a replace notification for that position.
                If NewFormula Then
                    CustomColumns.Add(New cReportLayoutItemDataMetro(Id, Name, "CalcItem", Calculation, False, Percentage, Variance, "", ""))
                Else
                    For i As Integer = 0 To CustomColumns.Count - 1
                        If CustomColumns(i).Name = Id Then
                            CustomColumns(i) = New cReportLayoutItemDataMetro(Id, Name, "CalcItem", Calculation, False, Percentage, Variance, "", "")
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                MsgBox(ex.Message, vbOKOnly + vbExclamation, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_FORMULASAVEERROR", "Error Saving Formula"))
            End Try
        End Sub

        ''' <summary>
        ''' Row counterpart of SaveCalculation, working on the row set of RowGroupingField1 read
        ''' fresh from the workbook; rows have no variance option, so False is passed in that slot.
        ''' </summary>
        Public Sub SaveRowCalculation(Calculation As String, Id As String, Name As String, NewFormula As Boolean, Percentage As Boolean)
            Debug.Assert(NewFormula OrElse Not String.IsNullOrEmpty(Id), "Must access existing or create new column")

            Try
                Dim RowSet As XLBI.RowSet = New XLBI.RowSetManager(gObjWB).GetExistingRowset(RowGroupingField1)
                Dim RowCode As String = ""

                ' For a new row, the ID generated by the row set replaces the Id argument and is
                ' also used as the row code, so the CustomRows item carries the same value in its
                ' ID and row-code slots.
                If NewFormula Then
                    Dim CalcRow As New XLBI.RowSetCalcRow(Name, Calculation)
                    If Percentage Then
                        CalcRow.CustomDefaultNumberFormat = "0.00%"
                    Else
                        CalcRow.CustomDefaultNumberFormat = ""
                    End If
                    CalcRow.HandleDivByZero = True
                    CalcRow.RowCode = CalcRow.ID
                    RowCode = CalcRow.ID
                    Id = CalcRow.ID
                    RowSet.AddRow(CalcRow)
                    RowSet.SaveToWorkbook(gObjWB)
                Else
                    For Each Row As XLBI.RowSetRowBase In RowSet.Rows
                        If Row.ID = Id Then
                            ' The matched row is cast to a calculated row; if Id belongs to a data
                            ' row, the cast throws before anything is saved, and the error reaches
                            ' the message box.
                            CType(Row, XLBI.RowSetCalcRow).Calculation = Calculation
                            If Percentage Then
                                CType(Row, XLBI.RowSetCalcRow).CustomDefaultNumberFormat = "0.00%"
                            Else
                                CType(Row, XLBI.RowSetCalcRow).CustomDefaultNumberFormat = ""
                            End If
                            RowCode = Row.RowCode
                            RowSet.SaveToWorkbook(gObjWB)
                            Exit For
                        End If
                    Next
                End If

                If NewFormula Then
                    CustomRows.Add(New cReportLayoutItemDataMetro(Id, Name, "CalcItem", Calculation, False, Percentage, False, "", RowCode))
                Else
                    For i As Integer = 0 To CustomRows.Count - 1
                        If CustomRows(i).Name = Id Then
                            CustomRows(i) = New cReportLayoutItemDataMetro(Id, Name, "CalcItem", Calculation, False, Percentage, False, "", RowCode)
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                MsgBox(ex.Message, vbOKOnly + vbExclamation, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_ROWFORMULASAVEERROR", "Error Saving Row Formula"))
            End Try
        End Sub

        ''' <summary>
        ''' Builds the column set on the add-in's first sheet in design mode. When the set is empty,
        ''' it is seeded with one static column per raw column; for example, raw columns A, B and C
        ''' give static columns named A, B and C.
        ''' </summary>
        Private Sub InitColumns()
            ' Create the ColumnSet
            gObjCS = New XLBI.ColumnSet(gObjWB, Globals.ThisAddIn.GetFirstSheetName)
            gObjCS.ReportDesignMode = True

            ''NOTE: If you use a firm with the DW column but supply just "Current20YY" as the values then the DWColumnName array will be missing "ActualCurrent20YY" etc.
            ''So we need to load all columns too!

            'Set up the default columns only if the workbook does not already have a colset. If user already removed/added columns, don't set up the default ones again.
            If gObjCS.DataColumns.Length = 0 Then
                'Add the default columns to the column set as raw columns.  Make sure the static columns are created too. The RawColumns property only returns the columns from the datawarehouse.
                'Add the default columns to the column set
                For Each objColumn As XLBI.RawColumn In gObjCS.RawColumns
                    Dim StaticColumn As XLBI.StaticColumn = gObjCS.GetNewDataColumn()
                    StaticColumn.Name = objColumn.Name
                    gObjCS.AddDataColumn(StaticColumn)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Categories are stored lower-cased and only once, so adding actual twice, or Actual after
        ''' actual, keeps a single entry.
        ''' </summary>
        Private Sub AddCategory(category As String)
            If gStrCategories.Contains(category.ToLower) = False Then
                gStrCategories.Add(category.ToLower)
            End If
        End Sub

        'Jan 2019.  In the layout options categories combo on the Columns step we suppress the nil category because user doesn't want to see or select the ugly nil category.
        'However we still want to be able to set   defaults and have the defaults work for columns with a nil category.
        'So if any columns have the nill category then we remove the nill category from select-able categories.
        Private Sub FinalizeCategories()
            If gStrCategories.Contains("") Then
                gStrCategories.Remove("")
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the three column lists from gObjCS. Static columns with a name are split by
        ''' warehouse type: monetary ones go to DataColumns with a category taken from the name
        ''' prefix, and all others go to TextColumns with no category. Columns with an empty name
        ''' are skipped. Calculated columns with a name become CustomColumns items, marked as
        ''' percentages only when their format is exactly 0.00%.
        ''' </summary>
        Private Sub LoadColumns()

            ' Load the TEXT columns
            TextColumns.Clear()
            DataColumns.Clear()

            For Each oCol As XLBI.StaticColumn In gObjCS.DataColumns
                If (String.IsNullOrEmpty(oCol.Name) = False) Then
                    Dim strToolTip As String = IIf(oCol.Name = oCol.DesignDisplayName, "DataItem", "DataItem")
                    Dim strCategory As String = ""
                    ' The prefix checks ignore case and at most one can match: ActualCurrent01
                    ' gives actual, BudCur01 gives budget, BalPrev01 gives prior, and any other
                    ' monetary name keeps the empty category, which FinalizeCategories later
                    ' removes from the list.
                    If oCol.DatawarehouseType = XLBI.StaticColumn.DWTypes.MonetaryDW Then

                        If Left(oCol.Name, 6).ToUpper = "ACTUAL" Then
                            strCategory = "actual"
                        End If

                        If Left(oCol.Name, 6).ToUpper = "BUDCUR" Then
                            strCategory = "budget"
                        End If

                        If Left(oCol.Name, 7).ToUpper = "BALPREV" Then
                            strCategory = "prior"
                        End If

                        DataColumns.Add(New cReportLayoutItemDataMetro(oCol.Name, Trim(oCol.DesignDisplayName), strToolTip, "", False, False, False, strCategory, ""))
                        AddCategory(strCategory)
                    Else
                        TextColumns.Add(New cReportLayoutItemDataMetro(oCol.Name, Trim(oCol.DesignDisplayName), strToolTip, "", False, False, False, strCategory, ""))
                    End If
                End If
            Next

            FinalizeCategories()


            ' Load the calculated columns

            Dim Percentage As Boolean = False
            CustomColumns.Clear()
            For Each oCalCol As XLBI.CalcColumn In gObjCS.CalcColumns
                If (String.IsNullOrEmpty(oCalCol.Name) = False) Then
                    Percentage = False
                    If Not oCalCol.CustomDefaultNumberFormat Is Nothing Then Percentage = (oCalCol.CustomDefaultNumberFormat = "0.00%")
                    CustomColumns.Add(New cReportLayoutItemDataMetro(oCalCol.Name, Trim(oCalCol.DesignDisplayName), "CalcItem", oCalCol.Calculation, False, Percentage, oCalCol.IsVariance, "", ""))
                End If
            Next
        End Sub

        ''' <summary>
        ''' For an existing report whose definition has vertical group-by columns, takes the first
        ''' one as RowGroupingField1, looks up its display name and builds the group set for it;
        ''' otherwise nothing changes. AndAlso keeps gObjReportDef, which is Nothing for a new
        ''' report, from being read.
        ''' </summary>
        Private Sub InitGroupSet()
            If Not gBlnNewReport AndAlso gObjReportDef.VerticalGroupByColumns.Count > 0 Then
                RowGroupingField1 = gObjReportDef.VerticalGroupByColumns(0).Name
                RowGroupingField1Display = GetDisplayNameFromName(RowGroupingField1)
                gObjGS = New XLBI.RowGroupSet(gObjWB, Globals.ThisAddIn.GetFirstSheetName(), RowGroupingField1)
            End If
        End Sub

        ''' <summary>
        ''' Picks RowGroupingField1 the same way InitGroupSet does, but sets the display text to the
        ''' field name itself and builds no group set.
        ''' </summary>
        Private Sub InitRowSet()
            If Not gBlnNewReport AndAlso gObjReportDef.VerticalGroupByColumns.Count > 0 Then
                RowGroupingField1 = gObjReportDef.VerticalGroupByColumns(0).Name
                RowGroupingField1Display = RowGroupingField1
            End If
        End Sub

        ''' <summary>
        ''' Looks the name up in TextColumns, then DataColumns, then GroupByFields, taking the first
        ''' exact match; a name found only among the group-by pairs returns that pair's second item.
        ''' Returns an empty string when nothing matches, and a match with an empty display name
        ''' lets the search go on to the next list.
        ''' </summary>
        Private Function GetDisplayNameFromName(Name As String) As String

            Dim strDisplayName As String = ""

            For Each TextColumn As cReportLayoutItemDataMetro In TextColumns
                If TextColumn.Name = Name Then
                    strDisplayName = TextColumn.DisplayName
                    Exit For
                End If
            Next

            If strDisplayName = "" Then
                For Each DataColumn As cReportLayoutItemDataMetro In DataColumns
                    If DataColumn.Name = Name Then
                        strDisplayName = DataColumn.DisplayName
                        Exit For
                    End If
                Next
            End If

            If strDisplayName = "" Then
                For Each DataValue As Tuple(Of String, String) In GroupByFields
                    If DataValue.Item1 = Name Then
                        strDisplayName = DataValue.Item2
                        Exit For
                    End If
                Next
            End If

            Return strDisplayName

        End Function

        ''' <summary>
        ''' Switches the grouping field, rebuilds the group set for it on the first sheet, saves
        ''' that group set and reloads DataRows and CustomRows from it.
        ''' </summary>
        Public Sub ReloadGroupSet(NewField As String, NewFieldDisplay As String)
            RowGroupingField1 = NewField
            RowGroupingField1Display = NewFieldDisplay

            ' Refresh the group set object
            gObjGS = New XLBI.RowGroupSet(gObjWB, Globals.ThisAddIn.GetFirstSheetName(), NewField)
            gObjGS.Save()
            LoadGroupSet()
        End Sub

        ''' <summary>
        ''' Flips SwitchSign on the first data row of the RowGroupingField1 row set whose Text
        ''' equals Name, saves the row set and copies the new sign into the matching DataRows item.
        ''' Rows are matched by text, not by ID; if no row set has the field's name, or no row
        ''' matches, nothing changes.
        ''' </summary>
        Public Sub ToggleGroupSetSign(ByVal Name As String)
            Dim i As Integer = 0
            ' Get field name
            Dim Field As String = RowGroupingField1
            Dim objRSMan As New XLBI.RowSetManager(gObjWB)
            Dim objListRowsets As List(Of String) = objRSMan.GetRowsetNameList()
            ' The field name itself is looked up in the list of row-set names; -1 means no row set
            ' has that name.
            Dim iRowsetIndex As Integer = objListRowsets.IndexOf(Field)

            If iRowsetIndex >= 0 Then
                Dim objRowset As XLBI.RowSet = objRSMan.GetExistingRowset(objListRowsets(iRowsetIndex))
                For Each objRow As XLBI.RowSetRowBase In objRowset.Rows
                    If TypeOf (objRow) Is XLBI.RowSetDataRow Then
                        If CType(objRow, XLBI.RowSetDataRow).Text = Name Then
                            ' Toggle sign
                            CType(objRow, XLBI.RowSetDataRow).SwitchSign = Not CType(objRow, XLBI.RowSetDataRow).SwitchSign
                            ' i counts only the data rows before the match, because calc rows and
                            ' data rows with blank text do not advance it. DataRows(i) must therefore
                            ' hold the same data rows in the same order as LoadRowSet adds them.
                            objRowset.SaveToWorkbook(gObjWB)
                            ' Now change the group set to reflect this change
                            DataRows(i).SwitchSign = CType(objRow, XLBI.RowSetDataRow).SwitchSign
                            Exit Sub
                        End If
                        If (String.IsNullOrEmpty(Trim(CType(objRow, XLBI.RowSetDataRow).Text)) = False) Then i += 1
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Fills DataRows from the group set's data groups and CustomRows from its calculated
        ''' groups, skipping entries with an empty ID; percentages are recognised by the exact
        ''' format 0.00%. When gObjGS is Nothing, both lists keep their current contents.
        ''' </summary>
        Private Sub LoadGroupSet()
            ' Load the data columns
            If Not gObjGS Is Nothing Then
                DataRows.Clear()
                For Each oGroup As XLBI.DataGroup In gObjGS.DataGroups
                    If (String.IsNullOrEmpty(oGroup.ID) = False) Then
                        DataRows.Add(New cReportLayoutItemDataMetro(oGroup.ID, Trim(oGroup.Name), "DataItem", "", oGroup.SwitchSign, False, False, "", ""))
                    End If
                Next

                ' Load the calculated columns
                Dim Percentage As Boolean = False
                CustomRows.Clear()
                For Each oCalCol As XLBI.CalcGroup In gObjGS.CalcGroups
                    Percentage = False
                    If Not oCalCol.CustomDefaultNumberFormat Is Nothing Then Percentage = (oCalCol.CustomDefaultNumberFormat = "0.00%")
                    If (String.IsNullOrEmpty(oCalCol.ID) = False) Then
                        CustomRows.Add(New cReportLayoutItemDataMetro(oCalCol.ID, Trim(oCalCol.Name), "CalcItem", oCalCol.Calculation, False, Percentage, False, "", ""))
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Changes the grouping field and its display text, then reloads the row lists from the row
        ''' set of that name; unlike ReloadGroupSet, it saves nothing.
        ''' </summary>
        Public Sub ReloadRowSet(NewField As String, NewFieldDisplay As String)
            RowGroupingField1 = NewField
            RowGroupingField1Display = NewFieldDisplay
            LoadRowSet()
        End Sub

        ''' <summary>
        ''' Both lists are cleared before the row set is looked up, so a field with no row set of
        ''' the same name leaves them empty. Data rows with blank text are skipped, which is the
        ''' order ToggleGroupSetSign relies on; calculated rows are kept even with blank text, and
        ''' rows of any other type are ignored. Each item stores the row ID first and the row code
        ''' last.
        ''' </summary>
        Private Sub LoadRowSet()

            ' Get field name
            Dim Field As String = RowGroupingField1
            Dim objRSMan As New XLBI.RowSetManager(gObjWB)
            Dim objListRowsets As List(Of String) = objRSMan.GetRowsetNameList()
            Dim iRowsetIndex As Integer = objListRowsets.IndexOf(Field)

            DataRows.Clear()
            CustomRows.Clear()

            If iRowsetIndex >= 0 Then
                Dim objRowset As XLBI.RowSet = objRSMan.GetExistingRowset(objListRowsets(iRowsetIndex))
                For Each objRow As XLBI.RowSetRowBase In objRowset.Rows
                    If TypeOf (objRow) Is XLBI.RowSetDataRow Then
                        If (String.IsNullOrEmpty(Trim(CType(objRow, XLBI.RowSetDataRow).Text)) = False) Then
                            DataRows.Add(New cReportLayoutItemDataMetro(objRow.ID, Trim(CType(objRow, XLBI.RowSetDataRow).Text), "DataItem", "", CType(objRow, XLBI.RowSetDataRow).SwitchSign, False, False, "", objRow.RowCode))
                        End If
                    Else
                        If TypeOf (objRow) Is XLBI.RowSetCalcRow Then
                            Dim Percentage As Boolean = False
                            If Not CType(objRow, XLBI.RowSetCalcRow).CustomDefaultNumberFormat Is Nothing Then Percentage = (CType(objRow, XLBI.RowSetCalcRow).CustomDefaultNumberFormat = "0.00%")

                            CustomRows.Add(New cReportLayoutItemDataMetro(objRow.ID, Trim(CType(objRow, XLBI.RowSetCalcRow).Text), "CalcItem", CType(objRow, XLBI.RowSetCalcRow).Calculation, False, Percentage, False, "", objRow.RowCode))
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Appends one name and display-name pair per parameter, skipping parameters with a month
        ''' lookup. Nothing is cleared first, so a second call adds the same pairs again; a missing
        ''' parameter set or parameter list adds nothing.
        ''' </summary>
        Private Sub LoadGroupByFields()

            If Not gobjPS Is Nothing AndAlso Not gobjPS.Parameters Is Nothing Then
                For Each ThisParam As XLBI.Parameter In gobjPS.Parameters
                    Dim strVal As String = ThisParam.Name
                    Dim strDisplayVal As String = ThisParam.DisplayName
                    Dim IsFilter As Boolean = False
                    If ThisParam.Lookup IsNot Nothing AndAlso ThisParam.Lookup.Type = XLBI.ParameterLookup.LookupTypes.Month Then
                        IsFilter = True
                    End If
                    If Not IsFilter Then
                        gGroupByFields.Add(New Tuple(Of String, String)(strVal, strDisplayVal))
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Reads the stored definition named reportDefinitionFile from the workbook, or creates a
        ''' new one when gBlnNewReport is True; ConfigureSetup calls it only for existing reports.
        ''' </summary>
        Private Sub InitReportDefinition(reportDefinitionFile As String)
            ' Get report definition.  Need to do this before the parameters are passed to the group set.
            ' That's because the group set uses the parameters that determine the layout of the data columns (e.g. gross/net balances/movemented etc)
            Dim rptManager As New XLBI.ReportManager(gObjWB)
            If gBlnNewReport Then
                gObjReportDef = rptManager.GetNewReport(reportDefinitionFile)
            Else
                gObjReportDef = rptManager.GetExistingReport(reportDefinitionFile)
            End If

        End Sub

        ''' <summary>
        ''' Builds a brand-new definition from the current engine state rather than editing
        ''' gObjReportDef, so anything not copied here is not kept; only the measure number format,
        ''' the report heading and its style are carried over from the previous definition object.
        ''' Returns True after the definition is saved to the workbook and made current; on any
        ''' exception it returns False with the message in ErrorMessage.
        ''' </summary>
        Private Function SaveReportDefinition(ByRef ErrorMessage As String) As Boolean
            Dim blnResult As Boolean = False

            'Populate the report definition with the selections in the engine, then save.
            Try
                Dim objRepDef = New XLBI.ReportManager(gObjWB).GetNewReport(gStrReportDefFilename)

                objRepDef.IdentifierColumn = New XLBI.ReportColumn()
                ' The first identifier column becomes the main identifier, and every identifier
                ' column, the first one included, is also added to the list; an empty set of
                ' identifier columns makes this line throw, which ends in the Catch.
                objRepDef.IdentifierColumn.Name = gObjCS.IdentifierColumns(0).Name
                objRepDef.IdentifierColumn.Type = XLBI.ReportColumn.ReportColumnType.Text

                For Each tIdentCol As XLBI.StaticColumn In gObjCS.IdentifierColumns
                    objRepDef.AddIdentifierColumn(New XLBI.ReportColumn() With {
                        .Name = tIdentCol.Name,
                        .Type = XLBI.ReportColumn.ReportColumnType.Text
                    })
                Next

                'Set the filter on the report
                Dim objFilter As New XLBI.ReportFilter
                ' A filter is attached even when FilterField is empty and FilterValues has no
                ' items.
                objFilter.FilterColumn = FilterField

                For Each sFilterValue As String In FilterValues
                    Dim objFilterValue As New XLBI.ReportFilterValue
                    objFilterValue.Value = sFilterValue
                    objFilter.AddFilterValue(objFilterValue)
                Next
                objRepDef.Filter = objFilter

                'Set the options
                Dim colReportParameters As New List(Of XLBI.ReportParameter)
                ' Each layout option becomes a report parameter that holds its selected IDs as
                ' values and its selected texts as display values, in the option's own order.
                For Each CurrentOption As cReportOptionItemDataMetro In LayoutOptions
                    Dim CurrentReportParameter As New XLBI.ReportParameter
                    CurrentReportParameter.Name = CurrentOption.Name
                    CurrentReportParameter.Values = CurrentOption.SelectedIDValues.ToArray
                    CurrentReportParameter.DisplayValues = CurrentOption.SelectedValues.ToArray
                    CurrentReportParameter.Instructions = CurrentOption.Instructions
                    colReportParameters.Add(CurrentReportParameter)
                Next
                objRepDef.Parameters = colReportParameters.ToArray

                'Add the columns
                Dim oColumn As XLBI.ReportColumn
                For Each oTCB As ReportColumnSimple In LeftColumns
                    oColumn = New XLBI.ReportColumn
                    oColumn.Name = oTCB.Name
                    oColumn.Type = XLBI.ReportColumn.ReportColumnType.Text
                    objRepDef.AddLeftColumn(oColumn)
                Next

                For Each MeasureColumn As ReportColumnSimple In MeasureColumns
                    oColumn = New XLBI.ReportColumn
                    oColumn.Name = MeasureColumn.Name
                    ' Normal tiles are saved as Text columns and any other tile type as Spacer,
                    ' and group order items below use the same rule; GetSimpleRC maps them back
                    ' when loading.
                    oColumn.Type = IIf(MeasureColumn.Type = ReportColumnSimple.eReportColumnSimpleType.Normal, XLBI.ReportColumn.ReportColumnType.Text, XLBI.ReportColumn.ReportColumnType.Spacer)
                    objRepDef.AddMeasureColumn(oColumn)
                Next

                For Each ThisRow As ReportColumnSimple In Rows
                    Dim oGroupOrder As New XLBI.ReportGroupOrderItem
                    oGroupOrder.ID = ThisRow.Name
                    oGroupOrder.Type = IIf(ThisRow.Type = ReportColumnSimple.eReportColumnSimpleType.Normal, XLBI.ReportColumn.ReportColumnType.Text, XLBI.ReportColumn.ReportColumnType.Spacer)
                    objRepDef.AddCustomGroupOrderItem(oGroupOrder)
                Next

                ' Set the number format for measure columns
                ' Don't overwrite what's here
                If Not gObjReportDef Is Nothing Then
                    ' Heading, heading style and measure number format come from the definition
                    ' loaded or saved earlier; a report saved for the first time gets the built-in
                    ' number format instead and no heading.
                    objRepDef.DefaultMeasureColsNumberFormat = gObjReportDef.DefaultMeasureColsNumberFormat
                    objRepDef.ReportHeading = gObjReportDef.ReportHeading
                    objRepDef.ReportHeadingStyle = gObjReportDef.ReportHeadingStyle
                Else
                    objRepDef.DefaultMeasureColsNumberFormat = "### ### ###;[Red](### ### ###)"
                End If

                ' Header and footer regions are cleared on every save.
                objRepDef.HeaderRegion = Nothing
                objRepDef.FooterRegion = Nothing

                'Add any extra values
                If Not String.IsNullOrEmpty(PageField) Then
                    Dim colPageField As New XLBI.ReportColumn
                    colPageField.Name = PageField
                    objRepDef.PageField = colPageField
                End If

                ' For the segment field, the display values and ID values of the layout option
                ' with the same name, compared ignoring case, are stored too, but only when both
                ' lists exist, are not empty and have the same length. If several options match,
                ' the last one wins; with no match, only the column is set.
                If Not String.IsNullOrEmpty(SegmentField) Then
                    Dim colHorizontalField As New XLBI.ReportColumn
                    colHorizontalField.Name = SegmentField
                    objRepDef.HorizontalGroupByColumn = colHorizontalField
                    'Add display values and actual values
                    If Not LayoutOptions Is Nothing AndAlso LayoutOptions.Count > 0 Then
                        'Try and find the option corresponding to the value of HorizSegmentField
                        For Each CurrentOption As cReportOptionItemDataMetro In LayoutOptions
                            If Not String.IsNullOrEmpty(CurrentOption.Name) _
                               AndAlso CurrentOption.Name.ToUpper = SegmentField.ToUpper _
                               AndAlso Not CurrentOption.SelectedValues Is Nothing _
                               AndAlso Not CurrentOption.SelectedIDValues Is Nothing _
                               AndAlso CurrentOption.SelectedValues.Count > 0 _
                               AndAlso CurrentOption.SelectedIDValues.Count > 0 _
                               AndAlso CurrentOption.SelectedIDValues.Count = CurrentOption.SelectedValues.Count Then

                                'We cannot rely upon the value of CurrentOption.DisplayValues being sorted in the same order as the ID values
                                'In almost every case the mapping will probably be correct as items are usually chosen in ID order by sage space,
                                'but we can make a bit more effort to ensure that the order is the same.

                                'This order will be correct as we get it from the default param values which will be correct from selecteditems which is in ID order by a stored proc.
                                objRepDef.HorizontalGroupByDisplayValues = CurrentOption.SelectedValues.ToArray
                                'This order will have been remapped to match the order of the values so it can be wrong, but any way you order it the mapping will be corrupt.
                                objRepDef.HorizontalGroupByValues = CurrentOption.SelectedIDValues.ToArray
                            End If
                        Next
                    End If
                End If

                ' Grouping fields are added in the order 1, 2, 3 with empty ones skipped, so the
                ' saved list has no gaps: fields Dept, empty and Region are saved as [Dept,
                ' Region], and LoadExtraFields then reads Region back as RowGroupingField2.
                Dim colRowValues As New List(Of XLBI.ReportColumn)
                If Not String.IsNullOrEmpty(RowGroupingField1) Then
                    Dim colVertical1 As New XLBI.ReportColumn
                    colVertical1.Name = RowGroupingField1
                    colRowValues.Add(colVertical1)
                End If
                If Not String.IsNullOrEmpty(RowGroupingField2) Then
                    Dim colVertical2 As New XLBI.ReportColumn
                    colVertical2.Name = RowGroupingField2
                    colRowValues.Add(colVertical2)
                End If
                If Not String.IsNullOrEmpty(RowGroupingField3) Then
                    Dim colVertical3 As New XLBI.ReportColumn
                    colVertical3.Name = RowGroupingField3
                    colRowValues.Add(colVertical3)
                End If
                For Each colVertical As XLBI.ReportColumn In colRowValues
                    objRepDef.AddGroupByColumn(colVertical)
                Next

                ' The stored tree name ends in .tre: Main becomes Main.tre, while Main.tre or
                ' Main.TRE is kept as given, because the check ignores case.
                If Not String.IsNullOrEmpty(ReportingTreeField) Then
                    If ReportingTreeField.ToLower.EndsWith(".tre") Then
                        objRepDef.ReportingTreeName = ReportingTreeField
                    Else
                        objRepDef.ReportingTreeName = ReportingTreeField & ".tre"
                    End If
                End If

                objRepDef.ShowDetailRows = ShowDetailRows

                objRepDef.SubtotalsAtBottom = ShowSubtotalsAtBottom

                objRepDef.ExcludeZeroDetailRows = ExcludeZeroDetailRows

                ' The new definition replaces gObjReportDef only after the workbook save succeeds,
                ' so after a failed save the old heading and format are still there for the next
                ' attempt.
                objRepDef.SaveToWorkbook(gObjWB)

                gObjReportDef = objRepDef

                blnResult = True

            Catch ex As Exception
                blnResult = False
                ErrorMessage = ex.Message
            End Try

            Return blnResult
        End Function

        ''' <summary>
        ''' Text maps to Normal and every other column type maps to Spacer, the reverse of the
        ''' mapping used when saving.
        ''' </summary>
        Private Function GetSimpleRC(Name As String, Type As XLBI.ReportColumn.ReportColumnType) As ReportColumnSimple
            Return New ReportColumnSimple(Name, IIf(Type = XLBI.ReportColumn.ReportColumnType.Text, ReportColumnSimple.eReportColumnSimpleType.Normal, ReportColumnSimple.eReportColumnSimpleType.Spacer))
        End Function

        ''' <summary>
        ''' This loader and the two below it replace their lists with the stored measure columns,
        ''' left columns and custom group order items, in the stored order.
        ''' </summary>
        Private Sub LoadMeasureColumns()
            MeasureColumns.Clear()
            For Each colTheseColumns As XLBI.ReportColumn In gObjReportDef.MeasureColumns
                MeasureColumns.Add(GetSimpleRC(colTheseColumns.Name, colTheseColumns.Type))
            Next
        End Sub

        Private Sub LoadLeftColumns()
            LeftColumns.Clear()
            For Each oColumn As XLBI.ReportColumn In gObjReportDef.LeftColumns
                LeftColumns.Add(GetSimpleRC(oColumn.Name, oColumn.Type))
            Next
        End Sub

        Private Sub LoadRows()
            Rows.Clear()
            For Each oCGOI As XLBI.ReportGroupOrderItem In gObjReportDef.CustomGroupOrderItems
                Rows.Add(GetSimpleRC(oCGOI.ID, oCGOI.Type))
            Next
        End Sub

        ''' <summary>
        ''' Copies the page, segment, filter, grouping, tree and option settings from gObjReportDef
        ''' into the engine. Display names come from GetDisplayNameFromName, so TextColumns,
        ''' DataColumns and GroupByFields must already be loaded.
        ''' </summary>
        Private Sub LoadExtraFields()
            ' Get page field
            Dim cPField As XLBI.ReportColumn = gObjReportDef.PageField
            If Not cPField Is Nothing Then
                PageField = cPField.Name
                PageFieldDisplay = GetDisplayNameFromName(PageField)
            End If

            ' Get segment field
            Dim cSegment As XLBI.ReportColumn = gObjReportDef.HorizontalGroupByColumn
            If Not cSegment Is Nothing Then
                SegmentField = cSegment.Name
                SegmentFieldDisplay = GetDisplayNameFromName(SegmentField)
            End If

            Dim oRFilter As XLBI.ReportFilter = gObjReportDef.Filter
            ' Stored filter values are appended to FilterValues without clearing it first.
            If Not oRFilter Is Nothing Then
                FilterField = oRFilter.FilterColumn
                For Each oFilterValue As XLBI.ReportFilterValue In oRFilter.FilterValues
                    FilterValues.Add(oFilterValue.Value)
                Next

            End If

            ' Index 0 is skipped here because InitRowSet already set RowGroupingField1 from it;
            ' indexes above 2 have no field and are ignored.
            Dim arrColumns() As XLBI.ReportColumn = gObjReportDef.VerticalGroupByColumns

            For i As Integer = 0 To arrColumns.Length - 1

                Dim cRowCol As XLBI.ReportColumn = arrColumns(i)
                If Not cRowCol Is Nothing Then
                    Select Case i

                        Case 1
                            RowGroupingField2 = cRowCol.Name
                            RowGroupingField2Display = GetDisplayNameFromName(RowGroupingField2)

                        Case 2
                            RowGroupingField3 = cRowCol.Name
                            RowGroupingField3Display = GetDisplayNameFromName(RowGroupingField3)
                    End Select
                End If
            Next

            ' Get reporting tree
            If Not String.IsNullOrEmpty(gObjReportDef.ReportingTreeName) Then
                ' A stored name such as Main.tre is cut at its last dot to Main before the
                ' existence check. If the tree is gone, the field is cleared, InvalidReportingTree
                ' is set with a message, and the definition is saved at once without the tree
                ' name, so the removal persists even if the layout is never saved.
                Dim strReportingTree As String = gObjReportDef.ReportingTreeName
                If strReportingTree.ToLower.EndsWith(".tre") Then
                    strReportingTree = strReportingTree.Substring(0, strReportingTree.LastIndexOf("."))
                End If
                If DoesReportingTreeExist(strReportingTree) Then
                    ReportingTreeField = strReportingTree
                Else
                    InvalidReportingTree = True
                    ReportingTreeMissingMsg = String.Format(GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_TREEMISSINGERROR", "The Reporting Tree ""{0}"" cannot be found and has been removed from this layout."), strReportingTree)
                    ReportingTreeField = ""
                    gObjReportDef.ReportingTreeName = ""
                    gObjReportDef.SaveToWorkbook(gObjWB)
                End If
            End If

            ShowSubtotalsAtBottom = gObjReportDef.SubtotalsAtBottom

            ExcludeZeroDetailRows = gObjReportDef.ExcludeZeroDetailRows

            ' A stored ShowDetailRows value is kept only while the option is enabled; otherwise it
            ' is forced to False, so a disabled option cannot be saved as switched on.
            If Not ShowDetailEnabled Then
                ShowDetailRows = False
            Else
                ShowDetailRows = gObjReportDef.ShowDetailRows
            End If

        End Sub

        ''' <summary>
        ''' Creates the parameter set; for an existing report, its values are first loaded from
        ''' gObjReportDef. Each parameter then becomes a layout option carrying the instructions
        ''' stored for the same name, and the options are appended to LayoutOptions without clearing
        ''' it.
        ''' </summary>
        Private Sub InitLayoutOptions()
            ' Create the ParameterSet. Layout options are actually just report parameters with a rowtype of TM.
            gobjPS = New XLBI.ParameterSet()
            If Not gBlnNewReport Then
                gobjPS.LoadParameterValuesFromParametersInReportDefinition(gObjReportDef)
            End If

            For Each objPParam As XLBI.Parameter In gobjPS.Parameters
                gStrLayoutOptions.Add(New cReportOptionItemDataMetro(objPParam, "") With {.Instructions = GetReportParameterInstructions(objPParam.Name)})
            Next

        End Sub

        ''' <summary>
        ''' Returns the instructions of the first stored parameter that has this name and
        ''' non-Nothing instructions, or an empty string when there is no definition, no parameter
        ''' list or no match.
        ''' </summary>
        Private Function GetReportParameterInstructions(parameterName As String) As String
            If Not gObjReportDef Is Nothing AndAlso Not gObjReportDef.Parameters Is Nothing Then
                For Each oParameter As XLBI.ReportParameter In gObjReportDef.Parameters
                    If oParameter.Name = parameterName AndAlso Not oParameter.Instructions Is Nothing Then
                        Return oParameter.Instructions
                    End If
                Next
            End If
            Return ""
        End Function

        Private Sub LoadLayoutOptions()

        End Sub

        ''' <summary>
        ''' Turns a comma-separated list into row indexes: for each item, the first row that holds a
        ''' value whose text equals the item is added. For example, A,B against rows {X, A} and {B}
        ''' gives [0, 1]. Items that match nothing add no index, a repeated item adds the same index
        ''' twice, and spaces after commas are kept, so A, B searches for a B with a leading space.
        ''' </summary>
        Private Function GetSelectedIndicesFromResultSet(ValueString As String, ResultSet As ValmeVex.Data.MemoryDB.IResultSet) As List(Of Integer)
            Dim selectedIndices As List(Of Integer) = New List(Of Integer)
            'selectedValues is a comma delimited string to be converted to a List
            Dim fullMatch As Boolean = False
            For Each selectedItem As String In ValueString.Split(","c)
                fullMatch = False
                For resultSetRowIndex As Integer = 0 To ResultSet.Rows.Count - 1
                    ' The inner Exit For only leaves the value loop; fullMatch then stops the row
                    ' loop, so each item yields at most one index.
                    For Each resultSetValue In ResultSet.Rows(resultSetRowIndex).Values
                        If CStr(resultSetValue) = selectedItem Then
                            selectedIndices.Add(resultSetRowIndex)
                            fullMatch = True
                            Exit For
                        End If
                    Next
                    If fullMatch Then
                        Exit For
                    End If
                Next
            Next
            Return selectedIndices
        End Function

        ''' <summary>
        ''' Saves the definition and reports the outcome through events, returning the save result.
        ''' Silent only suppresses LayoutSaved; the ribbon menus and the add-in's integration
        ''' layouts are refreshed after every successful save, and LayoutSaveError is raised on any
        ''' failure.
        ''' </summary>
        Public Function SaveLayout(Silent As Boolean) As Boolean

            Dim SaveLayoutError As String = ""

            Dim blnResult As Boolean = SaveReportDefinition(SaveLayoutError)

            If blnResult Then
                If Not Silent Then RaiseEvent LayoutSaved()
                UpdateRibbonMenus()
                Globals.ThisAddIn.UpdateIntegrationLayouts()
            Else
                RaiseEvent LayoutSaveError(SaveLayoutError)
            End If

            Return blnResult

        End Function

        ''' <summary>
        ''' Rebuilds RowSets from the row-set names of the workbook passed in, which need not be
        ''' gObjWB; each entry gets the name and an empty second value.
        ''' </summary>
        Public Sub RefreshRowSets(ByRef workbook As Microsoft.Office.Interop.Excel.Workbook)
            Dim objRSMan As New XLBI.RowSetManager(workbook)
            Dim objListRowsets As List(Of String) = objRSMan.GetRowsetNameList()

            gRowSets.Clear()
            For Each rowset As String In objListRowsets
                gRowSets.Add(New NET.WpfUI.Publishing.RowSetsMeta(rowset, ""))
            Next
        End Sub
    End Class
End Namespace
