''' <summary>
''' Guards use of the software during a trial period. One check compares the current time with a
''' fixed expiry date. The other requires the workbook's Sheet1 to carry the RawData and RawDataCols
''' named ranges. Each failed check shows a localized message box and then throws, so the caller
''' stops at the exception.
''' </summary>
Module modBETALicence

    Private Const tBETA_EXPIRED_DATE As String = "01-June-2010"

    Public Sub AssertBETAValid()
        If (Now > Date.Parse(tBETA_EXPIRED_DATE)) Then
            MsgBox(LangResource.GetResValue("ALXLBIRNDR_MODBETALICENCE_BETA_EVALUATION_EXPIRED", "The BETA evaluation period has been passed - you can no longer use this software")) ' KS:/XLBI/lib/modBETALicence.vb/AssertBETAValid/MsgBox/014
            Throw New Exception(LangResource.GetResValue("ALXLBIRNDR_MODBETALICENCE_BETA_EVALUATION_EXPIRED", "The BETA evaluation period has been passed - you can no longer use this software"))
        End If
    End Sub

    Public Sub AssertWorkbookValidForBETA(ByVal workbook)
        Try
            ' Only failure matters here: any exception, including a missing Sheet1, is reported as
            ' a workbook the product did not create.
            workbook.Sheets("Sheet1").Range("RawData")
            workbook.Sheets("Sheet1").Range("RawDataCols")
        Catch ex As Exception
            MsgBox(LangResource.GetResValue("ALXLBIRNDR_MODBETALICENCE_SORRY_WORKBOOK_NOT_EVDAVIA", "Sorry, you can't use this software on this workbook as it was not created from Evdavia")) ' KS:/XLBI/lib/modBETALicence.vb/AssertWorkbookValidForBETA/MsgBox/023
            Throw New Exception(LangResource.GetResValue("ALXLBIRNDR_MODBETALICENCE_SORRY_WORKBOOK_NOT_EVDAVIA", "Sorry, you can't use this software on this workbook as it was not created from Evdavia"))
        End Try
    End Sub


End Module
