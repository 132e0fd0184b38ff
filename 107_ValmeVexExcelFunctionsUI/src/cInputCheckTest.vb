' Holds a bindable list of named check items and converts it to and from a semicolon-separated
' selection. LoadDirectives refills the list from the file list of a publishing directives
' manager, ticking each name found in a given array. GetDirectivesToUse reads the ticked names
' back out as one string. Both methods work on the shared Directives collection, so the string
' reflects whatever was loaded and later ticked or unticked.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Public Class cInputCheckTest
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private _Directives As ObservableCollection(Of cInputCheckTestData)
    Public Property Directives() As ObservableCollection(Of cInputCheckTestData)
        Get
            Return _Directives
        End Get
        Set(ByVal value As ObservableCollection(Of cInputCheckTestData))
            _Directives = value
        End Set
    End Property

    Public Sub New()
        _Directives = New ObservableCollection(Of cInputCheckTestData)
    End Sub

    Private Sub LoadDummyLayouts()
        Directives.Add(New cInputCheckTestData("First", False))
        Directives.Add(New cInputCheckTestData("Second", True))
        Directives.Add(New cInputCheckTestData("Third", False))
        Directives.Add(New cInputCheckTestData("Fof", True))
    End Sub

    Private Function GetPathFromFile(ByVal fileName As String) As String
        Dim strResult As String = fileName
        ' Keeps the text before the last backslash: for "C:\a\b.txt" LastIndexOf gives 4, so the
        ' 1-based Mid returns "C:\a".
        strResult = Mid(strResult, 1, strResult.LastIndexOf("\"))
        Return strResult
    End Function

    Private Function GetFileFromPath(ByVal fileName As String) As String
        ' Mid is 1-based, so index plus 2 starts just after the backslash; with no backslash,
        ' index -1 gives start 1 and the whole name.
        Return Mid(fileName, fileName.LastIndexOf("\") + 2)
    End Function
    Public Sub LoadDirectives(ByVal Values() As String)
        Dim dir As String
        Dim strFileName As String
        Dim blnChecked As Boolean

        ' Clearing first means the list mirrors only the current file list, not items from earlier
        ' loads.
        Directives.Clear()

        Dim PublishingDirectivesManager As New Evdavia.NET.Publishing.PublishingDirectivesManager(Current.Controller.PublishingDirectivePath)
        For Each dir In PublishingDirectivesManager.FileList
            strFileName = modReportingManagement.GetFileNameFromPath(dir)
            ' Drops the extension after the last dot; a name without a dot makes LastIndexOf
            ' return -1 and Substring throw.
            strFileName = strFileName.Substring(0, strFileName.LastIndexOf("."))
            blnChecked = False
            If Values IsNot Nothing Then
                ' Matching is exact and case-sensitive against the trimmed name, while the
                ' untrimmed name is what gets stored.
                blnChecked = Values.Contains(strFileName.Trim)
            End If
            Directives.Add(New cInputCheckTestData(strFileName, blnChecked))
        Next
    End Sub
    Public Function GetDirectivesToUse() As String
        Dim strDirectives As String = ""

        For Each dd As cInputCheckTestData In Directives
            If dd.Checked Then
                strDirectives += dd.Name & "; "
            End If
        Next
        If strDirectives = "" Then
            Return ""
        Else
            ' Removes the trailing "; " separator, so ticked items First and Fof give "First;
            ' Fof".
            strDirectives = strDirectives.Substring(0, strDirectives.Length - 2)
            Return strDirectives
        End If
    End Function
End Class

Public Class cInputCheckTestData
    Private gStrName As String

    Private gBlnChecked As Boolean
    Public Sub New(ByVal Name As String, ByVal Checked As Boolean)
        Me.Name = Name
        Me.Checked = Checked
    End Sub

    Public Property Name() As String
        Get
            Return gStrName
        End Get
        Set(ByVal Name As String)
            gStrName = Name
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return gBlnChecked
        End Get
        Set(ByVal Checked As Boolean)
            gBlnChecked = Checked
        End Set
    End Property
End Class
