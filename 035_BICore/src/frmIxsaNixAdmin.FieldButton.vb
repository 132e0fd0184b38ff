' Handles a click on any of the form's per-field edit buttons. It first finds the on-screen
' control bound to the same field by matching Tag values. It then branches on the field's edit
' method, or on its name for a few fields, to open the matching picker, wizard or editor. The
' chosen value is written into that control, and in most branches cmdUpdate_Click is then called
' to push it on. Shared form state drives every step: mclnCurrentEdit holds the field definitions
' keyed by the button Tag, and moLookupArray maps lookup buttons to their source entities. Any
' error goes to AppEventErrorHandler, which can retry the failing statement.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Imports PLLIB
Imports PLLIB.modCommonExtensions
Partial Friend Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form

	'Get the column number of the edit button pressed by the user
	'based on the objects tagged with the enum EditMethod
	Private Sub cmdField_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdField.Click
		' cmdFieldIndex is only the position of the clicked button in the cmdField array. The
		' button's Tag is the real key: it indexes mclnCurrentEdit and is compared with the other
		' controls' Tags.
		Dim cmdFieldIndex As Short = cmdField.GetIndex(eventSender)
		Dim intEditCol, iPicField, iTextArea As Integer
		Dim iCombo, iMultiTextbox, iRTFTextbox As Integer
		Dim intEditCol2 As Integer
		Dim intFld As Integer
		Dim intPicFld As Integer
		Dim intEntryType As PLLIB.enumEditMethod
		' Every error from here on jumps to Err_Sub, including a non-numeric Tag failing CInt or a
		' failed type conversion in a branch below.
		On Error GoTo Err_Sub

		' The edit method of the clicked field decides both which control array is searched next
		' and which branch of the large dispatch below runs.
		intEntryType = mclnCurrentEdit.Item(CInt(cmdField(cmdFieldIndex).Tag)).EditMethod
		' Each branch scans one control array for the Tag that matches the button and sets only
		' its own index variable. Pictures set intPicFld, lookup combos set intFld, multi-line and
		' plain text boxes set intEditCol, and RTF boxes set intEditCol2. If nothing matches, the
		' index keeps its default of 0.
		If intEntryType = enumEditMethod.eAssignPic Then
			'The Editcolumn number is got from the tag property of the command button
			'Picturebox objects are not and cant be tagged with the field Index
			'as the textboxes are
			For iPicField = picField.LBound To picField.UBound
				If picField.Item(iPicField).Tag = cmdField(cmdFieldIndex).Tag Then
					intPicFld = iPicField
					Exit For
				End If
			Next iPicField
		ElseIf intEntryType = enumEditMethod.eComboMapConstants Then
			For iCombo = cboLookup.LBound To cboLookup.UBound
				If cboLookup.Item(iCombo).Tag = cmdField(cmdFieldIndex).Tag Then
					intFld = iCombo
					Exit For
				End If
			Next iCombo
		ElseIf intEntryType = enumEditMethod.eMultiTextBox Then
			' Multi-line boxes share intEditCol with plain text boxes. This does not clash,
			' because later code picks the array from the same edit method.
			For iMultiTextbox = txtFieldMulti.LBound To txtFieldMulti.UBound
				If txtFieldMulti.Item(iMultiTextbox).Tag = cmdField(cmdFieldIndex).Tag Then
					intEditCol = iMultiTextbox
					Exit For
				End If
			Next iMultiTextbox
		ElseIf intEntryType = enumEditMethod.eEtlScriptText _
			Or intEntryType = enumEditMethod.eEtlScriptSQL Then
			For iRTFTextbox = rtfFieldMulti.LBound To rtfFieldMulti.UBound
				If rtfFieldMulti.Item(iRTFTextbox).Tag = cmdField(cmdFieldIndex).Tag Then
					intEditCol2 = iRTFTextbox
					Exit For
				End If
			Next iRTFTextbox
		Else
			' Every remaining edit method lands here, including file, folder, date, DSN, driver,
			' SQL and GUID fields. All of these write into txtField.
			For iTextArea = txtField.LBound To txtField.UBound
				If txtField.Item(iTextArea).Tag = cmdField(cmdFieldIndex).Tag Then
					intEditCol = iTextArea
					Exit For
				End If
			Next iTextArea
		End If

		Dim strMsgBuffer As String
		Dim strFilePath As String
		Dim strCaption As String
		Dim blnMultiSelect As Boolean
		Dim ibInstance As IBrowsable
		Dim connFullName As CXLentCon
		Dim intMaxExecSec As Integer
		Dim MyReport As CXLentReport
		Dim blnUseStrCol As Boolean
		Dim blnIsExpression As Boolean
		Dim blnSaveFlat As Boolean
		Dim iTargTables As Boolean
		Dim blnIsConnection As Boolean
		Dim blnIsContainer As Boolean
		Dim sSQL As String
		Dim Worker As CSQLPlanner
		Dim vntResolve As Object 'the result of a lookup request
		Dim objSavedFiles As Object
		Dim vntResult As Object
		Dim prpEdit As PLLIB.Cfield
		Dim varSelection As String
		Dim intArrCnt As Integer
		Dim lngLookupCachedFieldID As Integer
		Dim intLookupMode As modPLGUI.LookupButtonMode
		Dim rs As ADODB.Recordset

		Dim fileName As String
		Dim justPath As String

		'deal with file types seperately
		If intEntryType = enumEditMethod.eFileAssignBin Then
			' status shows a localized message (looked up through GLL) while the dialog is open.
			' It is cleared to "" at the end or in the error handler.
			status(GLL("STAT_ASSIGN_BIN_FILE"))
			strFilePath = GetFileName("OPEN", GLL("ALL_FILES") & " (*.*)|*.*", My.Application.Info.DirectoryPath, GLL("PROMPT_SELECT_BIN_FILE"), , , )
			strFilePath = Trim(strFilePath)
			' A cancelled dialog yields an empty string after Trim, so the field and the update
			' step are both skipped.
			If Len(strFilePath) > 0 Then
				txtField.Item(intEditCol).Text = strFilePath
				' Calling the Update button's handler directly with a fresh EventArgs applies the
				' new value at once. Without this call the change would sit only in the text box.
				cmdUpdate_Click(cmdUpdate, New System.EventArgs())
			End If
		ElseIf intEntryType = enumEditMethod.eAssignPic Then
			status(GLL("STAT_SELECT_PIC"))
			strFilePath = GetFileName("OPEN", GLL("ALL_FILES") & " (*.*)|*.*", My.Application.Info.DirectoryPath, GLL("PROMPT_SELECT_PIC_FILE"), , , )
			strFilePath = Trim(strFilePath)
			If Len(strFilePath) > 0 Then
				' Unlike the binary-file branch, a picture must exist on disk before it is loaded.
				If DoesFileExist(strFilePath) Then
					ToolTip1.SetToolTip(Me.picField.Item(intPicFld), strFilePath)
					' The old image is kept and disposed only after the new one is assigned, so
					' the picture box never holds a disposed image. Image.FromFile keeps the
					' chosen file locked while that image is alive.
					Dim oldImage As System.Drawing.Image = Me.picField.Item(intPicFld).Image
					Me.picField.Item(intPicFld).Image = System.Drawing.Image.FromFile(strFilePath)
					If oldImage IsNot Nothing Then oldImage.Dispose()
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
			End If
		ElseIf intEntryType = enumEditMethod.eFileAssignXdir Or intEntryType = enumEditMethod.eFolderPath Then
			status(GLL("STAT_SELECT_DIR"))
			' Both folder-type edit methods share one folder picker, parented to this form's
			' window handle.
			strFilePath = GetUserSelectPath(GLL("PROMPT_SELECT_DIR"), Me.Handle.ToInt32, 1)
			strFilePath = Trim(strFilePath)
			If Len(strFilePath) > 0 Then
				txtField.Item(intEditCol).Text = strFilePath
				cmdUpdate_Click(cmdUpdate, New System.EventArgs())
			End If
		ElseIf intEntryType = enumEditMethod.eCalender Then
			' The function wizard works on the object behind the current tree selection and
			' receives the text box itself. No update call follows here.
			ibInstance = GetBrowseableObjectFromTag(GetObjectGUITag, True)
			Call UserFunctionWizard(ibInstance, Me, txtField.Item(intEditCol))
		Else
			If intEntryType = enumEditMethod.eSCalender Then
				status("User Selecting Date")
				blnMultiSelect = False
				' The single-date picker returns an array. Its first element is formatted as a
				' two-digit day, full month name and four-digit year. No update call follows, so
				' the date stays only in the text box.
				vntResult = UserSelectMultiple(Nothing, blnMultiSelect, enumSelectMode.ePickDate, GLL("SELECT_DATE"), , Nothing, Me, Me.Handle.ToInt32)
				If IsArray(vntResult) Then
					vntResult = vntResult(0)
					vntResult = VB6.Format(vntResult, "dd mmmm yyyy")
					txtField.Item(intEditCol).Text = vntResult
				End If
			ElseIf mclnCurrentEdit.Item(CInt(cmdField(cmdFieldIndex).Tag)).Name = "output_template" Then
				'SELECT RPT Templates
				status(GLL("STAT_SELECT_TEMPLATE"))
				' output_template is matched by field name rather than edit method, so it takes
				' priority over the edit-method checks below. Assigning to MyReport needs the
				' current object to convert to CXLentReport; otherwise the conversion error goes
				' to Err_Sub.
				ibInstance = GetBrowseableObjectFromTag(GetObjectGUITag, True)
				MyReport = ibInstance
				' Excel-link reports pick a workbook type, while other reports pick a template
				' type. Each filter string is a list of label|pattern pairs.
				If MyReport.IsExcelLinkReport = True Then
					'XL Wbk
					objSavedFiles = GetFileName("OPEN", GLL("EXCEL_WRKBOOK") & " (*.xlsx)|*.xlsx|Excel Workbook(*.xls)|*.xls|Excel Macro-Enabled Workbook(*.xlsm)|*.xlsm|Excel Binary Workbook(*.xlsb)|*.xlsb", , GLL("PROMPT_SELECT_FILE"), "xlsx,xls,xlsm,xlsb", , )
				Else
					'Template
					objSavedFiles = GetFileName("OPEN", GLL("EXCEL_TEMPLATE") & " (*.xltx)|*.xltx|Excel Macro-Enabled Template(*.xltm)|*.xltm|Excel Template(*.xlt)|*.xlt", , GLL("PROMPT_SELECT_FILE"), "xltx,xltm,xlt", , )
				End If
				' A Nothing result is handled as no selection, which leads to the offer to clear
				' the field in the Else part below.
				If IsNothing(objSavedFiles) = False Then
					objSavedFiles = CStr(objSavedFiles)
					fileName = StripPathFromFile(objSavedFiles)
					justPath = StripFileFromPath(objSavedFiles)
					' Excel-link reports store the full selected path and skip the template-folder
					' check below.
					If MyReport.IsExcelLinkReport = True Then
						'XL links dont allow template removals..this means that
						'if I pick an XL file as a template then the link gets deleted
						'as soon as the file is deleted. This scenario doenst exist
						'for the regular XL report templates.
						txtField.Item(intEditCol).Text = objSavedFiles
						cmdUpdate_Click(cmdUpdate, New System.EventArgs())
					ElseIf IsSameFilder(PathToUNC(UCase(fileName)), PathToUNC(UCase(GSesh.Item("DefaultTemplatePath")))) Then
						' With AbsolutePathing set, only justPath (the folder part) is stored;
						' otherwise the full selection is stored.
						If GSesh.Item("AbsolutePathing") Then
							txtField.Item(intEditCol).Text = justPath
						Else
							'(abs path disabled)
							txtField.Item(intEditCol).Text = objSavedFiles
						End If
						cmdUpdate_Click(cmdUpdate, New System.EventArgs())
					Else
						' A selection outside the template folder raises the named error with the
						' expected folder and the chosen folder, and the field is left unchanged.
						Call GLOB.AXLentAdmin.Errors.Item("NOT_TEMPLATE_PATH").RaiseMe(GSesh.Item("DefaultTemplatePath"), justPath)
					End If
				Else
					' When no file was chosen but the field holds a value, the user is asked
					' whether to clear it. Only a Yes clears the field and applies the change.
					If txtField.Item(intEditCol).Text <> "" Then
						If GLOB.AXLentAdmin.AskYesNoQuestion("NO_TEMPLATE_SELECTED", New Object() {txtField.Item(intEditCol).Text}) = MsgBoxResult.Yes Then
							txtField.Item(intEditCol).Text = ""
							cmdUpdate_Click(cmdUpdate, New System.EventArgs())
						End If
					End If
				End If
			ElseIf mclnCurrentEdit.Item(CInt(cmdField(cmdFieldIndex).Tag)).Name = "cube_file" Then
				'SELECT circumventing dialog operations
				status(GLL("STAT_SELECT_CUB_PATH"))
				' cube_file uses a Save dialog that starts in DefaultCubeFilePath with the default
				' extension cub. It is also passed StripFileFromPath of the current value.
				objSavedFiles = GetFileName("SAVE", GLL("CUBE_FILES") & " (*.cub)|*.cub", GSesh.Item("DefaultCubeFilePath"), GLL("PROMPT_SAVE_AS"), "cub", StripFileFromPath(txtField.Item(intEditCol).Text))
				If IsNothing(objSavedFiles) = False Then
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
			ElseIf intEntryType = enumEditMethod.eWebBrowser Then
				' A web-browser field is never edited here. Its current text is only opened
				' through ShellToFileIntelligent, and only when it is non-empty.
				If Len(txtField.Item(intEditCol).Text) > 0 Then
					Call ShellToFileIntelligent(txtField.Item(intEditCol).Text)
				End If
			ElseIf mclnCurrentEdit.Item(CInt(cmdField(cmdFieldIndex).Tag)).Name = "output_to" Then
				'OUTPUT_TO prompts
				status(GLL("STAT_SELECT_OUT_FILE"))
				'note that this field has no meaningful absolute path conversion mechanism
				objSavedFiles = GetFileName("SAVE", GLL("EXCEL_WRKBOOK") & " (*.xlsx)|*.xlsx|Excel Workbook(*.xls)|*.xls|Excel Macro-Enabled Workbook(*.xlsm)|*.xlsm|Excel Binary Workbook(*.xlsb)|*.xlsb", , GLL("PROMPT_ALWAYS_SAVE_TO"), "xlsx,xls,xlsm,xlsb", , True)
				' The final True argument to GetFileName is passed only for output_to and the
				' generic file branch.
				If IsNothing(objSavedFiles) = False Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				Else
					'Unassign value (yes=disable assignment, cancel=do nothing)
					If Len(Trim(txtField.Item(intEditCol).Text)) > 0 Then
						' The field is cleared and applied only when AskYesNoQuestion returns No.
						' Any other answer leaves the value as it is.
						If GLOB.AXLentAdmin.AskYesNoQuestion("UNASSIGN_OUTPUT_TO", New Object() {txtField.Item(intEditCol).Text}) = MsgBoxResult.No Then
							objSavedFiles = ""
							txtField.Item(intEditCol).Text = objSavedFiles
							cmdUpdate_Click(cmdUpdate, New System.EventArgs())
						End If
					End If
				End If
			ElseIf mclnCurrentEdit.Item(CInt(cmdField(cmdFieldIndex).Tag)).Name = "server" Then
				status(GLL("STAT_SELECT_SERVER"))
				' The server prompt uses an Open dialog with an empty filter and an empty start
				' folder, and a default extension of xls.
				objSavedFiles = GetFileName("OPEN", "", "", GLL("OBJ_SERVER"), "xls", , )
				If IsNothing(objSavedFiles) = False Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
				'SELECT Files & Folders
			ElseIf intEntryType = enumEditMethod.eFilePath Or intEntryType = enumEditMethod.eFileAssignXls Then
				status(GLL("STAT_SELECT_FILE"))
				' Generic file fields get an Open dialog with no filter, folder, title or
				' extension.
				objSavedFiles = GetFileName("OPEN", "", "", "", "", "", True)
				If IsNothing(objSavedFiles) = False Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
			ElseIf intEntryType = enumEditMethod.eSelectDSN Then
				'Select DSN
				status(GLL("STAT_SELECT_DSN"))
				' objSavedFiles > "" is a late-bound string comparison, so only a non-empty
				' selection passes. The pickers are given the 6000 by 4000 size arguments.
				objSavedFiles = UserSelectDSN(False, , 6000, 4000, Me)
				If objSavedFiles > "" Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
			ElseIf intEntryType = enumEditMethod.eODBCDriver Then
				'Select ODBC Driver
				status(GLL("STAT_SELECT_DRIVER"))
				objSavedFiles = UserSelectODBCDriver(False, , 6000, 4000)
				If objSavedFiles > "" Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
			ElseIf intEntryType = enumEditMethod.eMyobDriver Then
				'Select ODBC Driver
				status(GLL("STAT_SELECT_DRIVER"))
				objSavedFiles = UserSelectMYOBODBCDriver()
				If objSavedFiles > "" Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
			ElseIf intEntryType = MAX_SUPPORTED_CONSOLE_EDIT_METHOD Then
				status(GLL("STAT_SELECT_TEXT_FILE"))
				prpEdit = mclnCurrentEdit.Item(CInt(cmdField(cmdFieldIndex).Tag))
				With prpEdit
					strMsgBuffer = .ComboIDArray(0)
				End With
				objSavedFiles = UserSelectValueFromTextFile(strMsgBuffer, "Select a Value")
				If objSavedFiles > "" Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
				'Edit SQL
			ElseIf IsIn(New Object() {enumEditMethod.eSQL, enumEditMethod.eMultiTextBox, enumEditMethod.eEtlScriptText, enumEditMethod.eEtlScriptSQL}, intEntryType) Then
				status(GLL("STAT_EDIT_SQL"))
				ibInstance = GetBrowseableObjectFromTag(GetObjectGUITag, True)
				' A container queries through its parent connection, uses its own query governor
				' limit, and saves flat.
				If TypeOf ibInstance Is CXLentContainer Then
					blnUseStrCol = True
					connFullName = ibInstance.Parent
					intMaxExecSec = CastXContainer(ibInstance).QueryGovernorLimit
					blnSaveFlat = True
					blnIsExpression = False
					blnIsContainer = True
				ElseIf TypeOf ibInstance Is CXLentCon Then
					blnUseStrCol = False
					connFullName = ibInstance
					' When a connection itself is being edited, the time limit is a fixed 300 and
					' the connection flag is set.
					intMaxExecSec = 300
					blnSaveFlat = False
					blnIsExpression = False
					iTargTables = False
					blnIsConnection = True
				ElseIf TypeOf ibInstance Is CXLentExpr Then
					blnUseStrCol = True
					' An expression reaches its connection through its grandparent and takes the
					' time limit from its parent container.
					connFullName = ibInstance.Parent.Parent
					intMaxExecSec = CastXContainer(CType(ibInstance.Parent, CXLentContainer)).QueryGovernorLimit
					blnSaveFlat = False
					blnIsExpression = True
				ElseIf TypeOf ibInstance Is CXLentReport Then
					' A report uses its data-pump connection. Only the pump_targ_sql field uses
					' the string column. Data pumps take the container's limit, while other
					' reports take the session default. Data pumps and ETL scripts also set
					' iTargTables.
					With CastXReport(ibInstance)
						connFullName = .DataPumpConnection
						If mclnCurrentEdit.Item(CInt(cmdField(cmdFieldIndex).Tag)).Name = "pump_targ_sql" Then
							blnUseStrCol = True
						Else
							blnUseStrCol = False
						End If
						If .IsDataPump() Then
							intMaxExecSec = CType(.MyContainer, CXLentContainer).QueryGovernorLimit
						Else
							intMaxExecSec = GSesh.Item("SQLExecTimeoutDefault")
						End If
						If .IsDataPump Or _
							.IsETLScript() = True Then
							iTargTables = True
						End If
						blnSaveFlat = False
						blnIsExpression = False
					End With
				End If
				With connFullName
					' The field's current raw value, with null mapped to "", is passed in as the
					' starting text, together with SampleLimit, the field name and the flags
					' chosen above.
					strMsgBuffer = .DirectQuery(ibInstance, blnSaveFlat, blnIsExpression, MapNull(ibInstance.RawData.Fields(mclnCurrentEdit.Item(CInt(cmdField(cmdFieldIndex).Tag)).Name).Value, ""), intMaxExecSec, GSesh.Item("SampleLimit"), mclnCurrentEdit.Item(CInt(cmdField(cmdFieldIndex).Tag)).Name, blnUseStrCol, iTargTables, blnIsConnection, blnIsContainer)
				End With
				objSavedFiles = strMsgBuffer
				If objSavedFiles > "" Then
					objSavedFiles = CStr(objSavedFiles)
					' The result goes to the control that matches the edit method. The two ETL
					' methods go through their RTF converters before being placed in
					' rtfFieldMulti.
					If intEntryType = enumEditMethod.eMultiTextBox Then
						txtFieldMulti.Item(intEditCol).Text = objSavedFiles
					ElseIf intEntryType = enumEditMethod.eEtlScriptText Then
						rtfFieldMulti.Item(intEditCol2).Text = GetEvdaviaScriptRTF(CStr(objSavedFiles))
					ElseIf intEntryType = enumEditMethod.eEtlScriptSQL Then
						rtfFieldMulti.Item(intEditCol2).Text = GetSQLRTF(CStr(objSavedFiles))
					Else
						txtField.Item(intEditCol).Text = objSavedFiles
					End If
				End If
				'SELECT 3rd Party DB account
			ElseIf intEntryType = enumEditMethod.ePervasiveSqlAcc Then
				status(GLL("STAT_SELECT_PVSDB"))
				ibInstance = GetBrowseableObjectFromTag(GetObjectGUITag, True)
				' At root level the server comes from the session, and is blank unless a remote
				' Pervasive server is enabled. Any other object supplies its own Server field,
				' trimmed and uppercased.
				If TypeOf ibInstance Is CXLentRoot Then
					If GSesh.Item("UseRemotePervasiveServer") Then
						strCaption = GSesh.Item("PervasiveServer")
					Else
						strCaption = ""
					End If
				Else
					strCaption = Trim(UCase(ibInstance.RawData.Fields("Server").Value))
				End If
				' A blank server name, or one equal to this workstation's name, lists the local
				' databases. Any other name is passed to UserSelectPVDB as the server.
				If strCaption = UCase(GetWorkstationName()) Or strCaption = "" Then
					objSavedFiles = UserSelectPVDB() 'locally installed Pervasive DB's
				Else
					objSavedFiles = UserSelectPVDB(strCaption)
				End If

				If objSavedFiles > "" Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
			ElseIf intEntryType = enumEditMethod.eNetworkMachines Then
				status(GLL("STAT_SELECT_SERVER"))
				objSavedFiles = UserSelectMachine(Me.Handle.ToInt32)
				If objSavedFiles > "" Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
			ElseIf intEntryType = enumEditMethod.eSSASDB Then
				'SELECT OLAP DB
				status(GLL("STAT_SELECT_OLAPDB"))
				ibInstance = GetBrowseableObjectFromTag(GetObjectGUITag, True)
				' The OLAP listing is taken from the current object's Server field, trimmed and
				' uppercased.
				strMsgBuffer = Trim(UCase(ibInstance.RawData.Fields("Server").Value))
				objSavedFiles = UserSelectOLAPDB(strMsgBuffer) 'OLAP Cubes this user can see

				If objSavedFiles > "" Then
					objSavedFiles = CStr(objSavedFiles)
					txtField.Item(intEditCol).Text = objSavedFiles
					cmdUpdate_Click(cmdUpdate, New System.EventArgs())
				End If
			ElseIf intEntryType = enumEditMethod.eGUID Then
				'GUID
				status(GLL("STAT_GEN_GUID"))
				' Each click makes a new GUID and overwrites the existing value without asking.
				objSavedFiles = GetGUID
				txtField.Item(intEditCol).Text = objSavedFiles
				cmdUpdate_Click(cmdUpdate, New System.EventArgs())
			ElseIf intEntryType = enumEditMethod.eDatabasebyTenant Then
				'new type for 2.005.02 : eDatabasebyTenant
				If GetTenant Is Nothing = False Then
					'call dll to read tenancy table
					status("User selecting Databases")
					' This runs only when GetTenant returns an object. The current text is passed
					' in along with varSelection, and the field is updated only when the call
					' returns True.
					If GetTenant.GetUserSelectDBsFromTenantCache(varSelection, txtField.Item(intEditCol).Text) = True Then
						txtField.Item(intEditCol).Text = varSelection
						cmdUpdate_Click(cmdUpdate, New System.EventArgs())
					End If
				End If
			ElseIf intEntryType = enumEditMethod.eComboMapConstants Then
				status(GLL("STAT_SELECT_LOOKUP"))
				' Row 0 of moLookupArray holds the button Tag, and rows 1 and 2 form the tag that
				' locates the lookup entity. Row 2 doubles as the cached field ID. The loop does
				' not exit on a match, so the last matching column wins.
				For intArrCnt = LBound(moLookupArray, 2) To UBound(moLookupArray, 2)
					If moLookupArray(0, intArrCnt) = cmdField(cmdFieldIndex).Tag Then
						lngLookupCachedFieldID = CInt(moLookupArray(2, intArrCnt))
						ibInstance = GetBrowseableObjectFromTag(New Object() {moLookupArray(1, intArrCnt), moLookupArray(2, intArrCnt)}, True)
					End If
				Next intArrCnt
				' A fresh CXLentExpr is given the lookup field's entity_id, and Refresh loads its
				' definition through the IBrowsable interface.
				Dim udfExprResult As CXLentExpr = New CXLentExpr()
				Dim ibUdf As IBrowsable = udfExprResult
				' The lookup field's grandparent is the report, which supplies the connection used
				' for date handling and for the query.
				MyReport = ibInstance.Parent.Parent
				connFullName = MyReport.MyConnection
				'Convert the CXLentFld to a CXLentField type instance
				udfExprResult.ThisID = ibInstance.RawData.Fields("entity_id").Value
				'get the expression tree for that experssion
				ibUdf.Refresh()
				'Check for Date lookup or regular lookup
				If IsIn(TreatAsDates, ibUdf.RawData.Fields("adtype").Value) = True Then
					ibInstance = Nothing
					blnMultiSelect = False
					vntResult = UserSelectMultiple(Nothing, blnMultiSelect, IIf(connFullName.UseTimeWithDates = True, enumSelectMode.ePickDateTime, enumSelectMode.ePickDate), GLL("SELECT_DATE"), , Nothing, Me)
					If IsArray(vntResult) = True Then
						If connFullName.UseTimeWithDates = True Then
							cboLookup.Item(intFld).Text = VB6.Format(vntResult(0), "dd mmmm yyyy hh:mm:ss")
						Else
							cboLookup.Item(intFld).Text = VB6.Format(vntResult(0), "dd mmmm yyyy")
						End If
					End If
				Else
					'from the exp find out the id and the lookup type if it is a SQL based lookup
					'get the lookup SQL from the db for the exp
					'use the reportquery rs to check for summarisation
					'use the rquery rs to check for distinct support
					If CastXExpr(ibUdf).LookupType = CXLentExpr.eLookupTypes.eSQLLookup Then
						sSQL = MapNull(ibUdf.RawData.Fields("Lookup").Value, "")
					ElseIf CastXExpr(ibUdf).LookupType = CXLentExpr.eLookupTypes.eSQLLookupPair Then
						sSQL = MapNull(ibUdf.RawData.Fields("Lookup").Value, "")
					ElseIf CastXExpr(ibUdf).LookupType = CXLentExpr.eLookupTypes.eSQLLookupMultiselect Then
						sSQL = MapNull(ibUdf.RawData.Fields("Lookup").Value, "")
					ElseIf CastXExpr(ibUdf).LookupType = CXLentExpr.eLookupTypes.eSQLLookupPairMultiselect Then
						sSQL = MapNull(ibUdf.RawData.Fields("Lookup").Value, "")
					ElseIf CastXExpr(ibUdf).LookupType = CXLentExpr.eLookupTypes.eDerivedBaseTable Then
						sSQL = CastXExpr(ibUdf).LookupSQLBaseTable(CastXReport(CType(ibInstance.Parent, IBrowsable).Parent).MyConnectionType.ID)
					ElseIf CastXExpr(ibUdf).LookupType = CXLentExpr.eLookupTypes.eTextFile Then
						sSQL = MapNull(ibUdf.RawData.Fields("Lookup").Value, "")
					ElseIf CastXExpr(ibUdf).LookupType = CXLentExpr.eLookupTypes.eCSVList Then
						sSQL = MapNull(ibUdf.RawData.Fields("Lookup").Value, "")
					Else
						sSQL = MyReport.GetLookupSQL(ibUdf.RawData.Fields("Source").Value, MapNull(MyReport.MyConnectionType.RawData.Fields("distinct_support").Value, True), IIf(ibInstance.RawData.Fields("report_entity_type_id").Value = enumRptEntityGroups.eFilter, True, False))
						ibInstance.SSeek(lngLookupCachedFieldID) 'cant sSeek(List) due to the logic relating to ReportQuery.Seek when the UQI changes.
					End If
					'Extract the lookup data as per the type of UDF
					'get the cached lookupso there is a problem as the seek is passed in the report cache so then returns the wrong field
					If CastXExpr(ibUdf).LookupType = CXLentExpr.eLookupTypes.eTextFile Then
						vntResolve = GetLookupFromFile(sSQL)
					ElseIf CastXExpr(ibUdf).LookupType = CXLentExpr.eLookupTypes.eCSVList Then
						vntResolve = GetLookupFromCSVList(sSQL)
					Else
						If CastXContainer(MyReport.MyContainer).UseSQLPlannerForExec = True Then
							Worker = CastXContainer(MyReport.MyContainer).MySQLPlannerWorker
						End If
						With connFullName
							'Bring this back....or find an alternate solution.....for reporting purposes.
							'use the server insome scenarios.
							rs = goIxsaNixFactory.GetLookupData(.ConnectionString, sSQL, GSesh.Item("LookupLimit"), GSesh.Item("SQLLookupTimeout"), True, , CursorLocationEnum.adUseClient, Worker)
							Worker = Nothing
							' A recordset with rows becomes the 2-D array from GetRows, while an
							' empty one gives Nothing. The recordset is closed in both cases.
							If rs.EOF = False Or rs.BOF = False Then
								vntResolve = rs.GetRows
							Else
								vntResolve = Nothing
							End If
							rs.Close()
							rs = Nothing
						End With
					End If

					'If Not this lookup, nor its parent allow multivalue selection,
					'then use a combobox for display rather than a command button.
					If IsIn(New Object() {CXLentOperator.eOperators.eIn, CXLentOperator.eOperators.eNotIn}, ibInstance.RawData.Fields("operator_id").Value) = True Then
						blnMultiSelect = True
					End If
					If IsIn(New Object() {CXLentExpr.eLookupTypes.eSQLLookupMultiselect, CXLentExpr.eLookupTypes.eSQLLookupPairMultiselect}, CastXExpr(ibUdf).LookupType) = True Then
						blnMultiSelect = True
					End If

					'Test for lookup/key pair entity (expression has two fields: key and val
					If IsIn(New Object() {CXLentExpr.eLookupTypes.eSQLLookupPair, CXLentExpr.eLookupTypes.eSQLLookupPairMultiselect}, CastXExpr(ibUdf).LookupType) Then
						If blnMultiSelect = True Then
							intLookupMode = modPLGUI.LookupButtonMode.eLookupMultipleWithCode
						Else
							intLookupMode = modPLGUI.LookupButtonMode.eLookupSingleWithCode
						End If
					Else
						If blnMultiSelect = True Then
							intLookupMode = modPLGUI.LookupButtonMode.eLookupMultiple
						Else
							intLookupMode = modPLGUI.LookupButtonMode.eLookupCombo
						End If
					End If

					'treat simple lookups as special, occurent in HO
					If intLookupMode = modPLGUI.LookupButtonMode.eLookupCombo Then
						'Lookup combo box is filled with data so fill it with
						'values not already in the list.
						cboLookup.Item(intFld).Items.Clear()
						If IsNothing(vntResolve) = False Then
							PopulatSimpleList(cboLookup.Item(intFld), vntResolve)
							cboLookup.Item(intFld).SelectedIndex = 0
						Else
							'no availble data
							MsgBox(GLOB.AXLentAdmin.Messages("NO_LOOKUP").Value, MsgBoxStyle.Information, GLL("NO_DATA_RETURNED"))
						End If
					ElseIf intLookupMode = modPLGUI.LookupButtonMode.eLookupMultiple Or intLookupMode = modPLGUI.LookupButtonMode.eLookupSingle Or intLookupMode = modPLGUI.LookupButtonMode.eLookupSingleWithCode Or intLookupMode = modPLGUI.LookupButtonMode.eLookupMultipleWithCode Then
						' Plain lookups wrap the data as one column, "name". Pair lookups wrap it
						' as Name and Value and ask the picker to return Value. Switch maps the
						' lookup mode onto the matching select mode.
						If IsIn(New Object() {modPLGUI.LookupButtonMode.eLookupSingleWithCode, modPLGUI.LookupButtonMode.eLookupMultipleWithCode}, intLookupMode) = False Then
							ibInstance = ArrayToIBrowsable(vntResolve, New Object() {"name"})
							blnMultiSelect = False
							vntResult = UserSelectMultiple(ibInstance, blnMultiSelect, Switch(intLookupMode = modPLGUI.LookupButtonMode.eLookupMultiple, modPLGUI.enumSelectMode.eMultiple, intLookupMode = modPLGUI.LookupButtonMode.eLookupSingle, modPLGUI.enumSelectMode.eSingle), , , Nothing, Me, Me.Handle.ToInt32, , New Object() {4000, 3000})
						Else
							'modPLGUI.LookupButtonMode.eLookupSingleWithCode or modPLGUI.LookupButtonMode.eLookupMultipleWithCode
							ibInstance = ArrayToIBrowsable(vntResolve, New Object() {"Name", "Value"})
							blnMultiSelect = False
							vntResult = UserSelectMultiple(ibInstance, blnMultiSelect, Switch(intLookupMode = modPLGUI.LookupButtonMode.eLookupSingleWithCode, modPLGUI.enumSelectMode.eSelectExtra, intLookupMode = modPLGUI.LookupButtonMode.eLookupMultipleWithCode, modPLGUI.enumSelectMode.eSelectMultipleExtra), , New Object() {"Value"}, Nothing, Me, Me.Handle.ToInt32, , New Object() {4000, 3000}, , , , , , GLL("CODE_ID_COMBO"))
						End If
						If IsArray(vntResult) = True Then
							' The picked values are joined with commas, for example a pick of A
							' and B gives "A,B". A cancelled picker yields "", which blanks the
							' combo text.
							vntResult = Array1DToString(vntResult, ",", False, False)
						Else
							vntResult = ""
						End If
						cboLookup.Item(intFld).Text = vntResult
					End If
				End If
			End If
		End If

		' The shared object reference is released and the status text is cleared on the normal
		' exit path.
		ibInstance = Nothing

		status("")

		Exit Sub

Err_Sub:
		' When the handler returns Retry, Resume runs the failing statement again. Any other
		' answer clears the status and leaves the procedure.
		If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False) = MsgBoxResult.Retry Then
			Resume
		End If
		status("")
	End Sub

End Class
