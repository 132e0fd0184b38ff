' Shared helpers for searching, reshaping and joining 1D and 2D arrays, classifying key codes,
' small string jobs, splitting CSV text with quoted fields, and keeping a module-level error
' stack. Most array helpers take late-bound arguments and read bounds with LBound/UBound rather
' than assuming zero. The 2D helpers treat dimension 1 as the field and dimension 2 as the row,
' because ReDim Preserve can only grow the last dimension. PushError appends to ErrorStack and
' PopError works on its last entry, so errors unwind last-in, first-out.
Option Explicit
Module modCommonExtensions

''' <summary>
''' Created by the first PushError with a non-zero number, and set back to Nothing when PopError
''' finds it empty, so callers must treat Nothing and an empty collection alike.
''' </summary>
Public ErrorStack As Collection

Public Function IsIn(ByRef DataArray, Value) As Boolean
    ' An Int16 index overflows if the array's upper bound is above 32767.
    Dim i As Int16
    Dim Com As Boolean
    
    Com = False
    IsIn = False
    
    ' COM wrappers, found by their runtime type name, are compared with Equals instead of the
    ' late-bound = operator.
    If Value IsNot Nothing AndAlso Value.GetType.Name = "__ComObject" Then
        Com = True
    End If
    
    ' A Nothing array or a DBNull value returns False without scanning.
    If IsNothing(DataArray) Then Exit Function
    If IsDBNull(Value) Then Exit Function
    
    For i = LBound(DataArray) To UBound(DataArray)
        ' Nothing entries are skipped and can never match.
        If Not DataArray(i) Is Nothing Then
            If Com Then
                If DataArray(i).Equals(Value) Then
                    IsIn = True
                    Exit For
                End If
            Else
                If DataArray(i) = Value Then
                    IsIn = True
                    Exit For
                End If
            End If
        End If
    Next i
End Function

Public Function IsInIgnoreStringCase(ByRef DataArray, Value) As Boolean
    Dim i As Int16
    
    IsInIgnoreStringCase = False
    
    If IsNothing(DataArray) Then Exit Function
    
    For i = LBound(DataArray) To UBound(DataArray)
        ' Both sides are upper-cased, so "abc" matches "ABC".
        If UCase(DataArray(i)) = UCase(Value) Then
            IsInIgnoreStringCase = True
            Exit For
        End If
    Next i
End Function

Public Function RInstr(String1 As String, ByRef String2 As String)
Dim InstrIndex As Integer
Dim PrevInstrIndex As Integer

    PrevInstrIndex = 0
    
    ' Finds the last match by starting at the first match and searching again from one past it
    ' until no more are found. For "a.b.c" and ".", it finds 2, then 4, then nothing, and returns
    ' 4. It returns 0 when there is no match.
    InstrIndex = InStr(String1, String2)
    Do While InstrIndex > 0
        PrevInstrIndex = InStr(InstrIndex + 1, String1, String2)
        If PrevInstrIndex > 0 Then
            InstrIndex = PrevInstrIndex
        Else
            Exit Do
        End If
    Loop
    RInstr = InstrIndex
End Function

Public Function Is2DArray(ByRef VarName) As Boolean
    ' True only for exactly two dimensions. And, not AndAlso, is used, so a non-array still
    ' reaches each probe, and each probe returns False instead of raising.
    Is2DArray = True
    Is2DArray = Is2DArray And IsArray(VarName)
    Is2DArray = Is2DArray And DoesArrayDimensionExist(VarName, 1)
    Is2DArray = Is2DArray And DoesArrayDimensionExist(VarName, 2)
    Is2DArray = Is2DArray And Not (DoesArrayDimensionExist(VarName, 3))
End Function

Public Function DoesArrayDimensionExist(ByRef Data As Object, Dimension As Integer) As Boolean
    On Error Resume Next
    Dim dummy
    
    ' The probe asks for the lower bound of the given dimension. A missing dimension or a
    ' non-array sets Err, which turns the result False.
    dummy = LBound(Data, Dimension)
    DoesArrayDimensionExist = (Err.Number = 0)
End Function

Public Function ArrayDimension(ByRef Data) As Integer
Dim i As Integer

    i = 1
    ' Probes dimensions 1, 2, … until one fails, then steps back once. A 2D array passes 1 and 2,
    ' fails 3, and gives 2; a non-array gives 0.
    Do While DoesArrayDimensionExist(Data, i)
        i = i + 1
    Loop
    i = i - 1
    ArrayDimension = i
End Function

Public Function Array2DTo1D(ByRef Data As Object, Optional SpecificColumn As Integer = -1)
Dim RowCnt As Integer
Dim ColCnt As Integer

Dim TempArray
    ' The outer loop is over rows (dimension 2) and the inner over fields (dimension 1), so
    ' Data(0..1, 0..1) flattens as (0,0),(1,0),(0,1),(1,1). A SpecificColumn keeps only one field.
    ' If nothing is selected, the result is Nothing.
    For RowCnt = LBound(Data, 2) To UBound(Data, 2)
        For ColCnt = LBound(Data, 1) To UBound(Data, 1)
            If SpecificColumn = -1 Or SpecificColumn = ColCnt Then
                If IsArray(TempArray) Then
                    ' The array grows by one element per value, which copies it each time.
                    ReDim Preserve TempArray(0 To UBound(TempArray) + 1)
                Else
                    ReDim TempArray(0 To LBound(Data))
                End If
                
                TempArray(UBound(TempArray)) = Data(ColCnt, RowCnt)
            End If
        Next ColCnt
    Next RowCnt
    Array2DTo1D = TempArray
End Function

Public Function Array1DTo2D(ByRef Data As Object, Optional RowsAsSecondDimension As Boolean = False)
Dim RowCnt As Integer
Dim ColCnt As Integer

Dim TempArray

    ' Data(0..2) gives TempArray(0..0, 0..2) with TempArray(0,i)=Data(i). Otherwise it gives
    ' TempArray(0..2, 0..0) with TempArray(i,0)=Data(i).
    If RowsAsSecondDimension Then
        ReDim TempArray(LBound(Data), UBound(Data))
        ColCnt = LBound(Data)
        For RowCnt = LBound(Data) To UBound(Data)
            TempArray(ColCnt, RowCnt) = Data(RowCnt)
        Next RowCnt
    Else
        ReDim TempArray(UBound(Data), LBound(Data))
        RowCnt = LBound(Data)
        For ColCnt = LBound(Data) To UBound(Data)
            TempArray(ColCnt, RowCnt) = Data(ColCnt)
        Next ColCnt
    End If
    
    Array1DTo2D = TempArray
End Function

Public Function PushError(ByRef lngNumber As Integer, ByRef strSource As String, ByRef strDescription As String, ByRef strHelpFile As String, ByRef strHelpContext As String) As Boolean
Dim objError As CError
    
    PushError = False
    ' Number 0 means no error, so nothing is stored and False is returned.
    If lngNumber = 0 Then Exit Function
    If ErrorStack Is Nothing Then ErrorStack = New Collection
    objError = New CError
    With objError
        .Description = strDescription
        .Source = strSource
        .HelpContext = strHelpContext
        .HelpFile = strHelpFile
        .Number = lngNumber
    End With
    ' Collection indexes are 1-based, so the newest error is always at index Count.
    ErrorStack.Add(objError)
    PushError = True
End Function

Public Sub PopError(Optional RaiseOption As CError.RaiseActions = CError.RaiseActions.eRaiseAndClear)
Dim objError As CError

    ' An empty stack is released back to Nothing. A RaiseOption that matches no branch below does
    ' nothing.
    If ErrorStack Is Nothing Then
        Exit Sub
    ElseIf ErrorStack.count = 0 Then
        ErrorStack = Nothing
        Exit Sub
    End If
    
    If RaiseOption = CError.RaiseActions.eClearNoRaise Then
        ErrorStack.Remove(ErrorStack.count)
    Else
        If RaiseOption = CError.RaiseActions.eRaiseAndClear Then
            objError = ErrorStack.item(ErrorStack.count)
            ' The entry is removed before RaiseMe, so the stack is already popped even if RaiseMe
            ' does not return normally. eRaiseNoClear leaves the entry in place.
            ErrorStack.Remove(ErrorStack.count)
            objError.RaiseMe()
            objError = Nothing
        Else
            If RaiseOption = CError.RaiseActions.eRaiseNoClear Then
                objError = ErrorStack.item(ErrorStack.count)
                objError.RaiseMe()
                objError = Nothing
            End If
        End If
    End If
End Sub

Function GetFileAsString(strFile As String)
Dim intFile As Integer

    ' FreeFile gives an unused file number. The whole length from LOF is read in one InputString.
    ' Finally closes the file even if the read throws, and CInt overflows for files larger than
    ' the Integer range.
    intFile = FreeFile()
    FileOpen(intFile, strFile, OpenMode.Input)
    Try
        GetFileAsString = InputString(intFile, CInt(LOF(intFile)))
    Finally
        FileClose(intFile)
    End Try
End Function

Function Union2DArrays(ByRef Array1, ByRef Array2)
Dim FirstArrayColumnCount As Integer
Dim SecondArrayColumnCount As Integer
Dim NewArray
Dim NewArrayColNumber As Integer
Dim i As Integer
Dim j As Integer
Dim NewArrayRowNumber As Integer

    ' Joins the arrays along dimension 2, so Array2's rows follow Array1's. A non-array Array2
    ' yields a copy of Array1.
    FirstArrayColumnCount = UBound(Array1, 2) - LBound(Array1, 2) + 1
    If IsArray(Array2) Then
        SecondArrayColumnCount = UBound(Array2, 2) - LBound(Array2, 2) + 1
    Else
        SecondArrayColumnCount = 0
    End If
    
    ' With Array1(0..2,0..1) and Array2(0..2,0..2), the upper bound is 0+2+3-1=4, which gives five
    ' rows. Dimension 1 is sized from Array1 only, so Array2 must not be wider.
    ReDim NewArray(UBound(Array1, 1), LBound(Array1, 2) + FirstArrayColumnCount + SecondArrayColumnCount - 1)
    
    ' Writing starts at index 0 in both dimensions, whatever the source lower bounds are.
    NewArrayColNumber = LBound(NewArray, 2)
    For j = LBound(Array1, 2) To UBound(Array1, 2)
        NewArrayRowNumber = LBound(NewArray, 1)
        For i = LBound(Array1, 1) To UBound(Array1, 1)
            NewArray(NewArrayRowNumber, NewArrayColNumber) = Array1(i, j)
            NewArrayRowNumber = NewArrayRowNumber + 1
        Next i
        NewArrayColNumber = NewArrayColNumber + 1
    Next j
    
    If SecondArrayColumnCount > 0 Then
        For j = LBound(Array2, 2) To UBound(Array2, 2)
            NewArrayRowNumber = LBound(NewArray, 1)
            For i = LBound(Array2, 1) To UBound(Array2, 1)
                NewArray(NewArrayRowNumber, NewArrayColNumber) = Array2(i, j)
                NewArrayRowNumber = NewArrayRowNumber + 1
            Next i
            NewArrayColNumber = NewArrayColNumber + 1
        Next j
    End If
    
    Union2DArrays = NewArray

End Function

Function MapNull(Value, MapTo)
    ' Only DBNull is replaced. Nothing and empty strings pass through.
    If IsDBNull(Value) Then
        MapNull = MapTo
    Else
        MapNull = Value
    End If
End Function
Function MapEmpty(Value, MapTo)
    ' Only Nothing is replaced. DBNull passes through.
    If IsNothing(Value) Then
        MapEmpty = MapTo
    Else
        MapEmpty = Value
    End If
End Function

Function MapBlank(Value, MapTo)
    ' Only a String equal to "" is replaced. Non-strings such as 0 are returned unchanged.
    If TypeOf Value Is String Then
        If Value = "" Then
            MapBlank = MapTo
        Else
            MapBlank = Value
        End If
    Else
        MapBlank = Value
    End If
End Function

Public Sub AppendArrayRow(ByRef SourceArray, SourceRowIndex, ByRef TargetArray)
Dim i As Integer

    ' Adds one row to dimension 2. The first call creates TargetArray(0..UBound(Source,1),
    ' 0..LBound(Source,2)), and the copy below writes into its last row.
    If IsArray(TargetArray) Then
        ReDim Preserve TargetArray(UBound(TargetArray), UBound(TargetArray, 2) + 1)
    Else
        ReDim TargetArray(UBound(SourceArray), LBound(SourceArray, 2))
    End If
    
    For i = LBound(SourceArray, 1) To UBound(SourceArray, 1)
        ' Copies each field of source row SourceRowIndex. TargetArray's dimension 1 must span the
        ' source's.
        TargetArray(i, UBound(TargetArray, 2)) = SourceArray(i, SourceRowIndex)
    Next i
    
End Sub

Public Function AddToArray(Data, Entry)
    ' Data is passed by value, so the caller's variable is not resized and the return value must
    ' be used. A non-array, including Nothing, starts a new one-element array.
    If Not IsArray(Data) Then
        ReDim Data(0 To 0)
    Else
        ReDim Preserve Data(0 To UBound(Data) + 1)
    End If
    Data(UBound(Data)) = Entry
    AddToArray = Data
End Function

Public Function AddToStringArray(Data() As String, Entry As String) As String()
    ' Same by-value rule as AddToArray. A Nothing String array is not an array and starts fresh.
    If Not IsArray(Data) Then
        ReDim Data(0 To 0)
    Else
        ReDim Preserve Data(0 To UBound(Data) + 1)
    End If
    Data(UBound(Data)) = Entry
    AddToStringArray = Data
End Function

Public Function FindFirst(Data, Value)
Dim i As Integer
    
    ' Returns -1 when not found. Otherwise it returns the index in the array's own numbering.
    FindFirst = -1
    
    For i = LBound(Data) To UBound(Data)
        If Data(i) = Value Then
            FindFirst = i
            Exit For
        End If
    Next i
End Function

Public Function FindFirstIn2dArray(Data As Object, Value As Object, SearchDim As Integer)
Dim i As Integer
    
    FindFirstIn2dArray = -1
    
    ' Walks rows along dimension 2 with field SearchDim fixed, and returns the row index.
    For i = LBound(Data, 2) To UBound(Data, 2)
        If Data(SearchDim, i) = Value Then
            FindFirstIn2dArray = i
            Exit For
        End If
    Next i
End Function

Public Function CollectionEntryNamesToArray(ByRef clnX) As Object
Dim x
Dim i As Long
Dim scrArray As Object

    ' The result is sized (0..Count, 0..1) and filled at (1..Count, 1) with each item's late-bound
    ' Name. This keeps the 1-based Collection positions, and row 0 and column 0 stay empty.
    ReDim scrArray(clnX.count, 1)
    i = 1
    For Each x In clnX
        scrArray(i, 1) = x.Name
        i = i + 1
    Next x
    CollectionEntryNamesToArray = scrArray
    
End Function

Public Function Do1DArrayBoundsMatch(arr1, arr2) As Boolean
    
    Do1DArrayBoundsMatch = False
    
    If Not IsArray(arr1) Then Exit Function
    If Not IsArray(arr2) Then Exit Function
    
    ' Only dimension 1 bounds are compared. If either argument is not an array, the result is
    ' False.
    If LBound(arr1, 1) <> LBound(arr2, 1) Then Exit Function
    If UBound(arr1, 1) <> UBound(arr2, 1) Then Exit Function
    
    Do1DArrayBoundsMatch = True

End Function

Public Function IsControlKey(KeyAscii As Int16) As Boolean
    ' These five key tests split 0–255 with no overlap: control 0–31, punctuation
    ' 32–47/58–64/91–96/123–126 (space included), digits 48–57, letters 65–90/97–122, extended
    ' 127–255. Values outside 0–255 match none of them.
    IsControlKey = (KeyAscii >= 0 And KeyAscii <= 31)
End Function

Public Function IsPunctuationKey(KeyAscii As Int16) As Boolean
    IsPunctuationKey = ((KeyAscii >= 32 And KeyAscii <= 47) Or (KeyAscii >= 58 And KeyAscii <= 64) Or (KeyAscii >= 91 And KeyAscii <= 96) Or (KeyAscii >= 123 And KeyAscii <= 126))
End Function

Public Function IsDigit(KeyAscii As Int16) As Boolean
    IsDigit = (KeyAscii >= 48 And KeyAscii <= 57)
End Function

Public Function IsExtendedKey(KeyAscii As Int16) As Boolean
    IsExtendedKey = (KeyAscii >= 127 And KeyAscii <= 255)
End Function

Public Function IsAlphaKey(KeyAscii As Int16) As Boolean
    IsAlphaKey = ((KeyAscii >= 65 And KeyAscii <= 90) Or (KeyAscii >= 97 And KeyAscii <= 122))
End Function

Public Function MaxArrayEntry(DataArray)
Dim i As Integer
Dim dRetVal

    ' Seeding with the first entry lets any comparable type work. An empty array fails at this
    ' read.
    dRetVal = DataArray(LBound(DataArray))
    
    For i = LBound(DataArray) To UBound(DataArray)
        If dRetVal < DataArray(i) Then
            dRetVal = DataArray(i)
        End If
    Next i
    
    MaxArrayEntry = dRetVal

End Function

Public Function Array1DChangeBase(Data As Object, NewBase As Integer)
Dim i As Integer
Dim NewArray
Dim BaseDiff As Integer

    ' Indexes shift by BaseDiff, and slots below NewBase stay empty. Data(0..2) with NewBase 1
    ' gives NewArray(0..3) filled at 1..3. Data(1..3) with NewBase 0 gives NewArray(0..2).
    BaseDiff = NewBase - LBound(Data)
    ReDim NewArray(0 To UBound(Data) + BaseDiff)
    
    For i = LBound(Data) To UBound(Data)
        NewArray(i + BaseDiff) = Data(i)
    Next i
    
    Array1DChangeBase = NewArray
End Function

Public Function ConvertToStringArray(ByRef Array) As String()
' If every element is a String, including the case of no elements, they are returned typed as
' String(). A Nothing or non-string element gives the one-element fallback instead.
Dim y As List(Of Object) = System.Linq.Enumerable.ToList(Of Object)(Array)
    Dim AllStrings = y.All(Function(obj) TypeOf obj Is String)
    If AllStrings Then
        Return y.Cast(Of String).ToArray()
    Else
        Return {""}
    End If
End Function

Function ConcatenateArrays(ByVal array1 As Object(), ByVal array2 As Object()) As Object()
    ' The upper bound is total length minus one, so the size is exact. Two empty inputs give an
    ' empty array.
    Dim concatenatedArray(array1.Length + array2.Length - 1) As Object

    ' Copy the elements of the first array into the concatenated array.
    Array.Copy(array1, concatenatedArray, array1.Length)

    ' Copy the elements of the second array into the concatenated array.
    Array.Copy(array2, 0, concatenatedArray, array1.Length, array2.Length)

    Return concatenatedArray
End Function

Function Union1DArrays(ByRef Array1, ByRef Array2)
Dim i As Integer
Dim NewArray
Dim j As Integer
Dim k As Integer
Dim NewArrayBase As Integer
   
    NewArrayBase = LBound(Array1)
    j = UBound(Array1) - LBound(Array1) + 1
    k = UBound(Array2) - LBound(Array2) + 1
    ' Array1(1..2) and Array2(0..1) give NewArray(0..4), filled at 1..4 from Array1's lower bound,
    ' with index 0 left empty.
    i = NewArrayBase + j + k - 1
    ReDim NewArray(i)
    
    
    i = NewArrayBase
    For j = LBound(Array1) To UBound(Array1)
        NewArray(i) = Array1(j)
        i = i + 1
    Next j
    For j = LBound(Array2) To UBound(Array2)
        NewArray(i) = Array2(j)
        i = i + 1
    Next j
    
    Union1DArrays = NewArray
End Function

Function CountOccurences(String1 As String, String2 As String) As Integer
Dim i As Integer

    ' Each pass deletes only the first match and counts it. Deleting can join neighbours: "aabb"
    ' with "ab" becomes "ab" and then "", so it counts 2. String1 is passed by value, so the
    ' caller's text is unchanged.
    Do While InStr(String1, String2) <> 0
        i = i + 1
        String1 = Replace(String1, String2, "", 1, 1)
    Loop
    CountOccurences = i
End Function

Function Count1DArrayElements(arrData)
    If IsNothing(arrData) Then
        Count1DArrayElements = 0
        Exit Function
    End If
    If Not IsArray(arrData) Then
        Count1DArrayElements = 0
        Exit Function
    End If
    ' Counts dimension 1 only. Nothing and non-arrays give 0.
    Count1DArrayElements = UBound(arrData) - LBound(arrData) + 1
End Function

Public Function StrEqual(String1 As String, String2 As String) As Boolean
    ' CompareMethod.Text makes the comparison case-insensitive.
    StrEqual = StrComp(String1, String2, CompareMethod.Text) = 0
End Function

Function GetStringAsciSum(Value As String) As Integer
Dim intLoop1 As Integer
Dim intSum As Integer

    If Len(Value) > 0 Then
        For intLoop1 = 1 To Len(Value)
            ' Adds up character codes, so "AB" gives 65+66=131. The Integer total can overflow on
            ' long text.
            intSum = intSum + Asc(Mid(Value, intLoop1, 1))
        Next intLoop1
    End If
    GetStringAsciSum = intSum
End Function

Public Function CleanSQLParam(Value As String) As String
    ' Doubles each single quote, so it's becomes it''s.
    CleanSQLParam = Replace(Value, "'", "''")
End Function

Function GetArrayListFromCSVString(NamedList As String)
Dim TmpArry2
Dim i As Integer
Dim QuoteIndex1 As Integer
Dim QuoteIndex2 As Integer
Dim TmpStr As String
Dim NewTmpStr As String

    Dim sCSVString As String = NamedList
    
    ' With fewer than two double quotes there is no quoted field, so a plain comma split is used.
    If CountOccurences(NamedList, """") < 2 Then
        GetArrayListFromCSVString = Split(sCSVString, ",")
        Exit Function
    End If
    
    QuoteIndex1 = InStr(sCSVString, Chr(34))
    ' Each pass takes the first two quotes, drops both quote characters, and turns the commas
    ' between them into a placeholder, so a,"b,c",d becomes a,b[----_----]c,d. A leftover single
    ' quote stays in the text.
    Do While QuoteIndex1 > 0 And CountOccurences(sCSVString, Chr(34)) >= 2
        QuoteIndex2 = InStr(QuoteIndex1 + 1, sCSVString, Chr(34))
        If QuoteIndex2 <= 0 Then
            Err.Raise(vbObjectError, "", "Missing closing quote")
        Else
            NewTmpStr = Mid(sCSVString, QuoteIndex1 + 1, QuoteIndex2 - QuoteIndex1 - 1)
            NewTmpStr = Replace(NewTmpStr, ",", "[----_----]")
            If QuoteIndex1 > 1 Then
                TmpStr = Left(sCSVString, QuoteIndex1 - 1)
            Else
                TmpStr = ""
            End If
            TmpStr = TmpStr & NewTmpStr
            If QuoteIndex2 < Len(sCSVString) Then
                TmpStr = TmpStr & Mid(sCSVString, QuoteIndex2 + 1)
            End If
            sCSVString = TmpStr
        End If
        QuoteIndex1 = InStr(sCSVString, Chr(34))
    Loop

    ''Split using "," now
    TmpArry2 = Split(sCSVString, ",")

    ''now replace any "[----_----]" with ","
    If Not IsNothing(TmpArry2) Then
        For i = LBound(TmpArry2) To UBound(TmpArry2)
            ' Placeholders go back to commas, giving {"a","b,c","d"}. Placeholder text already
            ' present in the input also becomes a comma.
            TmpArry2(i) = Replace(TmpArry2(i), "[----_----]", ",")
        Next i
    End If
        
    GetArrayListFromCSVString = TmpArry2
End Function

End Module
