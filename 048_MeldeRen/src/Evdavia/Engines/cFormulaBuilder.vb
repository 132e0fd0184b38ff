' Holds the three lists a formula editor binds to: standard selectable items, custom selectable
' items and operator items, all kept as cReportLayoutItemData in observable collections.
' InitEngine is the entry point. It fills the operator list and then appends the caller's standard
' and custom items, and it does this only on its first call. The collections are created together
' with the object, so before InitEngine runs they are empty rather than Nothing.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Evdavia.Engines
    Public Class cFormulaBuilder
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


#Region "Properties"
        Private gStandardSelectionItems As New ObservableCollection(Of cReportLayoutItemData)
        Public Property StandardSelectionItems As ObservableCollection(Of cReportLayoutItemData)
            Get
                Return gStandardSelectionItems
            End Get
            Set(value As ObservableCollection(Of cReportLayoutItemData))
                gStandardSelectionItems = value
            End Set
        End Property

        Private gCustomSelectionItems As New ObservableCollection(Of cReportLayoutItemData)
        Public Property CustomSelectionItems As ObservableCollection(Of cReportLayoutItemData)
            Get
                Return gCustomSelectionItems
            End Get
            Set(value As ObservableCollection(Of cReportLayoutItemData))
                gCustomSelectionItems = value
            End Set
        End Property

        Private gFunctionItems As New ObservableCollection(Of cReportLayoutItemData)
        Public Property FunctionItems As ObservableCollection(Of cReportLayoutItemData)
            Get
                Return gFunctionItems
            End Get
            Set(value As ObservableCollection(Of cReportLayoutItemData))
                gFunctionItems = value
            End Set
        End Property

        ''' <summary>
        ''' Set on the first InitEngine call and never cleared, so InitEngine does its loading at
        ''' most once per instance.
        ''' </summary>
        Private gBlnInitStarted As Boolean

#End Region

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Both arguments must be enumerable, and every element must convert to
        ''' cReportLayoutItemData or CType throws. Items are appended to the existing collections
        ''' rather than replacing them, in the order the caller enumerates them. The flag is set
        ''' before any loading, so a call that throws partway leaves the lists partly filled, and
        ''' every later call does nothing.
        ''' </summary>
        Public Sub InitEngine(ByVal StandardItems As Object, ByVal CustomItems As Object)
            If gBlnInitStarted = False Then
                gBlnInitStarted = True
                ' Operators go in first, so FunctionItems is filled even if the standard or custom
                ' items then fail to convert.
                LoadFunctionData()

                'Load Standard Items
                For Each tmpStandard As Object In StandardItems
                    gStandardSelectionItems.Add(CType(tmpStandard, cReportLayoutItemData))
                Next
                'Load Custom Items
                For Each tmpCustom As Object In CustomItems
                    gCustomSelectionItems.Add(CType(tmpCustom, cReportLayoutItemData))
                Next

            End If
        End Sub

        Private Sub LoadFunctionData()
            ' The same value is passed as the Tag of all six operator items.
            Dim StrImgUri As String = "Yellow"
            AddFunction("+", "+", StrImgUri)
            AddFunction("-", "-", StrImgUri)
            AddFunction("*", "*", StrImgUri)
            AddFunction("/", "/", StrImgUri)
            AddFunction("(", "(", StrImgUri)
            AddFunction(")", ")", StrImgUri)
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
        ''' Builds an item whose name and display text are both the operator symbol. The empty
        ''' string and the three False flags are passed unchanged to the cReportLayoutItemData
        ''' constructor.
        ''' </summary>
        Private Sub AddFunction(ByVal Name As String, ByVal DisplayName As String, ByVal Tag As String)
            gFunctionItems.Add(New cReportLayoutItemData(Name, DisplayName, Tag, "", False, False, False))

        End Sub

        Private Sub AddSelection(ByVal Name As String, ByVal DisplayName As String, ByVal Tag As String)
            gStandardSelectionItems.Add(New cReportLayoutItemData(Name, DisplayName, Tag, "", False, False, False))
        End Sub

        Private Sub AddCustomSelection(ByVal Name As String, ByVal DisplayName As String, ByVal Tag As String)
            gCustomSelectionItems.Add(New cReportLayoutItemData(Name, DisplayName, Tag, "", False, False, False))
        End Sub
    End Class
End Namespace
