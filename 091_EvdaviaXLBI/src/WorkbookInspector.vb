' Answers questions about an Excel workbook passed as a late-bound Object by probing for named
' ranges and sheets, treating any lookup failure as absence.
Imports DataInterface
Imports System.Diagnostics.CodeAnalysis

Public Class WorkbookInspector

    Public Shared Function DoesGenieMasterDataExist(workbook As Object) As Boolean
        Return ColumnSet.ExistsInWorkbook(workbook)
    End Function

    Public Shared Function WasWorksheetGeneratedByGenie(ByVal workbook As Object, ByVal sheetName As String) As Boolean
        Try
            ' Reaching the next line means the named range resolved; a missing sheet or range
            ' throws and yields False.
            workbook.Sheets(sheetName).Range("XLGENIE_ID_COL")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Sub UnlicenseWorkbook(ByVal workbook As Object)

        ' Each delete has its own Try, so a missing name does not stop removal of the others.
        Try
            workbook.Names("ENG_BI_LBI").Delete()
        Catch ex As Exception
        End Try

        Try
            workbook.Names("ENG_BI_TLA").Delete()
        Catch ex As Exception
        End Try

        Try
            workbook.Names("ENG_BI_TL").Delete()
        Catch ex As Exception
        End Try

    End Sub

    Public Shared Sub AssertWorkbookFirstSheetValid(ByVal workbook As Object)
        Try
            ' A Nothing workbook passes without checks.
            If (Not workbook Is Nothing) Then
                Dim firstWorksheet As Object = workbook.Worksheets(1)
                ' The lookup only forces an exception when the range is absent.
                Dim NamedRange As Object = firstWorksheet.Range("RawDataCols")
            End If
        Catch ex As Exception
            ' Any failure, including a missing first worksheet, surfaces as this one exception
            ' type.
            Throw New FirstWorksheetNotValidException
        End Try
    End Sub
End Class
