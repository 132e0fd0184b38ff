' Provides bindable data for report views. cLoadLayoutMetro lists the report layouts stored in the
' active Excel workbook. cFormulaBuilderMetro holds operator, standard and custom item lists.
' cReportOptionItemDataMetro wraps one report parameter and its lookup selection, and
' cReportLayoutItemDataMetro and cLoadLayoutRowDataMetro are the row objects those lists hold.
' Layout names flow from the workbook through a ReportManager into Layouts and into the add-in's
' LayoutsList. Parameter choices flow the other way: Save writes selected rows or a single value
' into the wrapped parameter, then raises PropertyChanged for DisplaySelectedValues so a bound
' view re-reads it.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Evdavia.Engines
    Public Class cLoadLayoutMetro
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Starts empty and stays empty when no Excel application was acquired, because LoadLayouts
        ''' then does nothing.
        ''' </summary>
        Private gLlrdLayouts As New ObservableCollection(Of cLoadLayoutRowDataMetro)
        ''' <summary>
        ''' Held as Object, so ActiveWorkbook is resolved late at run time; it stays Nothing when
        ''' acquisition fails, which makes DeleteLayout and LoadLayouts do nothing.
        ''' </summary>
        Private gObjXLApp As Object = Nothing

        ''' <summary>
        ''' The setter raises no PropertyChanged, so a view bound to the old collection keeps
        ''' showing it; LoadLayouts refills whichever collection is current when it runs.
        ''' </summary>
        Public Property Layouts As ObservableCollection(Of cLoadLayoutRowDataMetro)
            Get
                Return gLlrdLayouts
            End Get
            Set(ByVal value As ObservableCollection(Of cLoadLayoutRowDataMetro))
                gLlrdLayouts = value
            End Set
        End Property

        ''' <summary>
        ''' The two separate Try blocks let LoadLayouts still run after a failure to reach Excel; it
        ''' then finds gObjXLApp Nothing and leaves Layouts empty. The design-mode check suppresses
        ''' only the first message box, so a load error is still shown.
        ''' </summary>
        Public Sub New()
            Try
                gObjXLApp = GetExcelApplication(Globals.ThisAddIn.WorkbookName)
            Catch ex As Exception
                If Not IsInDesignMode() Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("ERROR_ACQUIRING_EXCEL_WIZARDDIALOGNEWNAME_LOADIDSELECTOR", "Error Acquiring Excel"))
                End If
            End Try

            Try
                Call LoadLayouts()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("EVDAVIAWIZARD_CLOADLAYOUT_LOADERROR", "Error Loading Layouts"))
            End Try


        End Sub

        ''' <summary>
        ''' Deletes the named report and then reloads, so both Layouts and the add-in's LayoutsList
        ''' reflect the removal; without an Excel application nothing happens.
        ''' </summary>
        Public Sub DeleteLayout(LayoutName As String)
            If gObjXLApp IsNot Nothing Then
                ' A new ReportManager is built on whatever workbook is active at call time, not on
                ' the one active when this object was constructed.
                Dim objMgr As New Global.Evdavia.XLBI.ReportManager(gObjXLApp.ActiveWorkbook)
                objMgr.DeleteReport(LayoutName)
                LoadLayouts()
            End If
        End Sub

        Private Sub LoadDummyLayouts()
            Layouts.Add(New cLoadLayoutRowDataMetro("Bal Sheet", "BalSheetTag"))
            Layouts.Add(New cLoadLayoutRowDataMetro("Inc State", "IncStateTag"))
        End Sub


        Private Function GetPathFromFile(ByVal fileName As String) As String
            Dim strReturn As String = fileName
            strReturn = Mid(strReturn, 1, strReturn.LastIndexOf("\"))
            Return strReturn
        End Function

        Private Function GetFileFromPath(ByVal fileName As String) As String
            Return Mid(fileName, fileName.LastIndexOf("\") + 2)
        End Function

        ''' <summary>
        ''' Rebuilds Layouts from the workbook's report names; clearing before adding means a reload
        ''' after DeleteLayout leaves no stale rows.
        ''' </summary>
        Private Sub LoadLayouts()
            If gObjXLApp IsNot Nothing Then
                Dim objMgr As New Global.Evdavia.XLBI.ReportManager(gObjXLApp.ActiveWorkbook)

                Dim arrReportNames As List(Of String) = objMgr.GetReportNameList()
                ' The add-in list is assigned and UpdateLayoutsList runs before the Sort below, so
                ' that update sees the names in the order GetReportNameList returned them.
                Globals.ThisAddIn.LayoutsList = arrReportNames 'for the save layout
                Globals.ThisAddIn.UpdateLayoutsList()
                arrReportNames.Sort()

                Layouts.Clear()
                ' Each row uses the report name as both Name and Tag, e.g. a report called Budget
                ' becomes a row with Name Budget and Tag Budget.
                For Each reportName As String In arrReportNames
                    Layouts.Add(New cLoadLayoutRowDataMetro(reportName, reportName))
                Next
            End If

        End Sub
    End Class

    ''' <summary>
    ''' Plain name and tag row for the layout list; it raises no change notifications, so edits
    ''' after construction don't refresh a bound view.
    ''' </summary>
    Public Class cLoadLayoutRowDataMetro
        Private gStrName As String
        Private gStrTag As String

        Public Sub New(Name As String, Tag As String)
            Me.Name = Name
            Me.Tag = Tag
        End Sub

        Public Property Name As String
            Get
                Return gStrName
            End Get
            Set(value As String)
                gStrName = value
            End Set
        End Property

        Public Property Tag As String
            Get
                Return gStrTag
            End Get
            Set(value As String)
                gStrTag = value
            End Set
        End Property
    End Class

    Public Class cFormulaBuilderMetro
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private gStandardSelectionItems As ObservableCollection(Of cReportLayoutItemDataMetro) = New ObservableCollection(Of cReportLayoutItemDataMetro)
        Private gCustomSelectionItems As ObservableCollection(Of cReportLayoutItemDataMetro) = New ObservableCollection(Of cReportLayoutItemDataMetro)
        Private gFunctionItems As ObservableCollection(Of cReportLayoutItemDataMetro) = New ObservableCollection(Of cReportLayoutItemDataMetro)
        ''' <summary>
        ''' Set on the first InitEngine call and never cleared, which turns every later call into a
        ''' no-op.
        ''' </summary>
        Private gBlnInitStarted As Boolean

        Public Property StandardSelectionItems As ObservableCollection(Of cReportLayoutItemDataMetro)
            Get
                Return gStandardSelectionItems
            End Get
            Set(value As ObservableCollection(Of cReportLayoutItemDataMetro))
                gStandardSelectionItems = value
            End Set
        End Property

        Public Property CustomSelectionItems As ObservableCollection(Of cReportLayoutItemDataMetro)
            Get
                Return gCustomSelectionItems
            End Get
            Set(value As ObservableCollection(Of cReportLayoutItemDataMetro))
                gCustomSelectionItems = value
            End Set
        End Property

        Public Property FunctionItems As ObservableCollection(Of cReportLayoutItemDataMetro)
            Get
                Return gFunctionItems
            End Get
            Set(value As ObservableCollection(Of cReportLayoutItemDataMetro))
                gFunctionItems = value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills the three lists once: the operators first, then each element of StandardItems and
        ''' CustomItems in enumeration order. Elements arrive as Object and are converted to
        ''' cReportLayoutItemDataMetro as they are added, so an element of another type throws
        ''' InvalidCastException. Because the flag is set before loading, a call that throws part
        ''' way leaves the lists partly filled, and later calls, even with different arguments,
        ''' still do nothing.
        ''' </summary>
        Public Sub InitEngine(StandardItems As Object, CustomItems As Object)

            If gBlnInitStarted = False Then
                gBlnInitStarted = True

                LoadFunctionData()

                For Each standardItem As Object In StandardItems
                    gStandardSelectionItems.Add(standardItem)
                Next

                For Each customItem As Object In CustomItems
                    gCustomSelectionItems.Add(customItem)
                Next
            End If
        End Sub

        Private Sub LoadFunctionData()
            ' All six operator items share the Tag string held here.
            Dim strOrangeColor As String = "Yellow"
            AddFunction("+", "+", strOrangeColor)
            AddFunction("-", "-", strOrangeColor)
            AddFunction("*", "*", strOrangeColor)
            AddFunction("/", "/", strOrangeColor)
            AddFunction("(", "(", strOrangeColor)
            AddFunction(")", ")", strOrangeColor)

        End Sub

        Private Sub LoadSelectionData()
            AddSelection("Test1", "Test 1", "DataItem")
            AddSelection("Test2", "Test 2", "DataItem")
            AddSelection("Test3", "Test 3", "DataItem")
            AddSelection("Test4", "Test 4", "DataItem")

            AddCustomSelection("Test1", "Test 1", "CalcItem")
            AddCustomSelection("Test2", "Test 2", "CalcItem")
            AddCustomSelection("Test3", "Test 3", "CalcItem")
            AddCustomSelection("Test4", "Test 4", "CalcItem")
        End Sub

        ''' <summary>
        ''' Calculation, SwitchSign, Percentage, Variance, Category and RowCode take the constructor
        ''' defaults.
        ''' </summary>
        Private Sub AddFunction(ByVal Name As String, ByVal DisplayName As String, ByVal Tag As String)
            gFunctionItems.Add(New cReportLayoutItemDataMetro(Name, DisplayName, Tag))
        End Sub

        Private Sub AddSelection(ByVal Name As String, ByVal DisplayName As String, ByVal Tag As String)
            gStandardSelectionItems.Add(New cReportLayoutItemDataMetro(Name, DisplayName, Tag))
        End Sub

        Private Sub AddCustomSelection(ByVal Name As String, ByVal DisplayName As String, ByVal Tag As String)
            gCustomSelectionItems.Add(New cReportLayoutItemDataMetro(Name, DisplayName, Tag))
        End Sub

    End Class

    Public Class cReportOptionItemDataMetro
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private gStrName As String 'variable names need to be unique
        Private gStrDisplayName As String
        Private gStrTag As String
        Private gStrSelectedValues As List(Of String)
        Private gStrDisplayValues As String
        Private gStrInstructions As String
        Private gParam As Global.Evdavia.XLBI.Parameter
        Private gStrData As List(Of String)

        ''' <summary>
        ''' Name and DisplayName are copied from the parameter once, here; the mandatory flag,
        ''' selected values and lookup data are read from gParam on each access instead.
        ''' </summary>
        Public Sub New(ByVal param As Global.Evdavia.XLBI.Parameter, Optional ByVal Tag As String = "")
            gParam = param
            Me.Name = param.Name
            Me.DisplayName = param.DisplayName
            Me.Tag = Tag
        End Sub

        Public Property Name As String
            Get
                Return gStrName
            End Get
            Set(value As String)
                gStrName = value
            End Set
        End Property

        Public Property DisplayName As String
            Get
                Return gStrDisplayName
            End Get
            Set(value As String)
                gStrDisplayName = value
            End Set
        End Property

        Public Property Instructions As String
            Get
                Return gStrInstructions
            End Get
            Set(value As String)
                gStrInstructions = value
            End Set
        End Property

        Public ReadOnly Property IsMandatory As Boolean
            Get
                If gParam Is Nothing Then Return False

                Return gParam.IsMandatory
            End Get
        End Property

        Public Property Tag As String
            Get
                Return gStrTag
            End Get
            Set(value As String)
                gStrTag = value
            End Set
        End Property

        ''' <summary>
        ''' IDs come from the parameter's Values; with no parameter, a new empty list is returned on
        ''' each read.
        ''' </summary>
        Public ReadOnly Property SelectedIDValues As List(Of String)
            Get
                If gParam Is Nothing Then
                    Return New List(Of String)
                Else
                    Return gParam.Values
                End If
            End Get
        End Property

        ''' <summary>
        ''' Display text comes from the parameter's DisplayValues, in step with SelectedIDValues
        ''' above.
        ''' </summary>
        Public ReadOnly Property SelectedValues As List(Of String)
            Get
                If gParam Is Nothing Then
                    Return New List(Of String)
                Else
                    Return gParam.DisplayValues
                End If
            End Get
        End Property

        ''' <summary>
        ''' Cuts long text to 30 characters plus "...", e.g. a 45-character value shows as 33
        ''' characters, while one of exactly 30 characters is returned unchanged.
        ''' </summary>
        Public ReadOnly Property DisplaySelectedValues As String
            Get
                If gParam Is Nothing Then
                    Return ""
                Else
                    Dim strVals As String = gParam.DisplayValuesString
                    If strVals.Length > 0 Then
                        If strVals.Length > 30 Then
                            strVals = strVals.Substring(0, 30) + "..."
                        End If
                    End If

                    Return strVals
                End If
            End Get
        End Property

        ''' <summary>
        ''' Stored only; no member of this class reads or fills it, and it is separate from the
        ''' parameter's values.
        ''' </summary>
        Public Property Data As List(Of String)
            Get
                Return gStrData
            End Get
            Set(value As List(Of String))
                gStrData = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the members above, there is no Nothing check: gParam.Lookup is read directly on
        ''' each access.
        ''' </summary>
        Public ReadOnly Property LookupData As Global.Evdavia.XLBI.ParameterLookupData
            Get
                Return gParam.Lookup.GetLookupData
            End Get
        End Property

        Public ReadOnly Property LookupType As Global.Evdavia.XLBI.ParameterLookup.LookupTypes
            Get
                Return gParam.Lookup.Type
            End Get
        End Property

        ''' <summary>
        ''' Reads LookupData twice, so GetLookupData is called once for the check and again for the
        ''' value; a missing row list becomes an empty list.
        ''' </summary>
        Public ReadOnly Property SelectedIndices As List(Of Integer)
            Get
                If LookupData.PreviouslySelectedRows Is Nothing Then
                    Return New List(Of Integer)
                Else
                    Return LookupData.PreviouslySelectedRows
                End If
            End Get
        End Property

        ''' <summary>
        ''' The indices are applied against the current lookup ResultSet, so they must refer to rows
        ''' of that result set. Only DisplaySelectedValues is announced; bindings on SelectedValues
        ''' or SelectedIDValues are not notified.
        ''' </summary>
        Public Sub Save(ByVal selectedIndices As List(Of Integer))
            gParam.SelectValuesFromResultSet(selectedIndices.ToArray, LookupData.ResultSet)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DisplaySelectedValues"))
        End Sub

        ''' <summary>
        ''' Stores the one unit as both the ID value and the display value, e.g. passing North makes
        ''' both read North.
        ''' </summary>
        Public Sub Save(ByVal selectedReportingTreeUnit As String)
            gParam.SetSimpleValue(selectedReportingTreeUnit, selectedReportingTreeUnit)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DisplaySelectedValues"))
        End Sub
    End Class

    Public Class cReportLayoutItemDataMetro
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private gStrOriginalName As String 'variable names need to be unique
        Private gStrName As String
        Private gStrDisplayName As String
        Private gStrTag As String
        Private gStrCalculation As String
        Private gBlnSwitchSign As Boolean
        Private gBlnPercentage As Boolean 'for pivot percentage columns
        Private gBlnVariance As Boolean
        Private gStrCategory As String
        Private gStrRowCode As String 'for SI Balances -- originating source for item


        ''' <summary>
        ''' Only the first three arguments are required; the rest default to an empty string or
        ''' False. Name seeds both OriginalName and Name, so later renames through Name leave
        ''' OriginalName unchanged.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal DisplayName As String, ByVal Tag As String, Optional ByVal Calculation As String = "", Optional ByVal SwitchSign As Boolean = False, Optional ByVal Percentage As Boolean = False, Optional ByVal Variance As Boolean = False, Optional ByVal Category As String = "", Optional ByVal RowCode As String = "")
            Me.OriginalName = Name
            Me.Name = Name
            Me.DisplayName = DisplayName
            Me.Tag = Tag
            Me.Calculation = Calculation
            Me.SwitchSign = SwitchSign
            Me.Percentage = Percentage
            Me.Variance = Variance
            Me.Category = Category
            Me.RowCode = RowCode
        End Sub

        Public Property OriginalName As String
            Get
                Return gStrOriginalName
            End Get
            Set(value As String)
                gStrOriginalName = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return gStrName
            End Get
            Set(value As String)
                gStrName = value
            End Set
        End Property

        ''' <summary>
        ''' Only DisplayName and SwitchSign raise PropertyChanged; the other properties can change
        ''' without a bound view refreshing.
        ''' </summary>
        Public Property DisplayName As String
            Get
                Return gStrDisplayName
            End Get
            Set(value As String)
                gStrDisplayName = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DisplayName"))
            End Set
        End Property

        Public Property Tag As String
            Get
                Return gStrTag
            End Get
            Set(value As String)
                gStrTag = value
            End Set
        End Property

        Public Property Calculation As String
            Get
                Return gStrCalculation
            End Get
            Set(value As String)
                gStrCalculation = value
            End Set
        End Property

        Public Property SwitchSign As Boolean
            Get
                Return gBlnSwitchSign
            End Get
            Set(value As Boolean)
                gBlnSwitchSign = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("SwitchSign"))
            End Set
        End Property

        Public Property Percentage As Boolean
            Get
                Return gBlnPercentage
            End Get
            Set(value As Boolean)
                gBlnPercentage = value
            End Set
        End Property

        Public Property Variance As Boolean
            Get
                Return gBlnVariance
            End Get
            Set(value As Boolean)
                gBlnVariance = value
            End Set
        End Property

        Public Property Category As String
            Get
                Return gStrCategory
            End Get
            Set(value As String)
                gStrCategory = value
            End Set
        End Property

        'for SI Balances
        Public Property RowCode As String
            Get
                Return gStrRowCode
            End Get
            Set(value As String)
                gStrRowCode = value
            End Set
        End Property

    End Class
End Namespace
