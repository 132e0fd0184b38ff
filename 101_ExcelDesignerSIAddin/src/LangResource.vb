Imports System.IO

''' <summary>
''' All state is Shared, so one loaded resource list serves every caller in the process.
''' </summary>
Friend Class LangResource

    Public Class ResourceItem
        Public Property Type() As String
        Public Property Key() As String
        Public Property Value() As String
    End Class

    Private Shared _localResourceLoaded As Boolean = False
    ''' <summary>
    ''' This list is filled by AttemptLoadResourceFile and replaced only when a new file is read as
    ''' an array.
    ''' </summary>
    Private Shared _resourceList As New List(Of LangResource.ResourceItem)

    ''' <summary>
    ''' Get a resource string by key. This method tries to find the method in
    ''' the main binary first (if it exists), and if not it looks up one of the cached resource files.
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetResValue(ByVal key As String, ByVal defaultValue As String) As String
        ' Lookup order is the host object first, then the loaded file, then the caller's default.
        Dim retval As String

        ' First, check for the common (i.e. XE) implementation. If we find this, we use it and then return!
        Dim TheBinaryImplementation As Object = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs")

        If TheBinaryImplementation IsNot Nothing Then
            ' The host object is called late-bound with (key, defaultValue). It must expose a
            ' GetResValue method taking two arguments, or InvokeMember throws to the caller.
            Dim Resource As Object = TheBinaryImplementation.GetType().InvokeMember("GetResValue", System.Reflection.BindingFlags.InvokeMethod, Nothing, TheBinaryImplementation, New Object() {key, defaultValue})

            If Resource IsNot Nothing Then
                retval = Resource.ToString()
            Else
                retval = ""
            End If

        ElseIf _localResourceLoaded Then
            ' If we loaded appropriate values from the Designer.dat file, use these.
            ' This is an obsolete method that should be retired. However, we can only
            ' retire it if all the old Excel Designer and Black Book obsolete properties are not used.
            ' Most of these properties are obsolete for two or three major versions, and then they have to be
            ' removed. This means that old add-ins that no longer work have to be recompiled in order to run. 
            retval = GetResValueInternal(key, defaultValue)
        Else
            ' If no method or resource file was found, return the default value.
            retval = defaultValue

        End If

        Return retval

    End Function

    ''' <summary>
    ''' Indicates whether local resource values are loaded.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared ReadOnly Property LocalResourceLoaded() As Boolean
        Get
            Return _localResourceLoaded
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether local resource values are required.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared ReadOnly Property LocalResourceRequired() As Boolean
        Get
            ' This is true exactly when GetResValue would skip the host object, meaning no object
            ' is registered under that AppDomain data name.
            Return AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs") Is Nothing
        End Get
    End Property

    ' This method grabs the path from the book by checking ENG_BI_EXE_FULL_PATH first (for regression tests). If
    ' it's not found, it grabs it from INFO_EXE_SERVER_PATH.
    Friend Shared Sub LoadResourceFile(ByRef TheBook As Object)
        ' DummyBool receives whether the workbook names could be read without an exception.
        Dim DummyBool As Boolean = False
        Dim Path As String = GetExecutablePath(TheBook, DummyBool)
        Dim LanguageCode As String = GetLanguageCode(TheBook)

        ' Both a readable path and a non-empty language code are needed. The flag is set even if
        ' no file is found, and then each lookup falls back to its default value.
        If DummyBool AndAlso Not String.IsNullOrEmpty(LanguageCode) Then
            AttemptLoadResourceFile(Path, LanguageCode)
            _localResourceLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Gets the resource value from the _resourceList generic list.
    ''' </summary>
    ''' <param name="Key">Text key in the .dat file.</param>
    ''' <param name="DefaultValue"></param>
    ''' <returns>The translated value if found, otherwise returns DefaultValue.</returns>
    ''' <remarks></remarks>
    Private Shared Function GetResValueInternal(ByVal Key As String, ByVal DefaultValue As String) As String
        ' Keys must match exactly, including case. When a key repeats, the first row in file order
        ' wins.
        Dim Result = From p In _resourceList Where p.Key = Key
        If Result.Count > 0 Then
            ' The two-character text \r\n in the file becomes a real line break, so one resource
            ' line can hold multi-line text.
            Return Result(0).Value.Replace("\r\n", vbNewLine)
        Else
            Return DefaultValue
        End If
    End Function

    ''' <summary>
    ''' Gets the executable install path.
    ''' </summary>
    ''' <param name="TheBook">A reference to the Excel workbook.</param>
    ''' <param name="RangeExists">Returns whether a path was found.</param>
    Private Shared Function GetExecutablePath(ByRef TheBook As Object, Optional ByRef RangeExists As Boolean = False) As String
        Dim Path As String = ""
        ' This is reset first, so an exception on either name read leaves it False.
        RangeExists = False

        Try
            ' This range is found after a Launcher execution
            Try
                ' A missing name throws here and is ignored, leaving Path empty so the second name
                ' is tried.
                Path = TheBook.Names.Item("ENG_BI_EXE_FULL_PATH").Value
            Catch ex As Exception
            End Try

            ' The ENG_BI_EXE_FULL_PATH name is hidden in the standard Designer templates.
            ' To accommodate other templates (or users adding the and re-hiding the names), we
            ' try to fall back to INFO_EXE_SERVER_PATH here.
            If String.IsNullOrEmpty(Path) Then
                ' If this name is also missing, the exception skips the next line and RangeExists
                ' stays False.
                Path = TheBook.Names.Item("INFO_EXE_SERVER_PATH").Value
            End If

            ' This is reached whenever a name was read without throwing, even if its value is
            ' empty.
            RangeExists = True
        Catch ex As Exception
            ' Swallow exceptions to make them handled by the RangeExists variable.
        End Try

        Return Path
    End Function

    ''' <summary>
    ''' Gets the reporting language as configured in Excel Reports Application.
    ''' </summary>
    ''' <param name="TheBook">The Excel workbook.</param>
    Private Shared Function GetLanguageCode(ByRef TheBook As Object) As String
        ' "en" is returned when the name is missing, so the language check in LoadResourceFile
        ' fails only on an empty value.
        Dim LanguageCode As String = "en"
        Try
            LanguageCode = TheBook.Names.Item("ENG_BI_LANG_CODE").Value
            ' A workbook name's value is its formula text. For example, ="fr" becomes fr.
            LanguageCode = LanguageCode.Replace("""", "")
            LanguageCode = LanguageCode.Replace("=", "")
        Catch ex As Exception
            ' Swallow exceptions to make it handled by the calling code.
        End Try
        Return LanguageCode
    End Function

    ''' <summary>
    ''' Attempts to load the .dat file from the given path.
    ''' </summary>
    ''' <param name="Path">Path to load.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function AttemptLoadResourceFile(ByVal Path As String, ByVal LanguageCode As String) As Boolean
        Dim SuccessResult As Boolean = False
        Try

            If Not String.IsNullOrEmpty(Path) Then
                ' For example, ="C:\App\bin\tool.exe" becomes C:\App\bin\tool.exe and then
                ' C:\App\bin. A path with no backslash makes Substring throw, which is caught
                ' below and loads nothing.
                Path = Path.Replace("""", "")
                Path = Path.Replace("=", "")
                Path = Path.Substring(0, Path.LastIndexOf("\"))

                ' BJ-2617 removed Binaries directory from server setup as it will no longer be used.

                Dim DesignerPath As String = Path & "\BIRES\" & LanguageCode & "\"

                ' For example, the file read is C:\App\bin\BIRES\fr\Designer.dat. A missing folder
                ' or file leaves the current list unchanged.
                If Directory.Exists(DesignerPath) AndAlso File.Exists(DesignerPath & "Designer.dat") Then


                    Dim Resources As Object = GetResourceStrings(DesignerPath & "Designer.dat")
                    If IsArray(Resources) Then
                        Dim Resource As ResourceItem

                        ' The list is cleared only after the file is read as an array, so a failed
                        ' read keeps the strings already loaded.
                        _resourceList.Clear()
                        SuccessResult = True

                        ' Each row gives type, key and value in columns 0, 1 and 2. Extra columns
                        ' are ignored, and missing ones leave those fields Nothing.
                        For iRows As Integer = LBound(Resources, 1) To UBound(Resources, 1)

                            Resource = New ResourceItem

                            For iCols As Integer = LBound(Resources, 2) To UBound(Resources, 2)

                                Select Case iCols
                                    Case 0
                                        Resource.Type = Resources(iRows, iCols)
                                    Case 1
                                        Resource.Key = Resources(iRows, iCols)
                                    Case 2
                                        Resource.Value = Resources(iRows, iCols)
                                End Select

                            Next

                            _resourceList.Add(Resource)

                        Next iRows

                    End If
                End If
            End If
        Catch ex As Exception
            ' Swallow exception and keep SuccessResult as False.
        End Try
        Return SuccessResult

    End Function

    Private Shared Function GetResourceStrings(ByVal File As String) As Object
        Dim Values As Object = Nothing
        Try
            ' On failure the user sees a message box and Nothing is returned, which IsArray
            ' rejects.
            Values = Strings(File)
        Catch ex As Exception
            ' This title may come from the host object or from the list loaded earlier.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetResValue("ERROR_LOADING_RESOURCE_STRINGS_MODRESOURCE_GETRESOURCESTRINGS", "Error Loading Resource Strings"))
        End Try
        Return Values
    End Function

    Private Shared Function Strings(ByVal FileName As String) As String(,)
        Try
            Dim Reader As New Evdavia.NET.IO.CSV
            ' The result is read as rows by columns in AttemptLoadResourceFile.
            Dim retval(,) As String = Reader.ToArray(FileName)
            Return retval
        Catch ex As Exception
            ' The file name and the full inner error text are both put in the message, which
            ' GetResourceStrings then shows.
            Throw New Exception(String.Format("Load of resource file {0} failed. The error was {1}", FileName, ex.ToString))
        End Try
    End Function

End Class
