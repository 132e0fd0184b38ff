Module modRender
    Public Sub SetCurrentPeriod(ByRef TheBook As Object, currentPeriod As Integer)
		Try
			' Assigning to a name that does not exist throws, and the catch then adds it. Any
			' other failure also leads to Add. Example: period 7 gives "=7".
			TheBook.Names("XLGENIE_GLOBAL_CURRENT_PERIOD").RefersToR1C1 = "=" & currentPeriod
		Catch ex As Exception
			TheBook.Names.Add(Name:="XLGENIE_GLOBAL_CURRENT_PERIOD", RefersToR1C1:="=" & currentPeriod)
		End Try
	End Sub

	Public Sub SetPivotTableAllWord(ByRef TheBook As Object, allWord As String)
		Try
			' The word is stored as given, with no "=" prefix added.
			TheBook.Names("XLGENIE_GLOBAL_PIVOT_ALLWORD").RefersToR1C1 = allWord
		Catch ex As Exception
			TheBook.Names.Add(Name:="XLGENIE_GLOBAL_PIVOT_ALLWORD", RefersToR1C1:=allWord)
		End Try
	End Sub

	''' <summary>
	''' Returns 0 for empty or unrecognized text. Numeric text is used as an Excel color value, and
	''' "#RRGGBB" is converted through RGB. Example: "#FF8000" gives 255 + 128*256 = 33023. A
	''' non-hex digit makes Short.Parse throw.
	''' </summary>
	Public Function GetColorForExcelFromString(color As String) As Object
		Dim objColor As Object = 0
		If Not String.IsNullOrEmpty(color) Then
			If IsNumeric(color) Then
				objColor = CDbl(color)
			ElseIf Left(Trim(color), 1) = "#" And Len(Trim(color)) = 7 Then
				Dim clr As String = Right(Trim(color), 6)
				Dim redHex As String = CStr(clr(0)) & CStr(clr(1))
				Dim greenHex As String = CStr(clr(2)) & CStr(clr(3))
				Dim blueHex As String = CStr(clr(4)) & CStr(clr(5))
				objColor = RGB(Short.Parse(redHex, System.Globalization.NumberStyles.AllowHexSpecifier), Short.Parse(greenHex, System.Globalization.NumberStyles.AllowHexSpecifier), Short.Parse(blueHex, System.Globalization.NumberStyles.AllowHexSpecifier))
			End If
		End If
		Return objColor
	End Function

	''' <summary>
	''' Sets display options using the StyleInfo
	''' </summary>
	''' <param name="theBook"></param>
	''' <param name="rngToStyle"></param>
	''' <param name="displayStyle"></param>
	''' <remarks></remarks>
	Public Sub RenderDisplayStyle(ByVal theBook As Object, ByVal rngToStyle As Object, ByVal displayStyle As StyleInfo)
		' Every later step writes to the application Selection, so this Select must come first.
		' The range's sheet has to be active for Select to succeed.
		rngToStyle.Select()
		If displayStyle.Format <> "" Then
			theBook.Parent.Selection.NumberFormat = displayStyle.Format
		End If
		If displayStyle.Width <> "" Then
			theBook.Parent.Selection.ColumnWidth = displayStyle.Width
		End If

		If Not String.IsNullOrEmpty(displayStyle.Color) Then
			Dim backColor As Object = Nothing
			' A numeric font color is applied only on version 12 and up, while a "#RRGGBB" color
			' is applied on any version.
			If IsNumeric(displayStyle.Color) Then
				' The version text has "." replaced by the locale decimal point so that CLng reads
				' it in the current culture. Example: "16.0" becomes "16,0" on a comma locale,
				' which gives 16.
				If CLng(theBook.Application.Version.ToString.Replace(".", LanguageSpecifics.GetDecimalPoint())) >= 12 Then 'only for excel 2007 & up
					theBook.Parent.Selection.Font.Color = CDbl(displayStyle.Color)
				End If
			ElseIf Left(Trim(displayStyle.Color), 1) = "#" And Len(Trim(displayStyle.Color)) = 7 Then
				Dim clr As String = Right(Trim(displayStyle.Color), 6)
				Dim redHex As String = CStr(clr(0)) & CStr(clr(1))
				Dim greenHex As String = CStr(clr(2)) & CStr(clr(3))
				Dim blueHex As String = CStr(clr(4)) & CStr(clr(5))
				backColor = RGB(Short.Parse(redHex, System.Globalization.NumberStyles.AllowHexSpecifier), Short.Parse(greenHex, System.Globalization.NumberStyles.AllowHexSpecifier), Short.Parse(blueHex, System.Globalization.NumberStyles.AllowHexSpecifier))
				theBook.Parent.Selection.Font.Color = RGB(Short.Parse(redHex, System.Globalization.NumberStyles.AllowHexSpecifier), Short.Parse(greenHex, System.Globalization.NumberStyles.AllowHexSpecifier), Short.Parse(blueHex, System.Globalization.NumberStyles.AllowHexSpecifier))
				If CLng(theBook.Application.Version.Replace(".", LanguageSpecifics.GetDecimalPoint())) >= 12 Then 'apply font.tintandshade method (only for excel 2007 & up)
					theBook.Parent.Selection.Font.TintAndShade = 0
				End If
			End If

		End If
		If displayStyle.BackColor <> "" Then
			If Not IsNumeric(displayStyle.BackColor) Then
				If Left(Trim(displayStyle.BackColor), 1) = "#" And Len(Trim(displayStyle.BackColor)) = 7 Then
					Dim clr As String = Right(Trim(displayStyle.BackColor), 6)
					Dim redHex As String = CStr(clr(0)) & CStr(clr(1))
					Dim greenHex As String = CStr(clr(2)) & CStr(clr(3))
					Dim blueHex As String = CStr(clr(4)) & CStr(clr(5))
					' White is skipped, so the cells keep whatever fill they already have.
					If displayStyle.BackColor <> "#FFFFFF" Then 'do not apply white as background color
						theBook.Parent.Selection.Interior.Color = RGB(Short.Parse(redHex, System.Globalization.NumberStyles.AllowHexSpecifier), Short.Parse(greenHex, System.Globalization.NumberStyles.AllowHexSpecifier), Short.Parse(blueHex, System.Globalization.NumberStyles.AllowHexSpecifier))
						If CLng(theBook.Application.Version.Replace(".", LanguageSpecifics.GetDecimalPoint())) >= 12 Then 'apply interior.tintandshade method (only for excel 2007 & up)
							theBook.Parent.Selection.Interior.TintAndShade = 0
						End If
					End If
				End If
			Else
				' A numeric BackColor is not a color. It is applied as the TintAndShade of the
				' Light2 theme color, and only on version 12 and up.
				theBook.Parent.Selection.Interior.Pattern = xlSolid
				theBook.Parent.Selection.Interior.PatternColorIndex = xlAutomatic
				If CLng(theBook.Application.Version.ToString.Replace(".", LanguageSpecifics.GetDecimalPoint())) >= 12 Then 'apply interior themecolor and pattern tintandshade methods (only for excel 2007 & up)
					theBook.Parent.Selection.Interior.ThemeColor = xlThemeColorLight2
					theBook.Parent.Selection.Interior.PatternTintAndShade = 0
					theBook.Parent.Selection.Interior.TintAndShade = CDbl(displayStyle.BackColor)
				End If
			End If
		End If
		If (displayStyle.Font <> "") Then
			' The format is "Name:Arial;Size:10;FontStyle:Bold". Entries without ":" and unknown
			' keys are ignored. Only the text between the first and second colon is used as the
			' value, and that value is not trimmed.
			Dim enumFontInfo() As String = Split(displayStyle.Font, ";")
			For Each fontInfo As String In enumFontInfo
				If InStr(fontInfo, ":") > 0 Then
					Dim fontSetting As String = Trim(Split(fontInfo, ":")(0))
					Dim fontValue As String = Split(fontInfo, ":")(1)
					Select Case fontSetting.ToUpper
						Case "NAME"
							' A font name Excel rejects falls back to Arial.
							Try
								CallByName(theBook.Parent.Selection.Font, "Name", CallType.Let, fontValue)
							Catch ex As Exception
								CallByName(theBook.Parent.Selection.Font, "Name", CallType.Let, "Arial")
							End Try

						Case "SIZE"
							' An invalid size or style text is not caught and will throw.
							CallByName(theBook.Parent.Selection.Font, "Size", CallType.Let, fontValue)
						Case "FONTSTYLE"
							CallByName(theBook.Parent.Selection.Font, "FontStyle", CallType.Let, fontValue)

					End Select
				End If
			Next
		End If

		If (displayStyle.Border <> "") Then
			Dim enumBorderInfo() As String = Split(displayStyle.Border, ";")
			For Each borderInfo As String In enumBorderInfo
				If InStr(borderInfo, ":") > 0 Then
					Dim borderSetting As String = Trim(Split(borderInfo, ":")(0))
					Dim borderValue As String = Split(borderInfo, ":")(1)

					Select Case borderSetting.ToUpper
						Case "TOPWEIGHT"
							' A weight of "NONE" leaves the weight unchanged. Removing a border is
							' done through the LINESTYLE keys.
							If borderValue.ToUpper <> "NONE" Then
								CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeTop), "Weight", CallType.Let, GetXLBorderlineWeight(borderValue))
							End If
						Case "BOTTOMWEIGHT"
							If borderValue.ToUpper <> "NONE" Then
								CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeBottom), "Weight", CallType.Let, GetXLBorderlineWeight(borderValue))
							End If
						Case "LEFTWEIGHT"
							If borderValue.ToUpper <> "NONE" Then
								CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeLeft), "Weight", CallType.Let, GetXLBorderlineWeight(borderValue))
							End If
						Case "RIGHTWEIGHT"
							If borderValue.ToUpper <> "NONE" Then
								CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeRight), "Weight", CallType.Let, GetXLBorderlineWeight(borderValue))
							End If
						Case "TOPLINESTYLE"
							CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeTop), "LineStyle", CallType.Let, GetXLBorderlineStyle(borderValue))
						Case "BOTTOMLINESTYLE"
							CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeBottom), "LineStyle", CallType.Let, GetXLBorderlineStyle(borderValue))
						Case "LEFTLINESTYLE"
							CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeLeft), "LineStyle", CallType.Let, GetXLBorderlineStyle(borderValue))
						Case "RIGHTLINESTYLE"
							CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeRight), "LineStyle", CallType.Let, GetXLBorderlineStyle(borderValue))
						Case "TOPLINECOLOR"
							' An empty or unrecognized color gives 0, which is black.
							CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeTop), "Color", CallType.Let, GetColorForExcelFromString(borderValue))
						Case "BOTTOMLINECOLOR"
							CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeBottom), "Color", CallType.Let, GetColorForExcelFromString(borderValue))
						Case "LEFTLINECOLOR"
							CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeLeft), "Color", CallType.Let, GetColorForExcelFromString(borderValue))
						Case "RIGHTLINECOLOR"
							CallByName(theBook.Parent.Selection.Borders(EnumBorderIndex.xlEdgeRight), "Color", CallType.Let, GetColorForExcelFromString(borderValue))
					End Select
				End If
			Next
		End If

		If displayStyle.HAlign <> "" Then
			Select Case displayStyle.HAlign.ToUpper
				Case "LEFT"
					theBook.Parent.Selection.HorizontalAlignment = EnumHorizontalAlignment.xlLeft
				Case "RIGHT"
					theBook.Parent.Selection.HorizontalAlignment = EnumHorizontalAlignment.xlRight
				Case "CENTER"
					theBook.Parent.Selection.HorizontalAlignment = EnumHorizontalAlignment.xlCenter
				' "CENTRE" is accepted as a spelling of center. Any other value leaves the
				' alignment unchanged.
				Case "CENTRE"
					theBook.Parent.Selection.HorizontalAlignment = EnumHorizontalAlignment.xlCenter
			End Select
		End If

		If displayStyle.VAlign <> "" Then
			Select Case displayStyle.VAlign.ToUpper
				Case "TOP"
					theBook.Parent.Selection.VerticalAlignment = EnumVerticalAlignment.xlTop
				Case "BOTTOM"
					theBook.Parent.Selection.VerticalAlignment = EnumVerticalAlignment.xlBottom
				Case "CENTER"
					theBook.Parent.Selection.VerticalAlignment = EnumVerticalAlignment.xlCenter
				Case "CENTRE"
					theBook.Parent.Selection.VerticalAlignment = EnumVerticalAlignment.xlCenter
			End Select
		End If

	End Sub

	Private Function GetXLBorderlineWeight(weightValue As String) As Long
		' Any unrecognized weight falls back to thin.
		Dim retVal As Long = xlThin
		Select Case weightValue.ToUpper
			Case "THIN"
				retVal = xlThin
			Case "THICK"
				retVal = xlThick
			Case "MEDIUM"
				retVal = xlMedium
		End Select

		Return retVal
	End Function
	Private Function GetXLBorderlineStyle(linestyleValue As String) As Long
		' Any unrecognized line style falls back to continuous.
		Dim retVal As Long = EnumBorderLineStyle.xlContinuous
		Select Case linestyleValue.ToUpper
			Case "CONTINUOUS"
				retVal = EnumBorderLineStyle.xlContinuous
			Case "DASH"
				retVal = EnumBorderLineStyle.xlDash
			Case "DASHDOT"
				retVal = EnumBorderLineStyle.xlDashDot
			Case "DASHDOTDOT"
				retVal = EnumBorderLineStyle.xlDashDotDot
			Case "DOT"
				retVal = EnumBorderLineStyle.xlDot
			Case "DOUBLE"
				retVal = EnumBorderLineStyle.xlDouble
			Case "NONE"
				retVal = EnumBorderLineStyle.xlLineStyleNone
			Case "SLANTDASHDOT"
				retVal = EnumBorderLineStyle.xlSlantDashDot
		End Select

		Return retVal
	End Function


	''' <summary>
	''' Checks name of AutoGENie sheet to see if valid. A valid
	''' sheet has the GENie special definitions. First used to check
	''' data sheets in style sheet setup dialog.
	''' </summary>
	''' <param name="worksheet">Actually a worksheet, dynamically typed to avoid interop dependencies</param>
	''' <returns>True/False if sheet is a GENie sheet.</returns>
	''' <remarks>GENie sheets have special named ranges. If these named
	''' ranges don't exist, the sheet is not a GENie sheet.</remarks>
	Public Function IsValidGenieWorksheet(worksheet As Object)
		'  Detect if we are working with a valid AutoGenie Source Sheet
		'  Check whether Source Column Id named range exists on this sheet
		Try
			' Both names must resolve to ranges. A missing name or one that is not a range throws,
			' and the method returns False.
			Dim namedRange = worksheet.Names("XLGENIE_SOURCE_ID_COL").RefersToRange
			namedRange = worksheet.Names("XLGENIE_DATASTART_ROW").RefersToRange
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function


	''' <summary>
	''' Sets global named ranges and cell values that can be used by formulas in the workbook.
	''' Values are set on sourceSheet
	''' </summary>
	''' <param name="workbook"></param>
	''' <param name="columnSet"></param>
	''' <remarks>Report variables for reporting tree are supported by this routine - they get turned into names, such as @@GLOBAL_CURRENTMONTH gets turned into
	''' a named range in the workbook, called XLGENIE_GLOBAL_CURRENTMONTH.</remarks>
	Public Sub SetUpGlobalNamedRangeReportVariables(ByVal workbook As Object, ByVal columnSet As ColumnSet, sourceSheet As Object)
		If columnSet.GlobalReportVariables IsNot Nothing Then
			For Each rv As ReportVariable In columnSet.GlobalReportVariables
				' Must be a $$SOURCE value
				If rv.Name Like "@@GLOBAL_*" AndAlso (rv.Calculation Like "DISTINCTLIST(*,""*"")" Or rv.Calculation Like "DISTINCTLIST(*, ""*"")" Or rv.Calculation Like "DISTINCTLIST(*,'*')" Or rv.Calculation Like "DISTINCTLIST(*, '*')") Then
					Dim rvWork As String = rv.Calculation
					Dim rangeName As String = ""
					Dim delimiter As String = ""
					Dim variableName As String = rv.Name
					variableName = Replace(variableName, "@@GLOBAL_", "")
					' Example: "@@GLOBAL_REGIONS" becomes "XLGENIE_GLOBAL_REGIONS" before being
					' passed through SafeIDMaker.
					variableName = "XLGENIE_GLOBAL_" & variableName
					variableName = SafeIDMaker.GetSafeID(variableName)
					rvWork = Replace(rvWork, "DISTINCTLIST(", "")
					rvWork = Trim(rvWork)
					' The Like patterns guarantee the text ends with ")", so dropping the last
					' character leaves "range,delimiter". Example: "DISTINCTLIST($$SOURCE.Region,
					' '; ')" becomes "$$SOURCE.Region, '; '".
					rvWork = Mid(rvWork, 1, Len(rvWork) - 1) 'Remove the ending closed bracket from arguments

					' The split is at the first comma, so the range name cannot contain a comma
					' but the delimiter can.
					Dim posComma As Integer = InStr(rvWork, ",")
					rangeName = Mid(rvWork, 1, posComma - 1)
					rangeName = Trim(rangeName)
					delimiter = Mid(rvWork, posComma + 1)
					delimiter = Trim(delimiter)
					' Single-quoted and double-quoted delimiters are unwrapped here. Example: "'; '" becomes ";
					' ".
					If (delimiter.StartsWith("'") And delimiter.EndsWith("'")) Or (delimiter.StartsWith("""") And delimiter.EndsWith("""")) Then
						delimiter = Mid(delimiter, 2)
						delimiter = Mid(delimiter, 1, Len(delimiter) - 1)
					End If

					If rangeName Like "$$SOURCE.*" Then
						rangeName = Replace(rangeName, "$$SOURCE.", "")
						' If the range is missing on the source sheet, nothing is written and any
						' existing global name keeps its old value.
						If DoesWorksheetNameRangeExist(sourceSheet, rangeName) Then
							Dim distinctList As List(Of String) = modExcelUtilities.GetDistinctRangeColumn1Values(workbook, sourceSheet.Name, rangeName, 1)
							' Who says we have to be operating in a single worksheet context for global variables
							' Why not just create the distinct list of values - that too is global!
							Dim combinedStr As String = ""
							For Each s As String In distinctList
								' The delimiter goes only between items, never before the first or
								' after the last.
								If combinedStr <> "" Then combinedStr &= delimiter
								combinedStr &= s
							Next
							' Now we must create the global variable
							If Not DoesWorkbookNameRangeExist(workbook, variableName) Then
								' The name is created first with empty text so that the next
								' assignment can always go through workbook.Names(variableName).
								workbook.Names.Add(Name:=variableName, RefersToR1C1:="=""""")
							End If
							' An empty distinct list is stored as a single space, so the name
							' never refers to an empty string.
							If String.IsNullOrEmpty(combinedStr) Then combinedStr = " "
							workbook.Names(variableName).RefersToR1C1 = "=""" & Replace(combinedStr, """", """""") & """"
						End If
					End If
				End If
			Next
		End If
	End Sub


	''' <summary>
	''' Checks if a name exists in a workbook/worksheet (indicated by nameToCheck).
	''' When dealing with the workbook, just send in the workbook object;
	''' If sheet is passed in, be sure to include sheet name with the nameToCheck
	''' (in this format: SheetName!NameRange).
	''' </summary>
	''' <param name="workbook"></param>
	''' <param name="nameToCheck"></param>
	''' <returns>True if exists; false if doesn't</returns>
	''' <remarks>Doesn't throw error if name doesn't exist.</remarks>
	Private Function DoesWorkbookNameRangeExist(ByVal workbook As Object, ByVal nameToCheck As String)
		Dim BlnExists As Boolean = False
		If String.IsNullOrEmpty(nameToCheck) Then Return False

		For Each nme In workbook.Names
			' The comparison ignores case.
			If nme.Name.ToString.ToUpper = nameToCheck.ToUpper Then
				BlnExists = True
				Exit For
			End If
		Next
		Return BlnExists
	End Function


	''' <summary>
	''' Checks if a name exists in a worksheet.
	''' </summary>
	''' <param name="sheet"></param>
	''' <param name="nameToCheck"></param>
	''' <returns>True if exists; false if doesn't</returns>
	''' <remarks>Doesn't throw error if name doesn't exist.</remarks>
	Private Function DoesWorksheetNameRangeExist(ByVal sheet As Object, ByVal nameToCheck As String)
		Dim BlnExists As Boolean = False
		If String.IsNullOrEmpty(nameToCheck) Then Return False

		For Each nme In sheet.Names
			' Sheet-level names may be listed as "Sheet!Name", so both the bare and the prefixed
			' forms match, ignoring case.
			If nme.Name.ToString.ToUpper = nameToCheck.ToUpper Or nme.Name.ToString.ToUpper.EndsWith("!" & nameToCheck.ToUpper) Then
				BlnExists = True
				Exit For
			End If
		Next
		Return BlnExists
	End Function

End Module
