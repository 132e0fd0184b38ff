''' <summary>
''' Stops use of the software outside the beta terms: one check refuses to run after a fixed cutoff
''' date, the other rejects workbooks lacking the expected named ranges. Each check shows a
''' localized message and then throws.
''' </summary>
Friend Module modBETALicence

	Public Sub AssertBETAValid()

		If Now > DateTime.Parse("01-June-2010") Then _
			MsgBox(LangResource.GetResValue("DALBENO_MODBETALICENCE_BETA_EVALUATION_EXPIRED", "The BETA evaluation period has been passed - you can no longer use this software")) : Throw New Exception(LangResource.GetResValue("DALBENO_MODBETALICENCE_BETA_EVALUATION_EXPIRED", "The BETA evaluation period has been passed - you can no longer use this software"))

	End Sub

	Public Sub AssertWorkbookValidForBETA(ByVal workbook As Object)

		Try
			' Only the lookups matter; if either named range is missing on Sheet1, the error lands
			' in the Catch and rejects the workbook.
			workbook.Sheets("Sheet1").Range("RawData")
			workbook.Sheets("Sheet1").Range("RawDataCols")

		Catch ex As Exception
			MsgBox(LangResource.GetResValue("DALBENO_MODBETALICENCE_SORRY_WORKBOOK_NOT_EVDAVIA", "Sorry, you can't use this software on this workbook as it was not created from Evdavia")) : Throw New Exception(LangResource.GetResValue("DALBENO_MODBETALICENCE_SORRY_WORKBOOK_NOT_EVDAVIA", "Sorry, you can't use this software on this workbook as it was not created from Evdavia"))

		End Try

	End Sub

End Module
