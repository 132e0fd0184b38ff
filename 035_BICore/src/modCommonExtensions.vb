Module modCommonExtensions

    Public ErrorStack As Collection
    Public Function IsIn(ByRef DataArray As Object, Value As Object) As Boolean

        'check if a value is in a given array - full match not just item

        Dim jj As Short
        Dim isCOM As Boolean = False
        IsIn = False
        ' COM objects are compared with Equals rather than the late-bound = operator.
        If Value IsNot Nothing AndAlso Value.GetType().Name = "__ComObject" Then isCOM = True
        If IsNothing(DataArray) Then Exit Function
        If IsDBNull(Value) Then Exit Function

        ' Nothing entries are skipped, and a DBNull value never matches.
        For jj = LBound(DataArray) To UBound(DataArray)
            If DataArray(jj) IsNot Nothing Then
                If isCOM Then
                    If DataArray(jj).Equals(Value) Then IsIn = True : Exit For
                Else
                    If DataArray(jj) = Value Then IsIn = True : Exit For
                End If
            End If
        Next jj

    End Function
    ''' <summary>
    ''' Value.IsIn(a, b, ...): whether the value is one of those listed.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsIn(ByVal Value As Integer, ByVal ParamArray List() As Object) As Boolean
        Return IsIn(List, Value)
    End Function
    Public Function IsInIgnoreStringCase(ByRef DataArray As Object, Value As Object) As Boolean

        'check if a value is in a given array - full match not just item

        Dim jj As Short
        IsInIgnoreStringCase = False
        If IsNothing(DataArray) Then Exit Function

        For jj = LBound(DataArray) To UBound(DataArray)
            If UCase(DataArray(jj)) = UCase(Value) Then IsInIgnoreStringCase = True : Exit For
        Next jj

    End Function
    Public Function RInstr(String1 As String, ByRef String2 As String)

        'search backwards for a string

        Dim lTempLoc As Integer
        Dim lLocation As Integer

        lLocation = InStr(String1, String2)
        Do While lLocation > 0

            ' Searching from one past the last hit finds overlapping matches too; RInstr("a.b.c",
            ' ".") returns 4, and 0 when there is no match.
            lTempLoc = InStr(lLocation + 1, String1, String2)
            If lTempLoc > 0 Then
                lLocation = lTempLoc
            Else
                Exit Do
            End If

        Loop
        RInstr = lLocation

    End Function
    Public Function Is2DArray(ByRef VarName As Object) As Boolean

        'check if variable is a 2 Dimensional array

        Is2DArray = True
        Is2DArray = Is2DArray And IsArray(VarName)
        Is2DArray = Is2DArray And DoesArrayDimensionExist(VarName, 1)
        Is2DArray = Is2DArray And DoesArrayDimensionExist(VarName, 2)
        Is2DArray = Is2DArray And Not DoesArrayDimensionExist(VarName, 3)

    End Function
    Public Function DoesArrayDimensionExist(ByRef Data As Object, Dimension As Integer) As Boolean

        'checks if a data structural array has a given dimension
        Dim varIgnore As Object

        ' LBound raises for a dimension past the array's rank or for a non-array, and that raised
        ' error is the only signal read here.
        On Error Resume Next
        varIgnore = LBound(Data, Dimension)
        DoesArrayDimensionExist = Err.Number = 0

    End Function
    Public Function ArrayDimension(ByRef Data As Object) As Integer

        'returns how many dimensions an array has

        ArrayDimension = 1
        Do While DoesArrayDimensionExist(Data, ArrayDimension)
            ArrayDimension += 1
        Loop
        ' The loop stops one past the last valid dimension; a 2D array passes 1 and 2, fails at 3,
        ' and gives 2. A non-array gives 0.
        ArrayDimension -= 1

    End Function
    Public Function Array2DTo1D(ByRef Data As Object, Optional SpecificColumn As Integer = -1) As Object

        'converts a 2 dimension array into a 1d array

        Dim x As Integer, y As Integer
        Dim arrOut As Object

        ' The second dimension is the outer loop, so entries come out in second-dimension order;
        ' Data(0 To 1, 0 To 2) with SpecificColumn 1 gives Data(1,0), Data(1,1), Data(1,2). If no
        ' column matches, Nothing is returned.
        For x = LBound(Data, 2) To UBound(Data, 2)
            For y = LBound(Data, 1) To UBound(Data, 1)
                'ignore other columns if this will get rid of them
                If SpecificColumn = -1 Or SpecificColumn = y Then
                    If IsArray(arrOut) Then
                        ReDim Preserve arrOut(UBound(arrOut) + 1)
                    Else
                        ' The output starts at the first dimension's lower bound.
                        ReDim arrOut(LBound(Data, 1))
                    End If
                    arrOut(UBound(arrOut)) = Data(y, x)
                End If
            Next y
        Next x

        Array2DTo1D = arrOut

    End Function
    Public Function Array1DTo2D(ByRef Data As Object, Optional RowsAsSecondDimension As Boolean = False) As Object

        'converts a 1D array into a 1x2 or 2x1 array

        Dim x As Integer, y As Integer
        Dim arrOut As Object

        If RowsAsSecondDimension Then
            ' A zero-based input of three items gives a 1 by 3 array; the other branch gives 3 by
            ' 1.
            ReDim arrOut(LBound(Data), UBound(Data))
            y = LBound(Data)
            For x = LBound(Data) To UBound(Data)
                arrOut(y, x) = Data(x)
            Next x
        Else
            ReDim arrOut(UBound(Data), LBound(Data))
            x = LBound(Data)
            For y = LBound(Data) To UBound(Data)
                arrOut(y, x) = Data(y)
            Next y
        End If

        Array1DTo2D = arrOut

    End Function
    Public Function PushError(ByRef lngNumber As Integer, ByRef strSource As String, ByRef strDescription As String, Optional ByRef strHelpFile As String = "", Optional ByRef strHelpContext As String = "") As Boolean

        'adds error info to a stack so that multiple errors can be thrown in a batch
        Dim eOut As CError

        If gblnTracing Then TraceLogMsg("In PushError : " & strDescription, "CALL ROUTINE")

        PushError = False
        ' A zero number is never pushed; the return value says whether an entry was added.
        If lngNumber <> 0 Then
            If ErrorStack Is Nothing Then ErrorStack = New Collection
            eOut = New CError
            With eOut
                .Description = strDescription
                .Source = strSource
                .HelpContext = strHelpContext
                .HelpFile = strHelpFile
                .Number = lngNumber
            End With
            ErrorStack.Add(eOut)
            PushError = True
        End If

    End Function
    Public Sub PopError(Optional RaiseOption As CError.RaiseActions = CError.RaiseActions.eRaiseAndClear)

        'raises the last error in the error stack and shifts cursor the next error up
        Dim eOut As CError

        If ErrorStack Is Nothing Then Exit Sub
        ' An empty stack is reset to Nothing, matching its state before the first push.
        If ErrorStack.Count = 0 Then ErrorStack = Nothing : Exit Sub

        If RaiseOption = CError.RaiseActions.eClearNoRaise Then
            ErrorStack.Remove(ErrorStack.Count)
        ElseIf RaiseOption = CError.RaiseActions.eRaiseAndClear Then
            ' Collection indices start at 1, so Count is the most recently pushed error and the
            ' stack runs last in, first out.
            eOut = ErrorStack(ErrorStack.Count)
            ' The entry is removed before RaiseMe is called, so it is off the stack even if that
            ' call does not return.
            ErrorStack.Remove(ErrorStack.Count)
            eOut.RaiseMe()
            eOut = Nothing
        ElseIf RaiseOption = CError.RaiseActions.eRaiseNoClear Then
            eOut = ErrorStack(ErrorStack.Count)
            ' The entry is left in place, so calling again with this option raises the same error.
            eOut.RaiseMe()
            eOut = Nothing
        End If

    End Sub
    Public Function GetFileAsString(strFile As String)

        'returns the contents of a file
        Dim strOut As String
        Dim hand As Integer

        ' FreeFile hands out a file number not in use.
        hand = FreeFile()
        FileOpen(hand, strFile, OpenMode.Input)
        Try
            ' LOF gives the file length, so the whole file is read in one call.
            strOut = InputString(hand, LOF(hand))
        Finally
            FileClose(hand)
        End Try

        GetFileAsString = strOut

    End Function
    Public Function Union2DArrays(ByRef Array1 As Object, ByRef Array2 As Object) As Object

        'adds a 2d array onto the end of a second 2d array
        'assumes second dimensions are the same

        Dim arrOut As Object
        Dim i As Integer, j As Integer, k As Integer
        Dim iSrcArray1 As Integer, iSrcArray2 As Integer, iFinalArray As Integer

        'only deals with 2 dimension arrays in common line direction
        'col 1 array1         col 1 array2     final array size
        iSrcArray1 = UBound(Array1, 2) - LBound(Array1, 2) + 1
        ' A non-array Array2 adds nothing, so the result is a copy of Array1.
        If IsArray(Array2) Then
            iSrcArray2 = UBound(Array2, 2) - LBound(Array2, 2) + 1
        Else
            iSrcArray2 = 0
        End If
        'array1 first dim
        ReDim arrOut(UBound(Array1, 1), LBound(Array1, 2) + iSrcArray1 + iSrcArray2 - 1)

        'add the array1 entries
        i = LBound(arrOut, 2)
        For j = LBound(Array1, 2) To UBound(Array1, 2)
            k = LBound(arrOut, 1)
            For iFinalArray = LBound(Array1, 1) To UBound(Array1, 1)
                arrOut(k, i) = Array1(iFinalArray, j)
                k += 1
            Next iFinalArray
            i += 1
        Next j
        'add the array2 entries
        If iSrcArray2 > 0 Then
            For j = LBound(Array2, 2) To UBound(Array2, 2)
                k = LBound(arrOut, 1)
                For iFinalArray = LBound(Array2, 1) To UBound(Array2, 1)
                    arrOut(k, i) = Array2(iFinalArray, j)
                    k += 1
                Next iFinalArray
                i += 1
            Next j
        End If

        Union2DArrays = arrOut

    End Function
    Public Function MapNull(Value As Object, MapTo As Object) As Object

        'returns MapTo if the Value's a DBnull
        If IsDBNull(Value) Then
            MapNull = MapTo
        Else
            MapNull = Value
        End If

    End Function
    Public Function MapEmpty(Value As Object, MapTo As Object) As Object

        'returns MapTo if the Value's a vbEmpty
        If IsNothing(Value) Then
            MapEmpty = MapTo
        Else
            MapEmpty = Value
        End If

    End Function
    Public Function MapBlank(Value As Object, MapTo As Object) As Object

        'returns MapTo if the Value's a vbBlank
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
    Public Function AddToArray(Data As Object, Entry As Object) As Object

        'increments the array size and adds the new entry

        If Not IsArray(Data) Then
            ' A non-array becomes a new one-item array; the caller must use the returned array.
            ReDim Data(0)
        Else
            ReDim Preserve Data(UBound(Data) + 1)
        End If
        Data(UBound(Data)) = Entry
        AddToArray = Data

    End Function
    Public Function AddToStringArray(Data() As String, Entry As String) As String()

        'increments the array size and adds the new entry

        If Not IsArray(Data) Then
            ReDim Data(0)
        Else
            ReDim Preserve Data(UBound(Data) + 1)
        End If
        Data(UBound(Data)) = Entry
        AddToStringArray = Data

    End Function
    Public Function FindFirst(Data As Object, Value As Object) As Object

        'return the first location of the value in the array, otherwise return -1
        Dim i As Integer

        FindFirst = -1
        For i = LBound(Data) To UBound(Data)
            If Data(i) = Value Then
                FindFirst = i
                Exit For
            End If
        Next i

    End Function
    Public Function FindFirstIn2dArray(ByVal Data As Object, Value As Object, Optional SearchDim As Integer = 0) As Object

        'return the first location of the value in the 2 dimensional array, otherwise return -1
        Dim i As Integer

        FindFirstIn2dArray = -1
        For i = LBound(Data, 2) To UBound(Data, 2)
            ' SearchDim fixes the first index and the search runs along the second dimension; the
            ' second-dimension index is returned.
            If Data(SearchDim, i) = Value Then
                FindFirstIn2dArray = i
                Exit For
            End If
        Next i

    End Function
    Public Function Do1DArrayBoundsMatch(ByVal arr1 As Object, ByVal arr2 As Object) As Boolean

        'checks it both arrays have the same upper and lower bounds
        'assumes that the arrays aren't assigned

        Do1DArrayBoundsMatch = False
        ' A non-array on either side gives False.
        If Not IsArray(arr1) Then Exit Function
        If Not IsArray(arr2) Then Exit Function
        If LBound(arr1, 1) <> LBound(arr2, 1) Then Exit Function
        If UBound(arr1, 1) <> UBound(arr2, 1) Then Exit Function

        Do1DArrayBoundsMatch = True

    End Function
    Public Function IsControlKey(KeyAscii As Short) As Boolean

        'This procedure will take Keyacsii input From a buffer and tell you whether it is a control character

        IsControlKey = (KeyAscii >= 0 And KeyAscii <= 31)

    End Function
    Public Function IsPunctuationKey(KeyAscii As Short) As Boolean

        'This procedure will take Keyacsii input From a keypress buffer and tell you whether it is a punctuation key.

        IsPunctuationKey = (KeyAscii >= 32 And KeyAscii <= 47) Or (KeyAscii >= 58 And KeyAscii <= 64) Or (KeyAscii >= 91 And KeyAscii <= 96) Or (KeyAscii >= 123 And KeyAscii <= 126)

    End Function
    Public Function IsDigit(KeyAscii As Short) As Boolean

        'Description:  This procedure will take Keyacsii input From a keypress buffer and tell you if it is a numeric digit.

        IsDigit = KeyAscii >= 48 And KeyAscii <= 57

    End Function
    Public Function IsExtendedKey(KeyAscii As Short) As Boolean

        'This procedure will take Keyacsii input From a keypress buffer and tell you if it is an extendend key.

        IsExtendedKey = KeyAscii >= 127 And KeyAscii <= 255

    End Function
    Public Function IsAlphaKey(KeyAscii As Short) As Boolean

        'This procedure will take Keyacsii input From a  keypress buffer and tell you if it is an alpha key (a-z,A-Z).

        IsAlphaKey = (KeyAscii >= 65 And KeyAscii <= 90) Or (KeyAscii >= 97 And KeyAscii <= 122)

    End Function
    Public Function MaxArrayEntry(DataArray As Object)

        'finds the max value in the array
        Dim jj As Integer
        MaxArrayEntry = DataArray(LBound(DataArray))

        For jj = LBound(DataArray) To UBound(DataArray)
            If MaxArrayEntry < DataArray(jj) Then MaxArrayEntry = DataArray(jj)
        Next jj

    End Function
    Public Function Array1DChangeBase(Data As Object, NewBase As Integer) As Object

        'Returns copy of passed array with a new base index

        Dim i As Integer, Out As Object
        Dim Offset As Integer

        ' Data(1 To 3) with NewBase 0 gives an offset of -1 and Out(0 To 2). ReDim always starts
        ' at 0, so for a higher base the slots below it stay Nothing.
        Offset = NewBase - LBound(Data)
        ReDim Out(UBound(Data) + Offset)

        For i = LBound(Data) To UBound(Data)
            Out(i + Offset) = Data(i)
        Next i

        Array1DChangeBase = Out

    End Function
    Public Function ConvertToStringArray(ByRef Array As Object) As String()

        'alternative to as stringarray() cast expression that doesn't throw cast errors

        Dim arrData As List(Of Object)
        Dim blnOk As Boolean
        arrData = Enumerable.ToList(Of Object)(Array)
        'only error if some objects aren't strings
        blnOk = arrData.All(Function(obj) TypeOf obj Is String)
        ' Any non-string element, Nothing included, gives a one-item array holding an empty string
        ' instead of a cast error.
        If blnOk = True Then
            ConvertToStringArray = arrData.Cast(Of String)().ToArray()
        Else
            ConvertToStringArray = New String() {""}
        End If

    End Function
    Public Function ConcatenateArrays(array1() As Object, array2() As Object) As Object()

        Dim aTemp(array1.Length + array2.Length - 1) As Object

        'Copy the items of array1 into the first part of aTemp.
        Array.Copy(array1, aTemp, array1.Length)

        'Copy the items of array2 into aTemp
        'starting at index array1.Length
        Array.Copy(array2, 0, aTemp, array1.Length, array2.Length)

        Return aTemp

    End Function
    Public Function Union1DArrays(ByRef Array1 As Object, ByRef Array2 As Object) As Object

        'adds a 1d array onto another 1D array

        Dim arrOut As Object
        Dim i As Integer, iBaseIndex As Integer, iOutArraySize As Integer, lArraySize1 As Integer, lArraySize2 As Integer
        Dim iInArray As Integer

        iBaseIndex = LBound(Array1)
        lArraySize1 = UBound(Array1) - LBound(Array1) + 1
        lArraySize2 = UBound(Array2) - LBound(Array2) + 1
        ' The output starts at Array1's lower bound; Array1(1 To 3) with Array2(0 To 1) gives
        ' upper bound 1 + 3 + 2 - 1 = 5, filled from 1 to 5.
        iOutArraySize = iBaseIndex + lArraySize1 + lArraySize2 - 1

        ReDim arrOut(iOutArraySize)

        'array 1
        i = iBaseIndex
        For iInArray = LBound(Array1) To UBound(Array1)
            arrOut(i) = Array1(iInArray)
            i += 1
        Next iInArray

        'array 2
        For iInArray = LBound(Array2) To UBound(Array2)
            arrOut(i) = Array2(iInArray)
            i += 1
        Next iInArray

        Union1DArrays = arrOut

    End Function
    Public Function CountOccurences(String1 As String, String2 As String) As Integer

        'counts the occurances of String2 in String1

        Do While InStr(String1, String2) <> 0
            CountOccurences += 1
            ' Each match is removed before searching again, so text joined across a removed match
            ' also counts: "aabb" with "ab" gives 2. The caller's string is not changed.
            String1 = Replace(String1, String2, "", 1, 1)
        Loop

    End Function
    Public Function Count1DArrayElements(ByVal arrData As Object)

        'count how many elements there are in the 1d array
        'Will return 0 for vbempty, vbnull or vbblank arrays

        If Not IsNothing(arrData) Then
            If IsArray(arrData) Then
                ' Counts from the lower bound, so Data(1 To 3) gives 3.
                Count1DArrayElements = UBound(arrData) - LBound(arrData) + 1
            Else
                Count1DArrayElements = 0
            End If
        Else
            Count1DArrayElements = 0
        End If

    End Function
    Public Function StrEqual(String1 As String, String2 As String) As Boolean

        'Description:  Test if a string is equal to another using text comparison
        'Called Routines:  None
        'Local Variables:  None
        'Parameters:        String1 - String to test against
        '                  String2 - String to test with

        StrEqual = StrComp(String1, String2, CompareMethod.Text) = 0

    End Function
    Public Function GetStringAsciSum(Value As String) As Integer

        'converts string into combined asci code values

        Dim i As Integer

        If Len(Value) > 0 Then
            For i = 1 To Len(Value)
                ' "AB" gives 65 + 66 = 131; an empty string gives 0.
                GetStringAsciSum += Asc(Mid(Value, i, 1))
            Next i
        End If

    End Function
    Public Function CleanSQLParam(ByVal Value As String) As String

        'makes sql parameter into a safe string for sql queries

        CleanSQLParam = Replace(Value, "'", "''")

    End Function
    Public Function GetArrayListFromCSVString(NamedList As String)

        'converts csv string with quotes (for commas) into array

        Dim j As Integer
        Dim strTemp As String
        Dim strTemp2 As String
        Dim strOverwrite As String
        Dim arrOut As Object

        strOverwrite = NamedList
        If CountOccurences(NamedList, """") >= 2 Then
            j = InStr(strOverwrite, """")
            ' Each pass strips one quoted pair; the loop stops once fewer than two quotes remain,
            ' so a lone unmatched quote stays in the text.
            Do While j > 0 And CountOccurences(strOverwrite, """") >= 2
                Dim k As Integer  'find the quotes
                k = InStr(j + 1, strOverwrite, """")
                ' With at least two quotes counted this cannot trigger, since InStr from just past
                ' the first quote always finds another one.
                If k <= 0 Then Err.Raise(vbObjectError, "", "Missing closing quote") : Exit Function
                strTemp2 = Mid(strOverwrite, j + 1, k - j - 1)
                'change the commas to something else
                strTemp2 = Replace(strTemp2, ",", "[----_----]")
                'cleanups
                If j > 1 Then strTemp = Left(strOverwrite, j - 1) Else strTemp = ""
                'final clause
                strTemp = strTemp & strTemp2
                ' Keeps the text after the closing quote so later fields survive.
                If k < Len(strOverwrite) Then strTemp = strTemp & Mid(strOverwrite, k + 1)
                strOverwrite = strTemp
                j = InStr(strOverwrite, """")
            Loop
            arrOut = Split(strOverwrite, ",")
            'put the commas back & strip the quotes
            If Not IsNothing(arrOut) Then
                For j = LBound(arrOut) To UBound(arrOut)
                    arrOut(j) = Replace(arrOut(j), "[----_----]", ",")
                Next j
            End If
        Else
            arrOut = Split(strOverwrite, ",")
        End If

        GetArrayListFromCSVString = arrOut

    End Function

End Module
