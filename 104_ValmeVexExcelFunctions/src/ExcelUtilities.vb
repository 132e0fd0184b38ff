Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Friend Module ExcelUtilities
    ''' <summary>
    ''' Returns whether argument name exists in workbook's defined names or not 
    ''' </summary>
    Friend Function DoesNameExistInWorkbook(Name As String, ByRef TheBook As Object) As Boolean
        ' The book is late-bound and only needs a Names collection. Matching ignores case, so
        ' "total" finds a name stored as "Total".
        DoesNameExistInWorkbook = False
        For Each ThisName In TheBook.Names
            If ThisName.Name.ToString.ToUpper = Name.ToUpper Then
                DoesNameExistInWorkbook = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns whether argument name exists in worksheet's defined names or not 
    ''' </summary>
    Friend Function DoesNameExistInSheet(Name As String, ByRef TheSheet As Object) As Boolean
        DoesNameExistInSheet = False
        For Each ThisName In TheSheet.Names
            ' Sheet-scoped names carry the sheet prefix, as in Sheet1!Total. Sheet names that
            ' need quoting appear as 'My Sheet'!Total, which is why there is a second check.
            If ThisName.Name.ToString.ToUpper = TheSheet.Name.ToString.ToUpper & "!" & Name.ToUpper Then
                DoesNameExistInSheet = True
                Exit For
            End If
            If ThisName.Name.ToString.ToUpper = "'" & TheSheet.Name.ToString.ToUpper & "'" & "!" & Name.ToUpper Then
                DoesNameExistInSheet = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Removes the equals(=) Symbol and second quote which is part of Excel's foibles (it seems) 
    ''' when counting character strings - included for clarity of code.
    ''' </summary>
    ''' <param name="NameRange">The Excel NamedRange</param>
    ''' <returns>NamedRange without Equals and next quote character.</returns>
    Friend Function NamedRangeToString(NameRange As String) As String

        ' Example: ='Sales' becomes 'Sales', then Sales', then Sales. Only the first equals
        ' sign is removed. Input shorter than two characters after that step makes Left throw.
        NameRange = Replace(NameRange, "=", "", 1, 1) 'Strip out equals
        NameRange = Mid(NameRange, 2)  'Strip out first single quote from name
        NameRange = Left(NameRange, Len(NameRange) - 1) 'Strip out second quote

        Return NameRange

    End Function

    Friend Function DoesColumnHeadingExistInExcelTable(Name As String, TheTable As ListObject) As Boolean
        DoesColumnHeadingExistInExcelTable = False
        If TheTable IsNot Nothing AndAlso TheTable.ListColumns IsNot Nothing Then
            ' ListColumns is 1-based, so the loop runs from 1 to Count. Blank headings are
            ' skipped. Name must not be Nothing.
            For Attr = 1 To TheTable.ListColumns.Count
                If Not String.IsNullOrEmpty(TheTable.ListColumns(Attr).Name) Then
                    If TheTable.ListColumns(Attr).Name.ToUpper = Name.ToUpper Then
                        DoesColumnHeadingExistInExcelTable = True
                        Exit For
                    End If
                End If
            Next
        End If
    End Function

    Friend Function GetExcelFunctionArgumentSeparator(excelApp As Excel.Application) As String
        ' This is the user's locale list separator, for example a semicolon where the comma is
        ' the decimal mark. Formula arguments built for this instance should use it.
        Return excelApp.International(Excel.XlApplicationInternational.xlListSeparator)
    End Function


End Module
