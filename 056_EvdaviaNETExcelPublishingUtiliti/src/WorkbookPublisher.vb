Imports System.IO
Public Class WorkbookPublisher

    Private Const xlSourceSheet As Long = 1
    Private Const xlHtmlStatic As Long = 0
    Private Const xlTypePDF As Long = 0
    Private Const xlQualityStandard As Long = 0
    Private Const xlOpenXMLWorkbook As Long = 51
    Private Const xlExcel8 As Long = 56
    Private Const xlHTML As Long = 44
    Private Const xlWebArchive As Integer = 45
    Public Const xlCalculationManual As Integer = -4135
    Public Const xlCalculationAutomatic As Integer = -4105
    Public Const xlCalculationSemiautomatic As Integer = 2
    Private Shared ConvertDelegate As Func(Of String, Boolean)

    ''' <summary>
    ''' Formulas become values unless a caller turns this off.
    ''' </summary>
    Shared Sub New()
        ChangeFormulaeToValues = True
    End Sub

    Public Shared Property ChangeFormulaeToValues As Boolean

    Private Shared Sub DoChangeFormulaeToValues(ByVal workSheet As Object)

        'Attempt to acquire the UsedRange collection for the sheet.
        'If the sheet is empty this will throw an exception we will ignore.
        On Error Resume Next

        Dim oRange As Object = workSheet.UsedRange

        ' Under On Error Resume Next a failed UsedRange read leaves oRange as Nothing, and the
        ' sheet is then left as it is.
        If oRange Is Nothing Then Exit Sub

        'Change formulae to values
        oRange.Formula = oRange.Value

    End Sub

    Private Shared Sub RemoveVBACodeFromSheet(ByVal workSheet As Object)

        Try

            Dim strModuleName As String = workSheet.CodeName
            Dim oModule As Object = workSheet.Parent.VBProject.VBComponents(strModuleName).CodeModule

            'oModule.DeleteLines
            oModule.DeleteLines(1, oModule.CountOfLines)

            oModule = Nothing

        Catch e As Exception
            'Intentinoally left blank. These errors occor when working with charts, with no underlying data.
        End Try

    End Sub

    Public Shared Function GetHTMLStream(ByVal workSheet As Object) As Byte()

        ' Copy with no target puts this sheet alone in a new workbook that becomes active, so the
        ' next line gets the copy and the source is left unchanged.
        workSheet.Copy()
        Dim workbook = workSheet.Application.ActiveWorkBook

        If ChangeFormulaeToValues Then DoChangeFormulaeToValues(workbook.ActiveSheet)

        'Save the output in a temp location
        Dim tempFile As String = System.IO.Path.GetTempPath & Guid.NewGuid.ToString & ".html"

        ' The whole first sheet of the copy is published as static HTML to tempFile.
        workbook.PublishObjects.Add(xlSourceSheet, tempFile, workbook.Worksheets(1).Name, "", xlHtmlStatic, "", "").Publish(True)

        'Do the magic
        workbook.Saved = True
        workbook.Close(SaveChanges:=False)

        Dim ms As New MemoryStream(System.IO.File.ReadAllBytes(tempFile))

        'Delete the temp file
        System.IO.File.Delete(tempFile)

        'Return output
        Return ms.ToArray

    End Function

    Public Shared Function GetMHTStream(ByVal workSheets As List(Of Object)) As Byte()

        Return CType(GetWorkbookStream(workSheets, xlWebArchive), Byte())

    End Function

    Public Shared Function GetPDFStream(ByVal workSheet As Object) As Byte()
        'Set up the environemnt to validate for PDF.
        'Save the original environment values.
        Dim oOriginalCalculationModeSetting As Integer = workSheet.Application.Calculation
        ' Manual mode stops recalculation while the sheet is copied and exported. The Finally
        ' block restores the saved mode even when a step fails.
        workSheet.Application.Calculation = xlCalculationManual
        Try
            'Make the workbook
            workSheet.Copy()
            Dim workbook = workSheet.Application.ActiveWorkBook

            'Save the output in a temp location
            Dim tempFile As String = System.IO.Path.GetTempPath & Guid.NewGuid.ToString & ".pdf"

            workbook.Worksheets(1).ExportAsFixedFormat(Type:=xlTypePDF, Filename:=tempFile, Quality:=xlQualityStandard, IncludeDocProperties:=True, IgnorePrintAreas:=False, OpenAfterPublish:=False)


            'Do the magic
            workbook.Saved = True
            workbook.Close(SaveChanges:=False)

            Dim ms As New MemoryStream(System.IO.File.ReadAllBytes(tempFile))

            'Delete the temp file
            System.IO.File.Delete(tempFile)

            'Return output
            Return ms.ToArray

        Catch e As Exception
            ' A bare Throw keeps the original stack trace.
            Throw
        Finally
            workSheet.Application.Calculation = oOriginalCalculationModeSetting
        End Try

    End Function

    ''' <summary>
    ''' Errors are swallowed, so the list can hold only the parts read before a failure, or be
    ''' empty.
    ''' </summary>
    Private Shared Function GetCustomXMLParts(fromWorkbook As Object) As List(Of String)

        Dim parts As New List(Of String)

        Try
            For Each p In fromWorkbook.CustomXMLParts
                parts.Add(p.XML)
            Next
        Catch ex As Exception
            'Intentionally left blank
        End Try

        Return parts

    End Function

    Private Shared Function GetWorkbookStream(ByVal workSheets As List(Of Object), ByVal fileFormat As Long) As Object

        ' An empty list fails here, before any application setting is changed.
        Dim oSheet As Object = workSheets(0)

        'Set up the environment
        Dim displayAlerts As Boolean = oSheet.Application.DisplayAlerts
        Dim originalCalculationModeSetting As Integer = oSheet.Application.Calculation
        Dim toWorkbook As Object = Nothing
        Dim isEntireWorkBook As Boolean = False
        Dim isXlsxOrXlsm As Boolean = True
        Dim customXmlParts As New List(Of String)
        Dim fromWorkbook As Object = Nothing
        Dim tempFile As String = Nothing

        Try

            oSheet.Application.Calculation = xlCalculationManual

            toWorkbook = oSheet.Parent

            ' Only counts are compared, so selecting 3 of 3 worksheets counts as the whole
            ' workbook.
            isEntireWorkBook = workSheets.Count = toWorkbook.Worksheets.Count
            isXlsxOrXlsm = (fileFormat = xlOpenXMLWorkbook)


            If isEntireWorkBook Then
                If isXlsxOrXlsm Then
                    ' Custom XML is read from the source before copying so it can be added back to
                    ' the saved copy. This applies only to format 51.
                    customXmlParts = GetCustomXMLParts(toWorkbook)
                End If
            End If

            'Copy work sheets
            Dim workSheetNames As New List(Of String)
            For Each item In workSheets
                workSheetNames.Add(item.Name)
            Next

            Try
                Try
                    toWorkbook.Application.EnableEvents = False
                Catch ex As Exception
                    'Some work sheets setup events and don't like copying, ugh
                    'Skip disabling events
                End Try

                ' The names array copies all listed sheets together into one new workbook. Every
                ' name must belong to the first sheet's workbook.
                toWorkbook.Sheets(workSheetNames.ToArray).Copy()
            Catch ex As Exception
                Throw ex
            Finally
                Try
                    toWorkbook.Application.EnableEvents = True
                Catch ex As Exception
                    'Some work sheets setup events and don't like copying, ugh
                    'Skip re-enabling events
                End Try
            End Try


            ' Sheets.Copy with no target opens a new workbook holding the copies and makes it
            ' active, so this refers to that copy, not to toWorkbook.
            fromWorkbook = oSheet.Application.ActiveWorkBook

            If ChangeFormulaeToValues Then
                For Each fromSheet In fromWorkbook.Sheets
                    DoChangeFormulaeToValues(fromSheet)
                Next
            End If

            'Save the output in a temp location
            tempFile = System.IO.Path.GetTempPath & Guid.NewGuid.ToString & If(isXlsxOrXlsm, ".xlsx", ".xls")

            ' Alerts are off so SaveAs does not stop on a prompt. They are set back after the
            ' final Save, and in the Finally block when a step fails.
            toWorkbook.Application.DisplayAlerts = False

            fromWorkbook.SaveAs(FileName:=tempFile, fileFormat:=fileFormat)

            'Take opportunity to restore original calculation mode.
            fromWorkbook.Application.Calculation = originalCalculationModeSetting

            If isEntireWorkBook Then
                If isXlsxOrXlsm Then
                    Try
                        ' If an Add fails, the parts added before it stay and the rest are
                        ' skipped.
                        For Each part In customXmlParts
                            fromWorkbook.CustomXMLParts.Add(part)
                        Next
                    Catch ex As Exception
                        'Intentionally left blank
                    End Try
                End If
            End If

            ' SaveAs already fixed the format and path, so this writes the re-added custom XML
            ' parts into the same temp file.
            fromWorkbook.Save()

            toWorkbook.Application.DisplayAlerts = displayAlerts

            'Do the magic
            fromWorkbook.Saved = True
            fromWorkbook.Close(SaveChanges:=False)
            fromWorkbook = Nothing

            Dim ms As New MemoryStream(System.IO.File.ReadAllBytes(tempFile))

            'Delete the temp file
            System.IO.File.Delete(tempFile)

            'Return output
            Return ms.ToArray

        Catch e As Exception
            Try
                If fromWorkbook IsNot Nothing Then
                    fromWorkbook.Saved = True
                    fromWorkbook.Close(SaveChanges:=False)
                End If
                If tempFile IsNot Nothing AndAlso System.IO.File.Exists(tempFile) Then System.IO.File.Delete(tempFile)
            Catch ex As Exception
                'Intentionally left blank
            End Try
            Throw e
        Finally
            oSheet.Application.DisplayAlerts = displayAlerts
            oSheet.Application.Calculation = originalCalculationModeSetting
        End Try

    End Function

    Public Shared Function GetXLSStream(ByVal workSheets As List(Of Object)) As Byte()

        Return CType(GetWorkbookStream(workSheets, xlExcel8), Byte())

    End Function

    Public Shared Function GetXLSXStream(ByVal workSheets As List(Of Object)) As Byte()

        Return CType(GetWorkbookStream(workSheets, xlOpenXMLWorkbook), Byte())

    End Function

End Class
