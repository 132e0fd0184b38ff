''' <summary>
''' Holds parallel arrays of ids, descriptions and optional codes, whose bounds Construct checks
''' against each other. SSeek finds an id and sets a row pointer, which Description and Code then
''' read, so Construct must run before either.
''' </summary>
Public Class CLookupData

	Private marrIDs As Object
	Private marrDescs As Object
	Private marrCodes As Object
	Private mlngRowPointer As Long

    Public Sub Construct(ByVal arrIDs As Object, ByVal arrDescs As Object, Optional ByVal arrCodes As Object = Nothing)

        If Not modCommonExtensions.Do1DArrayBoundsMatch(arrIDs, arrDescs) Then
            Err.Raise(1, "CLookupData.Construct", "Arrays dimensions incompatible.")
        End If

        If Not arrCodes Is Nothing Then
            If Not modCommonExtensions.Do1DArrayBoundsMatch(arrIDs, arrCodes) Then
                Err.Raise(1, "CLookupData.Construct", "Arrays dimensions incompatible.")
            End If
        End If

        marrIDs = arrIDs
        marrDescs = arrDescs
        marrCodes = arrCodes
        ' Starting at the lower bound lets Description read the first entry before any seek.
        mlngRowPointer = LBound(marrIDs)

    End Sub

    Public Function SSeek(ByVal ID As Object) As Boolean
        Dim lngRowCount As Long

        ' If no id matches, the pointer stays at -1, so Description or Code read afterwards use
        ' index -1.
        mlngRowPointer = -1 'reset the pointer
        For lngRowCount = LBound(marrIDs) To UBound(marrIDs)
            ' The scan stops at the first match, so with duplicate ids the earliest entry wins.
            If marrIDs(lngRowCount) = ID Then
                mlngRowPointer = lngRowCount
                Exit For
            End If
        Next

        SSeek = IIf(mlngRowPointer = -1, False, True)
    End Function

    Public ReadOnly Property Description() As Object
        Get
            Return marrDescs(mlngRowPointer)
        End Get
    End Property

    Public ReadOnly Property Code() As Object
        Get
            Return marrCodes(mlngRowPointer)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        marrIDs = Nothing
        marrDescs = Nothing
        marrCodes = Nothing
    End Sub
End Class
