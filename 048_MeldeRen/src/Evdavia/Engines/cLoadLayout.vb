' Builds the list of saved report layouts for the active Excel workbook and keeps it current for
' binding. The constructor first acquires the Excel application for the add-in's workbook and then
' loads the layouts. Each step catches its own errors, so a failed Excel lookup still lets loading
' run; loading then does nothing because the application reference stays Nothing. LoadLayouts
' reads report names through ReportManager, hands them to the add-in and refills Layouts with
' sorted rows. DeleteLayout removes a report and reloads, so the list follows the workbook.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Evdavia.Engines
Public Class cLoadLayout
    Implements INotifyPropertyChanged

    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private gLlrdLayouts As New ObservableCollection(Of cLoadLayoutRowData)
    ''' <summary>
    ''' Late-bound Excel application; when it is Nothing, both DeleteLayout and LoadLayouts do
    ''' nothing.
    ''' </summary>
    Private gObjXLApp As Object = Nothing

    Public Property Layouts() As ObservableCollection(Of cLoadLayoutRowData)
        Get
            Return Me.gLlrdLayouts
        End Get
        Set(ByVal value As ObservableCollection(Of cLoadLayoutRowData))
            ' Replacing the collection raises no PropertyChanged; LoadLayouts instead changes the
            ' contents in place, and the ObservableCollection announces those changes itself.
            Me.gLlrdLayouts = value
        End Set
    End Property


    Public Sub New()


        Try
            gObjXLApp = GetExcelApplication(Globals.ThisAddIn.WorkbookName)
        Catch objException As Exception
            ' The acquisition error is shown only outside design mode, while the load error below
            ' is shown in both.
            If (IsInDesignMode() = False) Then
                MsgBox(objException.Message, vbCritical, GetResValue("ERROR_ACQUIRING_EXCEL_WIZARDDIALOGNEWNAME_LOADIDSELECTOR", "Error Acquiring Excel"))
            End If
        End Try

        Try
            LoadLayouts()
        Catch objException As Exception
            MsgBox(objException.Message, vbCritical, GetResValue("EVDAVIAWIZARD_CLOADLAYOUT_LOADERROR", "Error Loading Layouts"))
        End Try


    End Sub

    Public Sub DeleteLayout(ByVal LayoutName As String)
        If gObjXLApp IsNot Nothing Then
            Dim objTm As New Global.Evdavia.XLBI.ReportManager(gObjXLApp.ActiveWorkbook)
            objTm.DeleteReport(LayoutName)

            ' Reloads after the delete so Layouts and the add-in's list no longer show the removed
            ' report.
            LoadLayouts()
        End If
    End Sub

    Private Sub LoadDummyLayouts()
        ' Adds two fixed rows without clearing, so any existing rows remain.
        Me.Layouts.Add(New cLoadLayoutRowData("Bal Sheet", "BalSheetTag"))
        Me.Layouts.Add(New cLoadLayoutRowData("Inc State", "IncStateTag"))
    End Sub

    Private Function GetPathFromFile(ByVal fileName As String) As String
        Dim strPath As String = fileName
        ' Mid is 1-based and LastIndexOf is 0-based: for "C:\a\b.xls" the index is 4 and
        ' Mid(s,1,4) gives "C:\a", without the trailing backslash; a name with no backslash gives
        ' a length of -1, which Mid rejects with an exception.
        strPath = Mid(strPath, 1, strPath.LastIndexOf("\"))
        Return strPath
    End Function
    Private Function GetFileFromPath(ByVal fileName As String) As String
        Dim strFile As String = fileName
        ' For "C:\a\b.xls" the start is 4+2=6, giving "b.xls"; with no backslash the start is
        ' -1+2=1, so the whole string comes back.
        strFile = Mid(strFile, strFile.LastIndexOf("\") + 2)
        Return strFile
    End Function

    Private Sub LoadLayouts()

        If Not Me.gObjXLApp Is Nothing Then
            Dim lLayouts As List(Of String) = New Global.Evdavia.XLBI.ReportManager(gObjXLApp.ActiveWorkbook).GetReportNameList()
            Dim strReport As String

            ' The add-in receives the list and updates before the Sort below, so UpdateLayoutsList
            ' runs on the order that GetReportNameList returned.
            Globals.ThisAddIn.LayoutsList = lLayouts
            Globals.ThisAddIn.UpdateLayoutsList()


            lLayouts.Sort()

            Me.Layouts.Clear()
            For Each strReport In lLayouts
                ' The report name serves as both the displayed name and the tag.
                Me.Layouts.Add(New cLoadLayoutRowData(strReport, strReport))
            Next
        End If

    End Sub

End Class

Public Class cLoadLayoutRowData
    Private gStrName As String
    Private gStrTag As String

    Public Sub New(ByVal Name As String, ByVal Tag As String)
        Me.Name = Name
        Me.Tag = Tag
    End Sub

    Public Property Name() As String
        Get
            Return Me.gStrName
        End Get
        Set(ByVal value As String)
            Me.gStrName = value
        End Set
    End Property
    Public Property Tag() As String
        Get
            Return Me.gStrTag
        End Get
        Set(ByVal value As String)
            Me.gStrTag = value
        End Set
    End Property

End Class
End Namespace
