' Imports exported report definitions by copying rows from incoming recordsets into the report,
' container and expression tables. CreateReport copies a report row, chooses free names for its
' template and cube files, and links the new report into group_detail. LocateContainer reuses a
' matching container or calls CreateContainer, and records which happened in
' mblnNewContainerCreated. CreateExpressions (for a new container) and GenerateContainerMapIDs
' (for an existing one) both return a 2-row array pairing exported expression IDs with local IDs,
' which GenerateExpressionMap turns into a keyed Collection. The class-level flags
' PromptReplaceXLTFiles, ReplaceXLTFiles, PromptAttacheContainers and AttacheContainers decide
' when the user is asked and what happens without a prompt.
Option Strict Off
Option Explicit On

Imports PLLIB.Constants
Imports ADOX

Partial Public Class PLRepOut
	
	''' <summary>
	''' Returns the new report ID, or -1 when the user blanks a rename prompt. Only source fields
	''' that also exist in the report table are copied.
	''' </summary>
	Private Function CreateReport(ByRef rstNewRep As ADOR.Recordset, ByVal TemplatesPath As String, ByVal TempFile As String, ByVal GroupID As Integer, Optional ByVal OverrideReportName As String = "", Optional ByRef blnUseAbsolutePathing As Boolean = False, Optional ByRef Unattended As Boolean = False, Optional ByRef DefaultCubeFilePath As String = "") As Integer
		Dim rstReportTable As ADOR.Recordset
		Dim fld As ADOR.Field
		Dim strSQL As String
		Dim strTemplatePath As String
		Dim varStripped As String
		Dim strTempTemplatePath As String
		Dim intInc As Integer
		Dim strHolder As String
		Dim strNewCubeFilePath As String
		
		' SQL CE connections open the whole table instead of the named-table recordset.
		If Not GData.IsConnectionForSQLCE Then
			rstReportTable = GData.GetUpdateableRecordset("[report]", "")
		Else
			rstReportTable = GData.GetUpdateableRecordsetForWholeTable("report")
		End If
		rstReportTable.AddNew()
		For Each fld In rstNewRep.Fields
			If IsInCollectionII(rstReportTable.Fields, fld.Name) Then
				Select Case fld.Name
					Case "output_template"
						' With an empty TempFile nothing is copied and strTemplatePath stays
						' unassigned when the field is written.
						If Len(TempFile) > 0 Then
							If OverrideReportName > "" Then
								strTemplatePath = TemplatesPath & OverrideReportName & "." & GetFileExtension(StripFileFromPath(fld.Value))
							Else
								strTemplatePath = TemplatesPath & StripFileFromPath(fld.Value)
							End If
							strTempTemplatePath = strTemplatePath
							' Repeats until the template is copied to a free name or over an
							' existing file. For example, if "Sales.xlt" exists and the import
							' runs unattended, it tries "Sales1.xlt", then "Sales2.xlt". Each try
							' replaces text in the saved strTempTemplatePath, so suffixes never
							' stack up.
							Do
								If DoesFileExist(strTemplatePath, False) Then
									' Unattended runs, or runs with both flags off, rename
									' automatically. Replace without a prompt overwrites. Every
									' other case asks the user.
									If Unattended Or (Not PromptReplaceXLTFiles And Not ReplaceXLTFiles) Then
										intInc = intInc + 1
										strTemplatePath = Replace(strTempTemplatePath, ".xlt", intInc & ".xlt")
									ElseIf Not PromptReplaceXLTFiles And ReplaceXLTFiles Then
										RobustFileCopy(TempFile, strTemplatePath)
										Exit Do
									Else
										' Answering No overwrites the existing template; Yes asks
										' for a different file name.
										If MsgBox(GRES.PROMPT_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS(strTemplatePath), MsgBoxStyle.YesNo + MsgBoxStyle.Question, GRES.PROMPT_TITLE_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS) = MsgBoxResult.No Then
											RobustFileCopy(TempFile, strTemplatePath)
											Exit Do
										Else
											varStripped = StripFileFromPath(strTemplatePath)
											varStripped = InputBox(GRES.INPUTBOX_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS, GRES.INPUTBOX_TITLE_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS, varStripped)
											' A blank name abandons the whole report: CancelUpdate
											' discards the pending AddNew row.
											If Len(Trim(varStripped)) = 0 Then
												CreateReport = -1
												rstReportTable.CancelUpdate()
												rstReportTable.Close()
												Exit Function
											Else
												' The new name keeps the folder of the clashing
												' path.
												strTemplatePath = StripPathFromFile(strTemplatePath) & varStripped
											End If
										End If
									End If
								Else
									RobustFileCopy(TempFile, strTemplatePath)
									Exit Do
								End If
							Loop
						End If
						' When blnUseAbsolutePathing is True, only the file-name part is stored;
						' otherwise the full path is stored. IIf evaluates both branches.
						rstReportTable.Fields(fld.Name).Value = IIf(blnUseAbsolutePathing, StripFileFromPath(strTemplatePath), strTemplatePath)
					Case "cube_file"
						' Only cube-definition reports get a new cube path under
						' DefaultCubeFilePath; other report types keep the exported value.
						If rstNewRep.Fields("consolidator").Value = PLRepOut.enumReportTypes.eCubeDef Then
							If OverrideReportName > "" Then
								strHolder = WrapPath(DefaultCubeFilePath) & OverrideReportName
							Else
								strHolder = WrapPath(DefaultCubeFilePath) & StripFileFromPath(fld.Value)
							End If

							strNewCubeFilePath = strHolder
							' Reset because the template loop may already have advanced the
							' counter.
							intInc = 0

							If Len(strHolder) > 0 Then
								' No cube file is copied here; the loop only picks the path.
								' Answering No accepts the existing file's path as it is.
								Do While DoesFileExist(strHolder, False)
									If Unattended Then
										intInc = intInc + 1
										' Unattended renaming works like the template case:
										' "Sales.cub" becomes "Sales1.cub", "Sales2.cub", and so
										' on.
										strHolder = Replace(strNewCubeFilePath, ".cub", intInc & ".cub")
									Else
										If MsgBox(GRES.PROMPT_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS(strHolder), MsgBoxStyle.YesNo + MsgBoxStyle.Question, GRES.PROMPT_TITLE_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS) = MsgBoxResult.No Then
											Exit Do
										Else
											varStripped = StripFileFromPath(strHolder)
											varStripped = InputBox(GRES.INPUTBOX_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS, GRES.INPUTBOX_TITLE_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS, varStripped)
											If Len(Trim(varStripped)) = 0 Then
												CreateReport = -1
												rstReportTable.CancelUpdate()
												rstReportTable.Close()
												Exit Function
											Else
												strHolder = StripPathFromFile(strHolder) & varStripped
											End If
										End If
									End If
								Loop
							End If

							rstReportTable.Fields(fld.Name).Value = strHolder
						Else
							rstReportTable.Fields(fld.Name).Value = fld.Value
						End If
					Case "add_dt_stamp"
						' The add stamp records the import time, not the exported time.
						rstReportTable.Fields(fld.Name).Value = Now
					Case "name"
						If OverrideReportName > "" Then
							rstReportTable.Fields(fld.Name).Value = OverrideReportName
						Else
							rstReportTable.Fields(fld.Name).Value = fld.Value
						End If
					Case "pump_targ_conn_name"
						' A null connection name is passed as an empty string.
						rstReportTable.Fields(fld.Name).Value = GetParseDataPumpConnection(MapNull(fld.Value, ""))
					Case Else
						' The ID and the remaining stamps are left for the database to fill in.
						If Not IsIn(New Object() {"id", "mod_dt_stamp", "last_refresh_dt_stamp"}, fld.Name) Then
							rstReportTable.Fields(fld.Name).Value = fld.Value
						End If
				End Select
			Else
				' A non-null source field with no matching column is dropped silently when
				' unattended. Interactively, answering No cancels the import through the
				' IMPORT_CANCELLED error.
				If Not Unattended And Not IsDBNull(fld.Value) Then
					If MsgBox(GRES.PROMPT_IMPORTREPORT_CREATEREPORT_METABASEOUTDATED(fld.Name), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GRES.PROMPT_TITLE_IMPORTREPORT_CREATEREPORT_METABASEOUTDATED) = MsgBoxResult.No Then
						GLOB.ObvoLor.Errors.Item("IMPORT_CANCELLED").RaiseMe()
					End If
				End If
			End If
		Next fld
		' The generated ID is only available after Update, so the group link is built afterwards.
		rstReportTable.Update()
		' member_type is 2 for cube definitions and 1 for every other report.
		strSQL = "INSERT INTO group_detail (group_id,member_id,member_type) VALUES (" & GroupID & ", " & rstReportTable.Fields("ID").Value & "," & IIf(rstReportTable.Fields("consolidator").Value = enumReportTypes.eCubeDef, 2, 1) & ")"
		CreateReport = rstReportTable.Fields("ID").Value
		GData.GetDataRecordset(strSQL)
		rstReportTable.Close()
		rstReportTable = Nothing
		
	End Function
	
	''' <summary>
	''' A container matches on name and connection. When the source has a prot_creator column, it
	''' must also match on creator and on prot_stamp.
	''' </summary>
	Private Function LocateContainer(ByRef rstNewContainer As ADOR.Recordset, ByVal ConnectionID As Integer, Optional ByVal RunningUnAttended As Boolean = False, Optional ByVal CompanyName As String = "") As Integer
		Dim rstContainer As ADOR.Recordset
		Dim SQL As String
		Dim blnCreateNew As Boolean
		
		' Single quotes are doubled so names such as O'Brien stay inside the SQL literal.
		SQL = "SELECT * FROM [container] WHERE name = '" & Replace(rstNewContainer.Fields("Name").Value & "", "'", "''") & "' AND connection_info_id = " & ConnectionID
		
		If IsInCollectionII(rstNewContainer.Fields, "prot_creator") Then
			SQL = SQL & " AND prot_creator = '" & Replace(MapNull(rstNewContainer.Fields("prot_creator").Value, "") & "", "'", "''") & "' "
			' Both branches treat a blank or null prot_stamp as '11' on both sides. For example,
			' an exported null stamp matches a stored empty one. The CASE form is used for
			' mblnSQLServerSVD or SQL CE, and the IIF form otherwise.
			If Not mblnSQLServerSVD And Not GData.IsConnectionForSQLCE Then
				SQL = SQL & " AND IIF((TRIM(prot_stamp) <= '') OR (prot_stamp IS NULL), '11', prot_stamp) = '" & Replace(MapBlank(MapNull(rstNewContainer.Fields("prot_stamp").Value, ""), "11") & "", "'", "''") & "'"
			Else
				SQL = SQL & " AND CASE WHEN LTRIM(RTRIM(COALESCE(prot_stamp, ''))) = '' THEN '11' ELSE prot_stamp END = '" & Replace(MapBlank(MapNull(rstNewContainer.Fields("prot_stamp").Value, ""), "11") & "", "'", "''") & "'" '.NET SQL Server, make sure syntax is cross-compatible with MySQL and PostgreSQL
			End If
		End If
		
		rstContainer = GData.GetDataRecordset(SQL)
		If Not (rstContainer.EOF And rstContainer.BOF) Then
			' Without prompting, AttacheContainers alone decides. The existing ID assigned here is
			' replaced at the end when a new container is created.
			If RunningUnAttended Or PromptAttacheContainers = False Then
				If Not AttacheContainers Then
					blnCreateNew = True
				Else
					blnCreateNew = False
				End If
				LocateContainer = rstContainer.Fields("ID").Value
			Else
				' Yes attaches to the existing container. No asks for a new name, and a blank name
				' raises an error.
				If MsgBox(GRES.PROMPT_IMPORTREPORT_LOCATECONTAINER_CONTAINEREXISTS(rstNewContainer.Fields("Name").Value), MsgBoxStyle.YesNo + MsgBoxStyle.Question, GRES.PROMPT_TITLE_IMPORTREPORT_LOCATECONTAINER_CONTAINEREXISTS) = MsgBoxResult.Yes Then
					blnCreateNew = False
					LocateContainer = rstContainer.Fields("ID").Value
				Else
					blnCreateNew = True
					' The new name is written back into the source recordset, so CreateContainer
					' uses it.
					rstNewContainer.Fields("Name").Value = InputBox(GRES.MSGBOX_NEW_CONTAINER_NAME, GRES.MSGBOX_TITLE_NEW_CONTAINER_NAME, rstNewContainer.Fields("Name").Value)
					If Len(Trim(rstNewContainer.Fields("Name").Value)) = 0 Then
						Err.Description = "The new name entered for the Container is Invalid or the User cancelled the Container Rename dialog"
						Err.Raise(vbObjectError)
					End If
				End If
			End If
		Else
			blnCreateNew = True
		End If
		
		
		If blnCreateNew = True Then
			LocateContainer = CreateContainer(rstNewContainer, ConnectionID, CompanyName)
			' mblnNewContainerCreated tells the caller whether a new container was created or an
			' existing one reused.
			mblnNewContainerCreated = True
		Else
			mblnNewContainerCreated = False
		End If
		If rstContainer.State = ADOR.ObjectStateEnum.adStateOpen Then
			rstContainer.Close()
		End If
		rstContainer = Nothing
		
	End Function
	''' <summary>
	''' Copies every source field by name, so each source field must exist in the container table.
	''' Returns the generated ID.
	''' </summary>
	Private Function CreateContainer(ByRef rstNewContainer As ADOR.Recordset, ByVal ConnectionID As Integer, ByVal CompanyName As String) As Integer
		Dim rstNewCont As ADOR.Recordset
		Dim fld As ADOR.Field
		
		If Not GData.IsConnectionForSQLCE Then
			rstNewCont = GData.GetUpdateableRecordset("[container]", "")
		Else
			rstNewCont = GData.GetUpdateableRecordsetForWholeTable("container")
		End If
		rstNewCont.AddNew()
		For Each fld In rstNewContainer.Fields
			Select Case fld.Name
				Case "connection_info_id"
					rstNewCont.Fields(fld.Name).Value = ConnectionID
				Case "add_dt_stamp"
					rstNewCont.Fields(fld.Name).Value = Now
				Case "prot_usage"
					' A source value equal to the fixed marker text is replaced by CompanyName;
					' other values are copied as they are.
					If MapNull(fld.Value, "") = "S~T+A@-M^-P?" Then
						rstNewCont.Fields(fld.Name).Value = CompanyName
					Else
						rstNewCont.Fields(fld.Name).Value = fld.Value
					End If
				Case "prot_creator"
					If MapNull(fld.Value, "") = "S~T+A@-M^-P?" Then
						rstNewCont.Fields(fld.Name).Value = CompanyName
					Else
						rstNewCont.Fields(fld.Name).Value = fld.Value
					End If
				Case Else
					If Not IsIn(New Object() {"id", "mod_dt_stamp"}, fld.Name) Then
						rstNewCont.Fields(fld.Name).Value = fld.Value
					End If
			End Select
		Next fld
		rstNewCont.Update()
		CreateContainer = rstNewCont.Fields("ID").Value
		rstNewCont.Close()
		rstNewCont = Nothing
		
	End Function
	
	''' <summary>
	''' Reads from the current position to EOF without rewinding. Returns an array where row 1 holds
	''' exported IDs and row 2 holds new IDs, or an unassigned Object when there are no rows.
	''' </summary>
	Private Function CreateExpressions(ByRef rstNewExpressions As ADOR.Recordset, ByVal ContainerID As Integer) As Object
		Dim rstNewExpression As ADOR.Recordset
		Dim fld As ADOR.Field
		Dim aryIDs As Object
		
		If Not GData.IsConnectionForSQLCE Then
			rstNewExpression = GData.GetUpdateableRecordset("[expression]", "")
		Else
			rstNewExpression = GData.GetUpdateableRecordsetForWholeTable("expression")
		End If
		Do While Not rstNewExpressions.EOF
			rstNewExpression.AddNew()
			For Each fld In rstNewExpressions.Fields
				Select Case fld.Name
					Case "container_id"
						'Use the Container ID passed to the procedure.
						rstNewExpression.Fields(fld.Name).Value = ContainerID
					Case "add_dt_stamp"
						rstNewExpression.Fields(fld.Name).Value = Now
					Case Else
						If Not IsIn(New Object() {"id", "mod_dt_stamp"}, fld.Name) Then
							rstNewExpression.Fields(fld.Name).Value = fld.Value
						End If
				End Select
			Next fld
			rstNewExpression.Update()
			
			' The first ReDim gives columns 0 and 1, and each entry is written at the upper bound,
			' so entries start at column 1. For example, three expressions give aryIDs(1,1..3) and
			' aryIDs(2,1..3).
			If Not IsArray(aryIDs) Then
				ReDim aryIDs(2, 1)
			Else
				ReDim Preserve aryIDs(2, UBound(aryIDs, 2) + 1)
			End If
			aryIDs(1, UBound(aryIDs, 2)) = rstNewExpressions.Fields("ID").Value
			aryIDs(2, UBound(aryIDs, 2)) = rstNewExpression.Fields("ID").Value
			
			rstNewExpressions.MoveNext()
		Loop
		CreateExpressions = aryIDs
		rstNewExpression.Close()
		rstNewExpression = Nothing
	End Function
	
	''' <summary>
	''' Matches each exported expression by name to one already in the container and returns the
	''' same 2-row ID array as CreateExpressions.
	''' </summary>
	Private Function GenerateContainerMapIDs(ByRef rstInExpression As ADOR.Recordset, ByVal lngContID As Integer) As Object
		Dim strSQL As String
		Dim rstExpression As ADOR.Recordset
		Dim aryIDs As Object
		
		strSQL = "SELECT * FROM [expression] WHERE container_id = " & lngContID
		rstExpression = GData.GetDataRecordset(strSQL)
		
		Do While Not rstInExpression.EOF
			' Find only searches forward, so every lookup starts again from the first record.
			rstExpression.MoveFirst()
			' TTS: 393 - Comment: When the equation was replaced, the embedded expression name portion of the Replace wasn't changed.  Will always need
			' to be leveraged elsewhere in the PL SW.  Fix: Add code to replace ' with '' in any search for the name
			rstExpression.Find(" name = '" & Replace(rstInExpression.Fields("Name").Value, "'", "''") & "'")
			' A missing name closes the lookup recordset before raising an error.
			If rstExpression.EOF Then
				rstExpression.Close()
				Err.Raise(vbObjectError, , GRES.MSG_ERROR_MISSING_EXPRESSION_FOR_IMPORT(rstInExpression.Fields("Name").Value))
			Else
				' The export expression ID
				If Not IsArray(aryIDs) Then
					ReDim aryIDs(2, 1)
				Else
					ReDim Preserve aryIDs(2, UBound(aryIDs, 2) + 1)
				End If
				aryIDs(1, UBound(aryIDs, 2)) = rstInExpression.Fields("ID").Value
				aryIDs(2, UBound(aryIDs, 2)) = rstExpression.Fields("ID").Value
			End If
			' Stops after the last record instead of waiting for EOF. For example, with
			' RecordCount 3 and AbsolutePosition 3 the loop exits.
			If rstInExpression.RecordCount > rstInExpression.AbsolutePosition Then
				rstInExpression.MoveNext()
			Else
				Exit Do
			End If
		Loop
		GenerateContainerMapIDs = aryIDs
		rstExpression.Close()
		rstExpression = Nothing
	End Function
	' Summary: Create the Container Collections for Parsing purposes.
	Private Function GenerateExpressionMap(ByVal ExpressionMatchIDs As Object) As Collection
		Dim i As Integer
		
		GenerateExpressionMap = New Collection
		' Each entry is keyed "id" followed by the exported ID. For example, the pair (17, 203)
		' becomes Item("id17") = 203. A repeated exported ID would make Add raise a duplicate-key
		' error.
		For i = LBound(ExpressionMatchIDs, 2) To UBound(ExpressionMatchIDs, 2)
			GenerateExpressionMap.Add(ExpressionMatchIDs(2, i), "id" & ExpressionMatchIDs(1, i))
		Next i
		
	End Function
End Class
