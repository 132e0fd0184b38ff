' Holds lookup data as parallel arrays of IDs, descriptions and optional codes, and builds
' two-dimensional lookup arrays from a file or a comma list. Construct checks that the arrays
' share bounds and stores them. SSeek then moves a shared row pointer by linear search, and
' Description and Code read the row it points at. A read therefore relies on a preceding
' successful seek or on the initial first-row position.
Option Strict Off
Option Explicit On

Class CLookupData
    Private marrIDs As Object
    Private marrDescs As Object
    Private marrCodes As Object

    Private mlngRowPointer As Integer

    ''' <summary>
    ''' arrCodes may be omitted. The codes bounds check is then skipped and marrCodes stays Nothing,
    ''' so Code cannot be read.
    ''' </summary>
    Public Sub Construct(ByRef arrIDs As Object, ByRef arrDescs As Object, Optional ByRef arrCodes As Object = Nothing)

        If Not Do1DArrayBoundsMatch(arrIDs, arrDescs) Then
            Err.Raise(1, "CLookupData.Construct", "Arrays dimensions incompatible.")
        End If

        If Not (IsNothing(arrCodes)) Then
            If Not Do1DArrayBoundsMatch(arrIDs, arrCodes) Then
                Err.Raise(1, "CLookupData.Construct", "Arrays dimensions incompatible.")
            End If
        End If

        marrIDs = arrIDs
        marrDescs = arrDescs
        marrCodes = arrCodes

        ' The pointer starts on the first row, so Description is readable before any seek.
        mlngRowPointer = LBound(marrIDs)

    End Sub
    Private Sub Class_Initialize()
        marrIDs = Nothing
        marrDescs = Nothing
        marrCodes = Nothing
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
    Private Sub Class_Terminate()
        marrIDs = Nothing
        marrDescs = Nothing
        marrCodes = Nothing
    End Sub

    Public Function SSeek(ByVal ID As Object) As Boolean
        Dim index As Integer

        ' Resetting to -1 makes a miss return False, and the pointer stays off the arrays. The
        ' first match wins: with IDs (10, 20, 20), SSeek(20) sets the pointer to 1.
        mlngRowPointer = -1

        For index = LBound(marrIDs) To UBound(marrIDs)
            ' With Option Strict Off this comparison is late-bound, so IDs of different types are
            ' compared by coercion.
            If marrIDs(index) = ID Then mlngRowPointer = index : Exit For
        Next index

        SSeek = IIf(mlngRowPointer = -1, False, True)

    End Function

    Public ReadOnly Property Description() As Object
        Get
            Description = marrDescs(mlngRowPointer)

        End Get
    End Property

    Public ReadOnly Property Code() As Object
        Get
            Code = marrCodes(mlngRowPointer)

        End Get
    End Property
End Class

Friend Module modLookups

    Public Function GetLookupFromFile(ByVal FileName As String) As Object
        Dim sFileAsString As String

        If DoesFileExist(FileName, True) Then
            sFileAsString = CStr(GetFileAsString(FileName))
            ' Each CRLF-separated line becomes one element, so a file ending with CRLF yields a
            ' final empty element.
            GetLookupFromFile = Split(sFileAsString, vbCrLf)
            'nb we gotta 2d this array for OK code to be returned.
            GetLookupFromFile = Array1DTo2D(GetLookupFromFile, True)

        Else
            GLOB.CommonExtensionsIII.Errors("NO_FILE").RaiseMe()

        End If

    End Function
    Public Function GetLookupFromCSVList(ByVal CSVList As String) As Object
        Dim lngRowCounter As Short
        Dim arrItems As Object

        ' An empty list raises an error instead of building a lookup.
        If CSVList <> vbNullString Then
            arrItems = Split(CSVList, ",")

            For lngRowCounter = LBound(arrItems) To UBound(arrItems)
                ' Trimming means "a, b" yields the items "a" and "b".
                arrItems(lngRowCounter) = Trim(arrItems(lngRowCounter))
            Next

            arrItems = Array1DTo2D(arrItems, True)

        Else
            GLOB.AXLentAdmin.Errors("NO_LOOKUP_CSVLIST").RaiseMe()

        End If

        GetLookupFromCSVList = arrItems

    End Function

End Module
