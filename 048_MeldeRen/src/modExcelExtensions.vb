' Helpers for workbook named ranges. DoesNameExist tests whether a name can be read, and
' NamedRangeToString turns a stored formula value such as ="C:\Repo\" into its bare text.
Imports Evdavia.XLBI
Module modExcelExtensions

    ''' <summary>
    ''' Any failure to read Names(Name).Value counts as missing; when ThrowError is set, that
    ''' failure throws instead of returning False.
    ''' </summary>
    Public Function DoesNameExist(ByVal Name As String, ByRef TheBook As Object, Optional ByVal ThrowError As Boolean = False) As Boolean
        Dim TheRange As String
        Try
            TheRange = TheBook.Names(Name).Value
            Return True
        Catch ex As Exception
            If ThrowError = True Then
                Throw New System.Exception(GetResValue("THE_NAMED_RANGE_MODEXTENSIONS_DOESNAMEEXIST", "The named range [") & Name & GetResValue("ALREADY_EXISTS_MODEXCELENTENSIONS_DOESNAMEEXIST", "] already exists."))
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes the first "=", then the first and last characters, for example ="C:\Repo\" gives
    ''' C:\Repo\. When the input is too short and nothing is left after Mid, Left gets a length of
    ''' -1 and throws.
    ''' </summary>
    Public Function NamedRangeToString(ByVal NameRange As String) As String
        NameRange = Replace(NameRange, "=", "", 1, 1)
        NameRange = Mid(NameRange, 2)
        NameRange = Left(NameRange, Len(NameRange) - 1)
        Return NameRange
    End Function

End Module
