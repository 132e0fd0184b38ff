Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Collections.Generic

''' <summary>
''' Array, file, INI, process and window helpers shared by the PL libraries. The catalogue helpers
''' (AppendError, AppendLabel, AppendMessage, AppendYesNoQuest) are in modCommonExtensionsIII.MessageCatalogue.vb,
''' compiled only where a catalogue is built.
''' </summary>
Partial Module modCommonExtensionsIII

    ''' <summary>
    ''' Returns the values of a 1D array once each, in the order first met. Nothing gives Nothing.
    ''' </summary>
    Public Function DistinctArray(ByVal Data As Object) As Object
        If Not IsArray(Data) Then Return Data
        Dim lst As New List(Of Object)
        Dim i As Integer
        For i = LBound(Data) To UBound(Data)
            If Not lst.Contains(Data(i)) Then lst.Add(Data(i))
        Next
        Return lst.ToArray()
    End Function

    ''' <summary>
    ''' Joins a 1D array with the delimiter. SkipEmpty leaves out Null and empty entries;
    ''' QuoteItems wraps each entry in single quotes.
    ''' </summary>
    Public Function Array1DToString(ByVal Data As Object, Optional ByVal Delimiter As String = ",", Optional ByVal SkipEmpty As Boolean = False, Optional ByVal QuoteItems As Boolean = False) As String
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer
        Dim s As String
        If Not IsArray(Data) Then Return ""
        For i = LBound(Data) To UBound(Data)
            s = CStr(MapNull(Data(i), ""))
            If Not (SkipEmpty And s = "") Then
                If sb.Length > 0 Then sb.Append(Delimiter)
                sb.Append(IIf(QuoteItems, "'" & s & "'", s))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Joins a 2D array laid out as GetRows gives it (column, row): columns by ColumnDelim, rows by
    ''' RowDelim. Nothing gives "".
    ''' </summary>
    Public Function Array2DToString(ByVal Data As Object, Optional ByVal ColumnDelim As String = ",", Optional ByVal RowDelim As String = vbCrLf, Optional ByVal IncludeFinalRowDelimiter As Boolean = False, Optional ByVal QuoteItems As Boolean = False) As String
        Dim sb As New System.Text.StringBuilder
        Dim r As Integer, c As Integer
        If Not IsArray(Data) Then Return ""
        For r = LBound(Data, 2) To UBound(Data, 2)
            If r > LBound(Data, 2) Then sb.Append(RowDelim)
            For c = LBound(Data, 1) To UBound(Data, 1)
                If c > LBound(Data, 1) Then sb.Append(ColumnDelim)
                sb.Append(IIf(QuoteItems, "'" & CStr(MapNull(Data(c, r), "")) & "'", CStr(MapNull(Data(c, r), ""))))
            Next
        Next
        If IncludeFinalRowDelimiter And sb.Length > 0 Then sb.Append(RowDelim)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Removes element Index from a 1D array; the array shrinks by one.
    ''' </summary>
    Public Sub Remove1DArrayRow(ByRef Data As Object, ByVal Index As Integer)
        Dim lb As Integer = LBound(Data)
        Dim ret As Array = Array.CreateInstance(Data.GetType().GetElementType(), UBound(Data) - lb)
        Dim i As Integer, j As Integer = 0
        For i = lb To UBound(Data)
            If i <> Index Then
                ret.SetValue(Data(i), j)
                j = j + 1
            End If
        Next
        Data = ret
    End Sub

    ''' <summary>
    ''' A browsable list over a 2D array laid out as GetRows gives it (column, row). FieldNames
    ''' name the first columns; the first is the ID and the second the Name.
    ''' </summary>
    Public Function ArrayToIBrowsable(ByVal Data As Object, ByVal ParamArray FieldNames() As Object) As PLLIB.IBrowsable
        Dim rs As New ADODB.Recordset
        Dim c As Integer, r As Integer
        For c = LBound(FieldNames) To UBound(FieldNames)
            rs.Fields.Append(CStr(FieldNames(c)), ADODB.DataTypeEnum.adVariant)
        Next
        rs.Open()
        If IsArray(Data) Then
            ' Lists filled from 1 (CDSN's DSNs, the ODBC drivers) leave their first column and/or
            ' row empty: the fields and rows start after it.
            Dim c0 As Integer = LBound(Data, 1), r0 As Integer = LBound(Data, 2)
            If IsBlankLine(Data, 1, c0) Then c0 = c0 + 1
            If IsBlankLine(Data, 2, r0) Then r0 = r0 + 1
            For r = r0 To UBound(Data, 2)
                rs.AddNew()
                For c = 0 To UBound(FieldNames) - LBound(FieldNames)
                    rs.Fields(c).Value = Data(c0 + c, r)
                Next
                rs.Update()
            Next
        End If
        Return New CArrayBrowsable(rs)
    End Function

    ''' <summary>
    ''' Whether every item at Index of the dimension (1 fields, 2 rows) of a 2D array is Nothing.
    ''' </summary>
    Private Function IsBlankLine(ByVal Data As Object, ByVal Dimension As Integer, ByVal Index As Integer) As Boolean
        Dim i As Integer
        For i = LBound(Data, 3 - Dimension) To UBound(Data, 3 - Dimension)
            If Not IsNothing(If(Dimension = 1, Data(Index, i), Data(i, Index))) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' As ArrayToIBrowsable, from one 1D array per column (all of one length).
    ''' </summary>
    Public Function Arrays1DToIBrowsable(ByVal Columns As Object, ByVal FieldNames As Object) As PLLIB.IBrowsable
        Dim first As Object = Columns(LBound(Columns))
        Dim arr(UBound(Columns) - LBound(Columns), UBound(first) - LBound(first)) As Object
        Dim c As Integer, r As Integer
        For c = LBound(Columns) To UBound(Columns)
            For r = LBound(first) To UBound(first)
                arr(c - LBound(Columns), r - LBound(first)) = Columns(c)(r)
            Next
        Next
        Return ArrayToIBrowsable(arr, CType(FieldNames, Object()))
    End Function

    Public Function DoesFileExist(ByVal strName As String, Optional ByVal blnThrowException As Boolean = False) As Boolean
        Return Len(strName) > 0 AndAlso File.Exists(strName)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function WrapPath(ByVal Path As String) As String
        If Len(Path) = 0 Then Return ""
        Return Path & IIf(Right(Path, 1) = "\", "", "\")
    End Function

    ''' <summary>
    ''' Writes Text to FileName, or adds it to the end as a line when Append is True.
    ''' </summary>
    Public Sub SaveStringAsFile(ByVal Text As String, ByVal FileName As String, Optional ByVal Append As Boolean = False)
        If Append Then
            File.AppendAllText(FileName, Text & vbCrLf)
        Else
            File.WriteAllText(FileName, Text)
        End If
    End Sub

    ''' <summary>
    ''' Reads Setting from [Section] of an INI file. A missing file, section or key gives Nothing.
    ''' </summary>
    Public Function GetINIString(ByVal strSection As String, ByVal strSetting As String, ByVal INIFileName As String) As String
        Dim lines() As String
        Dim inSection As Boolean = False
        Dim l As String
        If Not DoesFileExist(INIFileName) Then Return Nothing
        lines = File.ReadAllLines(INIFileName)
        For Each l In lines
            l = Trim(l)
            If l.StartsWith("[") Then
                inSection = (String.Compare(l, "[" & strSection & "]", True) = 0)
            ElseIf inSection And InStr(l, "=") > 0 Then
                If String.Compare(Trim(Left(l, InStr(l, "=") - 1)), strSetting, True) = 0 Then
                    Return Mid(l, InStr(l, "=") + 1)
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes Name=Value into [Section] of an INI file, replacing the key if it is there and adding
    ''' the section or the file when they are not.
    ''' </summary>
    Public Sub SaveINISetting(ByVal Section As String, ByVal Name As String, ByVal Value As Object, ByVal INIFileName As String)
        Dim lines As New List(Of String)
        Dim i As Integer, secAt As Integer = -1, endAt As Integer
        Dim l As String
        If DoesFileExist(INIFileName) Then lines.AddRange(File.ReadAllLines(INIFileName))
        For i = 0 To lines.Count - 1
            l = Trim(lines(i))
            If l.StartsWith("[") Then
                If secAt >= 0 Then Exit For
                If String.Compare(l, "[" & Section & "]", True) = 0 Then secAt = i
            ElseIf secAt >= 0 And InStr(l, "=") > 0 Then
                If String.Compare(Trim(Left(l, InStr(l, "=") - 1)), Name, True) = 0 Then
                    lines(i) = Name & "=" & CStr(MapNull(Value, ""))
                    File.WriteAllLines(INIFileName, lines.ToArray())
                    Exit Sub
                End If
            End If
        Next
        If secAt < 0 Then
            lines.Add("[" & Section & "]")
            lines.Add(Name & "=" & CStr(MapNull(Value, "")))
        Else
            endAt = i
            While endAt > secAt + 1 AndAlso Trim(lines(endAt - 1)) = ""
                endAt = endAt - 1
            End While
            lines.Insert(endAt, Name & "=" & CStr(MapNull(Value, "")))
        End If
        File.WriteAllLines(INIFileName, lines.ToArray())
    End Sub

    ''' <summary>
    ''' Ends the process with the given ID. Returns False when there is no such process or it can't
    ''' be ended.
    ''' </summary>
    Public Function KillProcess(ByVal ProcessID As Integer, ByVal ExitCode As Integer) As Boolean
        Try
            System.Diagnostics.Process.GetProcessById(ProcessID).Kill()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the address in the user's browser.
    ''' </summary>
    Public Sub LaunchWebPage(ByVal URL As String)
        System.Diagnostics.Process.Start(URL)
    End Sub

    ''' <summary>
    ''' The screen position, in pixels, of a window of this process.
    ''' </summary>
    Public Function GetWindowAbsoluteLeft(ByVal hWnd As Integer) As Integer
        Return Control.FromHandle(New IntPtr(hWnd)).PointToScreen(Point.Empty).X
    End Function

    Public Function GetWindowAbsoluteTop(ByVal hWnd As Integer) As Integer
        Return Control.FromHandle(New IntPtr(hWnd)).PointToScreen(Point.Empty).Y
    End Function

    ''' <summary>
    ''' Waits the given milliseconds. With AllowEvents the wait is cut into slices of Interval
    ''' milliseconds with the window messages handled between them.
    ''' </summary>
    Public Sub DelaySleep(ByVal Milliseconds As Integer, Optional ByVal AllowEvents As Boolean = False, Optional ByVal Interval As Integer = 10)
        If Not AllowEvents Then
            System.Threading.Thread.Sleep(Milliseconds)
            Exit Sub
        End If
        Dim swWait As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
        Do While swWait.ElapsedMilliseconds < Milliseconds
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(Math.Max(1, Math.Min(Interval, Milliseconds - CInt(swWait.ElapsedMilliseconds))))
        Loop
    End Sub

    ''' <summary>
    ''' Swaps the two dimensions of a 2D array: (a, b) becomes (b, a).
    ''' </summary>
    Public Function Array2DMirror(ByVal Data As Object) As Object
        If Not IsArray(Data) Then Return Data
        Dim Mirror(UBound(Data, 2), UBound(Data, 1)) As Object
        Dim a As Integer, b As Integer
        For a = LBound(Data, 1) To UBound(Data, 1)
            For b = LBound(Data, 2) To UBound(Data, 2)
                Mirror(b, a) = Data(a, b)
            Next
        Next
        Return Mirror
    End Function

End Module

''' <summary>
''' The browsable list that ArrayToIBrowsable returns: a cursor over a recordset whose first field
''' is the ID and whose second is the Name.
''' </summary>
Friend Class CArrayBrowsable
    Implements PLLIB.IBrowsable

    Private ReadOnly mrs As ADODB.Recordset
    Private mlngLevel As Integer
    Private moParent As PLLIB.IBrowsable

    Public Sub New(ByVal rs As ADODB.Recordset)
        mrs = rs
        If Not (mrs.EOF And mrs.BOF) Then mrs.MoveFirst()
    End Sub

    Public ReadOnly Property BOF As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            Return mrs.BOF
        End Get
    End Property
    Public ReadOnly Property EOF As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            Return mrs.EOF
        End Get
    End Property
    Public ReadOnly Property NoData As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            Return mrs.EOF And mrs.BOF
        End Get
    End Property
    Public ReadOnly Property Children As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            Return Nothing
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get
            Return mrs.Fields(Name).Value
        End Get
    End Property
    Public ReadOnly Property ID As Integer Implements PLLIB.IBrowsable.ID
        Get
            Return CInt(MapNull(mrs.Fields(0).Value, 0))
        End Get
    End Property
    Public Property Level As Integer Implements PLLIB.IBrowsable.Level
        Get
            Return mlngLevel
        End Get
        Set(value As Integer)
            mlngLevel = value
        End Set
    End Property
    Public ReadOnly Property Name As String Implements PLLIB.IBrowsable.Name
        Get
            Return CStr(MapNull(mrs.Fields(IIf(mrs.Fields.Count > 1, 1, 0)).Value, ""))
        End Get
    End Property
    Public Property Parent As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            Return moParent
        End Get
        Set(value As PLLIB.IBrowsable)
            moParent = value
        End Set
    End Property
    Public ReadOnly Property RawData As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            Return mrs
        End Get
    End Property
    Public ReadOnly Property TypeKEY As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            Return ""
        End Get
    End Property
    Public ReadOnly Property TypeName As String Implements PLLIB.IBrowsable.TypeName
        Get
            Return ""
        End Get
    End Property
    Public Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        If Not NoData Then mrs.MoveFirst()
    End Sub
    Public Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
        If Not NoData Then mrs.MoveLast()
    End Sub
    Public Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext
        mrs.MoveNext()
    End Sub
    Public Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
        mrs.MovePrevious()
    End Sub
    Public Sub Refresh() Implements PLLIB.IBrowsable.Refresh
    End Sub
    Public Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        MoveFirst()
        Do While Not mrs.EOF
            If Me.ID = ID Then Return True
            mrs.MoveNext()
        Loop
        Return False
    End Function
End Class

''' <summary>
''' Hands an Image to the OLE picture form (StdPicture) that the browsable interfaces return;
''' AxHost holds the framework's conversion.
''' </summary>
Friend Class AxHostConverter
    Inherits AxHost
    Private Sub New()
        MyBase.New("00000000-0000-0000-0000-000000000000")
    End Sub
    Public Shared Function ImageToPictureDisp(ByVal Img As Image) As stdole.IPictureDisp
        If Img Is Nothing Then Return Nothing
        Return CType(GetIPictureDispFromPicture(Img), stdole.IPictureDisp)
    End Function
End Class

''' <summary>
''' Sorts ListView rows by the text of column SortColumn, in Order. DataType (the column's Tag)
''' set to a numeric or date type sorts by value instead of text.
''' </summary>
Friend Class ListViewColumnSorter
    Implements IComparer

    Public SortColumn As Integer = 0
    Public Order As SortOrder = SortOrder.None
    Public DataType As String = ""

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim a As String = SubText(x), b As String = SubText(y)
        Dim result As Integer
        If Order = SortOrder.None Then Return 0
        If (DataType Like "*[Dd]ate*") AndAlso IsDate(a) AndAlso IsDate(b) Then
            result = Date.Compare(CDate(a), CDate(b))
        ElseIf DataType <> "" AndAlso Not (DataType Like "*[Ss]tring*") AndAlso IsNumeric(a) AndAlso IsNumeric(b) Then
            result = Decimal.Compare(CDec(a), CDec(b))
        Else
            result = String.Compare(a, b, True)
        End If
        Return IIf(Order = SortOrder.Descending, -result, result)
    End Function

    Private Function SubText(ByVal Item As Object) As String
        Dim lvi As ListViewItem = CType(Item, ListViewItem)
        If SortColumn < lvi.SubItems.Count Then Return lvi.SubItems(SortColumn).Text
        Return ""
    End Function
End Class
