' Backs a report layout designer by loading the column set, row group set and saved report
' definition of the active workbook into observable lists that a bound view can show, and by
' writing the edited layout back. InitEngine records the definition name and new-report flag, then
' ConfigureSetup builds the state in a fixed order: workbook, columns, saved definition, row
' groups, and then the definition's placed columns, rows and extra fields. Formula edits go to the
' column set or group set first and are then mirrored into CustomColumns or CustomRows. SaveLayout
' rebuilds a whole definition from the current properties, stores it in the workbook and reports
' the outcome through LayoutSaved or LayoutSaveError.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Send2SyracuseForReportingServices
Imports MeldeRen.ViewModel.Commands
Imports System.Linq
Imports Evdavia.XLBI

Namespace Evdavia.Engines
    ''' <summary>
    ''' All members share state through the fields below. ConfigureSetup, reached through
    ''' InitEngine, must run before any formula, grouping or save method, because those methods use
    ''' the workbook, column set or group set that it creates.
    ''' </summary>
    Public Class cReportLayout
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Delegate Sub LayoutSavedEventHandler()
        ''' <summary>
        ''' SaveLayout raises this after a successful save, unless the caller asked for a silent
        ''' save.
        ''' </summary>
        Public Event LayoutSaved As LayoutSavedEventHandler

        Delegate Sub LayoutSaveErrorEventHandler(ErrorMessage As String)
        ''' <summary>
        ''' SaveLayout raises this with the exception message captured in SaveReportDefinition, on
        ''' every failed save whether silent or not.
        ''' </summary>
        Public Event LayoutSaveError As LayoutSaveErrorEventHandler


        ''' <summary>
        ''' Late-bound reference to the add-in's host application. Its Visible and ActiveWorkbook
        ''' members are reached through Object, so they are resolved only at run time.
        ''' </summary>
        Private gObjXLApp As Object

        ''' <summary>
        ''' Every column set, group set and report manager here is built on this workbook. It is
        ''' taken from the active workbook once in ConfigureSetup and reused afterwards.
        ''' </summary>
        Private gObjWB As Object
        ''' <summary>
        ''' Column set for the first sheet; it is the source of DataColumns and CustomColumns and
        ''' the target of column formula edits.
        ''' </summary>
        Private gObjCS As ColumnSet
        ''' <summary>
        ''' Row group set keyed on RowGroupingField1. It stays Nothing until InitGroupSet finds a
        ''' saved grouping or ReloadGroupSet is called, and the row formula methods dereference it.
        ''' </summary>
        Private gObjGS As RowGroupSet
        ''' <summary>
        ''' Holds the definition loaded for an existing report, or the last one written by
        ''' SaveReportDefinition. It is Nothing for a new report until the first successful save.
        ''' </summary>
        Private gObjReportDef As ReportDefinition
        Private gStrReportDefFilename As String
        ''' <summary>
        ''' When True, ConfigureSetup skips reading a saved definition and does not build the row
        ''' group set from one.
        ''' </summary>
        Private gBlnNewReport As Boolean

        ''' <summary>
        ''' Lists shown to the view: plain data items and formula items, for columns and for rows.
        ''' Each is filled from the column set or group set and kept in step with it by the save and
        ''' delete methods.
        ''' </summary>
        Private gStrDataColumns As ObservableCollection(Of cReportLayoutItemData)
        Private gStrCustomColumns As ObservableCollection(Of cReportLayoutItemData)
        Private gStrDataRows As ObservableCollection(Of cReportLayoutItemData)
        Private gStrCustomRows As ObservableCollection(Of cReportLayoutItemData)

        ''' <summary>
        ''' Placed columns and rows of the layout. SaveReportDefinition writes them back in list
        ''' order, so the order of each list is the order in the report.
        ''' </summary>
        Private gStrMeasureColumns As ObservableCollection(Of ReportColumnSimple)
        Private gStrLeftColumns As ObservableCollection(Of ReportColumnSimple)
        Private gStrRows As ObservableCollection(Of ReportColumnSimple)

        ''' <summary>
        ''' Field names used to build the definition. An empty string means the field is not set,
        ''' and SaveReportDefinition leaves it out.
        ''' </summary>
        Private gStrPageField As String = ""
        Private gStrSegmentField As String = ""
        Private gStrFilterField As String = ""
        Private gStrRowGroupingField1 As String = ""
        Private gStrRowGroupingField2 As String = ""
        Private gStrRowGroupingField3 As String = ""

        ''' <summary>
        ''' Display counterparts of the fields above, looked up in DataColumns through
        ''' GetDisplayNameFromName; they are never written into the definition.
        ''' </summary>
        Private gStrPageFieldDisplay As String = ""
        Private gStrSegmentFieldDisplay As String = ""
        Private gStrRowGroupingField1Display As String = ""
        Private gStrRowGroupingField2Display As String = ""
        Private gStrRowGroupingField3Display As String = ""
        ''' <summary>
        ''' Holds the tree name without its ".tre" suffix: SaveReportDefinition adds the suffix and
        ''' LoadExtraFields strips it.
        ''' </summary>
        Private gStrReportingTreeField As String = ""

        ''' <summary>
        ''' LoadExtraFields sets this message when the saved tree is not found, so the view can show
        ''' it alongside InvalidReportingTree.
        ''' </summary>
        Private gStrReportingTreeMissingMsg As String = ""
        Private gCollFilterValues As Collection(Of String)

        Private gBlnInvalidReportingTree As Boolean = False

        Public Property ReportingTreeMissingMsg As String
            Get
                Return gStrReportingTreeMissingMsg
            End Get
            Set(value As String)
                gStrReportingTreeMissingMsg = value
            End Set
        End Property


        Public Property CustomColumns() As ObservableCollection(Of cReportLayoutItemData)
            Get
                Return gStrCustomColumns
            End Get
            Set(ByVal value As ObservableCollection(Of cReportLayoutItemData))
                gStrCustomColumns = value
            End Set
        End Property


        Public Property DataColumns() As ObservableCollection(Of cReportLayoutItemData)
            Get
                Return gStrDataColumns
            End Get
            Set(ByVal value As ObservableCollection(Of cReportLayoutItemData))
                gStrDataColumns = value
            End Set
        End Property

        Public Property DataRows() As ObservableCollection(Of cReportLayoutItemData)
            Get
                Return gStrDataRows
            End Get
            Set(ByVal value As ObservableCollection(Of cReportLayoutItemData))
                gStrDataRows = value
            End Set
        End Property
        Public Property CustomRows() As ObservableCollection(Of cReportLayoutItemData)
            Get
                Return gStrCustomRows
            End Get
            Set(ByVal value As ObservableCollection(Of cReportLayoutItemData))
                gStrCustomRows = value
            End Set
        End Property

        Public Property MeasureColumns() As ObservableCollection(Of ReportColumnSimple)
            Get
                Return gStrMeasureColumns
            End Get
            Set(ByVal value As ObservableCollection(Of ReportColumnSimple))
                gStrMeasureColumns = value
            End Set
        End Property
        Public Property LeftColumns() As ObservableCollection(Of ReportColumnSimple)
            Get
                Return gStrLeftColumns
            End Get
            Set(ByVal value As ObservableCollection(Of ReportColumnSimple))
                gStrLeftColumns = value
            End Set
        End Property
        Public Property Rows() As ObservableCollection(Of ReportColumnSimple)
            Get
                Return gStrRows
            End Get
            Set(ByVal value As ObservableCollection(Of ReportColumnSimple))
                gStrRows = value
            End Set
        End Property


        Public Property PageField As String
            Get
                Return gStrPageField
            End Get
            Set(ByVal value As String)
                gStrPageField = value
            End Set
        End Property

        Public Property FilterField As String
            Get
                Return gStrFilterField
            End Get
            Set(ByVal value As String)
                gStrFilterField = value
            End Set
        End Property

        ''' <summary>
        ''' The setter replaces the whole collection; LoadExtraFields and SaveReportDefinition work
        ''' on whichever collection is current at the time.
        ''' </summary>
        Public Property FilterValues As Collection(Of String)
            Get
                Return gCollFilterValues
            End Get
            Set(ByVal value As Collection(Of String))
                gCollFilterValues = value
            End Set
        End Property

        Public Property SegmentField As String
            Get
                Return gStrSegmentField
            End Get
            Set(ByVal value As String)
                gStrSegmentField = value
            End Set
        End Property

        ''' <summary>
        ''' Only the first grouping field keys the row group set; fields 2 and 3 are only saved into
        ''' the definition and read back from it.
        ''' </summary>
        Public Property RowGroupingField1 As String
            Get
                Return gStrRowGroupingField1
            End Get
            Set(ByVal value As String)
                gStrRowGroupingField1 = value
            End Set
        End Property

        Public Property RowGroupingField2 As String
            Get
                Return gStrRowGroupingField2
            End Get
            Set(ByVal value As String)
                gStrRowGroupingField2 = value
            End Set
        End Property

        Public Property RowGroupingField3 As String
            Get
                Return gStrRowGroupingField3
            End Get
            Set(ByVal value As String)
                gStrRowGroupingField3 = value
            End Set
        End Property

        Public Property PageFieldDisplay As String
            Get
                Return gStrPageFieldDisplay
            End Get
            Set(ByVal value As String)
                gStrPageFieldDisplay = value
            End Set
        End Property

        Public Property SegmentFieldDisplay As String
            Get
                Return gStrSegmentFieldDisplay
            End Get
            Set(ByVal value As String)
                gStrSegmentFieldDisplay = value
            End Set
        End Property

        Public Property RowGroupingField1Display As String
            Get
                Return gStrRowGroupingField1Display
            End Get
            Set(ByVal value As String)
                gStrRowGroupingField1Display = value
            End Set
        End Property

        Public Property RowGroupingField2Display As String
            Get
                Return gStrRowGroupingField2Display
            End Get
            Set(ByVal value As String)
                gStrRowGroupingField2Display = value
            End Set
        End Property

        Public Property RowGroupingField3Display As String
            Get
                Return gStrRowGroupingField3Display
            End Get
            Set(ByVal value As String)
                gStrRowGroupingField3Display = value
            End Set
        End Property
        Public Property ReportingTreeField As String
            Get
                Return gStrReportingTreeField
            End Get
            Set(ByVal value As String)
                gStrReportingTreeField = value
            End Set
        End Property

        Public Property InvalidReportingTree As Boolean
            Get
                Return gBlnInvalidReportingTree
            End Get
            Set(value As Boolean)
                gBlnInvalidReportingTree = value
            End Set
        End Property

        ''' <summary>
        ''' Every list is created empty here, so the getters do not return Nothing even before
        ''' ConfigureSetup runs. Sample data is added only when IsInDesignMode reports True, which
        ''' lets a designer preview the bound lists.
        ''' </summary>
        Public Sub New()

            gStrDataColumns = New ObservableCollection(Of cReportLayoutItemData)
            gStrCustomColumns = New ObservableCollection(Of cReportLayoutItemData)
            gStrDataRows = New ObservableCollection(Of cReportLayoutItemData)
            gStrCustomRows = New ObservableCollection(Of cReportLayoutItemData)

            gStrMeasureColumns = New ObservableCollection(Of ReportColumnSimple)
            gStrLeftColumns = New ObservableCollection(Of ReportColumnSimple)
            gStrRows = New ObservableCollection(Of ReportColumnSimple)

            gCollFilterValues = New Collection(Of String)

            If IsInDesignMode() Then LoadDummyData()

        End Sub

        ''' <summary>
        ''' Fills the lists with design-time sample content: six data and six formula columns
        ''' through FillCollection, and twelve data rows in two tagged groups. The workbook is not
        ''' touched.
        ''' </summary>
        Private Sub LoadDummyData()

            FillCollection(gStrDataColumns, "DataItem")
            FillCollection(gStrCustomColumns, "CalcItem")

            gStrDataRows.Add(New cReportLayoutItemData("Current01", "Curr 01", "Orange", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Current02", "Curr 02", "Orange", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Current03", "Curr 03", "Orange", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Current04", "Curr 04", "Orange", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Current05", "Curr 05", "Orange", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Current06", "Curr 06", "Orange", "", False, False, False))

            gStrDataRows.Add(New cReportLayoutItemData("Balance01", "Bal 01", "Red", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Balance02", "Bal 02", "Red", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Balance03", "Bal 03", "Red", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Balance04", "Bal 04", "Red", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Balance05", "Bal 05", "Red", "", False, False, False))
            gStrDataRows.Add(New cReportLayoutItemData("Balance06", "Bal 06", "Red", "", False, False, False))

        End Sub
        ''' <summary>
        ''' Adds six sample items named Test01 to Test06, each carrying the given Tag.
        ''' </summary>
        Private Sub FillCollection(ByRef collSet As ObservableCollection(Of cReportLayoutItemData), ByVal Tag As String)

            collSet.Add(New cReportLayoutItemData("Test01", "Test01", Tag, "", False, False, False))
            collSet.Add(New cReportLayoutItemData("Test02", "Test02", Tag, "", False, False, False))
            collSet.Add(New cReportLayoutItemData("Test03", "Test03", Tag, "", False, False, False))
            collSet.Add(New cReportLayoutItemData("Test04", "Test04", Tag, "", False, False, False))
            collSet.Add(New cReportLayoutItemData("Test05", "Test05", Tag, "", False, False, False))
            collSet.Add(New cReportLayoutItemData("Test06", "Test06", Tag, "", False, False, False))

        End Sub

        Private Sub FillTileCollection(ByRef collSet As ObservableCollection(Of ReportColumnSimple))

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
        ''' Both fields are stored before ConfigureSetup runs, because ConfigureSetup and
        ''' SaveReportDefinition read them.
        ''' </summary>
        Public Sub InitEngine(ReportFileName As String, NewReport As Boolean)

            gStrReportDefFilename = ReportFileName
            gBlnNewReport = NewReport
            ConfigureSetup(ReportFileName)

        End Sub

        ''' <summary>
        ''' Builds all engine state in stages, each with its own Try, so a failure is reported to
        ''' the user and the later stages still run. The order matters: the workbook must exist
        ''' before the column set, the saved definition must load before InitGroupSet reads its
        ''' grouping, and DataColumns must be filled before InitGroupSet and LoadExtraFields look up
        ''' display names.
        ''' </summary>
        Public Sub ConfigureSetup(ByVal workBookFile As String)


            Try
                ' A failure here shows a message box and does not stop the stages that follow.
                gObjXLApp = Globals.ThisAddIn.Application
                gObjXLApp.Visible = True
                gObjWB = gObjXLApp.ActiveWorkbook
            Catch ex As Exception
                MsgBox(GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_GETEXCELERROR", "Error Aquiring Excel (Configure Setup)"), vbOKOnly + vbExclamation, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_GETEXCELERROR_TITLE", "Excel Error"))
            End Try

            Try
                InitColumns()
                LoadColumns()
            Catch ex As Exception
                AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADCOLUMNSERROR_TITLE", "Error Loading Columns"))
            End Try

            ' Only an existing report has a saved definition to read; for a new report
            ' gObjReportDef stays Nothing.
            If gBlnNewReport = False Then
                Try
                    InitReportDefinition(workBookFile)
                Catch ex As Exception
                    AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADLAYOUTERROR_TITLE", "Error Loading Layout Definition"))
                End Try
            End If
            Try
                ' The row group set is built only when the column set has data columns. With none,
                ' gObjGS stays Nothing and DataRows and CustomRows stay empty.
                If gObjCS.DataColumns.Length > 0 Then
                    InitGroupSet()
                    LoadGroupSet()
                End If
            Catch ex As Exception
                AppErrorHandler(ex.Message, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_LOADGROUPSETERROR_TITLE", "Error Loading GroupSet"))
            End Try

            ' These loaders all read gObjReportDef, so they run only for existing reports. If the
            ' definition failed to load above, the resulting exception is caught here and shown as
            ' a layout data error.
            If gBlnNewReport = False Then
                Try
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


            GetReportDefinitionFilename = gStrReportDefFilename
        End Function

        ''' <summary>
        ''' Changes the name that the next SaveReportDefinition passes to GetNewReport.
        ''' </summary>
        Public Sub SetReportDefinitionFilename(ByVal Name As String)
            gStrReportDefFilename = Name

        End Sub
        ''' <summary>
        ''' Returns Nothing for a null or empty formula without touching the column set; otherwise
        ''' the column set splits the formula into its elements.
        ''' </summary>
        Public Function GetCalcParts(ByVal Calculation As String) As List(Of Object)
            If String.IsNullOrEmpty(Calculation) = True Then
                GetCalcParts = Nothing
            Else
                GetCalcParts = gObjCS.GetCalculationElements(Calculation)
            End If
        End Function
        ''' <summary>
        ''' Same contract as GetCalcParts, but it works against the row group set, which must
        ''' already have been built by InitGroupSet or ReloadGroupSet.
        ''' </summary>
        Public Function GetRowCalcParts(ByVal Calculation As String) As List(Of Object)
            If String.IsNullOrEmpty(Calculation) = True Then
                GetRowCalcParts = Nothing
            Else
                GetRowCalcParts = gObjGS.GetCalculationElements(Calculation)
            End If
        End Function

        ''' <summary>
        ''' Validates a column formula and returns the parser's success flag. An empty formula
        ''' returns False and leaves Errors untouched. On failure, Errors is replaced by a header
        ''' line followed by one line per error. On success, Errors keeps whatever the caller passed
        ''' in.
        ''' </summary>
        Public Function ParseCalculation(ByVal Calculation As String, ByRef Errors As String) As Boolean

            If String.IsNullOrEmpty(Calculation) = True Then
                ParseCalculation = False
            Else
                Dim Results As ExpressionParser.ParseResult
                Results = gObjCS.ParseCalculation(Calculation, ColumnCalculationParser.ColumnPropertyUsedInCalc.Formula Or ColumnCalculationParser.ColumnPropertyUsedInCalc.Filter)

                If Results.Success = False Then
                    Dim strTmp As String
                    strTmp = GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_PARSEERROR_STARTTEXT", "Formula Parse Error(s):") & vbCrLf
                    For Each ErrItem As ExpressionParser.ParseError In Results.Errors
                        ' Each error adds one line, written as its type followed by its data in
                        ' parentheses, so two errors give three lines in all: the header plus two.
                        strTmp = strTmp & ErrItem.Type.ToString & " (" & ErrItem.ErrorData & ")" & vbCrLf
                    Next
                    Errors = strTmp
                End If
                ParseCalculation = Results.Success
            End If
        End Function
        ''' <summary>
        ''' Row counterpart of ParseCalculation, with the same empty-input and Errors behaviour, but
        ''' it parses with the row group set, which must exist.
        ''' </summary>
        Public Function ParseRowCalculation(ByVal Calculation As String, ByRef Errors As String) As Boolean

            If String.IsNullOrEmpty(Calculation) = True Then
                ParseRowCalculation = False
            Else
                Dim Results As ExpressionParser.ParseResult
                Results = gObjGS.ParseCalculation(Calculation)

                If Results.Success = False Then
                    Dim strTmp As String
                    strTmp = GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_PARSEERROR_STARTTEXT", "Formula Parse Error(s):") & vbCrLf
                    For Each ErrItem As ExpressionParser.ParseError In Results.Errors
                        strTmp = strTmp & ErrItem.Type.ToString & " (" & ErrItem.ErrorData & ")" & vbCrLf
                    Next
                    Errors = strTmp
                End If
                ParseRowCalculation = Results.Success
            End If
        End Function
        ''' <summary>
        ''' Removes a column formula by Id from the column set, saves the set, then removes the
        ''' matching item from CustomColumns. An Id found in neither list does nothing. Any
        ''' exception is shown in a message box, and the steps after it are skipped.
        ''' </summary>
        Public Sub DeleteCalculation(Id As String)
            Try
                For Each calcCol As CalcColumn In gObjCS.CalcColumns
                    If calcCol.Name = Id Then
                        gObjCS.DeleteCalcColumn(calcCol)
                        gObjCS.Save()
                        ' Stops at the first column with this name, so at most one column is
                        ' deleted and saved.
                        Exit For
                    End If
                Next
                ' The upper bound is fixed when the For starts, so the loop must exit after
                ' RemoveAt; going on would index past the end of the shortened list.
                For intI As Integer = 0 To CustomColumns.Count - 1
                    If CustomColumns(intI).Name = Id Then
                        CustomColumns.RemoveAt(intI)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.Message, vbOKOnly + vbExclamation, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_FORMULADELETEERROR", "Error Deleting Formula"))
            End Try
        End Sub


        ''' <summary>
        ''' Row counterpart of DeleteCalculation. The group set is matched on ID, while CustomRows
        ''' is matched on Name; CustomRows items are built with the group's ID as their first
        ''' argument, which these comparisons treat as the Name.
        ''' </summary>
        Public Sub DeleteRowCalculation(Id As String)
            Try
                For Each calcRow As CalcGroup In gObjGS.CalcGroups
                    If calcRow.ID = Id Then
                        gObjGS.DeleteCalcGroup(calcRow)
                        gObjGS.Save()

                        Exit For
                    End If
                Next
                ' As in DeleteCalculation, exiting right after RemoveAt keeps the loop, whose
                ' bound is already fixed, from running past the shortened list.
                For intI As Integer = 0 To CustomRows.Count - 1
                    If CustomRows(intI).Name = Id Then
                        CustomRows.RemoveAt(intI)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.Message, vbOKOnly + vbExclamation, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_ROWFORMULADELETEERROR", "Error Deleting Row Formula"))
            End Try
        End Sub

        ''' <summary>
        ''' Creates or updates a column formula in the column set, saves it, then mirrors the result
        ''' into CustomColumns. A new formula uses Id as the column name and Name as both alias and
        ''' design display name, and it always handles division by zero. An update changes only the
        ''' formula, number format and variance flag of the first column named Id.
        ''' </summary>
        Public Sub SaveCalculation(Calculation As String, Id As String, Name As String, NewFormula As Boolean, Percentage As Boolean, Variance As Boolean)
            Try

                If NewFormula = True Then
                    Dim calcCol As CalcColumn = gObjCS.GetNewCalcColumn
                    calcCol.Name = Id
                    calcCol.AliasName = Name
                    calcCol.DesignDisplayNameCalc = Name
                    calcCol.Calculation = Calculation

                    calcCol.HandleDivByZero = True

                    ' Percentage is stored as exactly "0.00%", the only format that LoadColumns
                    ' reads back as a percentage. For example, Percentage True gives "0.00%" and
                    ' reloads as True, while a format set elsewhere, such as "0.0%", reloads as
                    ' False.
                    If Percentage = True Then
                        calcCol.CustomDefaultNumberFormat = "0.00%"
                    Else
                        calcCol.CustomDefaultNumberFormat = ""
                    End If
                    calcCol.IsVariance = Variance
                    gObjCS.AddCalculatedColumn(calcCol)
                    gObjCS.Save()
                Else
                    For Each calcCol As CalcColumn In gObjCS.CalcColumns
                        If calcCol.Name = Id Then
                            calcCol.Calculation = Calculation
                            If Percentage = True Then
                                calcCol.CustomDefaultNumberFormat = "0.00%"
                            Else
                                calcCol.CustomDefaultNumberFormat = ""
                            End If
                            calcCol.IsVariance = Variance
                            gObjCS.Save()
                            Exit For
                        End If
                    Next
                End If

                If NewFormula = True Then
                    ' A new item is appended at the end of CustomColumns. An edited item is
                    ' replaced in place, so it keeps its position in the list.
                    CustomColumns.Add(New cReportLayoutItemData(Id, Name, "CalcItem", Calculation, False, Percentage, Variance))
                Else
                    For intI As Integer = 0 To CustomColumns.Count - 1
                        If CustomColumns(intI).Name = Id Then
                            ' Assigning through Item replaces the element, and
                            ' ObservableCollection reports that change to bound views as a
                            ' replace.
                            CustomColumns.Item(intI) = New cReportLayoutItemData(Id, Name, "CalcItem", Calculation, False, Percentage, Variance)
                            Exit For
                        End If
                    Next

                End If
            Catch ex As Exception
                MsgBox(ex.Message, vbOKOnly + vbExclamation, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_FORMULASAVEERROR", "Error Saving Formula"))
            End Try
        End Sub

        ''' <summary>
        ''' Row counterpart of SaveCalculation. A new CalcGroup is constructed directly, keyed by Id
        ''' and named Name. Row formulas carry no variance flag, so the mirrored item always passes
        ''' False in that position.
        ''' </summary>
        Public Sub SaveRowCalculation(Calculation As String, Id As String, Name As String, NewFormula As Boolean, Percentage As Boolean)
            Try

                If NewFormula = True Then
                    Dim calcRow As New CalcGroup()
                    calcRow.ID = Id
                    calcRow.Name = Name
                    calcRow.Calculation = Calculation
                    If Percentage = True Then
                        calcRow.CustomDefaultNumberFormat = "0.00%"
                    Else
                        calcRow.CustomDefaultNumberFormat = ""
                    End If

                    calcRow.HandleDivByZero = True
                    gObjGS.AddCalculatedGroup(calcRow)
                    gObjGS.Save()
                Else
                    ' Changes only the formula and number format of the first group with this ID.
                    ' The group's own name is not changed, but the list item below is rebuilt with
                    ' the passed Name.
                    For Each calcRow As CalcGroup In gObjGS.CalcGroups
                        If calcRow.ID = Id Then
                            calcRow.Calculation = Calculation
                            If Percentage = True Then
                                calcRow.CustomDefaultNumberFormat = "0.00%"
                            Else
                                calcRow.CustomDefaultNumberFormat = ""
                            End If
                            gObjGS.Save()
                            Exit For
                        End If
                    Next
                End If

                If NewFormula = True Then
                    CustomRows.Add(New cReportLayoutItemData(Id, Name, "CalcItem", Calculation, False, Percentage, False))
                Else
                    For intI As Integer = 0 To CustomRows.Count - 1
                        If CustomRows(intI).Name = Id Then
                            CustomRows.Item(intI) = New cReportLayoutItemData(Id, Name, "CalcItem", Calculation, False, Percentage, False)
                            Exit For
                        End If
                    Next

                End If
            Catch ex As Exception
                MsgBox(ex.Message, vbOKOnly + vbExclamation, GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_ROWFORMULASAVEERROR", "Error Saving Row Formula"))
            End Try
        End Sub

        ''' <summary>
        ''' Builds the column set for the first sheet in design mode. When it has no data columns
        ''' yet, one is added for each raw column under the same name, so a fresh layout offers
        ''' every source column; for example, raw columns Account, Amount and Region give three data
        ''' columns with those names. Existing data columns are left untouched.
        ''' </summary>
        Private Sub InitColumns()
            gObjCS = New ColumnSet(gObjWB, Globals.ThisAddIn.GetFirstSheetName())
            gObjCS.ReportDesignMode = True

            If gObjCS.DataColumns.Length = 0 Then
                For Each rawCol As RawColumn In gObjCS.RawColumns
                    Dim dataCol As StaticColumn
                    dataCol = gObjCS.GetNewDataColumn()
                    dataCol.Name = rawCol.Name
                    gObjCS.AddDataColumn(dataCol)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds DataColumns and CustomColumns from the column set. Entries with an empty name
        ''' are skipped and display names are trimmed. Data items are tagged "DataItem" and formula
        ''' items "CalcItem". Each call clears the lists first, so items do not pile up.
        ''' </summary>
        Private Sub LoadColumns()
            Dim strDisplayName As String
            Dim blnIsPercentage As Boolean

            DataColumns.Clear()
            For Each dataCol As StaticColumn In gObjCS.DataColumns
                If String.IsNullOrEmpty(dataCol.Name) = False Then

                    strDisplayName = IIf(dataCol.Name = dataCol.DesignDisplayName, "DataItem", "DataItem")
                    DataColumns.Add(New cReportLayoutItemData(dataCol.Name, Trim(dataCol.DesignDisplayName), strDisplayName, "", False, False, False))
                End If
            Next dataCol

            blnIsPercentage = False
            CustomColumns.Clear()
            For Each calcCol As CalcColumn In gObjCS.CalcColumns
                If String.IsNullOrEmpty(calcCol.Name) = False Then
                    blnIsPercentage = False
                    ' Any format other than exactly "0.00%" reads as not a percentage, for example
                    ' "0%" or "0.0%".
                    If calcCol.CustomDefaultNumberFormat IsNot Nothing Then
                        blnIsPercentage = calcCol.CustomDefaultNumberFormat = "0.00%"
                    End If
                    CustomColumns.Add(New cReportLayoutItemData(calcCol.Name, Trim(calcCol.DesignDisplayName), "CalcItem", calcCol.Calculation, False, blnIsPercentage, calcCol.IsVariance))
                End If

            Next calcCol

        End Sub


        ''' <summary>
        ''' Creates the row group set only for an existing report whose saved definition has at
        ''' least one vertical grouping column. That first column becomes RowGroupingField1 and keys
        ''' the set; otherwise gObjGS stays Nothing. AndAlso matters here: for a new report
        ''' gObjReportDef is Nothing, so its grouping list must not be read.
        ''' </summary>
        Private Sub InitGroupSet()


            If gBlnNewReport = False AndAlso gObjReportDef.VerticalGroupByColumns.Count > 0 Then
                RowGroupingField1 = gObjReportDef.VerticalGroupByColumns(0).Name
                RowGroupingField1Display = GetDisplayNameFromName(RowGroupingField1)
                gObjGS = New RowGroupSet(gObjWB, Globals.ThisAddIn.GetFirstSheetName(), RowGroupingField1)
            End If
        End Sub
        ''' <summary>
        ''' Looks up a column's display name in DataColumns by exact name. It returns an empty
        ''' string when nothing matches, so it depends on LoadColumns having already run.
        ''' </summary>
        Private Function GetDisplayNameFromName(Name As String) As String
            Dim strDisplay As String = ""
            For Each col As cReportLayoutItemData In DataColumns
                If col.Name = Name Then
                    strDisplay = col.DisplayName
                    Exit For
                End If
            Next col

            Return strDisplay
        End Function


        ''' <summary>
        ''' Replaces the row group set with one keyed on NewField, saves it at once, and reloads
        ''' DataRows and CustomRows from it. The display name comes from the caller and is not
        ''' looked up.
        ''' </summary>
        Public Sub ReloadGroupSet(NewField As String, NewFieldDisplay As String)

            RowGroupingField1 = NewField
            RowGroupingField1Display = NewFieldDisplay
            gObjGS = New RowGroupSet(gObjWB, Globals.ThisAddIn.GetFirstSheetName(), NewField)
            gObjGS.Save()
            LoadGroupSet()

        End Sub
        ''' <summary>
        ''' Flips the sign switch of the first data group whose Name matches, saves the group set,
        ''' and copies the new value to the matching DataRows item. intI counts only groups with a
        ''' non-empty ID, the same groups LoadGroupSet adds, so it stays aligned with DataRows. For
        ''' example, with groups A, one without an ID, and C, toggling C gives intI 1, and
        ''' DataRows(1) is updated.
        ''' </summary>
        Public Sub ToggleGroupSetSign(Name As String)
            Dim intI As Integer = 0
            For Each dataRw As DataGroup In gObjGS.DataGroups
                If String.IsNullOrEmpty(dataRw.ID) = False AndAlso Name = dataRw.Name Then
                    dataRw.SwitchSign = Not dataRw.SwitchSign
                    gObjGS.Save()
                    DataRows(intI).SwitchSign = dataRw.SwitchSign
                    Exit For
                End If
                If String.IsNullOrEmpty(dataRw.ID) = False Then intI = intI + 1
            Next dataRw
        End Sub
        ''' <summary>
        ''' Rebuilds DataRows and CustomRows from the row group set. When no set exists it does
        ''' nothing, and the lists keep their contents. Groups without an ID are left out of both
        ''' lists, which ToggleGroupSetSign relies on for its index.
        ''' </summary>
        Private Sub LoadGroupSet()
            If gObjGS Is Nothing = False Then
                DataRows.Clear()
                For Each dataRw As DataGroup In gObjGS.DataGroups
                    If String.IsNullOrEmpty(dataRw.ID) = False Then
                        DataRows.Add(New cReportLayoutItemData(dataRw.ID, Trim(dataRw.Name), "DataItem", "", dataRw.SwitchSign, False, False))
                    End If
                Next dataRw
                Dim blnIsPercentage As Boolean = False
                CustomRows.Clear()
                For Each calcRw As CalcGroup In gObjGS.CalcGroups
                    ' A null format means not a percentage. A non-null format
                    ' sets it by an exact match on "0.00%".
                    blnIsPercentage = False
                    If calcRw.CustomDefaultNumberFormat IsNot Nothing Then
                        blnIsPercentage = (calcRw.CustomDefaultNumberFormat = "0.00%")
                    End If
                    If String.IsNullOrEmpty(calcRw.ID) = False Then
                        CustomRows.Add(New cReportLayoutItemData(calcRw.ID, Trim(calcRw.Name), "CalcItem", calcRw.Calculation, False, blnIsPercentage, False))
                    End If
                Next calcRw
            End If
        End Sub

        ''' <summary>
        ''' Gets the definition through a report manager on the current workbook. For an existing
        ''' report the saved definition is loaded; for a new report the manager returns a fresh
        ''' definition with that name.
        ''' </summary>
        Private Sub InitReportDefinition(ByVal reportDefinitionFile As String)
            Dim objRD As New Global.Evdavia.XLBI.ReportManager(gObjWB)
            If gBlnNewReport = True Then
                gObjReportDef = objRD.GetNewReport(reportDefinitionFile)
            Else
                gObjReportDef = objRD.GetExistingReport(reportDefinitionFile)
            End If
        End Sub

        ''' <summary>
        ''' Builds a fresh definition named gStrReportDefFilename from the current engine state,
        ''' writes it to the workbook and, on success, makes it the current gObjReportDef. Any
        ''' exception is caught, and its message comes back through ErrorMessage with a False
        ''' result; gObjReportDef then keeps its previous value.
        ''' </summary>
        Private Function SaveReportDefinition(ByRef ErrorMessage As String) As Boolean
            Dim blnSuccess As Boolean = False
            Try
                Dim objRD As ReportDefinition
                objRD = (New Global.Evdavia.XLBI.ReportManager(gObjWB)).GetNewReport(gStrReportDefFilename)
                ' IdentifierColumns(0) is read without a count check, so an empty identifier list
                ' throws here and the save fails through the Catch.
                objRD.IdentifierColumn = New ReportColumn() With {
                    .Name = gObjCS.IdentifierColumns(0).Name,
                    .Type = ReportColumn.ReportColumnType.RegularColumn
                }
                For Each identCol In gObjCS.IdentifierColumns
                    objRD.AddIdentifierColumn(New ReportColumn() With {
                        .Name = identCol.Name,
                        .Type = ReportColumn.ReportColumnType.RegularColumn
                        })
                Next

                ' The filter is always attached, even when FilterField is empty and FilterValues
                ' has no items.
                Dim objFilter As New ReportFilter
                objFilter.FilterColumn = FilterField
                Dim val As String
                Dim filterValue As ReportFilterValue
                For Each val In FilterValues
                    filterValue = New ReportFilterValue()
                    filterValue.Value = val
                    objFilter.AddFilterValue(filterValue)
                Next
                objRD.Filter = objFilter


                Dim objRC As ReportColumn
                ' Left columns are always written as regular columns, whatever their Normal or
                ' Spacer type in the list.
                For Each rc As ReportColumnSimple In LeftColumns
                    objRC = New ReportColumn
                    objRC.Name = rc.Name
                    objRC.Type = ReportColumn.ReportColumnType.RegularColumn
                    objRD.AddLeftColumn(objRC)
                Next

                For Each rc As ReportColumnSimple In MeasureColumns
                    objRC = New ReportColumn
                    objRC.Name = rc.Name
                    ' Normal maps to a regular column and any other type to a spacer, which is the
                    ' reverse of GetSimpleRC, so loading and then saving keeps each column's kind.
                    objRC.Type = CType(IIf(rc.Type = ReportColumnSimple.eReportColumnSimpleType.Normal, ReportColumn.ReportColumnType.RegularColumn, ReportColumn.ReportColumnType.SpacerColumn), ReportColumn.ReportColumnType)
                    objRD.AddMeasureColumn(objRC)
                Next

                Dim objRGOI As ReportGroupOrderItem
                ' Row items keep their list order and use the same Normal-or-spacer test, with the
                ' result converted to the group type the definition expects.
                For Each rc As ReportColumnSimple In Rows
                    objRGOI = New ReportGroupOrderItem
                    objRGOI.ID = rc.Name
                    objRGOI.Type = CType(IIf(rc.Type = ReportColumnSimple.eReportColumnSimpleType.Normal, ReportColumn.ReportColumnType.RegularColumn, ReportColumn.ReportColumnType.SpacerColumn), ReportGroupOrderItem.ReportGroupType)
                    objRD.AddCustomGroupOrderItem(objRGOI)
                Next

                ' Heading, heading style and measure number format carry over from the previous
                ' definition. When there is none, a default format is used that groups digits with
                ' spaces and shows negative numbers in red parentheses.
                If gObjReportDef Is Nothing = False Then
                    objRD.DefaultMeasureColsNumberFormat = gObjReportDef.DefaultMeasureColsNumberFormat
                    objRD.ReportHeading = gObjReportDef.ReportHeading
                    objRD.ReportHeadingStyle = gObjReportDef.ReportHeadingStyle
                Else
                    objRD.DefaultMeasureColsNumberFormat = "### ### ###;[Red](### ### ###)"
                End If
                ' Header and footer regions are cleared on every save.
                objRD.HeaderRegion = Nothing
                objRD.FooterRegion = Nothing

                Dim objRC2 As ReportColumn

                ' An empty page or segment field is simply left unset on the definition.
                If String.IsNullOrEmpty(PageField) = False Then
                    objRC2 = New ReportColumn()
                    objRC2.Name = PageField
                    objRD.PageField = objRC2
                End If


                If String.IsNullOrEmpty(SegmentField) = False Then
                    objRC2 = New ReportColumn()
                    objRC2.Name = SegmentField
                    objRD.HorizontalGroupByColumn = objRC2
                End If

                ' Empty grouping fields are skipped, so the saved list has no gaps. For example,
                ' with Field1 empty, Field2 "Region" and Field3 "Year", the list saves as Region,
                ' Year; on reload, Region becomes the first vertical group and so becomes
                ' RowGroupingField1.
                Dim oGroupBy As New List(Of ReportColumn)

                If String.IsNullOrEmpty(RowGroupingField1) = False Then
                    objRC2 = New ReportColumn()
                    objRC2.Name = RowGroupingField1
                    oGroupBy.Add(objRC2)
                End If

                If String.IsNullOrEmpty(RowGroupingField2) = False Then
                    objRC2 = New ReportColumn()
                    objRC2.Name = RowGroupingField2
                    oGroupBy.Add(objRC2)
                End If

                If String.IsNullOrEmpty(RowGroupingField3) = False Then
                    objRC2 = New ReportColumn()
                    objRC2.Name = RowGroupingField3
                    oGroupBy.Add(objRC2)
                End If

                For Each rc As ReportColumn In oGroupBy
                    objRD.AddGroupByColumn(rc)
                Next

                ' The stored tree name always ends in ".tre": "Budget" becomes "Budget.tre", while
                ' "Budget.TRE" is kept as given because the test ignores case.
                If String.IsNullOrEmpty(ReportingTreeField) = False Then
                    If ReportingTreeField.ToLower.EndsWith(".tre") Then
                        objRD.ReportingTreeName = ReportingTreeField
                    Else
                        objRD.ReportingTreeName = ReportingTreeField & ".tre"
                    End If
                End If

                ' gObjReportDef is replaced only after the workbook write has succeeded.
                objRD.SaveToWorkbook(gObjWB)
                gObjReportDef = objRD
                blnSuccess = True
            Catch ex As Exception
                blnSuccess = False
                ErrorMessage = ex.Message
            End Try
            Return blnSuccess
        End Function

        ''' <summary>
        ''' Maps a definition column type back to the list's simple type: RegularColumn becomes
        ''' Normal, and any other type becomes Spacer.
        ''' </summary>
        Private Function GetSimpleRC(Name As String, Type As ReportColumn.ReportColumnType) As ReportColumnSimple
            Return New ReportColumnSimple(Name, IIf(Type = ReportColumn.ReportColumnType.RegularColumn, ReportColumnSimple.eReportColumnSimpleType.Normal, ReportColumnSimple.eReportColumnSimpleType.Spacer))
        End Function
        ''' <summary>
        ''' LoadMeasureColumns, LoadLeftColumns and LoadRows each clear their list first, then copy
        ''' the definition's items in order. All three require gObjReportDef to be set.
        ''' </summary>
        Private Sub LoadMeasureColumns()
            MeasureColumns.Clear()
            For Each col As ReportColumn In gObjReportDef.MeasureColumns
                MeasureColumns.Add(GetSimpleRC(col.Name, col.Type))
            Next
        End Sub
        Private Sub LoadLeftColumns()
            LeftColumns.Clear()
            For Each col As ReportColumn In gObjReportDef.LeftColumns
                LeftColumns.Add(GetSimpleRC(col.Name, col.Type))
            Next
        End Sub
        Private Sub LoadRows()
            Rows.Clear()
            For Each row As ReportGroupOrderItem In gObjReportDef.CustomGroupOrderItems
                ' Each row's ID becomes the name of its simple item.
                Rows.Add(GetSimpleRC(row.ID, row.Type))
            Next
        End Sub
        ''' <summary>
        ''' Copies the remaining saved settings into the engine's properties: page field, segment
        ''' field, filter, grouping fields 2 and 3, and reporting tree. Display names are looked up
        ''' in DataColumns.
        ''' </summary>
        Private Sub LoadExtraFields()
            Dim objPage As ReportColumn = gObjReportDef.PageField

            If objPage IsNot Nothing Then

                PageField = objPage.Name
                PageFieldDisplay = GetDisplayNameFromName(PageField)
            End If


            Dim objSegment As ReportColumn = gObjReportDef.HorizontalGroupByColumn
            If objSegment IsNot Nothing Then
                SegmentField = objSegment.Name
                SegmentFieldDisplay = GetDisplayNameFromName(SegmentField)
            End If

            Dim objFilter As ReportFilter = gObjReportDef.Filter

            If objFilter IsNot Nothing Then


                FilterField = objFilter.FilterColumn

                ' Saved filter values are appended to the current FilterValues collection, which
                ' starts empty after construction.
                For Each val As Object In objFilter.FilterValues
                    FilterValues.Add(val.Value)
                Next
            End If

            Dim vertGroups As ReportColumn() = gObjReportDef.VerticalGroupByColumns
            ' Index 0 is skipped because InitGroupSet has already set RowGroupingField1 from it.
            ' Indices 1 and 2 fill fields 2 and 3; higher indices and Nothing entries are ignored.
            For i As Integer = 0 To vertGroups.Length - 1
                Dim objGroup As ReportColumn = vertGroups(i)
                If objGroup IsNot Nothing Then
                    Select Case i
                        Case 1
                            RowGroupingField2 = objGroup.Name
                            RowGroupingField2Display = GetDisplayNameFromName(RowGroupingField2)
                        Case 2
                            RowGroupingField3 = objGroup.Name
                            RowGroupingField3Display = GetDisplayNameFromName(RowGroupingField3)

                    End Select
                End If
            Next

            If String.IsNullOrEmpty(gObjReportDef.ReportingTreeName) = False Then
                Dim strTreeName As String = gObjReportDef.ReportingTreeName
                ' The extension is stripped when the name ends in ".tre" in any case, cutting at
                ' the last dot. For example, "Budget.tre" becomes "Budget" and "a.b.tre" becomes
                ' "a.b".
                If strTreeName.ToLower.EndsWith(".tre") Then
                    strTreeName = strTreeName.Substring(0, strTreeName.LastIndexOf("."))
                End If
                ' If the tree cannot be found, the layout is flagged, a message is prepared for
                ' the view, and the tree reference is removed from the definition and saved back
                ' to the workbook at once, so loading an existing report can change the workbook.
                If DoesReportingTreeExist(strTreeName) Then
                    ReportingTreeField = strTreeName
                Else
                    InvalidReportingTree = True
                    ReportingTreeMissingMsg = String.Format(GetResValue("EVDAVIAWIZARD_CREPORTLAYOUT_TREEMISSINGERROR", "The Reporting Tree ""{0}"" cannot be found and has been removed from this layout."), strTreeName)
                    ReportingTreeField = ""
                    gObjReportDef.ReportingTreeName = ""
                    gObjReportDef.SaveToWorkbook(gObjWB)
                End If
            End If

        End Sub
        ''' <summary>
        ''' Saves the layout and returns whether it succeeded. Silent suppresses only LayoutSaved:
        ''' ribbon menus are refreshed on every success, and LayoutSaveError is raised on every
        ''' failure.
        ''' </summary>
        Public Function SaveLayout(Silent As Boolean) As Boolean
            Dim ErrorMessage As String = ""
            SaveLayout = SaveReportDefinition(ErrorMessage)
            If SaveLayout = True Then
                If Silent = False Then
                    RaiseEvent LayoutSaved()
                End If
                UpdateRibbonMenus()
            Else
                RaiseEvent LayoutSaveError(ErrorMessage)
            End If
        End Function

    End Class
End Namespace
