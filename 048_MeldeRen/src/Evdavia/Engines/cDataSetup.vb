' Builds two pick lists from the first sheet of Excel's active workbook: BaseList holds each
' column name, and CustomList holds the same names prefixed with "C_". If loading fails outside
' the loaders' own error handling, the constructor fills that list with numbered filler strings
' instead. Setting SelectedIndex or CustomSelectedIndex copies the string at that position into
' the matching alias and raises PropertyChanged for the alias, so the lists must be filled before
' an index is set.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Evdavia.Engines

Public Class cDataSetup
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    Private gCollBaseList As New ObservableCollection(Of String)

    Private gIntSelectedIndex As Integer
    Private gStrSelectedItemAlias As String


    Private gCollCustomList As New ObservableCollection(Of String)

    Private gIntCustomSelectedIndex As Integer
    Private gStrCustomSelectedItemAlias As String
    Private gStrCustomSelectedItemDescription As String
    Private gStrCustomSelectedItemFormula As String

    Public Property BaseList As ObservableCollection(Of String)
        Get
            Return gCollBaseList
        End Get
        Set(value As ObservableCollection(Of String))
            gCollBaseList = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the index, copies the item at that position into SelectedItemAlias, then raises
    ''' PropertyChanged for the alias rather than for this property; the copy runs first so
    ''' listeners read the new text. A negative index keeps the previous alias, and an index at or
    ''' past the list's Count throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Property SelectedIndex As Integer
        Get
            Return gIntSelectedIndex
        End Get
        Set(value As Integer)
            gIntSelectedIndex = value
            LoadSelectedItem()
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("SelectedItemAlias"))
        End Set
    End Property

    ''' <summary>
    ''' Assigning the alias directly raises no PropertyChanged, so a bound view picks it up only on
    ''' the next SelectedIndex change.
    ''' </summary>
    Public Property SelectedItemAlias As String
        Get
            Return gStrSelectedItemAlias
        End Get
        Set(value As String)
            gStrSelectedItemAlias = value
        End Set
    End Property

    Public Property CustomList As ObservableCollection(Of String)
        Get
            Return gCollCustomList
        End Get
        Set(value As ObservableCollection(Of String))
            gCollCustomList = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same steps as SelectedIndex, applied to CustomList and CustomSelectedItemAlias.
    ''' </summary>
    Public Property CustomSelectedIndex As Integer
        Get
            Return gIntCustomSelectedIndex
        End Get
        Set(value As Integer)
            gIntCustomSelectedIndex = value
            LoadSelectedCustomItem()
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CustomSelectedItemAlias"))
        End Set
    End Property

    Public Property CustomSelectedItemAlias As String
        Get
            Return gStrCustomSelectedItemAlias
        End Get
        Set(value As String)
            gStrCustomSelectedItemAlias = value
        End Set
    End Property

    '*******************************************************************************************
    'Property:      CustomSelectedItemDescription     
    '*******************************************************************************************
    Public Property CustomSelectedItemDescription As String
        Get
            Return gStrCustomSelectedItemDescription
        End Get
        Set(value As String)
            gStrCustomSelectedItemDescription = value
        End Set
    End Property

    '*******************************************************************************************
    'Property:      CustomSelectedItemFormula     
    '*******************************************************************************************
    Public Property CustomSelectedItemFormula As String
        Get
            Return gStrCustomSelectedItemFormula
        End Get
        Set(value As String)
            gStrCustomSelectedItemFormula = value
            ' Each assignment stores the text as given, then shows a message box with the string
            ' GetResValue returns for this key and default text.
            MsgBox(GetResValue("EVDAVIAWIZARD_CDATASETUP_FORMULAPARSE_SUCCESS", "Formula Parsed Successfully!"))
        End Set
    End Property

    ''' <summary>
    ''' Both lists are filled before the selection is reset, and the reset writes the fields
    ''' directly, so no lookup runs and no PropertyChanged is raised during construction.
    ''' </summary>
    Sub New()

        ' LoadBaseList handles errors inside its own Try and shows them, so only an exception from
        ' its two Globals reads before that Try reaches the fallback below.
        Try
            LoadBaseList()
        Catch ex As Exception
            ' Clear drops any names added before the failure. The four calls then add 52 strings:
            ' "Testing 1" to "Testing 13", "Loading 1" to "Loading 13", then both runs again, so
            ' each string appears twice.
            BaseList.Clear()
            LoadBaseItems(gCollBaseList, "Testing ")
            LoadBaseItems(gCollBaseList, "Loading ")
            LoadBaseItems(gCollBaseList, "Testing ")
            LoadBaseItems(gCollBaseList, "Loading ")
        End Try

        gIntSelectedIndex = -1
        gStrSelectedItemAlias = ""

        Try
            LoadCustomList()
        Catch ex As Exception
            CustomList.Clear()
            ' Adds 13 strings, "C_Testing 1" to "C_Testing 13".
            LoadCustomItems(gCollCustomList, "C_Testing ")
        End Try

        gIntCustomSelectedIndex = -1
        gStrCustomSelectedItemAlias = ""
        gStrCustomSelectedItemDescription = ""
        gStrCustomSelectedItemFormula = ""
    End Sub

    ''' <summary>
    ''' Builds a ColumnSet for the active workbook's first sheet and appends each RawColumn's Name
    ''' in the order the set yields them; an exception inside the Try shows its message and keeps
    ''' the names added so far.
    ''' </summary>
    Private Sub LoadBaseList()
        Dim ex As Microsoft.Office.Interop.Excel.Application = Globals.ThisAddIn.Application
        Dim wb As Object = Globals.ThisAddIn.Application.ActiveWorkbook

        Try
            Dim xlbi As Global.Evdavia.XLBI.ExcelBI = New Global.Evdavia.XLBI.ExcelBI(wb, Globals.ThisAddIn.GetFirstSheetName())

            Dim ba As Global.Evdavia.XLBI.ColumnSet = New Global.Evdavia.XLBI.ColumnSet(wb, Globals.ThisAddIn.GetFirstSheetName())
            For Each Col As Global.Evdavia.XLBI.RawColumn In ba.RawColumns
                BaseList.Add(Col.Name)
            Next

        Catch ex1 As Exception
            MsgBox(ex1.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends Prefix followed by 1 to 13 to the passed list, so "Loading " adds "Loading 1"
    ''' through "Loading 13"; inside, the parameter name hides the BaseList property.
    ''' </summary>
    Private Sub LoadBaseItems(ByRef BaseList As ObservableCollection(Of String), Prefix As String)

        BaseList.Add(Prefix & "1")
        BaseList.Add(Prefix & "2")
        BaseList.Add(Prefix & "3")
        BaseList.Add(Prefix & "4")
        BaseList.Add(Prefix & "5")
        BaseList.Add(Prefix & "6")
        BaseList.Add(Prefix & "7")
        BaseList.Add(Prefix & "8")
        BaseList.Add(Prefix & "9")
        BaseList.Add(Prefix & "10")
        BaseList.Add(Prefix & "11")
        BaseList.Add(Prefix & "12")
        BaseList.Add(Prefix & "13")

    End Sub
    Private Sub LoadCustomList()
        Dim ex As Microsoft.Office.Interop.Excel.Application = Globals.ThisAddIn.Application
        Dim wb As Object = Globals.ThisAddIn.Application.ActiveWorkbook

        Try
            Dim xlbi As Global.Evdavia.XLBI.ExcelBI = New Global.Evdavia.XLBI.ExcelBI(wb, Globals.ThisAddIn.GetFirstSheetName)
            Dim ba As Global.Evdavia.XLBI.ColumnSet = New Global.Evdavia.XLBI.ColumnSet(wb, Globals.ThisAddIn.GetFirstSheetName)

            For Each Col As Global.Evdavia.XLBI.RawColumn In ba.RawColumns
                ' A column named Sales is added as "C_Sales".
                CustomList.Add("C_" & Col.Name)
            Next
        Catch ex1 As Exception
            MsgBox(ex1.Message)
        End Try
    End Sub

    Private Sub LoadCustomItems(ByRef BaseList As ObservableCollection(Of String), Prefix As String)
        CustomList.Add(Prefix & "1")
        CustomList.Add(Prefix & "2")
        CustomList.Add(Prefix & "3")
        CustomList.Add(Prefix & "4")
        CustomList.Add(Prefix & "5")
        CustomList.Add(Prefix & "6")
        CustomList.Add(Prefix & "7")
        CustomList.Add(Prefix & "8")
        CustomList.Add(Prefix & "9")
        CustomList.Add(Prefix & "10")
        CustomList.Add(Prefix & "11")
        CustomList.Add(Prefix & "12")
        CustomList.Add(Prefix & "13")
    End Sub

    Private Sub LoadSelectedItem()
        ' Skips negative indexes, so -1, the constructor's no-selection value, never reaches the
        ' list lookup.
        If (gIntSelectedIndex >= 0) Then
            Dim id As String = gCollBaseList.Item(gIntSelectedIndex)
            gStrSelectedItemAlias = id
        End If
    End Sub

    Private Sub LoadSelectedCustomItem()
        If (gIntCustomSelectedIndex >= 0) Then
            Dim id As String = gCollCustomList.Item(gIntCustomSelectedIndex)
            gStrCustomSelectedItemAlias = id
        End If
    End Sub

    ''' <summary>
    ''' Opens a workbook from a fixed path and appends its first-sheet column names to BaseList
    ''' without clearing it, so they land after the names already there.
    ''' </summary>
    Private Sub RefreshItemDetails(Index As Integer)

        'Reopen file
        Dim wb As Object = Globals.ThisAddIn.Application.Workbooks.Open("c:\AlcManPack.xls")
        Dim xlbi As Global.Evdavia.XLBI.ExcelBI = New Global.Evdavia.XLBI.ExcelBI(wb, Globals.ThisAddIn.GetFirstSheetName())

        Dim ba As Global.Evdavia.XLBI.ColumnSet = New Global.Evdavia.XLBI.ColumnSet(wb, Globals.ThisAddIn.GetFirstSheetName())
        For Each Col As Global.Evdavia.XLBI.RawColumn In ba.RawColumns
            BaseList.Add(Col.Name)
        Next
    End Sub

    ''' <summary>
    ''' Names longer than six characters become their first five plus "...", so "Revenue" (7) gives
    ''' "Reven..."; "Sales" and any six-character name come back unchanged.
    ''' </summary>
    Private Function GetName(Name As String) As String
        If Name.Length > 6 Then
            Return Left(Name, 5) & "..."
        Else
            Return Name
        End If
    End Function

End Class
End Namespace
