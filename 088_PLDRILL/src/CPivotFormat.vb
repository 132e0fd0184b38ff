''' <summary>
''' Holds pivot-table formatting choices and hands them to FormatPivot in a single call. The
''' constructor fills every public field from per-user settings saved through GetSetting, with a
''' built-in default for each key not yet stored. Callers may then overwrite any field before
''' calling ApplyFormats, which passes the current values to FormatPivot together with the pivot
''' table, workbook and sheet. Colours and the zoom level are plain integers, and the number format
''' is a format string.
''' </summary>
<System.Runtime.InteropServices.ProgId("CPivotFormat_NET.CPivotFormat")> Public Class CPivotFormat
	Public RowColor As Integer
	Public ColColor As Integer
	Public PageColor As Integer
	Public RowBold As Boolean
	Public ColBold As Boolean
	Public PageBold As Boolean
	Public Summing As Boolean
	Public FreezePanes As Boolean
	Public Heading As Boolean
	Public NoGridLines As Boolean
	Public Subtotals As Boolean
	Public TotalsColumn As Boolean
	Public TotalsRow As Boolean
	Public ReusePivotCache As Boolean
	Public ZoomDegree As Integer
	Public Zoom As Boolean
	Public NumberFormat As String
	Public ApplyNumberFormat As Boolean
	Public HideBlanks As Boolean
	Public AutoSort As Boolean
	''' <summary>
	''' Reads each option from the "Format" section of the saved settings, falling back to the
	''' literal Default when the key is absent.
	''' </summary>
	Private Sub LoadDefaults()
		RowColor = GetSetting(AppName:="PLDRILL", Section:="Format", Key:="RowFieldColor", Default:=16764108)
		ColColor = GetSetting(AppName:="PLDRILL", Section:="Format", Key:="ColFieldColor", Default:=13434879)
		PageColor = GetSetting(AppName:="PLDRILL", Section:="Format", Key:="PageFieldColor", Default:=10079487)
		' The stored value is compared with False. A match gives CheckState.Unchecked (0) and
		' anything else gives Checked (1), which then converts to False or True for the Boolean
		' field.
		RowBold = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="RowFieldBold", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		ColBold = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="ColFieldBold", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		PageBold = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="PageFieldBold", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		Summing = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="SumValues", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		FreezePanes = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="FreezePanes", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		Heading = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="Heading", Default:=False) = False, CheckState.Unchecked, CheckState.Checked)
		NoGridLines = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="NoGridLines", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		Subtotals = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="SubTotals", Default:=False) = False, CheckState.Unchecked, CheckState.Checked)
		TotalsColumn = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="TotalCols", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		TotalsRow = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="TotalRows", Default:=False) = False, CheckState.Unchecked, CheckState.Checked)
		ReusePivotCache = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="ReusePivotCache", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		' Read as a number with a default of 75. Whether it is used depends on the Zoom flag.
		ZoomDegree = GetSetting(AppName:="PLDRILL", Section:="Format", Key:="WindowZoom", Default:=75)
		Zoom = IIf(GetSetting(AppName:="PLDRILL", Section:="Format", Key:="ZoomOn", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		' Here and in HideBlanks and AutoSort, the settings key uses the assembly name as its
		' application name instead of "PLDRILL". These three options are therefore stored apart
		' from the rest unless the two names match.
		ApplyNumberFormat = IIf(GetSetting(AppName:=My.Application.Info.AssemblyName, Section:="Format", Key:="ApplyNumberFormat", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		NumberFormat = GetSetting(AppName:="PLDRILL", Section:="Format", Key:="NumberFormat", Default:="#,##0.00")
		HideBlanks = IIf(GetSetting(AppName:=My.Application.Info.AssemblyName, Section:="Format", Key:="HideBlanks", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)
		AutoSort = IIf(GetSetting(AppName:=My.Application.Info.AssemblyName, Section:="Format", Key:="AutoSort", Default:=True) = False, CheckState.Unchecked, CheckState.Checked)

	End Sub
	Private Sub Class_Initialize_Renamed()
		' If reading a setting fails, the rest of LoadDefaults is skipped. Fields it has not
		' reached yet keep their type defaults (0, False or Nothing), and construction still
		' succeeds.
		On Error Resume Next
		LoadDefaults()
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	Public Sub ApplyFormats(ByRef oPT As Microsoft.Office.Interop.Excel.PivotTable, ByRef oBook As Microsoft.Office.Interop.Excel.Workbook, ByRef oSheet As Microsoft.Office.Interop.Excel.Worksheet)
		' When ApplyNumberFormat is False, an empty string is passed in place of NumberFormat. The
		' saved format string itself stays unchanged.
		FormatPivot(oPT, oBook, oSheet, TotalsColumn, TotalsRow, PageColor, PageBold, RowColor, RowBold, ColColor, ColBold, FreezePanes, NoGridLines, Zoom, ZoomDegree, Summing, IIf(ApplyNumberFormat, NumberFormat, ""), HideBlanks, AutoSort, Subtotals)
	End Sub
End Class
