' Loads localized UI strings from CSV resource files into in-memory lists and looks them up by key
' with a fallback default. AttemptLoadResourceFile builds a BIRES\<language> folder from a
' supplied path and fills the shared list from Designer.dat and then Skin.dat.
' AttemptLoadLocalResourceFile fills a separate list from LocalDesigner.dat under the
' application's base directory. A loader must run before GetResValue or GetResValueLocal can
' return anything but the caller's default. The language code can come from a workbook defined
' name or from Excel's UI language.
Imports System.Windows
Imports System.Reflection

Module modResource

#Region "Resource Strings"
    ''' <summary>
    ''' Shared by every GetResValue caller; AttemptLoadResourceFile fills it.
    ''' </summary>
    Private _resourceList As New List(Of ResourceItem)
    Private _resourceListLocal As New List(Of ResourceItem)

    Public Function GetResValue(ByVal Key As String, ByVal DefaultValue As String) As String
        Dim ret As String
        Dim items = From i In _resourceList Where i.Key = Key
        If items.Count > 0 Then
            ' The first matching row wins, so on duplicate keys Designer.dat rows, which load
            ' first, override later Skin.dat rows. Literal backslash-r-backslash-n sequences in
            ' the stored text become real line breaks.
            ret = items(0).Value.Replace("\r\n", vbCrLf)
        Else
            ret = DefaultValue
        End If

        Return ret
    End Function
    Public Function GetResValueLocal(ByVal Key As String, ByVal DefaultValue As String) As String
        Dim ret As String
        Dim items = From i In _resourceListLocal Where i.Key = Key
        If items.Count > 0 Then
            ret = items(0).Value.Replace("\r\n", vbCrLf)
        Else
            ret = DefaultValue
        End If
        
        Return ret
    End Function

    Public Class ResourceItem
        Public Property Type As String
        Public Property Key As String
        Public Property Value As String
    End Class

    Public Function GetResourceStrings(ByVal File As String) As Object
        Dim ret As Object = Nothing
        Try
            ' Strings throws a wrapped exception on failure, so the user sees a message box and
            ' the caller gets Nothing, which fails its IsArray check.
            ret = Strings(File)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, GetResValue("ERROR_LOADING_RESOURCE_STRINGS_MODRESOURCE_GETRESOURCESTRINGS", "Error Loading Resource Strings"))
        End Try

        Return ret
    End Function

    'Public Function for getting resource code
    Public Function GetLanguageCode() As String
        Dim ret As String = "en"
        Try
            ' The defined name's value is formula text such as ="en". Any exception, for example
            ' no active workbook or no such name, leaves the default "en".
            ret = Globals.ThisAddIn.Application.ActiveWorkbook.Names.Item("ENG_BI_LANG_CODE", Missing.Value, Missing.Value).Value
            ret = ret.Replace("""", "")
            ret = ret.Replace("=", "")
        Catch ex As Exception
        End Try

        Return ret
    End Function

    Public Function GetLanguageCodeFromExcel() As String
        Dim langID As Integer = Globals.ThisAddIn.Application.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI)
        Dim cultureByLCID As New System.Globalization.CultureInfo(langID)
        Dim lname As String = cultureByLCID.Name
        Dim ldescr As String = cultureByLCID.NativeName

        Dim country As String = lname.Substring(lname.IndexOf("-"), lname.Length - (lname.IndexOf("-") + 1))

        ' Drops everything from the first hyphen onward, so a culture name of "en-US" (hyphen at
        ' index 2, substring "-US") returns "en".
        Return lname.Replace(lname.Substring(lname.IndexOf("-"), lname.Length - lname.IndexOf("-")), "")

    End Function

    ''' <summary>
    ''' Returns the CSV file as a two-dimensional array of rows and columns. Any failure is rethrown
    ''' with the file name and the full original error text.
    ''' </summary>
    Public Function Strings(ByVal FileName As String) As String(,)
        Try
            Dim csv As New Global.Evdavia.NET.IO.CSV
            Return csv.ToArray(FileName)
        Catch ex As Exception
            Throw New Exception(String.Format("Load of resource file {0} failed. The error was {1}", FileName, ex.ToString))
        End Try
    End Function

    Public Function AttemptLoadResourceFile(Path As String, ByVal LanguageCode As String) As Boolean
        Dim ret As Boolean = False
        Try
            Dim GlobalResourceForDesignerDLLs As New GlobalResourceForOtherDesignerDLLs
            ' This happens on every call, before the path is checked, so the shared object is
            ' registered even when no file loads.
            AppDomain.CurrentDomain.SetData("GlobalResourceForOtherDesignerDLLs", GlobalResourceForDesignerDLLs)

            If Not String.IsNullOrEmpty(Path) Then
                'Remove the quotation marks and like reference from path. These are retrieved as part of the reference to hte path
                Path = Path.Replace("""", "")
                Path = Path.Replace("=", "")

                'Now remove the RowColumn reference from the end
                Path = Path.Substring(0, Path.LastIndexOf(IO.Path.DirectorySeparatorChar))

                ' The trailing separator lets the file names below be appended directly.
                Path = IO.Path.Combine(Path, "BIRES", LanguageCode) & IO.Path.DirectorySeparatorChar


                If System.IO.Directory.Exists(Path) Then
                    If System.IO.File.Exists(Path & "Designer.dat") Then
                        Dim ResDes As Object = GetResourceStrings(Path & "Designer.dat")
                        If IsArray(ResDes) Then
                            ' The list is cleared only when Designer.dat parses into an array, so
                            ' a failed parse keeps the previous strings.
                            _resourceList.Clear()
                            ret = True
                            For row As Integer = LBound(ResDes, 1) To UBound(ResDes, 1)
                                Dim r As New ResourceItem
                                For col As Integer = LBound(ResDes, 2) To UBound(ResDes, 2)
                                    ' Column 0 is Type, 1 is Key and 2 is Value. Any further
                                    ' columns are ignored.
                                    Select Case col
                                        Case 0
                                            r.Type = ResDes(row, col)
                                        Case 1
                                            r.Key = ResDes(row, col)
                                        Case 2
                                            r.Value = ResDes(row, col)
                                    End Select
                                Next
                                _resourceList.Add(r)
                            Next
                        End If
                    End If

                    If System.IO.File.Exists(Path & "Skin.dat") Then
                        Dim ResSkin As Object = GetResourceStrings(Path & "Skin.dat")
                        ' Skin rows are appended without clearing, after any Designer rows. The
                        ' result is True if either file produced an array.
                        If IsArray(ResSkin) Then
                            ret = True
                            For row As Integer = LBound(ResSkin, 1) To UBound(ResSkin, 1)
                                Dim r As New ResourceItem
                                For col As Integer = LBound(ResSkin, 2) To UBound(ResSkin, 2)
                                    Select Case col
                                        Case 0
                                            r.Type = ResSkin(row, col)
                                        Case 1
                                            r.Key = ResSkin(row, col)
                                        Case 2
                                            r.Value = ResSkin(row, col)
                                    End Select
                                Next
                                _resourceList.Add(r)
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Return ret
    End Function

    Public Function AttemptLoadLocalResourceFile(ByVal LanguageCode As String) As Boolean
        Dim ret As Boolean = False
        Try

            Dim ResourceDir As String = AppDomain.CurrentDomain.BaseDirectory

            ' BaseDirectory normally ends with a separator, so the folder name is appended
            ' directly.
            ResourceDir = ResourceDir & "BIRES\" & LanguageCode & "\"

            If System.IO.Directory.Exists(ResourceDir) And System.IO.File.Exists(ResourceDir & "LocalDesigner.dat") Then
                Dim ResDes As Object = GetResourceStrings(ResourceDir & "LocalDesigner.dat")
                If IsArray(ResDes) Then
                    ' This fills the separate list read by GetResValueLocal and leaves the shared
                    ' list unchanged.
                    _resourceListLocal.Clear()
                    ret = True
                    For row As Integer = LBound(ResDes, 1) To UBound(ResDes, 1)
                        Dim r As New ResourceItem
                        For col As Integer = LBound(ResDes, 2) To UBound(ResDes, 2)
                            Select Case col
                                Case 0
                                    r.Type = ResDes(row, col)
                                Case 1
                                    r.Key = ResDes(row, col)
                                Case 2
                                    r.Value = ResDes(row, col)
                            End Select
                        Next
                        _resourceListLocal.Add(r)
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

        Return ret
    End Function
#End Region

End Module
