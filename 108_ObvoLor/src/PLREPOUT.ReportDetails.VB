Option Strict Off
Option Explicit On

Imports PLLIB

Imports ADODB
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices


Partial Public Class PLRepOut
	
	Private Const REP_NAME_AND_VERSION_SPLITTER As String = "|>>!||<<|"
	
	Private Function GetContainerInfo(ByVal ContainerID As Integer, ByVal strCompatableMBVersion As String) As String
		Dim rsTemp As ADOR.Recordset
		Dim strSQL As String
		Dim strFields As String
		
		If strCompatableMBVersion = "" Then
			strFields = "*"
		Else
			strFields = GetFieldListWithMBOmmisions("container", IncludeFieldsUpToForContainer(strCompatableMBVersion))
		End If
		
		strSQL = "SELECT " & strFields & " FROM [container] WHERE id = " & ContainerID
		rsTemp = GData.GetDetachedUpdateableRecordset(strSQL)
		
		'Update Protection as this could be different from that originally exported
        With rsTemp
            If (.BOF And .EOF) = False Then
                .Fields("prot_usage").Value = NewUsageOwnerNameStamp(ContainerID)
                .Fields("prot_creator").Value = NewCreatorNameStamp(ContainerID)
                .Fields("prot_stamp").Value = NewProtectionStamp(ContainerID)
            End If
        End With
		
		GetContainerInfo = GData.GetDataXMLString(rsTemp)
	End Function
	
	Private Function GetContainerExpressionInfo(ByVal ContainerID As Integer, ByVal strCompatableMBVersion As String) As String
		Dim rsTemp As New ADOR.Recordset
        Dim vntXML As String
		Dim strSQL As String
        Dim vntFields As String
		
		If strCompatableMBVersion = "" Then
			vntFields = "*"
		Else
			vntFields = GetFieldListWithMBOmmisions("expression", IncludeFieldsUpToForExpressions(strCompatableMBVersion))
		End If

		strSQL = "SELECT " & vntFields & "  FROM [expression] WHERE container_id = " & ContainerID
		GetContainerExpressionInfo = vntXML & GData.GetDataXMLString(strSQL)

	End Function
	
    Private Function GetReportExpressionInfo(ByVal ReportID As Integer, ByVal strCompatableMBVersion As String, Optional ByRef blnReturnLevelsOnly As Boolean = False) As String
        Dim strSQL As String
        Dim strFields As String

		If strCompatableMBVersion = "" Then
			strFields = "[report_entity].*"
		Else
			strFields = GetFieldListWithMBOmmisions("report_entity", IncludeFieldsUpToForRptEntity(strCompatableMBVersion))
		End If
		
		strSQL = "SELECT  " & strFields & " FROM [report_entity]  WHERE [report_id] = " & ReportID & " "
        If blnReturnLevelsOnly Then
            strSQL = strSQL & "AND [report_entity_type_id] = " & PLEnums.enumReportEntityOperationTypes.eReportLevelIndicator & " "
        Else
            strSQL = strSQL & "AND [report_entity_type_id] <> " & PLEnums.enumReportEntityOperationTypes.eReportLevelIndicator & " "
        End If
        strSQL = strSQL & "ORDER BY sequence_id"

		GetReportExpressionInfo = GData.GetDataXMLString(strSQL)

    End Function

    Private Function GetTemplateName(ByVal ReportID As Integer) As String
		GetTemplateName = MapNull(GData.GetDataValue("SELECT output_template FROM [report] WHERE id = " & ReportID), "")

    End Function

    Private Function GetExportClearRanges(ByVal ReportID As Integer) As String
		GetExportClearRanges = Trim(MapNull(GData.GetDataValue("SELECT udf_chr_3 FROM [report] WHERE id = " & ReportID), ""))

    End Function

    Private Function IsUnionReportOrETLPackage(ByRef ReportID As Object) As Boolean
        Dim strSQL As String
        Dim ReportType As enumReportTypes
        strSQL = "SELECT consolidator FROM report " & " WHERE id = " & ReportID
        ReportType = MapNull(GData.GetDataValue(strSQL), enumReportTypes.eNormalReport)
        IsUnionReportOrETLPackage = ReportType = enumReportTypes.eUnionReport Or ReportType = enumReportTypes.eETLPackage Or ReportType = enumReportTypes.eFusionHTML
	End Function
	
	Private Function IsCubeDefinition(ByRef ReportID As Object) As Boolean
		Dim strSQL As String
		Dim ReportType As enumReportTypes
		
		strSQL = "SELECT consolidator FROM report " & " WHERE id = " & ReportID
		ReportType = MapNull(GData.GetDataValue(strSQL), enumReportTypes.eNormalReport)
		IsCubeDefinition = ReportType = enumReportTypes.eCubeDef
	End Function
	
	Private Function IsETLDefinition(ByRef ReportID As Object) As Boolean
		Dim strSQL As String
		Dim ReportType As enumReportTypes
		
		strSQL = "SELECT consolidator FROM report " & " WHERE id = " & ReportID
		ReportType = MapNull(GData.GetDataValue(strSQL), enumReportTypes.eNormalReport)
        IsETLDefinition = ReportType = enumReportTypes.eETLDataPump Or _
                          ReportType = enumReportTypes.eETLScript Or _
                          ReportType = enumReportTypes.eETLDBCloner Or _
                          ReportType = enumReportTypes.eETLPackage

	End Function
	
	Private Function GetUnionChildren(ByVal ReportID As Integer, Optional ByVal FieldToRetrieve As String = "") As Object
		Dim strSQL As String
		Dim vntResult As Object
        Dim intCounter As Integer
		
		If FieldToRetrieve = "" Then
			FieldToRetrieve = "entity_id"
		End If
		
		strSQL = "SELECT " & FieldToRetrieve & " FROM report_entity " & " WHERE report_id = " & ReportID & " " & " AND report_entity_type_id = " & PLEnums.enumReportEntityOperationTypes.eUnionReport & " " & " ORDER BY report_entity.sequence_id, report_entity.id "
		vntResult = GData.GetDataArray(strSQL)
		
		If IsNothing(vntResult) Then
			Return Nothing
		Else
			vntResult = Array2DTo1D(vntResult)
			GetUnionChildren = vntResult
		End If
		
	End Function
	
	Private Function UsesSubQueryReport(ByRef ReportID As Object) As Boolean
		Dim strSQL As String
		
		strSQL = "SELECT COUNT(operator_id) FROM report_entity " & " WHERE report_id = " & ReportID & " AND report_entity_type_id IN (" & enumRptEntityGroups.eFilter & ", " & enumRptEntityGroups.eAggFilter & ")" & " AND operator_id IN (" & OperatorsThatNeedSubQueries & ")"
		UsesSubQueryReport = CBool(GData.GetDataValue(strSQL) > 0)
		
	End Function
	
	Private Function GetSubQueryChildren(ByVal ReportID As Integer) As Object
		Dim strSQL As String
		Dim vntResult As Object
		
		strSQL = "SELECT INT(comparator) FROM report_entity " & " WHERE report_id = " & ReportID & " " & " AND report_entity_type_id IN (" & enumRptEntityGroups.eFilter & ", " & enumRptEntityGroups.eAggFilter & ") " & " AND operator_id IN (" & OperatorsThatNeedSubQueries & ") " & " ORDER BY report_entity.sequence_id, report_entity.id "
		vntResult = GData.GetDataArray(strSQL)
		
		If IsNothing(vntResult) Then
			Return Nothing
		Else
			vntResult = Array2DTo1D(vntResult)
			GetSubQueryChildren = vntResult
		End If
	End Function
	
	Private Function GetContainerIDs(ByVal vntReportIDs As Object) As Object
		Dim vntResult As Object
		Dim intCounter As Integer
		Dim strSQL As String
		
		ReDim vntResult(UBound(vntReportIDs))
		For intCounter = LBound(vntReportIDs) To UBound(vntReportIDs)
			strSQL = "SELECT entity_id FROM report_entity " & " WHERE report_id = " & vntReportIDs(intCounter) & " " & " AND report_entity_type_id = " & enumRptEntityGroups.eSourceContainer
			vntResult(intCounter) = GData.GetDataValue(strSQL)
		Next intCounter
		
		GetContainerIDs = vntResult
	End Function
	
	Private Function GetReportNames(ByVal vntReportIDs As Object) As Object
		Dim vntResult As Object
		Dim intCounter As Integer
		Dim strSQL As String
		
		ReDim vntResult(UBound(vntReportIDs))
		For intCounter = LBound(vntReportIDs) To UBound(vntReportIDs)
			strSQL = "SELECT name FROM report " & " WHERE id = " & vntReportIDs(intCounter)
			vntResult(intCounter) = GData.GetDataValue(strSQL)
		Next intCounter
		
		GetReportNames = vntResult
	End Function
	
	Private Sub AssertCanExport(ByVal ReportID As Integer)
	End Sub
	
	
	Public Function GetReportImportFileDetails(ByVal ImportFile As String, ByVal ExpandPath As String) As Object
        Dim strFile As String
        Dim strTmp As String
        Dim intFile As Integer
        Dim udtInfo As udtRepInfo
        Dim vntDetails As Object
		
		strFile = ImportFile
		
		If DoesFileExist(strFile, False) = False Then
			Err.Raise(vbObjectError, "", GRES.ERROR_GETREPIMPORTFILEDETAILS_FILENOTEXIST(strFile))
		End If
		
		If DoesFileExist(ExpandPath, False) = False Then
			Err.Raise(vbObjectError, "", GRES.ERROR_GETREPIMPORTFILEDETAILS_EXPANDFILENOTEXIST(ExpandPath))
		Else
			strTmp = CreateTempFile("PIMP")
			Uncompress(ExpandPath, strFile, strTmp, False, "")
			strFile = strTmp
		End If
		
		intFile = FreeFile
		FileOpen(intFile, strFile, OpenMode.Binary)
		Seek(intFile, 1)
		FileGet(intFile, udtInfo)
		FileClose(intFile)
		
		SafeKillTempFile(strTmp, True)
		
		'StripOut Compatibility Info
		ReDim vntDetails(14)
		
		vntDetails(0) = StripOutName(udtInfo.Name)
		vntDetails(1) = StripOutVersion(udtInfo.Name)
        vntDetails(2) = MapNull(udtInfo.Source, "")
        vntDetails(3) = MapNull(udtInfo.Company, "")
        vntDetails(4) = MapNull(udtInfo.CreatedAt, "")
        vntDetails(5) = MapNull(udtInfo.TemplateName, "")
        vntDetails(6) = MapNull(udtInfo.TemplateSize, "")
        vntDetails(7) = MapNull(udtInfo.CheckSum, "")
        vntDetails(8) = MapNull(udtInfo.OriginalConnection, "")
        vntDetails(9) = MapNull(udtInfo.OriginalConnectionType, "")
        vntDetails(10) = MapNull(udtInfo.ExportLibVersion, "")

        vntDetails(11) = StripOutSystemType(udtInfo.Name)
        vntDetails(12) = StripOutReportFunctionalType(udtInfo.Name)
        vntDetails(13) = StripOutTargetConnectionName(udtInfo.Name)
        vntDetails(14) = StripOutTargetFolderName(udtInfo.Name)

        Return vntDetails

    End Function
	
	Public Function GetImportFileDetailsWithDescriptions(ByVal ImportFile As String, ByVal ExpandPath As String) As Object
		Dim vntInfo As Object
		Dim vntDescrip As Object
        Dim intCounter As Integer
		
		vntInfo = GetReportImportFileDetails(ImportFile, ExpandPath)
		
		vntDescrip = GetImportFileDetailsDescriptions
		
		For intCounter = LBound(vntDescrip) To UBound(vntDescrip)
			vntDescrip(intCounter) = vntDescrip(intCounter) & " : " & vntInfo(intCounter)
		Next intCounter
		
		Return vntDescrip
		
	End Function
	
	Public Function GetImportFileDetailsDescriptions() As Object
		Dim vntDescriptions(12) As Object
		
		vntDescriptions(0) = "Report Name"
		vntDescriptions(1) = "Revision"
		vntDescriptions(2) = "Source Container"
		vntDescriptions(3) = "Company"
		vntDescriptions(4) = "Creation Date"
		vntDescriptions(5) = "Template Name"
		vntDescriptions(6) = "Template Size"
		vntDescriptions(7) = "Checksum"
		vntDescriptions(8) = "Original Connection"
		vntDescriptions(9) = "Original ConnectionType"
		vntDescriptions(10) = "ExportLib Version"
		vntDescriptions(11) = "System Type"
		vntDescriptions(12) = "Report Type"
		
		Return VB6.CopyArray(vntDescriptions)
		
	End Function
	
	Private Function StripOutName(ByVal NameAndVersion As String) As Object
		Return StripOutInformation(NameAndVersion, 0)
	End Function
	
	Private Function StripOutVersion(ByVal NameAndVersion As String) As Object
		Return StripOutInformation(NameAndVersion, 1)
	End Function
	
	Private Function StripOutSystemType(ByVal NameAndVersion As String) As Object
		Return StripOutInformation(NameAndVersion, 2)
	End Function
	
	Private Function StripOutReportFunctionalType(ByVal NameAndVersion As String) As Object
		Return StripOutInformation(NameAndVersion, 3)
	End Function
	
	Private Function StripOutTargetConnectionName(ByVal NameAndVersion As String) As Object
		Return StripOutInformation(NameAndVersion, 4)
	End Function
	
	Private Function StripOutTargetFolderName(ByVal NameAndVersion As String) As Object
		Return StripOutInformation(NameAndVersion, 5)
	End Function
	
	Private Function StripOutInformation(ByVal NameAndVersion As String, ByVal PropertyIndex As Integer) As Object
		Dim vntAttributes As Object
		
		vntAttributes = Split(NameAndVersion, REP_NAME_AND_VERSION_SPLITTER)
		
		If IsArray(vntAttributes) Then
			
			If UBound(vntAttributes) >= PropertyIndex Then
				Return vntAttributes(LBound(vntAttributes) + PropertyIndex)
			Else
				Return ""
			End If
		Else
			Return ""
		End If
	End Function

End Class
