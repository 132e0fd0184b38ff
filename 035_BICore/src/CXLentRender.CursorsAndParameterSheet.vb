' Backs the report renderer with cursors over its child report arrays, access to output sheets by
' one-based index, and the writing of report metadata to the workbook. The child report cursor
' properties start at -1 and settle on the array's lower bound on first read; when no array is set
' they fall back to the single-report values. Sheet access and the per-sheet row offset both go
' through the workbook held in moBook. The offset lives in the render session, keyed by sheet
' name. SetWorkBookProperties and WritePartameters read the same UserParams array, using row 3 as
' the label and row 2 as the value.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Friend Class CXLentRender
	
	''' <summary>
	''' On first read the cursor is still -1, so it moves to LBound of the array. It is not moved
	''' anywhere in this property. With no array it returns SourceContainerType instead.
	''' </summary>
	Private ReadOnly Property CurrChildReportSourceContainerType() As CXLentContainer.eContainerTypes
		Get
			If mlngChildReportSourceContainerTypeCursor = -1 Then
				If IsArray(ChildReportSourceContainerTypes) Then
					mlngChildReportSourceContainerTypeCursor = LBound(ChildReportSourceContainerTypes)
				End If
			End If
			If IsArray(ChildReportSourceContainerTypes) Then
				CurrChildReportSourceContainerType = ChildReportSourceContainerTypes(mlngChildReportSourceContainerTypeCursor)
			Else
				CurrChildReportSourceContainerType = SourceContainerType
			End If
		End Get
	End Property
	''' <summary>
	''' Follows the same lazy cursor rule as the container type. Without a ChildReportIDs array it
	''' returns the report's own ReportID, so a report with no children reads as its own single
	''' child.
	''' </summary>
	Private ReadOnly Property CurrChildReportID() As Integer
		Get
			If mlngChildReportCursor = -1 Then
				If IsArray(ChildReportIDs) Then
					mlngChildReportCursor = LBound(ChildReportIDs)
				End If
			End If
			If IsArray(ChildReportIDs) Then
				CurrChildReportID = ChildReportIDs(mlngChildReportCursor)
			Else
				CurrChildReportID = ReportID
			End If
		End Get
	End Property
	
	''' <summary>
	''' Both bounds assume ChildReportIDs holds an array; they do no IsArray check.
	''' </summary>
	Private ReadOnly Property ChildReportLBound() As Integer
		Get
			ChildReportLBound = LBound(ChildReportIDs)
		End Get
	End Property
	
	Private ReadOnly Property ChildReportUBound() As Integer
		Get
			ChildReportUBound = UBound(ChildReportIDs)
		End Get
	End Property
	
	''' <summary>
	''' Asks for the sheet at index CurrOutputSheet without IgnoreErrors, so an index outside the
	''' workbook raises SHEET_DOES_NOT_EXIST.
	''' </summary>
	Private ReadOnly Property CurrOutPutSheetObj() As Object
		Get
			CurrOutPutSheetObj = Me.GetSheetIfExists(CurrOutputSheet)
		End Get
	End Property
	
	''' <summary>
	''' As the default property, Me(3) reads sheet 3. Valid indexes run from 1 to Sheets.count.
	''' </summary>
	Default Friend ReadOnly Property GetSheetIfExists(ByVal Index As Integer, Optional ByVal IgnoreErrors As Boolean = False) As Object
		Get
			' Zero, a negative number, or one past the count all fail. They raise through the
			' admin error list with the index as text, or return Nothing when IgnoreErrors is set.
			If (Index > moBook.Sheets.count) Or Index < 1 Then
				If Not IgnoreErrors Then
					GLOB.AXLentAdmin.Errors("SHEET_DOES_NOT_EXIST").RaiseMe(New Object() {CStr(Index)})
				Else
					GetSheetIfExists = Nothing
				End If
			Else
				GetSheetIfExists = moBook.Sheets.Item(Index)
			End If
		End Get
	End Property
	
	''' <summary>
	''' Returns the largest of three values as a string. If ParamsOnSecondSheet is set, the
	''' SheetsInNewWorkbook setting is 3 and the stored value is 5, the results run 2, then 3, then
	''' "5".
	''' </summary>
	Public Property MinimumSheetsRequired() As String
		Get
			Dim intTmp As Object
			Dim intMin As Integer
			intMin = 1
			If ParamsOnSecondSheet Then
				intMin = 2
			End If
			intTmp = GAPP.Item("SheetsInNewWorkbook", "EXCEL Control")
			If IsNumeric(intTmp) Then
				intTmp = CInt(intTmp)
			End If
			If intMin < intTmp Then
				intMin = CInt(intTmp)
			End If
			' The setter stores this floor. The getter never goes below the other two sources.
			If intMin < mlngMinimumSheetsRequired Then
				intMin = mlngMinimumSheetsRequired
			End If
			MinimumSheetsRequired = CStr(intMin)
		End Get
		Set(ByVal Value As String)
			mlngMinimumSheetsRequired = CInt(Value)
		End Set
	End Property
	
	''' <summary>
	''' The offset is kept per sheet in the render session under "OFFSET_" plus the sheet name, so
	''' renaming a sheet loses its offset.
	''' </summary>
	Private Property CurrOutPutSheetRowOffset() As Integer
		Get
			CurrOutPutSheetRowOffset = moRenderSession.Item("OFFSET_" & CurrOutPutSheetObj.Name)
		End Get
		Set(ByVal Value As Integer)
			moRenderSession.Item("OFFSET_" & CurrOutPutSheetObj.Name) = Value
		End Set
	End Property
	
	Public Property OutPutFormat() As eSupportedOutputFormats
		Get
			OutPutFormat = meOutPutFormat
		End Get
		Set(ByVal Value As eSupportedOutputFormats)
			meOutPutFormat = Value
		End Set
	End Property
	
	''' <summary>
	''' Null entries count as eNormalReport. When ChildReportTypes is not an array nothing is
	''' assigned, so the property returns 0.
	''' </summary>
	Private ReadOnly Property CurrChildReportType() As Integer
		Get
			Dim lngCurrChildRepType As Integer
			If mlngChildReportTypeCursor = -1 Then
				If IsArray(ChildReportTypes) Then
					mlngChildReportTypeCursor = LBound(ChildReportTypes)
				End If
			End If
			If IsArray(ChildReportTypes) Then
				lngCurrChildRepType = MapNull(ChildReportTypes(mlngChildReportTypeCursor), CXLentGroup.enumReportTypes.eNormalReport)
				CurrChildReportType = lngCurrChildRepType
			End If
		End Get
	End Property
	
	''' <summary>
	''' Before the render is complete it measures up to Now, so repeated reads grow. Abs keeps the
	''' result positive if the two times are out of order.
	''' </summary>
	Public ReadOnly Property ExecutionTime() As Integer
		Get
			If mblnRenderComplete Then
				ExecutionTime = Math.Abs(CInt(DateDiff(Microsoft.VisualBasic.DateInterval.Second, mdtStartTime, mdtEndTime)))
			Else
				ExecutionTime = Math.Abs(CInt(DateDiff(Microsoft.VisualBasic.DateInterval.Second, mdtStartTime, Now)))
			End If
		End Get
	End Property
	
	''' <summary>
	''' With no template it returns 0. Otherwise the format comes from the template's file
	''' extension.
	''' </summary>
	Public ReadOnly Property OutputTemplateFileFormat() As Integer
		Get
			If Len(OutputTemplate) > 0 Then
				OutputTemplateFileFormat = GetExcelFileFormatFromExtension(OutputTemplate, True)
			Else
				OutputTemplateFileFormat = 0
			End If
		End Get
	End Property
	
	
	''' <summary>
	''' Writes Title, Author and a Comments text. The Comments text lists each user parameter as
	''' "label : value" on its own line.
	''' </summary>
	Private Sub SetWorkBookProperties(ByRef TheBook As Object)
		Dim objTmp As Object
		Dim i As Integer
		Dim strName As String
		objTmp = TheBook.BuiltinDocumentProperties
		objTmp.Item("Title").value = ReportInstanceName
		objTmp.Item("Author").value = gstrSystemName
		strName = "Report Parameters" & vbNewLine
		If IsArray(UserParams) Then
			For i = LBound(UserParams, 2) To UBound(UserParams, 2)
				strName = strName & UserParams(3, i) & " : " & UserParams(2, i) & vbNewLine
			Next 
		End If
		objTmp.Item("Comments").value = strName
		objTmp = Nothing
	End Sub
	
	Private Sub WritePartameters(ByRef TheBook As Object)

		On Error GoTo L0

		Dim oStart As Object
		Dim i As Integer
		
		' Always writes to worksheet 2, so the book needs at least two worksheets. Any failure
		' here or below is reported as WRITE_PARAM_SHEET with the error description.
		oStart = TheBook.Worksheets.Item((2))
		
		oStart.Cells(1, 2).value = "Parameters: -"
		oStart.Cells(2, 2).value = "Run On "
		oStart.Cells(2, 3).value = "Date "
		
		oStart.Cells(2, 4).value = VB.Now
		' Each value cell is given a name through TryNameCell, so templates can refer to it by
		' name rather than by position.
		TryNameCell(oStart, "PARAM_RUN_ON", 2, 4, False)
		oStart.Cells(1, 6).value = "Report Info: -"
		
		oStart.Cells(2, 6).value = "Data Catalog"
		oStart.Cells(2, 7).value = Catalog
		TryNameCell(oStart, "PARAM_DATA_CATALOG", 2, 7, False)
		
		oStart.Cells(3, 6).value = "Report ID"
		oStart.Cells(3, 7).value = GetReportIDForParamSheet()
		TryNameCell(oStart, "PARAM_REPORT_ID", 3, 7, False)
		oStart.Cells(4, 6).value = "Report Name"
		oStart.Cells(4, 7).value = ReportName
		TryNameCell(oStart, "PARAM_REPORT_NAME", 4, 7, False)
		
		oStart.Cells(5, 6).value = "Instance Name"
		oStart.Cells(5, 7).value = ReportInstanceName
		TryNameCell(oStart, "PARAM_INSTANCE_NAME", 5, 7, False)
		
		oStart.Cells(6, 6).value = "Instance ID"
		oStart.Cells(6, 7).value = ReportInstanceID
		TryNameCell(oStart, "PARAM_INSTANCE_ID", 6, 7, False)
		
		oStart.Cells(7, 6).value = "EXE Path"
		oStart.Cells(7, 7).value = WrapPath(My.Application.Info.DirectoryPath) & GetEvdaviaEXEPAth()
		TryNameCell(oStart, "PARAM_EXE_PATH", 7, 7, False)
		
		oStart.Cells(8, 6).value = "System Code"
		oStart.Cells(8, 7).value = SystemCode
		TryNameCell(oStart, "REP_SYSTEM_CODE", 8, 7, False)

		oStart.Cells(9, 6).value = "System Module"
		oStart.Cells(9, 7).value = SystemModule
		TryNameCell(oStart, "REP_SYSTEM_MODULE", 9, 7, False)

		oStart.Cells(10, 6).value = "Report Code"
		oStart.Cells(10, 7).value = ReportCode
		TryNameCell(oStart, "REP_REPORT_CODE", 10, 7, False)

		oStart.Cells(11, 6).value = "Row Mask Filter"
		oStart.Cells(11, 7).value = GSesh.Item("ROW_MASK_FILTER")
		TryNameCell(oStart, "ROW_MASK_FILTER", 11, 7, False)
		
		' Parameter i goes to row i + 3 in columns 2 to 4. A zero-based array starts just under
		' the "Run On" row, and the info block in columns 6 and 7 stays clear.
		If IsArray(UserParams) Then
			For i = LBound(UserParams, 2) To UBound(UserParams, 2)
				oStart.Cells(i + 3, 2).value = "Parameter " & i
				oStart.Cells(i + 3, 3).value = UserParams(3, i)
				oStart.Cells(i + 3, 4).value = UserParams(2, i)
			Next 
		End If
		oStart = Nothing
		Exit Sub
L0: 
		GLOB.AXLentAdmin.Errors("WRITE_PARAM_SHEET").RaiseMe(New Object() {Err.Description})
		
	End Sub
	
	
	Private Sub YieldUserControl(ByVal Yield As Boolean)

        ' Errors from the form or from Excel are ignored, so yielding control never fails the
        ' render.
        On Error Resume Next

        ' The interaction form is enabled only while control is yielded to the user.
        If Interactive Then frmInteract.Enabled = Yield
        ' Excel is touched only when the factory is initialised, rendering is not XML and
        ' programmatic interaction is allowed. Screen updating is switched on for both values:
        ' every caller ends with a call that takes control back, and nothing else switches it on
        ' again for the workbook left open after the render.
        If goIxsaNixFactory.Initialised And Not UseXMLRendering And mblnCanProgrammaticallyInteractWithExcel Then
            goIxsaNixFactory.Application.ScreenUpdating = True
        End If
		 
	End Sub
	
End Class
