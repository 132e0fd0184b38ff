' Holds two report operations that work on the report's own data. ScrubTemplate opens the report's
' Excel output template and lets the user pick pivot tables to clean. It then either saves and
' closes the workbook or leaves it open in Excel for review. GetLookupSQL builds a sorted lookup
' query of one field's values, reusing the report's FROM clause and, unless told otherwise, its
' current filters.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB.FieldAttributeEnum
Imports ADODB.DataTypeEnum
Imports ADODB.ParameterDirectionEnum
Imports BICore.modExcelFunctions
Imports BICore.modMain


Partial Friend Class CXLentReport
	Implements PLLIB.IBrowsable
	Implements PLLIB.IEditable
	Implements PLLIB.IDeletable
	Implements PLLIB.IDescribable
	Implements PLLIB.IDisplay
	Implements PLLIB.ICopy
	Implements PLLIB.IParseable
	Implements PLLIB.ICustomMethods
	Implements PLLIB.ISignalUI
	Implements PLLIB.IMoveable
	Implements PLLIB.IPermissionCheck
	Implements _IExposeMandatoryFields

	Public Function ScrubTemplate() As Object
           ' This check runs before the error handler is set up, so any error it raises goes
           ' straight to the caller instead of through EH.
           AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.XLRMEditDetail, PLLIB.eSecuredActions.XLRMDelete}, -1)
           On Error GoTo EH
		
		Dim oRpt As Object
		Dim i As Integer
		Dim strTemplate As String
		Dim bExcelStarted As Boolean
		
		' MapNull turns a null output_template into "", so a null or blank template leads to the
		' NO_TEMPLATE message.
		If Trim(MapNull(RawData.Fields("output_template").Value, "")) > "" Then
               If GLOB.AXLentAdmin.AskYesNoQuestion("SCRUB_TEMPLATE", Nothing, "") = vbYes Then
                   strTemplate = Me.TemplateFile
                   If IsUsingBluePrintTemplate() Then
                       ' For blueprint-based reports, the blueprint template is used when the
                       ' report's own template file is missing.
                       If Not DoesFileExist(strTemplate, False) Then strTemplate = Me.BluePrintTemplateFile
                   End If

                   ' The Excel version is read before the current instance is released, and then
                   ' used to check the template before a new instance opens it.
                   Dim excelVersion As Integer = goIxsaNixFactory.ExcelVersion()
                   goIxsaNixFactory.ReleaseExcel()

                   IsExcelTemplateSupportedByVersion(strTemplate, excelVersion, True)
                   oRpt = goIxsaNixFactory(True, True, True, True).Workbooks.Open(strTemplate, 0S)
                   ' While this flag is set, EH closes the workbook without saving. It is cleared
                   ' wherever the workbook is closed, so EH never closes it a second time.
                   bExcelStarted = True
			
			    If oRpt IsNot Nothing Then
				    Dim vPivotTables As Object = GetPivotTableList(oRpt)
				
				    If IsArray(vPivotTables) Then
					    ' With bReturnItemData True, each selected value indexes the second
					    ' dimension of vPivotTables, and positions 3 and 2 of the first dimension
					    ' are passed on for cleaning.
					    Dim oPivotTableList As PLLIB.IBrowsable = ArrayToIBrowsable(vPivotTables, New Object() {"id", "Name", "Worksheet"})
					    Dim bReturnItemData As Boolean = True
                           Dim oCol As Object = UserSelectMultiple(oPivotTableList, bReturnItemData, enumSelectMode.eSelect_Multiple, GLL("PROMPT_SELECT_OBJECT", GLL("OBJ_PLURAL_PIVOT_TABLE", Nothing)), New Object() {"Worksheet"}, Nothing, Nothing, 0, "", New Object() {5000, 2500}, "[Null]", GLL("PROMPT_SCRUB_TEMPLATE_DETAIL", Nothing), LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

					
					    If Not IsNothing(oCol) Then
						    If IsArray(oCol) Then
							    Dim boolClearFilteredPivotTables As Boolean = False
                                   For i = LBound(oCol) To UBound(oCol)
                                       CleanPivotItemsInTables(oRpt, vPivotTables(3, oCol(i)), vPivotTables(2, oCol(i)), boolClearFilteredPivotTables, moUI)
                                   Next
							    ' Saving also closes the workbook. Otherwise it stays open and is
							    ' brought to the front, and On Error Resume Next ignores any
							    ' failure to activate its window.
							    If GLOB.AXLentAdmin.AskYesNoQuestion("AUTOSAVE_SCRUBBED_TEMPLATE", Nothing, "") = vbYes Then
								    oRpt.Save()
								    oRpt.Close()
								    bExcelStarted = False
							    Else
                                       On Error Resume Next
                                       oRpt.Activate()
                                       AppActivate("Microsoft Excel - " & (oRpt.Name))
                                       ActivateWindow("Microsoft Excel - " & oRpt.Name)
                                   End If
						    Else
							    ' A non-array result equal to False closes the workbook unsaved
							    ' and makes the function return False.
							    If oCol = False Then
								    ScrubTemplate = False
								    oRpt.Close(False)
								    bExcelStarted = False
								    Exit Function
							    End If
						    End If
					    End If
					
				    Else 
					
					    ScrubTemplate = False
					    oRpt.Close(False)
					    bExcelStarted = False

                           ' Both branches read the message, show it and write it back. They
                           ' differ only in whether gstrSystemName is used as the box title.
                           If Not IsSimplyAccounting() Then
                               strTemplate = GLOB.AXLentAdmin.Messages("NO_PIVOT_TABLES").Value
					        MsgBox(strTemplate, MsgBoxStyle.Information, gstrSystemName)
					        GLOB.AXLentAdmin.Messages("NO_PIVOT_TABLES").Value = strTemplate
                           Else
                               strTemplate = GLOB.AXLentAdmin.Messages("NO_PIVOT_TABLES").Value
                               MsgBox(strTemplate, MsgBoxStyle.Information)
                               GLOB.AXLentAdmin.Messages("NO_PIVOT_TABLES").Value = strTemplate
                           End If
				    End If
			    End If
               End If
			
           Else
               If Not IsSimplyAccounting() Then
                   strTemplate = GLOB.AXLentAdmin.Messages("NO_TEMPLATE").Value
                   MsgBox(strTemplate, MsgBoxStyle.Information, gstrSystemName)
                   GLOB.AXLentAdmin.Messages("NO_TEMPLATE").Value = strTemplate
               Else
                   strTemplate = GLOB.AXLentAdmin.Messages("NO_TEMPLATE").Value
                   MsgBox(strTemplate, MsgBoxStyle.Information)
                   GLOB.AXLentAdmin.Messages("NO_TEMPLATE").Value = strTemplate
		    End If
			
           End If

		' Only the two early-exit paths set a return value, so every other path returns Nothing.
		oRpt = Nothing
		
           Exit Function
EH: 
           ' The error details are stored before oRpt.Close runs, so closing cannot overwrite
           ' them. PopError then raises the stored error again.
           PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
           If bExcelStarted Then oRpt.Close(False)
           PopError(CError.RaiseActions.eRaiseAndClear)
		
	End Function

	''' <summary>
	''' Produces "SELECT [DISTINCT] field AS LOOKUP_FLD FROM &lt;from&gt; &lt;filters&gt; ORDER BY
	''' field". For example, a FROM of "cust WHERE active=1" and filters of "region='W'" give "...
	''' WHERE active=1 AND region='W' ORDER BY field".
	''' </summary>
	Public Function GetLookupSQL(ByVal strFieldSource As String, Optional ByVal UseDistinctClause As Boolean = True, Optional ByVal IgnorePreviousFilters As Boolean = False) As String

           Dim strSQL As String
           Dim strFilters As String
           Dim strFromClause As String
           Dim oCon As PLLIB.IBrowsable = Me.MyConnection
           ' When previous filters are ignored, strFilters stays Nothing, Len(Trim(...)) is 0, and
           ' no filter clause is added.
           If IgnorePreviousFilters = False Then
               strFilters = GetSQL(-1, XCast.CastXCon(oCon).DateFormatMask, XCast.CastXCon(oCon).DateDelimiter, "FILT", False, Nothing, True, True)
           End If
           strFromClause = GetSQL(-1, XCast.CastXCon(oCon).DateFormatMask, XCast.CastXCon(oCon).DateDelimiter, "FROM", False, Nothing, True, True)
           If Len(Trim(strFilters)) > 0 Then
               ' Filters are joined with AND when the FROM text already has a WHERE, and start
               ' their own WHERE otherwise.
               If DoesContainWhereClause(strFromClause) Then
                   strFilters = "AND " + strFilters
               Else
                   strFilters = "WHERE " + strFilters
               End If
           End If

           strSQL = "SELECT " & IIf(UseDistinctClause, "DISTINCT ", "") & strFieldSource & " AS LOOKUP_FLD " & vbNewLine & _
                   "FROM " & strFromClause & vbNewLine & _
                   strFilters & vbNewLine & _
                   "ORDER BY " & strFieldSource & ""

           ' System variables are replaced first, then pass-through user selections, on the fully
           ' assembled query text.
           strSQL = SubstituteSysVars(strSQL, False, False, False, Nothing, Nothing, False)
           strSQL = SubstituteUserSelectPassThroughVars(strSQL, -1, Nothing)
           GetLookupSQL = strSQL
       End Function


End Class
