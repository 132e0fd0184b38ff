' Presents the publishing directive files as a checklist and turns the ticked entries back into
' one string. LoadDirectives rebuilds Directives from the manager's file list, with one
' cInputCheckTestData per file. Each entry is named by its file name without the extension and
' starts ticked when that name appears in the given values. The UI can then toggle Checked, and
' GetDirectivesToUse joins the ticked names into a single string.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Evdavia.Engines

    Public Class cInputCheckTest
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Created empty in the constructor, so it is never Nothing unless a caller assigns Nothing
        ''' through the setter.
        ''' </summary>
        Private _Directives As ObservableCollection(Of cInputCheckTestData)
        Public Property Directives As ObservableCollection(Of cInputCheckTestData)
            Get
                Return _Directives
            End Get
            Set(value As ObservableCollection(Of cInputCheckTestData))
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
            Dim tempFileName As String = fileName
            tempFileName = Mid(tempFileName, 1, tempFileName.LastIndexOf("\"))

            Return tempFileName
        End Function


        Private Function GetFileFromPath(ByVal fileName As String) As String
            Return Mid(fileName, fileName.LastIndexOf("\") + 2)
        End Function

        ''' <summary>
        ''' Clears first, so the list mirrors the manager's current file list instead of
        ''' accumulating entries across calls. Values may be Nothing, and then every entry starts
        ''' unticked.
        ''' </summary>
        Public Sub LoadDirectives(ByVal Values() As String)
            Directives.Clear()

            'Load from the directive repository
            Dim manager As Global.Evdavia.NET.Publishing.PublishingDirectivesManager
            Dim DirectivesList() As String

            manager = New Global.Evdavia.NET.Publishing.PublishingDirectivesManager(GetPublishingDirectivePath())
            DirectivesList = manager.FileList()
            For i As Integer = 0 To DirectivesList.Length - 1
                Dim LayoutName As String
                Dim Checked As Boolean = False
                LayoutName = GetFileNameFromPath(DirectivesList(i))
                ' Cuts at the last dot, so Sales.v2.xml becomes Sales.v2. A name with no dot makes
                ' LastIndexOf return -1, and Substring then throws ArgumentOutOfRangeException.
                LayoutName = LayoutName.Substring(0, LayoutName.LastIndexOf("."))
                If Values IsNot Nothing Then
                    ' This is an exact, case-sensitive match of the trimmed name against the array
                    ' entries. The entries themselves are not trimmed, so " Sales" in Values does
                    ' not tick Sales.
                    Checked = Values.Contains(LayoutName.Trim)
                End If
                Directives.Add(New cInputCheckTestData(LayoutName, Checked))
            Next
        End Sub

        ''' <summary>
        ''' Joins the ticked names in collection order. For example, with First and Fof ticked the
        ''' loop builds "First; Fof; ", and cutting the last two characters gives "First; Fof". With
        ''' nothing ticked the result is an empty string.
        ''' </summary>
        Public Function GetDirectivesToUse() As String
            'Loop thru the collection and extract all the checked elements
            Dim StrDirectives As String = ""
            For Each item As cInputCheckTestData In Directives
                If item.Checked = True Then
                    StrDirectives &= item.Name & "; "
                End If
            Next


            'Return the directives list without the trailing semicolon and space
            If StrDirectives = "" Then
                Return ""
            Else
                StrDirectives = StrDirectives.Substring(0, StrDirectives.Length - 2)
                Return StrDirectives
            End If
        End Function
    End Class

    ''' <summary>
    ''' One checklist row: a name and whether it is ticked, both stored as plain fields with no
    ''' change notification.
    ''' </summary>
    Public Class cInputCheckTestData
        Private gStrName As String
        Private gBlnChecked As Boolean
        Public Sub New(ByVal Name As String, ByVal Checked As Boolean)
            Me.Name = Name
            Me.Checked = Checked
        End Sub

        Public Property Name As String
            Get
                Return gStrName
            End Get
            Set(value As String)
                gStrName = value
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return gBlnChecked
            End Get
            Set(value As Boolean)
                gBlnChecked = value
            End Set
        End Property
    End Class

End Namespace
