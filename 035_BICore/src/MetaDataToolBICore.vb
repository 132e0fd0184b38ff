''' <summary>
''' Deletes and imports reports. DeleteReportByID gets its report from GetIxsaNixReportFromID, which
''' builds a report object with override flags set, refreshes it and seeks the ID. ImportReport
''' resolves a bare file name, checks the file and connection, then passes everything to
''' ImportEvdaviaReport.
''' </summary>
Friend Class MetaDataToolBICore
	Public Function DeleteReportByID(ByVal ReportID As Integer, Optional ByRef PromptForTemplateDelete As Boolean = False) As Boolean
		Dim pReport As CXLentReport = GetIxsaNixReportFromID(ReportID)
		If Not pReport Is Nothing Then
			' The bypass flag is the inverse of the parameter, so the default False skips the
			' template-delete prompt.
			pReport.ByPassDeleteTemplateOnDeletPrompt = (PromptForTemplateDelete = False)
			UpgradeSupport.PLLIBICast_definst.CastXDeletable(pReport).Delete()
			pReport = Nothing
			DeleteReportByID = True
		Else
			' Runs only when the lookup returned Nothing, which happens for a non-positive or
			' unknown ID.
			Call GLOB.AXLentAdmin.Errors.Item("REPORT_OF_ID_DOES_NOT_EXIST").RaiseMe(New Object() {ReportID})
		End If
	End Function


	Public Sub ImportReport(ByVal ImportFile As String, ByVal ConnectionName As String, ByVal ReportManagerFolderName As String)
		Dim sDirectory As String = Trim(StripPathFromFile(ImportFile))
		' An empty directory part means a bare file name, which is resolved against the
		' application's directory.
		If sDirectory = "" Then
			sDirectory = WrapPath(My.Application.Info.DirectoryPath)
			ImportFile = sDirectory & ImportFile
		End If
		Call DoesFileExist(ImportFile, True)
		Dim ConnectionID As Integer = GetConnectionID(ConnectionName)
		' Zero or negative means the connection name was not found.
		If Not (ConnectionID > 0) Then Call GLOB.AXLentAdmin.Errors("CONNECTION_DOES_NOT_EXIST").RaiseMe(New Object() {ConnectionName})
		Call ImportEvdaviaReport(ConnectionID, ConnectionName, "", ImportFile, ReportManagerFolderName, True, "", False)
	End Sub


	Private Function GetIxsaNixReportFromID(ByVal ID As Integer, Optional ByRef ParentFolder As CXLentGroup = Nothing) As CXLentReport
		Select Case ID
		Case Is > 0
			Dim pReport As New CXLentReport
			If Not ParentFolder Is Nothing Then
				UpgradeSupport.PLLIBICast_definst.CastXBrowsable(pReport).Parent = ParentFolder
			End If
			With pReport
				.OverRideHiddenReportsFlag = True
				.OverRidePastelOnlyFlag = True
			End With
			Dim pBrowsable As PLLIB.IBrowsable = UpgradeSupport.PLLIBICast_definst.CastXBrowsable(pReport)
			pBrowsable.Refresh()
			' A failed seek returns Nothing, so the caller treats the report as missing.
			If pBrowsable.SSeek(ID) Then
				GetIxsaNixReportFromID = pReport
			Else
				GetIxsaNixReportFromID = Nothing
			End If
			pBrowsable = Nothing
			pReport = Nothing
		Case Else
			GetIxsaNixReportFromID = Nothing
		End Select
	End Function
End Class
