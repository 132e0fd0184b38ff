' Drives a what-if analysis of the active Excel worksheet and exposes its groups and columns as
' bindable grid data. InitEngine builds a WhatIFAnalyzer from the application's active sheet. It
' then loads the column headers, the groups, and one row of cells per group with one cell per
' header, in that order, because the rows are built from the headers already loaded. Groups(i) and
' ColumnData(i) describe the same group, and ColumnData(i)(j) matches ColumnHeaders(j). The
' analyze methods use these indexes to find the analyzer objects kept in each item's ObjectTag.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports Evdavia.XLBI

Namespace Evdavia.Engines

    Public Class cWhatIf
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Properties"
        ''' <summary>
        ''' Set by InitEngine. The analyze methods dereference it, so they must not run before
        ''' InitEngine has created it.
        ''' </summary>
        Private gWiaMain As WhatIFAnalyzer

        'Groups
        Private gGroups As ObservableCollection(Of cWhatIfEntityData)
        Public Property Groups() As ObservableCollection(Of cWhatIfEntityData)
            Get
                Return gGroups
            End Get
            Set(ByVal value As ObservableCollection(Of cWhatIfEntityData))
                gGroups = value
            End Set
        End Property

        'Column Data - Each collection represents 1 group's column values
        Private gColumnData As New ObservableCollection(Of ObservableCollection(Of cWhatIfEntityData))
        Public Property ColumnData() As ObservableCollection(Of ObservableCollection(Of cWhatIfEntityData))
            Get
                Return gColumnData
            End Get
            Set(ByVal value As ObservableCollection(Of ObservableCollection(Of cWhatIfEntityData)))
                gColumnData = value
            End Set
        End Property


        'Column Headers
        Private gColumnHeaders As New ObservableCollection(Of WhatIFColumn)
        Public Property ColumnHeaders() As ObservableCollection(Of WhatIFColumn)
            Get
                Return gColumnHeaders
            End Get
            Set(ByVal value As ObservableCollection(Of WhatIFColumn))
                gColumnHeaders = value
            End Set
        End Property

        ''' <summary>
        ''' Holds at most one element, the ColumnHeaders collection itself, added by
        ''' LoadColumnHeaders.
        ''' </summary>
        Private gColumnHeaderData As New ObservableCollection(Of ObservableCollection(Of WhatIFColumn))
        Public Property ColumnHeaderData() As ObservableCollection(Of ObservableCollection(Of WhatIFColumn))
            Get
                Return gColumnHeaderData
            End Get
            Set(ByVal value As ObservableCollection(Of ObservableCollection(Of WhatIFColumn)))
                gColumnHeaderData = value
            End Set
        End Property
#End Region

        Public Sub New()
            gGroups = New ObservableCollection(Of cWhatIfEntityData)
        End Sub

        ''' <summary>
        ''' Returns False when the analyzer cannot be created, including when the active sheet
        ''' cannot be read, because the inner Catch turns any constructor failure into Nothing. A
        ''' failure while loading headers, groups or cells is shown in a message box, but the method
        ''' still returns True because the analyzer exists.
        ''' </summary>
        Public Function InitEngine() As Boolean
            Dim BlnReturn As Boolean = True
            Try
                Dim appobject As Object = GetExcelApplication("")
                Try
                    gWiaMain = New WhatIFAnalyzer(appobject.ActiveSheet)

                Catch ex As Exception
                    gWiaMain = Nothing
                End Try

                If gWiaMain Is Nothing Then
                    BlnReturn = False
                Else
                    'Init Headers
                    LoadColumnHeaders(gWiaMain.AnalyzableColumns)
                    'Init Groups
                    LoadGroups(gWiaMain.AnalyzableGroups)
                    'Init Column Data
                    LoadColumnData()
                End If

                appobject = Nothing

                ' Forces a full collection and waits for finalizers, so the released application
                ' reference is finalized now rather than at some later collection.
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.WaitForFullGCComplete()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Init What IF Error")
                If gWiaMain Is Nothing Then BlnReturn = False
            End Try

            Return BlnReturn
        End Function

        Public Sub Refresh()

        End Sub

        Private Sub LoadColumnHeaders(ByRef WIColumns As List(Of WhatIFColumn))
            ColumnHeaders.Clear()
            ColumnHeaderData.Clear()
            For Each mcol As WhatIFColumn In WIColumns
                ColumnHeaders.Add(mcol)
            Next
            ' Adds the same ColumnHeaders instance, not a copy, so later changes to ColumnHeaders
            ' are visible through ColumnHeaderData.
            ColumnHeaderData.Add(ColumnHeaders)
        End Sub

        Private Sub LoadGroups(ByRef WIGroups As List(Of WhatIFGrouping))
            Groups.Clear()
            For Each mGroup As WhatIFGrouping In WIGroups
                ' Taking Count before the add gives each group its own position as ItemIndex (0,
                ' 1, 2, ...). The column index and starting value are 0, and the WhatIFGrouping is
                ' kept in ObjectTag for AnalyzeGroup.
                Groups.Add(New cWhatIfEntityData(Groups.Count, 0, mGroup.Description, 0, mGroup))
            Next
        End Sub

        Private Sub LoadColumnData()
            ColumnData.Clear()
            Dim RowIndex As Integer = 0
            For Each rowData As cWhatIfEntityData In Groups
                ' RowIndex follows the order of Groups. With 2 groups and 3 headers, ColumnData
                ' ends up as 2 collections of 3 cells, and cell (1, 2) carries the third header.
                ColumnData.Add(GetColumnCollection(rowData.Name, RowIndex))
                RowIndex += 1
            Next
        End Sub

        Private Function GetColumnCollection(ByVal Name As String, ByVal Index As Integer) As ObservableCollection(Of cWhatIfEntityData)
            'Loop thru the headers and copy the row values to the collection
            Dim Collection As New ObservableCollection(Of cWhatIfEntityData)
            Dim ColumnIndex As Integer = 0
            For Each Header As WhatIFColumn In ColumnHeaders
                ' Each cell keeps its row and column position and the WhatIFColumn it stands for,
                ' which AnalyzeGroupColumn later reads back.
                Collection.Add(New cWhatIfEntityData(Index, ColumnIndex, Header.Description, 0, Header))
                ColumnIndex += 1
            Next
            Return Collection
        End Function

        ''' <summary>
        ''' Sets every cell in the group's row to the same value, and each cell raises its own
        ''' PropertyChanged. Only the bound items change; the analyzer is not called. An index
        ''' outside ColumnData throws.
        ''' </summary>
        Public Sub UpdateChildValues(ByVal Index As Integer, ByVal Value As Double)
            For Each ChildItem As cWhatIfEntityData In ColumnData(Index)
                ChildItem.Value = Value
            Next
        End Sub
        Public Sub AnalyzeGroup(ByVal Index As Integer, ByVal Value As Double)
            ' CLng rounds to the nearest whole number with ties going to even, so 2.5 is sent as 2
            ' and 3.5 as 4.
            gWiaMain.WhatIFAnalyzeGroup(Groups(Index).ObjectTag, CLng(Value))
        End Sub

        Public Sub AnalyzeGroupColumn(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal Value As Double)
            Dim GroupObject As WhatIFGrouping = Groups(RowIndex).ObjectTag
            ' The column object comes from the row's own cell rather than from ColumnHeaders. This
            ' relies on every row having been built from the same header list.
            Dim ColumnObject As WhatIFColumn = ColumnData(RowIndex)(ColumnIndex).ObjectTag
            gWiaMain.WhatIFAnalyzeGroupColumn(GroupObject, ColumnObject, CLng(Value))
        End Sub

        ''' <summary>
        ''' Zeroes the group values and every cell, raising change notifications. It touches only
        ''' these items, not the analyzer or the worksheet.
        ''' </summary>
        Public Sub ResetValues()
            For Each tmpgroup As cWhatIfEntityData In Groups
                tmpgroup.Value = 0
            Next
            For Each cColumn As ObservableCollection(Of cWhatIfEntityData) In ColumnData
                For Each c As cWhatIfEntityData In cColumn
                    c.Value = 0
                Next
            Next
        End Sub
    End Class
End Namespace
