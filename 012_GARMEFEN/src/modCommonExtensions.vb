Imports System.Text
Imports System.IO

Module modCommonExtensions

    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" _
        Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As System.Text.StringBuilder, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Only DBNull is replaced; Nothing is passed back unchanged because IsDBNull(Nothing) is
    ''' False.
    ''' </summary>
    Public Function MapNull(ByVal Value As Object, ByVal MapTo As Object) As Object
        'OK, let me explain the name of the function as the name because
        '   I know it's confusing (is to me at least).
        '
        'I named the function MapNull because what it does is this:
        '   if Value is Null then set F to MapTo, else set F to Value
        '
        'Now, there are a lot of check short ways of coding this but who wants
        '   to remember them all.  The way I think of the function is:
        ' "Hey buddy, if it's null, map it to this other thing then return the new mapped value.
        '   Otherwise, return the original value"
        'So, I just named the function in that fashion.  It's grammatically incorrect as
        '   I know it should be called MapToNull but that bugs me more personally.

        If IsDBNull(Value) Then
            MapNull = MapTo
        Else
            MapNull = Value
        End If

    End Function

    Public Function TreatAsDates()
        'this function simply returns a 1D array of the
        '   OLE DB enumeration members that are treated as dates.
        '   This way you only have to write the code once on how to
        '   get a date listing instead of continously specifying it
        Dim aData(3)
        aData(0) = OleDb.OleDbType.Date
        aData(1) = OleDb.OleDbType.DBDate
        aData(2) = OleDb.OleDbType.DBTime
        aData(3) = OleDb.OleDbType.DBTimeStamp
        ' The result can be passed to IsIn to test whether a column's OleDbType counts as a date.
        TreatAsDates = aData

    End Function

    Public Function IsIn(ByRef DataArray As Object, ByVal Value As Object) As Boolean
        'this function simply converts the VBA Like equalivant which I can't abide because I do not want
        '   to specify wild cards myself all the time because if i do specify them, how do i tell what's
        '   what?
        Dim nPtr As Integer, fFound As Boolean
        Dim nUpperBound As Integer, nLowerBound As Integer
        fFound = False
        ' A Nothing array gives False. Only the first dimension is scanned, and the scan stops at
        ' the first match.
        If IsNothing(DataArray) Then
            'do nothing
        Else
            nLowerBound = LBound(DataArray, 1)
            nUpperBound = UBound(DataArray, 1)
            For nPtr = nLowerBound To nUpperBound
                If DataArray(nPtr) = Value Then
                    fFound = True
                    Exit For
                End If
            Next nPtr
        End If
        IsIn = fFound
    End Function

    '******************************************************************
    'Name: DoesFileExist
    'Purpose: returns if the file exists
    '
    '******************************************************************
    Public Function DoesFileExist(ByVal strName As String, Optional ByVal blnThrowException As Boolean = False) As Boolean

        ' And evaluates both sides, so Dir runs even on an empty name. The length test only keeps
        ' an empty name from counting as found.
        If Dir(strName, FileAttribute.Normal) <> "" And Len(strName) > 0 Then
            DoesFileExist = True
        Else
            DoesFileExist = False
        End If

    End Function

    ''' <summary>
    ''' When the key is missing or empty, intAns is 0 and nothing is assigned, so the caller gets
    ''' Nothing rather than "".
    ''' </summary>
    Public Function GetINIString(ByVal strSection As String, ByVal strSetting As String, ByVal INIFileName As String)
        ' INI file is an ASCII sequential file, so pass a fixed-length string to the GetPrivateProfileString API.
        ' Pad the string to ensure ample room for the return value.

        Dim intAns As Integer
        Dim sRet As StringBuilder
        Dim sDefault As String

        sDefault = ""

        sRet = New StringBuilder(256)
        ' The API returns the number of characters copied, without the terminating null. A value
        ' longer than 255 characters is cut to fit the 256-character buffer.
        intAns = GetPrivateProfileString(strSection, _
            strSetting, sDefault, sRet, sRet.Capacity, INIFileName)

        ' Trim the terminating null off the return value, if the API did not use the default.
        If intAns > 0 Then GetINIString = Left(sRet.ToString(), intAns)

    End Function

    Public Function GetFileAsString(ByVal strFile As String) As String
        Dim pStreamReader As StreamReader

        pStreamReader = New StreamReader(strFile)

        Dim strSQL As String = pStreamReader.ReadToEnd()
        pStreamReader.Close()

        Return (strSQL)
    End Function

    Function Do1DArrayBoundsMatch(ByVal arr1 As Object, ByVal arr2 As Object) As Boolean
        'for VBA people who dont' understand that you CAN check to see if
        '   a variant type array is a 1D array, I've provided this quick code
        '   to see if the bounds of a 1D variant array match another one.
        '   This code doesn't check to see if they are arrays and doesn't
        '   check Ranks (ie 2D arrays) because I use this for 1D arrays that
        '   I already know there are no 2dimensional arrays in the code.
        Dim fMatch As Boolean
        fMatch = False
        ' Only the first dimension's bounds are compared; a non-array on either side gives False.
        If IsArray(arr1) = False Then
            'do nothing
        ElseIf IsArray(arr2) = False Then
            'do nothing
        ElseIf LBound(arr1, 1) <> LBound(arr2, 1) Then
            'do nothing
        ElseIf UBound(arr1, 1) <> UBound(arr2, 1) Then
            'again, do nothing
        Else
            fMatch = True
        End If
        Do1DArrayBoundsMatch = fMatch
    End Function

    Public Function DataViewToArray(ByVal dvData As DataView)
        'This sub translates a dataview object into an easy to work with variant array style 1D or 2D array
        Dim sngPtr As Integer, dblPtr As Integer

        ' Rows come from the DataView, so its sort and filter apply. A one-column view gives a 1D
        ' array; otherwise the array is indexed (row, column).
        If dvData.Table.Columns.Count = 1 Then
            Dim var1D(dvData.Count - 1)
            For sngPtr = 0 To dvData.Count - 1
                var1D(sngPtr) = dvData(sngPtr).Item(0)
            Next sngPtr
            DataViewToArray = var1D
        Else
            Dim var2D(dvData.Count - 1, dvData.Table.Columns.Count - 1)
            For sngPtr = 0 To dvData.Count - 1
                For dblPtr = 0 To dvData.Table.Columns.Count - 1
                    var2D(sngPtr, dblPtr) = dvData(sngPtr).Item(dblPtr)
                Next dblPtr
            Next sngPtr
            DataViewToArray = var2D
        End If
    End Function

    Public Function Array2DTo1D(ByRef Data As Object, Optional ByVal SpecificColumn As Long = -1) As Object
        'This function, as described, converts 2D arrays to 1D arrays.
        '   It does so in the order by which the original 2D array was declared.
        '   Optionally, you can specify a specific column (if it's a range thing)
        '   to insert into the 1D array you want
        Dim sngPtr1 As Long, sngPtr2 As Long, var1D As Object
        For sngPtr1 = LBound(Data, 2) To UBound(Data, 2)
            For sngPtr2 = LBound(Data, 1) To UBound(Data, 1)
                ' The column test is against the first subscript, so SpecificColumn picks a
                ' first-dimension index. For Data(0 To 1, 0 To 2) the order is Data(0,0),
                ' Data(1,0), Data(0,1)…; with SpecificColumn = 1 it gives Data(1,0), Data(1,1),
                ' Data(1,2).
                If SpecificColumn = -1 Or SpecificColumn = sngPtr2 Then
                    If IsArray(var1D) Then
                        ReDim Preserve var1D(UBound(var1D, 1) + 1)
                    Else
                        ' If no element is selected, var1D is never created and the result is
                        ' Nothing.
                        ReDim var1D(LBound(Data, 1))
                    End If
                    var1D(UBound(var1D, 1)) = Data(sngPtr2, sngPtr1)
                End If
            Next sngPtr2
        Next sngPtr1
        Array2DTo1D = var1D
    End Function

    Public Function Array1DTo2D(ByRef Data As Object, Optional ByVal RowsAsSecondDimension As Boolean = False) As Object
        'This function, contrary to the name, converts a 1D array into a
        '   2D array.  As the original array does not contain members for a second
        '   dimension, the location and range values of the single have to go somewhere.
        '   By default, I assume they go along the first dimension (the first subscript value).
        '   This will maintain the original position of the elements as in
        '   myArray(1) = "one" would become in the 2D array, myArray2(1,0) = "one"
        '   If RowsAsSecondDimension is true, the location would become myArray2(0,1) = "one"
        '   thereby making the second dimension the point of the 1D to 2D change.
        Dim sngPtrX As Long, sngPtrY As Long, var2D As Object
        If RowsAsSecondDimension Then
            ' For a 0-based array of 3 items this is var2D(0, 2), one row by three columns. The
            ' branch below builds var2D(2, 0) instead.
            ReDim var2D(LBound(Data, 1), UBound(Data, 1))
            sngPtrY = LBound(Data, 1)
            For sngPtrX = LBound(Data, 1) To UBound(Data, 1)
                var2D(sngPtrY, sngPtrX) = Data(sngPtrX)
            Next sngPtrX
        Else
            ReDim var2D(UBound(Data, 1), LBound(Data, 1))
            sngPtrX = LBound(Data, 1)
            For sngPtrY = LBound(Data, 1) To UBound(Data, 1)
                var2D(sngPtrY, sngPtrX) = Data(sngPtrY)
            Next sngPtrY
        End If
        Array1DTo2D = var2D

    End Function

    Public Function Union1DArrays(ByRef Array1 As Object, ByRef Array2 As Object) As Object
        'This function is fairly self explanatory.  It techincally could be call Array1 joined onto the end of Array2 but
        '   that goes slightly above my aesthetic desire for functions to be named sequintially properly and depict what
        '   it does and in the order that it does it, such as UnionArray1Array2 instead of 1DJoin2D
        '   This is used when you need to join two 1D arrays together into one.
        '   Example Array1 = "bob","sally", Array2 = "george", myArrayUnion = "bob", "sally", "george"
        Dim sngUBound1 As Long, sngUBound2 As Long, sngPtr As Long, arrUnion As Object

        sngPtr = LBound(Array1)
        sngUBound1 = UBound(Array1) - LBound(Array1) + 1
        sngUBound2 = UBound(Array2) - LBound(Array2) + 1
        ' These names hold element counts, not bounds. For Array1 = 0..1 and Array2 = 0..0, the
        ' counts are 2 and 1, giving arrUnion(0 + 2 + 1 - 1) = arrUnion(2), three slots starting
        ' at Array1's lower bound.
        ReDim arrUnion(sngPtr + sngUBound1 + sngUBound2 - 1)
        Dim i As Long
        For i = LBound(Array1) To UBound(Array1)
            arrUnion(sngPtr) = Array1(i)
            sngPtr = sngPtr + 1
        Next i
        'copy in Array2 now
        For i = LBound(Array2) To UBound(Array2)
            arrUnion(sngPtr) = Array2(i)
            sngPtr = sngPtr + 1
        Next i
        Union1DArrays = arrUnion

    End Function

    Public Function WrapPath(ByVal Path As String) As String
        If Path.Length = 0 Then
            WrapPath = ""
        Else
            ' Example: "C:\data" gives "C:\data\", and "C:\data\" is unchanged. Only "\" is
            ' checked, so a path ending in "/" still gets "\" appended.
            WrapPath = Path & IIf(Right(Path, 1) = "\", "", "\")
        End If
    End Function

    Public Function StripPathFromFile(ByVal FullPath As String) As String
        'this simply looks for the last \ in the path and returns everything before that
        'For example 'x:\mypath\mysubpath\myfile.doc would return x:\mypath\mysubpath
        '
        ' Borrowed the code to find last \ instead of  first \

        If FullPath = "" Then
            ' VB string equality treats Nothing as "", so a Nothing path also returns here before
            ' .Length is used below.
            StripPathFromFile = ""
            Exit Function
        End If

        Dim sFullPath As String
        Dim nPos As Long

        sFullPath = StrReverse(FullPath)
        ' Example: "x:\a\b.doc" reversed is "cod.b\a\:x". The first "\" is at position 6, so Mid
        ' keeps "\a\:x", which reverses to "x:\a\". The trailing "\" is then dropped, leaving
        ' "x:\a". A name with no "\" returns "".
        nPos = InStr(sFullPath, "\")
        If nPos > 0 Then
            sFullPath = Mid(sFullPath, nPos)
            sFullPath = StrReverse(sFullPath)
        Else
            sFullPath = ""
        End If

        If sFullPath.Length = 0 Then
            StripPathFromFile = ""
        Else
            StripPathFromFile = Left(sFullPath, sFullPath.Length - 1)
        End If

    End Function
End Module
