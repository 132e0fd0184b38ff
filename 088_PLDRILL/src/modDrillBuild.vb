' Supports the drill-down and report-linking features of an Excel add-in. It reads workbook
' defined names and talks to either a late-bound reporting engine or an ADODB repository database.
' The workbook's names decide the path: ENG_BI_* names mark books whose report list comes straight
' from a repository, while SV_SOLUTION_ID picks which engine ProgID GetEngineAppObject starts,
' storing the id in the shared gstrSolutionID. UserSelectReport gathers three parallel arrays
' (IDs, names, codes) from either source and hands them to a selection form. Drill definitions are
' "||"-delimited strings whose parts fill list view columns and carry an output-to-screen flag,
' and localized text comes from GRES, which TrySetResourceCollection loads from a per-culture data
' file.
Option Explicit

Imports ADODB
Imports Microsoft.Office.Interop

Module modDrillBuild
	
	''' <summary>
	''' Holds the localized strings, such as the select-report header used by UserSelectReport;
	''' TrySetResourceCollection replaces its ResourcesCollection.
	''' </summary>
	Public GRES As CResxPLDRILL

    '---Current Solution ID---
    Public Const APP_TITLE As String = "Report Tools Add-in"

    ''' <summary>
    ''' Solution ids are kept as strings because GetEngineAppObject compares them with the text of
    ''' the SV_SOLUTION_ID workbook name; the values 29 and 33 have no constant, so a book carrying
    ''' either one falls to the final Else default there.
    ''' </summary>
    Public Const EVDAVIA_SOLUTION_ID As String = "0"
    Public Const PARTNER_SOLUTION_ID As String = "1"
    Public Const EVOLUTION_SOLUTION_ID As String = "2"
    Public Const SAGE50_SOLUTION_ID As String = "3"
    Public Const PAYROLL_SOLUTION_ID As String = "4"
    Public Const RALTAZA_SOLUTION_ID As String = "5"
    Public Const SAPBO_SOLUTION_ID As String = "6"
    Public Const VIP_SOLUTION_ID As String = "7"
    Public Const SYSPRO_SOLUTION_ID As String = "8"
    Public Const SYBIZ_SOLUTION_ID As String = "9"
    Public Const PARTNER_2007_SOLUTION_ID As String = "10"
    Public Const CICS_SOLUTION_ID As String = "11"
    Public Const GOLDMINE_SOLUTION_ID As String = "12"
    Public Const PASTEL_XPRESS_2007_SOLUTION_ID As String = "13"
    Public Const VIP_CLASSIC_SOLUTION_ID As String = "14"
    Public Const VIP_ESSENTIALS_SOLUTION_ID As String = "15"
    Public Const SYBIZ_VISIPAY_SOLUTION_ID As String = "16"
    Public Const PASTEL_AUDITOR_2007_SOLUTION_ID As String = "17"
    Public Const PARTNER_2009_SOLUTION_ID As String = "18"
    Public Const PASTEL_XPRESS_2009_SOLUTION_ID As String = "19"
    Public Const BI_ENGINE_SOLUTION_ID As String = "20"
    Public Const MYOBPREM_SOLUTION_ID As String = "21"
    Public Const MYOBEXO_SOLUTION_ID As String = "22"
    Public Const BUILDSMART_SOLUTION_ID As String = "23"
    Public Const WAGEEASY_SOLUTION_ID As String = "24"
    Public Const HANDISOFT_SOLUTION_ID As String = "25"
    Public Const EVO_PAYROLL_SOLUTION_ID As String = "26"
    Public Const DCS_SOLUTION_ID As String = "27"
    Public Const SIMPLY_SOLUTION_ID As String = "28"
    Public Const SAGE_RALTAZA_BI_SOLUTION_ID As String = "30"
    Public Const SAGE_RALTAZA_BI_55_SOLUTION_ID As String = "31"
    Public Const SAGE_RALTAZA_BI_56_SOLUTION_ID As String = "32"
    Public Const PARTNER_V11_SOLUTION_ID As String = "34"
    Public Const PASTEL_XPRESS_V11_SOLUTION_ID As String = "35"
    Public Const SAGE_RALTAZA_BI_60_SOLUTION_ID As String = "36"
    Public Const SAGE_RALTAZA_BI_61_SOLUTION_ID As String = "37"
    Public Const PARTNER_V12_SOLUTION_ID As String = "38"
    Public Const PASTEL_XPRESS_V12_SOLUTION_ID As String = "39"
    '---
	Public gstrSolutionID As String

    ''' <summary>
    ''' Selects which report column GetReports and GetReportsDirectFromRepos put into their returned
    ''' array.
    ''' </summary>
    Private Enum eReportReturnProperty
        eID = 1
        eName = 2
        eCode = 3
    End Enum
    ''' <summary>
    ''' Report type codes held in the repository's consolidator column; only eNormalReport,
    ''' eSubQueryReport and eUnionReport (0, 2, 3) are listed for selection.
    ''' </summary>
    Private Enum enumIxmerixReportTypes
        eNormalReport = 0
        eConsolidationReport = -1
        eSubQueryReport = 2
        eUnionReport = 3
        eCubeReport = 4
        eCubeDef = 5
        eExcelLinkReport = 6
        eETLDataPump = 7
        eETLScript = 8
        eETLDBCloner = 9
        eETLPackage = 10
    End Enum



    ''' <summary>
    ''' DrillCode must have at least five "||" parts, because indexes LBound+1 to 4 are read without
    ''' a bounds check; for example "A||B||C||D||E" gives the item text "A", sub-items B, C, D, E
    ''' and then DrillName, and any parts after the fifth are not shown.
    ''' </summary>
    Public Sub DrillItemDisplay(ByRef itmX As ListViewItem, ByVal DrillCode As String, ByVal DrillName As String)
        Dim arrDrillCodes() As String
        Dim lngLoop As Integer

        arrDrillCodes = Split(DrillCode, "||")

        itmX.Text = arrDrillCodes(LBound(arrDrillCodes))
        With itmX
            ' The whole undivided definition is kept in Tag so it can be recovered from the
            ' selected item later.
            .Tag = DrillCode
            .ImageKey = "DRILL"
            .ToolTipText = "Drill Down [" & arrDrillCodes(LBound(arrDrillCodes)) & "]"
            For lngLoop = LBound(arrDrillCodes) + 1 To 4
                .SubItems.Add(arrDrillCodes(lngLoop))
            Next

            .SubItems.Add(DrillName)
        End With
    End Sub

    ''' <summary>
    ''' Probes ALC_DRILL_1, ALC_DRILL_2, and so on, returning the first number not yet defined; if
    ''' only ALC_DRILL_2 exists the result is ALC_DRILL_1, so the numbering fills gaps rather than
    ''' always appending.
    ''' </summary>
    Public Function GetFreeDrillName(ByRef TheBook As Excel.Workbook) As String
        Dim lngPos As Integer

        lngPos = 1
        Do While DoesNameExist("ALC_DRILL_" & lngPos, TheBook, False)
            lngPos = lngPos + 1
        Loop
        GetFreeDrillName = "ALC_DRILL_" & lngPos
    End Function

    ''' <summary>
    ''' Returns -1 when the user cancels; otherwise it returns the report code or the numeric ID,
    ''' depending on the form's UseReportCode, and sets ReportName to the chosen description.
    ''' </summary>
    Public Function UserSelectReport(ByRef ParentForm As Object, Optional ByRef ReportName As String = "")
        Dim frmX As New frmSelectCombo
        Dim objBook As Object = ParentForm.TheWorkBook
        Dim strRepos As String

        ' Books marked with the expected executable name list reports straight from the repository
        ' file named in ENG_BI_REPOS_FILE; all other books ask the engine object for its Reports
        ' collection.
        If IsBICorerenderedBook(objBook) Then

            If DoesNameExist("ENG_BI_REPOS_FILE", objBook, False) Then

                strRepos = NamedRangeToString(objBook.Names("ENG_BI_REPOS_FILE").Value)

            Else

                ' Without the repository path there is nothing to query, so the caller gets an
                ' error instead of an empty list.
                Err.Raise(vbObjectError, "UserSelectReport", "Named Range ENG_BI_REPOS_FILE does not exist")

            End If

            With frmX
                ' Each property is fetched by a separate call, so the repository is connected to
                ' and queried three times to build the ID, name and code arrays that Build takes
                ' as parallel columns.
                .Build(GetReportsDirectFromRepos(eReportReturnProperty.eID, strRepos), GetReportsDirectFromRepos(eReportReturnProperty.eName, strRepos), GetReportsDirectFromRepos(eReportReturnProperty.eCode, strRepos), GRES.FORM_HEADER_TEXT_SEL_REPORT, GRES.OBJECT_REPORT, "ID", "Code", False, Nothing)
            End With

        Else

            With frmX
                .Build(GetReports(eReportReturnProperty.eID, objBook), GetReports(eReportReturnProperty.eName, objBook), GetReports(eReportReturnProperty.eCode, objBook), "Select Report", "Report", "ID", "Code", False, Nothing)
            End With

        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object ParentForm. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If ParentForm Is Nothing Then
            frmX.ShowDialog()
        Else
            ' The form is centred on and owned by the calling form, so it stays on top of that
            ' form while modal.
            frmX.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            'UPGRADE_WARNING: Couldn't resolve default property of object ParentForm. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            frmX.ShowDialog(ParentForm)
        End If

        If frmX.Cancelled Then
            UserSelectReport = -1
        Else
            If frmX.UseReportCode Then
                'UPGRADE_WARNING: Couldn't resolve default property of object UserSelectReport. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                UserSelectReport = frmX.SelectedCode
                ReportName = frmX.SelectedDesc

            Else
                'UPGRADE_WARNING: Couldn't resolve default property of object UserSelectReport. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                UserSelectReport = frmX.SelectedID
                ReportName = frmX.SelectedDesc
            End If
        End If

        ' The result and ReportName are read from the form before Close, because the selected
        ' values come from the form's own properties.
        frmX.Close()

        frmX = Nothing

    End Function

    ''' <summary>
    ''' Connects to the repository path through CMetaDataAccess and runs one query over the listable
    ''' report types, returning a zero-based array holding only the requested column.
    ''' </summary>
    Private Function GetReportsDirectFromRepos(ByVal ReturnPropertyType As eReportReturnProperty, ByVal Repository As String)
        Dim varReportID
        Dim varReportName
        Dim varReportCode
        Dim rsReports As ADODB.Recordset
        Dim varReportReturn
        Dim lngItem As Integer
        Dim objDALReports As CMetaDataAccess

        If ReturnPropertyType = eReportReturnProperty.eID And IsNothing(varReportID) Or _
            ReturnPropertyType = eReportReturnProperty.eName And IsNothing(varReportName) Or _
            ReturnPropertyType = eReportReturnProperty.eCode And IsNothing(varReportCode) Then

            objDALReports = New CMetaDataAccess
            objDALReports.Connect(Repository, Environment.Is64BitProcess)

            ' The IN list is built from the enum values, so the SQL text becomes "... consolidator
            ' IN (0,2,3)".
            rsReports = objDALReports.GetDataRecordset("SELECT id, name, report_code FROM report WHERE consolidator IN (" & enumIxmerixReportTypes.eNormalReport & "," & enumIxmerixReportTypes.eSubQueryReport & "," & enumIxmerixReportTypes.eUnionReport & ")")

            ' The array is sized from RecordCount before reading; with no rows this is ReDim(-1),
            ' which gives an empty array, and the EOF/BOF test below skips the loop.
            ReDim varReportReturn(rsReports.RecordCount - 1)

            lngItem = 0

            If Not (rsReports.EOF And rsReports.BOF) Then

                Do While Not rsReports.EOF

                    If ReturnPropertyType = eReportReturnProperty.eID Then
                        ' Null IDs become 0 and null names or codes become empty strings, so the
                        ' form never receives DBNull.
                        varReportReturn(lngItem) = MapNull(rsReports.Fields("id").Value, 0)

                    ElseIf ReturnPropertyType = eReportReturnProperty.eName Then
                        varReportReturn(lngItem) = MapNull(rsReports.Fields("name").Value, "")

                    ElseIf ReturnPropertyType = eReportReturnProperty.eCode Then
                        varReportReturn(lngItem) = MapNull(rsReports.Fields("report_code").Value, "")

                    End If

                    lngItem = lngItem + 1

                    rsReports.MoveNext()

                Loop

            End If

            ' The recordset is closed only if still open, and the references are dropped before
            ' the array is handed back.
            If rsReports.State = ADODB.ObjectStateEnum.adStateOpen Then rsReports.Close()
            rsReports = Nothing
            objDALReports = Nothing


            If ReturnPropertyType = eReportReturnProperty.eID Then varReportID = varReportReturn
            If ReturnPropertyType = eReportReturnProperty.eName Then varReportName = varReportReturn
            If ReturnPropertyType = eReportReturnProperty.eCode Then varReportCode = varReportReturn

        Else
            If ReturnPropertyType = eReportReturnProperty.eID Then varReportReturn = varReportID
            If ReturnPropertyType = eReportReturnProperty.eName Then varReportReturn = varReportName
            If ReturnPropertyType = eReportReturnProperty.eCode Then varReportReturn = varReportCode
        End If

        Return varReportReturn

    End Function

    ''' <summary>
    ''' Works like GetReportsDirectFromRepos, but reads the late-bound Reports collection of the
    ''' engine object chosen for the workbook, taking ID, Name or ReportCode from each member in
    ''' collection order.
    ''' </summary>
    Private Function GetReports(ByVal ReturnPropertyType As eReportReturnProperty, ByVal TheBook As Object) As Object

        Dim varReportID
        Dim varReportName
        Dim varReportCode
        Dim varReportReturn
        Dim colSVReports As Collection
        Dim objReport, objEngApp
        Dim lngItem As Integer

        If ReturnPropertyType = eReportReturnProperty.eID And IsNothing(varReportID) Or _
            ReturnPropertyType = eReportReturnProperty.eName And IsNothing(varReportName) Or _
            ReturnPropertyType = eReportReturnProperty.eCode And IsNothing(varReportCode) Then

            objEngApp = GetEngineAppObject(TheBook)
            ' Only the collection is kept; the engine reference is released as soon as the
            ' collection has been taken.
            colSVReports = objEngApp.Reports
            objEngApp = Nothing

            ' With an empty collection this is ReDim(-1), an empty array, and the For Each does
            ' nothing.
            ReDim varReportReturn(colSVReports.Count - 1)
            lngItem = 0

            For Each objReport In colSVReports

                If ReturnPropertyType = eReportReturnProperty.eID Then
                    varReportReturn(lngItem) = objReport.ID

                ElseIf ReturnPropertyType = eReportReturnProperty.eName Then
                    varReportReturn(lngItem) = objReport.Name

                ElseIf ReturnPropertyType = eReportReturnProperty.eCode Then
                    varReportReturn(lngItem) = objReport.ReportCode

                End If

                lngItem = lngItem + 1
            Next

            colSVReports = Nothing

            If ReturnPropertyType = eReportReturnProperty.eID Then varReportID = varReportReturn
            If ReturnPropertyType = eReportReturnProperty.eName Then varReportName = varReportReturn
            If ReturnPropertyType = eReportReturnProperty.eCode Then varReportCode = varReportReturn

        Else
            If ReturnPropertyType = eReportReturnProperty.eID Then varReportReturn = varReportID
            If ReturnPropertyType = eReportReturnProperty.eName Then varReportReturn = varReportName
            If ReturnPropertyType = eReportReturnProperty.eCode Then varReportReturn = varReportCode
        End If


        GetReports = varReportReturn

    End Function

    ''' <summary>
    ''' Reads SV_SOLUTION_ID into the shared gstrSolutionID and maps it to a ProgID through the
    ''' ElseIf chain. When the name is missing, the global keeps whatever an earlier call stored, so
    ''' a book without the name can reuse the previous book's engine.
    ''' </summary>
    Private Function GetEngineAppObject(ByRef TheBook) As Object

        Dim objEngApp
        Dim blnSolutionIDFound As Boolean

        If DoesNameExist("SV_SOLUTION_ID", TheBook, False) Then
            ' Concatenating with "" turns a Nothing value into an empty string before
            ' NamedRangeToString reads it.
            gstrSolutionID = "" & TheBook.Names("SV_SOLUTION_ID").Value
            gstrSolutionID = NamedRangeToString(gstrSolutionID)
            blnSolutionIDFound = True
        End If

        If gstrSolutionID = EVOLUTION_SOLUTION_ID Then
            objEngApp = TryGetObject("BICEvolution.Application", True)

        ElseIf gstrSolutionID = PARTNER_SOLUTION_ID Then
            objEngApp = TryGetObject("Evdavia.Application", True)

        ElseIf gstrSolutionID = SAGE50_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaSG.Application", True)

        ElseIf gstrSolutionID = EVDAVIA_SOLUTION_ID Then
            objEngApp = TryGetObject("Evdavia.Application", True)

        ElseIf gstrSolutionID = PAYROLL_SOLUTION_ID Then
            objEngApp = TryGetObject("BICPayroll.Application", True)

        ElseIf gstrSolutionID = RALTAZA_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaACP.Application", True)

        ElseIf gstrSolutionID = SAPBO_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaSBO.Application", True)

        ElseIf gstrSolutionID = VIP_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaVIP.Application", True)

        ElseIf gstrSolutionID = SYSPRO_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaSYP.Application", True)

        ElseIf gstrSolutionID = SYBIZ_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaSBZ.Application", True)

        ElseIf gstrSolutionID = PARTNER_2007_SOLUTION_ID Then
            objEngApp = TryGetObject("BICPartner2007.Application", True)

        ElseIf gstrSolutionID = PARTNER_2009_SOLUTION_ID Then
            objEngApp = TryGetObject("BICPartner2009.Application", True)

        ElseIf gstrSolutionID = CICS_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaCICS.Application", True)

        ElseIf gstrSolutionID = GOLDMINE_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaGM.Application", True)

        ElseIf gstrSolutionID = PASTEL_XPRESS_2007_SOLUTION_ID Then
            objEngApp = TryGetObject("BICXpress2007.Application", True)

        ElseIf gstrSolutionID = PASTEL_XPRESS_2009_SOLUTION_ID Then
            objEngApp = TryGetObject("BICXpress2009.Application", True)

        ElseIf gstrSolutionID = VIP_CLASSIC_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaVIPC.Application", True)

        ElseIf gstrSolutionID = VIP_ESSENTIALS_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaVIPE.Application", True)

        ElseIf gstrSolutionID = SYBIZ_VISIPAY_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaSVP.Application", True)

        ElseIf gstrSolutionID = PASTEL_AUDITOR_2007_SOLUTION_ID Then
            objEngApp = TryGetObject("BICAuditor.Application", True)

        ElseIf gstrSolutionID = BI_ENGINE_SOLUTION_ID Then
            objEngApp = TryGetObject("BIEngine.Application", True)

        ElseIf gstrSolutionID = MYOBPREM_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaMYP.Application", True)

        ElseIf gstrSolutionID = MYOBEXO_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaMYE.Application", True)

        ElseIf gstrSolutionID = BUILDSMART_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaBSM.Application", True)

        ElseIf gstrSolutionID = WAGEEASY_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaWGE.Application", True)

        ElseIf gstrSolutionID = HANDISOFT_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaHDS.Application", True)

        ElseIf gstrSolutionID = EVO_PAYROLL_SOLUTION_ID Then
            objEngApp = TryGetObject("BICEvoPayroll.Application", True)

        ElseIf gstrSolutionID = DCS_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaDCS.Application", True)

        ElseIf gstrSolutionID = SIMPLY_SOLUTION_ID Then
            objEngApp = TryGetObject("EvdaviaSIM.Application", True)

        ElseIf gstrSolutionID = SAGE_RALTAZA_BI_SOLUTION_ID Then
            objEngApp = TryGetObject("AllaRixBI.Application", True)

        ElseIf gstrSolutionID = SAGE_RALTAZA_BI_55_SOLUTION_ID Then
            objEngApp = TryGetObject("AllaRixBI55.Application", True)

        ElseIf gstrSolutionID = SAGE_RALTAZA_BI_56_SOLUTION_ID Then
            objEngApp = TryGetObject("AllaRixBI56.Application", True)

        ElseIf gstrSolutionID = PARTNER_V11_SOLUTION_ID Then
            objEngApp = TryGetObject("BICPartnerV11.Application", True)

        ElseIf gstrSolutionID = PASTEL_XPRESS_V11_SOLUTION_ID Then
            objEngApp = TryGetObject("BICXpressV11.Application", True)

        ElseIf gstrSolutionID = SAGE_RALTAZA_BI_60_SOLUTION_ID Then
            objEngApp = TryGetObject("AllaRixBI60.Application", True)

        ElseIf gstrSolutionID = SAGE_RALTAZA_BI_61_SOLUTION_ID Then
            objEngApp = TryGetObject("AllaRixBI61.Application", True)

        ElseIf gstrSolutionID = PARTNER_V12_SOLUTION_ID Then
            objEngApp = TryGetObject("BICPartnerV12.Application", True)

        ElseIf gstrSolutionID = PASTEL_XPRESS_V12_SOLUTION_ID Then
            ' When no name was read and the stored id matches no constant, the branch below picks
            ' one default ProgID. When a name was read but its id matches no constant (for example
            ' "29"), the Else branch picks a different default.
            objEngApp = TryGetObject("BICXpressV12.Application", True)

        ElseIf Not blnSolutionIDFound Then
            'Default
            objEngApp = TryGetObject("AllaRixBI56.Application", True)

        Else
            'Default
            objEngApp = TryGetObject("Evdavia.Application", True)
        End If

        ' Every branch passes through here, so the workbook's session values are applied to
        ' whichever engine object was obtained before it is returned.
        SetSessionVariables(objEngApp, TheBook, False)

        GetEngineAppObject = objEngApp
    End Function

    ''' <summary>
    ''' Tells the engine which report this workbook belongs to, using the id stored in SV_REPORT_ID.
    ''' A book without that name is left alone.
    ''' </summary>
    Public Sub LinkBookToReport(ByRef TheBook As Object)
        Dim objEngApp
        Dim lngReportID As Integer

        On Error GoTo LinkBookToReport_Error

        objEngApp = GetEngineAppObject(TheBook)


        If DoesNameExist("SV_REPORT_ID", TheBook, True) Then
            Dim strReportMarker As String

            strReportMarker = TheBook.Names("SV_REPORT_ID").Value

            ' Strips a leading =" and the final character, so a name value of ="42" becomes 42. A
            ' value without that prefix goes to CInt unchanged, so it must already be numeric
            ' text.
            If Left(strReportMarker, 2) = "=""" Then
                strReportMarker = Mid(strReportMarker, 3)
                strReportMarker = Left(strReportMarker, Len(strReportMarker) - 1)
            End If

            lngReportID = CInt(strReportMarker)
            Call objEngApp.LinkTemplateToReport(lngReportID, TheBook)
        End If

        objEngApp = Nothing
        Exit Sub

LinkBookToReport_Error:
        ' This one error code ends the routine quietly. Any other failure is raised again with
        ' vbObjectError, source "LinkBook" and the original description.
        If Err.Number = -2147220997 Then Exit Sub

        Err.Raise(vbObjectError, "LinkBook", Err.Description)
    End Sub

    Public Sub AboutEvdavia()
        Dim frmX As System.Windows.Forms.Form
        frmX = New frmAboutReportTools
        frmX.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        ' Inside Excel the about box is shown modally. In any other host a modeless Show is used
        ' instead.
        If IsRunningInHostedProcessOtherThanExcel() Then
            frmX.Show()
        Else
            frmX.ShowDialog()
        End If
        frmX.Close()
        frmX = Nothing
    End Sub

    ''' <summary>
    ''' Does nothing for a Nothing workbook. Otherwise the engine chosen for the book shows its own
    ''' about box.
    ''' </summary>
    Public Sub AboutIntegratedApp(ByRef TheBook As Excel.Workbook)
        Dim objEngApp

        If TheBook Is Nothing Then Exit Sub
        objEngApp = GetEngineAppObject(TheBook)
        objEngApp.ShowAboutEvdavia()
        objEngApp = Nothing
    End Sub


    ''' <summary>
    ''' Lists the workbook's sheets, leaving out any named in OmmitSheets, then appends
    ''' AddExtraItems. It selects the entry that matches DefaultSheet, ignoring case. If nothing
    ''' matches, the selection is left as Items.Clear left it.
    ''' </summary>
    Public Sub FillComboWithSheets(ByRef oBook As Excel.Workbook, ByRef cboX As System.Windows.Forms.ComboBox, ByVal DefaultSheet As String, Optional ByVal OmmitSheets As Object = Nothing, Optional ByVal AddExtraItems As Object = Nothing)
        Dim oSht As Excel.Worksheet
        Dim lngLoop As Integer
        Dim lngExtra As Integer
        Dim blnDefaultSheetExists As Boolean
        Dim intDefSheet As Integer

        cboX.Items.Clear()

        lngLoop = 0

        For Each oSht In oBook.Worksheets
            If Not modGeneral.IsIn(OmmitSheets, oSht.Name) Then
                cboX.Items.Add(oSht.Name)

                If UCase(oSht.Name) = UCase(DefaultSheet) Then
                    blnDefaultSheetExists = True
                    ' lngLoop counts only the sheets actually added, so intDefSheet is the combo
                    ' position rather than the sheet's index in the workbook. If several entries
                    ' match, the last one wins.
                    intDefSheet = lngLoop
                End If

                lngLoop = lngLoop + 1
            End If
        Next

        If IsArray(AddExtraItems) Then
            For lngExtra = LBound(AddExtraItems) To UBound(AddExtraItems)
                cboX.Items.Add(AddExtraItems(lngExtra))
                If UCase(AddExtraItems(lngExtra)) = UCase(DefaultSheet) Then
                    blnDefaultSheetExists = True
                    ' The position is lngLoop plus the extra item's own index, which matches its
                    ' combo position when AddExtraItems is zero-based. For example, with three
                    ' sheets kept and extras ("(New)", "(All)"), the default "(All)" gets index 3
                    ' + 1 = 4.
                    intDefSheet = lngLoop + lngExtra
                End If
            Next
        End If

        If blnDefaultSheetExists Then
            cboX.SelectedIndex = intDefSheet
        End If
    End Sub

    ''' <summary>
    ''' The fifth "||" part of a drill definition is a numeric flag. "A||B||C||D||0" gives False,
    ''' any non-zero number gives True, and the answer is True when there are fewer than five parts
    ''' or the part is not numeric.
    ''' </summary>
    Public Function DrillDefinitionOutputsToScreen(ByVal DrillDef As String) As Boolean
        Dim arrDrillCodes() As String
        Dim blnRet As Boolean

        blnRet = True

        arrDrillCodes = Split(DrillDef, "||")

        ' The test passes only when at least five parts exist, so index LBound + 4 is safe to
        ' read.
        If UBound(arrDrillCodes) > LBound(arrDrillCodes) + 3 Then
            Dim strX As String
            strX = arrDrillCodes(LBound(arrDrillCodes) + 4)
            If IsNumeric(strX) Then
                blnRet = CInt(strX)
            End If
        End If

        DrillDefinitionOutputsToScreen = blnRet
    End Function

    ''' <summary>
    ''' Success is judged by whether CreateObject for that ProgID raises an error. The instance
    ''' created by the test is released straight away.
    ''' </summary>
    Public Function IsAllaRixpacIntelligence56Installed() As Boolean
        Dim objRaltazaBI As Object

        On Error Resume Next

        objRaltazaBI = CreateObject("AllaRixBI56.Application")

        If Err.Number = 0 Then IsAllaRixpacIntelligence56Installed = True
        objRaltazaBI = Nothing
    End Function

    Public Function IsBICorerenderedBook(ByRef TheBook) As Boolean
        'UPGRADE_WARNING: Couldn't resolve default property of object IsBICorerenderedBook. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If DoesNameExist("ENG_BI_EXE_NAME", TheBook, False) Then
            ' The comparison ignores case, so "bicore.exe" in the name also counts.
            If UCase(NamedRangeToString(TheBook.Names("ENG_BI_EXE_NAME").Value)) = "BICORE.EXE" Then
                IsBICorerenderedBook = True
            End If
        End If
    End Function

    Public Function IsDrillDownDebugMode(ByRef TheBook) As Boolean
        'UPGRADE_WARNING: Couldn't resolve default property of object IsDrillDownDebugMode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If DoesNameExist("ENG_BI_DEBUG_DRILL", TheBook, False) Then
            ' Only the exact text 1 turns debug mode on; values such as "01" or "TRUE" do not.
            If UCase(NamedRangeToString(TheBook.Names("ENG_BI_DEBUG_DRILL").Value)) = "1" Then
                IsDrillDownDebugMode = True
            End If
        End If
    End Function

    ''' <summary>
    ''' If the name is missing, the function returns Nothing, which VB treats as equal to an empty
    ''' string.
    ''' </summary>
    Public Function BICoreEXEFullPath(ByRef TheBook) As String
        'UPGRADE_WARNING: Couldn't resolve default property of object BICoreEXEFullPath. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If DoesNameExist("ENG_BI_EXE_FULL_PATH", TheBook, False) Then
            BICoreEXEFullPath = NamedRangeToString(TheBook.Names("ENG_BI_EXE_FULL_PATH").Value)
        End If
    End Function

    ''' <summary>
    ''' Joins ENG_BI_EXEC_CMD_ARGS with ENG_BI_EXEC_CMD_ARGS_2, _3 and so on in order, stopping at
    ''' the first missing suffix or at 254. The joined text is then passed through Unscramble.
    ''' </summary>
    Public Function BICoreEXECommandLineParameters(ByRef TheBook) As String

        Dim lngOp As Integer
        Dim strRngName As String

        strRngName = "ENG_BI_EXEC_CMD_ARGS"
        If DoesNameExist(strRngName, TheBook, False) Then
            'UPGRADE_WARNING: Couldn't resolve default property of object TheBook. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object TheBook.Names().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            BICoreEXECommandLineParameters = NamedRangeToString(TheBook.Names(strRngName).Value)
        End If

        lngOp = 2

        strRngName = "ENG_BI_EXEC_CMD_ARGS_" & lngOp

        ' The numbered parts are read even when the base name is absent. A gap ends the scan: with
        ' _2 and _3 present but _4 missing, a _5 is never read.
        Do While DoesNameExist(strRngName, TheBook, False) And lngOp < 255
            'UPGRADE_WARNING: Couldn't resolve default property of object TheBook. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object TheBook.Names().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            BICoreEXECommandLineParameters = BICoreEXECommandLineParameters & NamedRangeToString(TheBook.Names(strRngName).Value)

            lngOp = lngOp + 1

            strRngName = "ENG_BI_EXEC_CMD_ARGS_" & lngOp
        Loop

        BICoreEXECommandLineParameters = Unscramble(BICoreEXECommandLineParameters, "")

    End Function

    ''' <summary>
    ''' Only DBNull is replaced. Nothing and ordinary values pass through unchanged.
    ''' </summary>
    Public Function MapNull(ByVal Value, ByVal MapTo)
        If IsDBNull(Value) Then
            MapNull = MapTo
        Else
            MapNull = Value
        End If
    End Function
    Public Function GetReportsIDFromCode(ByVal ReportCode As String, ByVal Repository As String) As Object
        Dim rsReports As ADODB.Recordset

        Dim objDALReports As New CMetaDataAccess
        Dim intReportId As Integer

        objDALReports.Connect(Repository, Environment.Is64BitProcess)

        ' Single quotes in the code are doubled before being placed in the SQL literal, so O'Neil
        ' is sent as 'O''Neil'.
        intReportId = objDALReports.GetDataValue("SELECT id FROM report WHERE report_code ='" & Replace(ReportCode, "'", "''") & "'")

        GetReportsIDFromCode = intReportId

    End Function

    ''' <summary>
    ''' On Error Resume Next swallows any failure while loading, so GRES keeps its previous
    ''' ResourcesCollection.
    ''' </summary>
    Public Sub TrySetResourceCollection(ByVal CultureCode As String)
        On Error Resume Next

        GRES.ResourcesCollection = GetResourceCollection(CultureCode)
    End Sub
    Private Function GetResourceCollection(ByVal CultureCode As String) As Collection
        Dim strResFilePath As String
        Dim strResFileName As String
        Dim intCoreLangID As Integer
        Dim intModuleLangID As Integer
        Dim intModuleID As Integer

        ' The resource file is looked up in a subfolder of the add-in's own directory named after
        ' the culture code, for example a "de-DE" folder.
        strResFilePath = WrapPath(My.Application.Info.DirectoryPath) & CultureCode & "\"
        strResFileName = "pldrill.dat"
        intCoreLangID = 0
        intModuleLangID = 2
        intModuleID = 3

        If strResFileName > "" Then
            If DoesFileExist(strResFilePath & strResFileName) Then
                Dim objResourceLoaderHost As Object
                objResourceLoaderHost = TryGetObject("PLRESOURCE.ResourceLoader", True)
                objResourceLoaderHost.CorePath = WrapPath(My.Application.Info.DirectoryPath)
                ' The resource loader is created late-bound and given the add-in directory as its
                ' CorePath. It then builds the collection from the culture file with the fixed
                ' language and module ids set above.
                GetResourceCollection = objResourceLoaderHost.LoadResourceCollectionVB6((strResFilePath & strResFileName), intCoreLangID, intModuleLangID, intModuleID)
                objResourceLoaderHost = Nothing
            Else
                ' If the file is missing for this culture, an empty collection is returned rather
                ' than an error.
                GetResourceCollection = New Collection
            End If
        Else
            GetResourceCollection = New Collection
        End If
    End Function
    ''' <summary>
    ''' A book counts as engine-rendered when SV_WORKINGSET exists and holds any non-empty text.
    ''' </summary>
    Public Function IsBIEnginerenderedBook(ByRef TheBook) As Boolean

        'UPGRADE_WARNING: Couldn't resolve default property of object IsBIEnginerenderedBook. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If DoesNameExist("SV_WORKINGSET", TheBook, False) Then
            If UCase(NamedRangeToString(TheBook.Names("SV_WORKINGSET").Value)) > "" Then
                IsBIEnginerenderedBook = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Hiding zeros across several columns is offered only for engine-rendered books; otherwise the
    ''' function returns False.
    ''' </summary>
    Public Function FeatureSupport_AllowMultiColHideZeros(ByRef TheBook) As Boolean
        If IsBIEnginerenderedBook(TheBook) Then
            FeatureSupport_AllowMultiColHideZeros = True
        End If
    End Function

End Module
