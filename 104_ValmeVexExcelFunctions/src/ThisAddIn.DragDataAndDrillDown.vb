' Turns configured list queries into clipboard-ready drag payloads for the task panes, manages a
' drill-down entry on Excel's cell and table right-click menus, loads UI string resources by
' language, and binds each workbook to a cached in-memory data store. Each list payload comes from
' running that list's query against the current workbook's report database, and it is pushed to a
' task pane under the list's index. Menu entries are found, added and removed by their Tag, and
' clicking one runs DrillDown3, which hands the active cell to a DrillDownManager. Much of the
' code reads CurrentWBMemStore, while SetCurrentWBMemStore switches _currmemstore between stores
' cached per workbook key and points the IPC server at the chosen store's report database.
Imports System.Runtime.InteropServices
Imports Evdavia.XLBI
Imports System.Text
Imports System.Reflection
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports ExcelDna.Integration
Imports ValmeVex.Diagnostics
Imports DALBENO.SQL
Imports ValmeVex.Data.MemoryDB
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core
Imports System.Web

Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports ValmeVex.Errors
Imports ValmeVex.ExcelFunctions.Licensing

Partial Public Class ThisAddIn


#Region "Members"

    ''' <summary>
    ''' Tag value compared against existing menu controls;
    ''' SetLegacyBIDrillDownMenuVisibilityIfExists treats a control tagged with this or with
    ''' DRILLDOWN_MENU_ID as this add-in's own and leaves it alone.
    ''' </summary>
    Private Const DRILLDOWN_MENU_ID_1_0 As String = "5b8ae128-7136-4b63-8a72-21076cde83c0"
    ''' <summary>
    ''' Name of Excel's built-in right-click menu for worksheet cells, one of the two menus the
    ''' drill-down entry is added to, searched in and removed from.
    ''' </summary>
    Private Const EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME As String = "Cell"
    ''' <summary>
    ''' Name of Excel's built-in right-click menu shown inside tables (list objects), the second
    ''' menu handled alongside the cell menu.
    ''' </summary>
    Private Const EXCEL_TABLECONTEXTMENU_COMMANDBAR_NAME As String = "List Range Popup"

#End Region '/Members

#Region "Shared Methods"

    ''' <summary>
    ''' Runs the list's query with the UI variables and returns a Windows CF_HTML clipboard string.
    ''' It holds header lines with byte offsets, then an HTML table with one header row of column
    ''' names and one row per result row.
    ''' </summary>
    Private Shared Function GetListDragData(ByVal list As ConfigList) As String

        Dim rts As IResultSet
        Dim sb As New System.Text.StringBuilder
        Dim result As String = ""

        ' RDA-1196
        ' copy every row of the result set and preformat it as a html table and leave it as a clipboard payload 
        'html clipboard fragment

        rts = XMLSELECTQueryProcessor.Execute(list.Query,
                                              CurrentWBMemStore.ReportDB,
                                              GetUIVariables.Key, GetUIVariables.Value)

        ' Builds a clipboard HTML payload. The header lines carry placeholders that are replaced
        ' with UTF-8 byte offsets once the whole string exists.
        sb.Append("Version:1.0")
        sb.Append(vbNewLine)
        ' Every placeholder is exactly ten characters, the same width as the D10 number that
        ' replaces it, so filling one in never shifts the byte offsets of the others.
        sb.Append("StartHTML:[beginhtm]")
        sb.Append(vbNewLine)
        sb.Append("EndHTML:[end  htm]")
        sb.Append(vbNewLine)
        sb.Append("StartFragment:[beginfra]")
        sb.Append(vbNewLine)
        sb.Append("EndFragment:[end  fra]")
        sb.Append(vbNewLine)
        sb.Append("")
        sb.Append(vbNewLine)
        ' StartHTML becomes the byte count of everything before this line. The six header lines
        ' with CRLF endings take 13+22+20+26+24+2 bytes, so it is filled in as 0000000107.
        sb.Append("<html xmlns:o=""urn:schemas-microsoft-com:office:office""")
        sb.Append(vbNewLine)
        sb.Append("xmlns:x=""urn:schemas-microsoft-com:office:excel""")
        sb.Append(vbNewLine)
        sb.Append("xmlns=""http://www.w3.org/TR/REC-html40"">")
        sb.Append(vbNewLine)
        sb.Append("")
        sb.Append(vbNewLine)
        sb.Append("<head>")
        sb.Append(vbNewLine)
        sb.Append("<meta http-equiv=Content-Type content=""text/html; charset=utf-8"">")
        sb.Append(vbNewLine)
        sb.Append("<meta name=ProgId content=Excel.Sheet>")
        sb.Append(vbNewLine)
        sb.Append("<meta name=Generator content=""Microsoft Excel 12"">")
        sb.Append(vbNewLine)
        sb.Append("<style>")
        sb.Append(vbNewLine)
        ' The style rules use Excel's mso- properties so pasted cells get 11pt Calibri, no
        ' borders, bottom alignment and locked protection.
        sb.Append("<!--table")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "{mso-displayed-decimal-separator:""\."";")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-displayed-thousand-separator:""\,"";}")
        sb.Append(vbNewLine)
        sb.Append("@page")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "{margin:.75in .7in .75in .7in;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-header-margin:.3in;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-footer-margin:.3in;}")
        sb.Append(vbNewLine)
        sb.Append("tr")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "{mso-height-source:auto;}")
        sb.Append(vbNewLine)
        sb.Append("col")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "{mso-width-source:auto;}")
        sb.Append(vbNewLine)
        sb.Append("br")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "{mso-data-placement:same-cell;}")
        sb.Append(vbNewLine)
        sb.Append("td")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "{padding-top:1px;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "padding-right:1px;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "padding-left:1px;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-ignore:padding;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "color:black;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "font-size:11.0pt;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "font-weight:400;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "font-style:normal;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "text-decoration:none;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "font-family:Calibri, sans-serif;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-font-charset:0;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-number-format:General;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "text-align:general;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "vertical-align:bottom;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "border:none;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-background-source:auto;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-pattern:auto;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-protection:locked visible;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "white-space:nowrap;")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "mso-rotate:0;}")
        sb.Append(vbNewLine)
        ' Class xl65 applies the number format "@" (Text) to every cell that uses it, so values
        ' such as 010120 keep their leading zeros on paste instead of being turned into numbers.
        sb.Append(".xl65")
        sb.Append(vbNewLine)
        sb.Append(vbTab & "{mso-number-format:""\@"";}")
        sb.Append(vbNewLine)
        sb.Append("-->")
        sb.Append(vbNewLine)
        sb.Append("</style>")
        sb.Append(vbNewLine)
        sb.Append("</head>")
        sb.Append(vbNewLine)
        sb.Append("")
        sb.Append(vbNewLine)
        sb.Append("<body link=blue vlink=purple>")
        sb.Append(vbNewLine)
        sb.Append("")
        sb.Append(vbNewLine)
        sb.Append("<table border=0 cellpadding=0 cellspacing=0 width=64 style='border-collapse:")
        sb.Append(vbNewLine)
        sb.Append(" collapse;width:48pt'>")
        sb.Append(vbNewLine)
        ' StartFragment later records the byte count before this marker, so the fragment Excel
        ' reads begins here and covers the col elements and every row.
        sb.Append("<!--StartFragment-->")


        ' One col element per column name, each 64 pixels (48pt) wide, matching the width written
        ' on every td.
        For cc As Integer = 0 To rts.ColumnNames.Length - 1
            sb.Append(vbNewLine)
            sb.Append("<col width=64 style='width:48pt'>")
        Next

        sb.Append(vbNewLine)
        sb.Append(" <tr height=20 style='height:15.0pt'>")


        ' Column names are HTML-encoded so a name containing <, > or & cannot break the table
        ' markup.
        For cc As Integer = 0 To rts.ColumnNames.Length - 1
            ' write the header of the columns
            sb.Append(vbNewLine)
            sb.Append("  <td height=20 class=xl65 width=64 style='height:15.0pt;width:48pt'>")

            sb.Append(HttpUtility.HtmlEncode(rts.ColumnNames(cc)))
            sb.Append("</td>")
        Next

        sb.Append(vbNewLine)
        sb.Append(" </tr>")
        ' Each row's cell count comes from its own Values array, not from ColumnNames.
        For Each rtsrow In rts.Rows
            sb.Append(vbNewLine)
            sb.Append(" <tr height=20 style='height:15.0pt'>")

            For cc As Integer = 0 To rtsrow.Values.Length - 1
                sb.Append(vbNewLine)
                sb.Append("  <td height=20 class=xl65 width=64 style='height:15.0pt;width:48pt'>")
                ' A Nothing value becomes a non-breaking space, so the row still has a cell at
                ' that position with no visible text.
                If rtsrow.Values(cc) IsNot Nothing Then
                    sb.Append(HttpUtility.HtmlEncode(rtsrow.Values(cc)))

                Else
                    sb.Append("&nbsp;")

                End If
                sb.Append("</td>")
            Next

            sb.Append(vbNewLine)
            sb.Append(" </tr>")

        Next

        sb.Append(vbNewLine)

        ' EndFragment records the byte count before this marker, so the fragment ends just before
        ' it.
        sb.Append("<!--EndFragment-->")
        sb.Append(vbNewLine)
        sb.Append("</table>")
        sb.Append(vbNewLine)
        sb.Append("")
        sb.Append(vbNewLine)


        sb.Append("</body>")
        sb.Append(vbNewLine)
        sb.Append("")
        sb.Append(vbNewLine)
        sb.Append("</html>")
        result = sb.ToString

        ' Offsets are UTF-8 byte counts rather than character counts because the clipboard format
        ' measures in bytes; a non-ASCII character in the data adds two to four bytes.
        result = result.Replace("[beginhtm]", Encoding.UTF8.GetByteCount(result.Substring(0, result.IndexOf("<html"))).ToString("D10"))
        ' The end offset is the byte index of the final character, not the length. With a 500-byte
        ' payload the header reads 0000000499.
        result = result.Replace("[end  htm]", (Encoding.UTF8.GetByteCount(result) - 1).ToString("D10"))
        ' Each lookup runs on a string whose earlier placeholders are already replaced. Because
        ' every replacement keeps the width at ten ASCII characters, the counts still match the
        ' final string.
        result = result.Replace("[beginfra]", Encoding.UTF8.GetByteCount(result.Substring(0, result.IndexOf("<!--StartFragment-->"))).ToString("D10"))
        result = result.Replace("[end  fra]", Encoding.UTF8.GetByteCount(result.Substring(0, result.IndexOf("<!--EndFragment-->"))).ToString("D10"))

        Return result

    End Function
    ''' <summary>
    ''' Builds tab-separated text instead of HTML: column names on the first line, then each row on
    ''' its own line with cells joined by tabs, and no trailing newline. Each value goes through
    ''' CStr and GetDragNumberSafeValue, so leading-zero numbers and date-like text become MID
    ''' formulas.
    ''' </summary>
    Private Shared Function GetListDragData_OLD(ByVal list As ConfigList) As String

        Dim rts As IResultSet

        rts = XMLSELECTQueryProcessor.Execute(list.Query,
                                              CurrentWBMemStore.ReportDB,
                                              GetUIVariables.Key, GetUIVariables.Value)

        Dim dragDataBuilder As New StringBuilder

        ' Queue Deposits list was crashing when dragging badly formed fields into workbook
        ' write the header content: list of column names
        For c As Integer = 0 To rts.ColumnNames.Length - 1
            If c > 0 Then dragDataBuilder.Append(vbTab)
            dragDataBuilder.Append(rts.ColumnNames(c))
        Next

        ' write the individual rows
        For Each row As IResultSetRow In rts.Rows
            dragDataBuilder.Append(vbNewLine)
            For c As Integer = 0 To row.Values.Length - 1
                If c > 0 Then dragDataBuilder.Append(vbTab)
                dragDataBuilder.Append(GetDragNumberSafeValue(CStr(row.Values(c))))
            Next
        Next

        Return dragDataBuilder.ToString

    End Function
    ''' <summary>
    ''' Builds one drag payload per configured list and stores it in the finance task pane under the
    ''' list's position in config.Lists. Every list's query runs during this call.
    ''' </summary>
    Private Shared Sub SetListsDragData()

        Dim config As RDAConfiguration = CurrentWBMemStore.Config

        For l As Integer = 0 To config.Lists.Length - 1
            _itp.intelliFinTaskPane.SetListsRowDragData(l, GetListDragData(config.Lists(l)))
        Next

    End Sub
    ''' <summary>
    ''' NeedToLoadBudgetingLists is set to True first and cleared only when the store is online. An
    ''' offline call builds nothing and leaves the flag marking the budgeting payloads as still to
    ''' load.
    ''' </summary>
    Public Shared Sub SetBudgetingListsDragData()
        Dim config As RDAConfiguration
        NeedToLoadBudgetingLists = True
        If (CurrentWBMemStore.isOnline) Then
            NeedToLoadBudgetingLists = False
            config = CurrentWBMemStore.Config

            For l As Integer = 0 To config.BudgetingLists.Length - 1
                _itp.intelliBudTaskPane.SetListsRowDragData(l, GetListDragData(config.BudgetingLists(l)))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the name of Excel's MID worksheet function in the UI language, for formulas typed
    ''' into cells. The Static local is filled on the first call and reused afterwards, even if the
    ''' UI language changes later. Languages not listed fall back to MID, and a German UI not mapped
    ''' to "en" gives TEIL.
    ''' </summary>
    Private Shared Function GetMIDFunctionName() As String

        Static czMidFunctionName As String = Nothing

        If czMidFunctionName Is Nothing Then

            Dim langCode As MsoLanguageID = _app.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI)

            Dim loc_LanguageCode As String = ""

            ' The language map is checked first. A mapped code of "en" picks MID before any of the
            ' per-language names below.
            If mdictLanguageMap IsNot Nothing AndAlso mdictLanguageMap.ContainsKey(langCode) Then
                loc_LanguageCode = mdictLanguageMap(langCode).Value
            End If

            If String.IsNullOrEmpty(loc_LanguageCode) = False AndAlso loc_LanguageCode.ToLower = "en" Then
                czMidFunctionName = "MID"
            ElseIf langCode = MsoLanguageID.msoLanguageIDCzech Then
                czMidFunctionName = "ČÁST"
            ElseIf langCode = MsoLanguageID.msoLanguageIDDanish Then
                czMidFunctionName = "MIDT"
            ElseIf langCode = MsoLanguageID.msoLanguageIDGerman Then
                czMidFunctionName = "TEIL"
            ElseIf langCode = MsoLanguageID.msoLanguageIDSpanish Then
                czMidFunctionName = "EXTRAE"
            ElseIf langCode = MsoLanguageID.msoLanguageIDFinnish Then
                czMidFunctionName = "POIMI.TEKSTI"
            ElseIf langCode = MsoLanguageID.msoLanguageIDFrench Then
                czMidFunctionName = "STXT"
            ElseIf langCode = MsoLanguageID.msoLanguageIDHungarian Then
                czMidFunctionName = "KÖZÉP"
            ElseIf langCode = MsoLanguageID.msoLanguageIDItalian Then
                czMidFunctionName = "STRINGA.ESTRAI"
            ElseIf langCode = MsoLanguageID.msoLanguageIDNorwegianNynorsk OrElse langCode = MsoLanguageID.msoLanguageIDNorwegianBokmol Then
                czMidFunctionName = "DELTEKST"
            ElseIf langCode = MsoLanguageID.msoLanguageIDDutch Then
                czMidFunctionName = "DEEL"
            ElseIf langCode = MsoLanguageID.msoLanguageIDPolish Then
                czMidFunctionName = "FRAGMENT.TEKSTU"
            ElseIf langCode = MsoLanguageID.msoLanguageIDPortuguese Then
                czMidFunctionName = "SEG.TEXTO"
            ElseIf langCode = MsoLanguageID.msoLanguageIDBrazilianPortuguese Then
                czMidFunctionName = "EXT.TEXTO"
            ElseIf langCode = MsoLanguageID.msoLanguageIDRussian Then
                czMidFunctionName = "ПСТР"
            ElseIf langCode = MsoLanguageID.msoLanguageIDSwedish Then
                czMidFunctionName = "EXTEXT"
            ElseIf langCode = MsoLanguageID.msoLanguageIDTurkish Then
                czMidFunctionName = "PARÇAAL"
            Else
                czMidFunctionName = "MID"
            End If

        End If

        Return czMidFunctionName
    End Function
    ''' <summary>
    ''' Returns "" for empty or Nothing text. Text is wrapped in a formula when it parses as a Long,
    ''' starts with "0" and is longer than one character, or when IsDate accepts it. For example,
    ''' "010120" with an English UI and a comma separator becomes =MID("010120",1, 355), which shows
    ''' the text unchanged. Values such as "0" or "123" stay as they are.
    ''' </summary>
    Private Shared Function GetDragNumberSafeValue(ByVal text As String) As String

        If String.IsNullOrEmpty(text) Then
            Return ""
        Else
            Dim retval As String = text
            Dim longVal As Long

            ' wrap timeperiods like 010120 in MID() formula
            If (Long.TryParse(text, longVal) AndAlso text(0) = "0" AndAlso text.Length > 1) _
                        OrElse IsDate(text) Then
                ' Start 1 and length 355 return the whole string for any text up to 355
                ' characters. The separator comes from ExcelUtilities so the formula matches the
                ' user's function-argument separator.
                retval = "=" & GetMIDFunctionName() & "(""" & text & """" & ExcelUtilities.GetExcelFunctionArgumentSeparator(_app) & "1" & ExcelUtilities.GetExcelFunctionArgumentSeparator(_app) & " 355)"
            End If

            Return retval
        End If

    End Function
    ''' <summary>
    ''' Deletes at most one control with the given Tag from the cell menu and at most one from the
    ''' table menu; if none matches, nothing changes.
    ''' </summary>
    Private Shared Sub RemoveDrillDownMenuIfExists(ByVal drilldownMenuId As String)

        '************ Remove drilldown menu ***********
        For c As Integer = 1 To _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls.Count
            ' Exit For after Delete is needed because the loop bound was fixed at the starting
            ' Count, so continuing would step past the end of the shrunken 1-based collection.
            If _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls(c).Tag = drilldownMenuId Then
                _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls(c).Delete()
                Exit For
            End If
        Next

        For c As Integer = 1 To _app.CommandBars(EXCEL_TABLECONTEXTMENU_COMMANDBAR_NAME).Controls.Count
            If _app.CommandBars(EXCEL_TABLECONTEXTMENU_COMMANDBAR_NAME).Controls(c).Tag = drilldownMenuId Then
                _app.CommandBars(EXCEL_TABLECONTEXTMENU_COMMANDBAR_NAME).Controls(c).Delete()
                Exit For
            End If
        Next
        '************ ******************* ***********
    End Sub
    ''' <summary>
    ''' Scans only the cell menu and returns True as soon as one control's Tag equals the id.
    ''' </summary>
    Private Shared Function DoesCellDrillMenuExist(ByVal drilldownMenuId As String) As Boolean

        For c As Integer = 1 To _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls.Count
            If _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls(c).Tag = drilldownMenuId Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same scan on the table menu. The two checks stay separate so a missing entry in one menu can
    ''' be restored without duplicating the entry in the other.
    ''' </summary>
    Private Shared Function DoesTableDrillMenuExist(ByVal drilldownMenuId As String) As Boolean

        For c As Integer = 1 To _app.CommandBars(EXCEL_TABLECONTEXTMENU_COMMANDBAR_NAME).Controls.Count
            If _app.CommandBars(EXCEL_TABLECONTEXTMENU_COMMANDBAR_NAME).Controls(c).Tag = drilldownMenuId Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Shows or hides each cell-menu control whose caption is exactly "Drill Down" and that has no
    ''' Tag or a Tag matching neither known id. Entries tagged by this add-in and the table menu are
    ''' left untouched.
    ''' </summary>
    Private Shared Sub SetLegacyBIDrillDownMenuVisibilityIfExists(ByVal visible As Boolean)
        ' Web version - make sure no non-Intelligence menus exist 
        For c As Integer = 1 To _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls.Count
            If _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls(c).Caption = "Drill Down" Then
                If _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls(c).Tag Is Nothing OrElse _
                    (_app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls(c).Tag <> DRILLDOWN_MENU_ID AndAlso
                     _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls(c).Tag <> DRILLDOWN_MENU_ID_1_0) Then
                    _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls(c).Visible = visible
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Adds a caption-only drill-down entry to each menu that has no control tagged
    ''' DRILLDOWN_MENU_ID, so repeated calls do not add duplicates.
    ''' </summary>
    Private Shared Sub AddDrillDownMenuIfNotExists()

        If Not DoesCellDrillMenuExist(DRILLDOWN_MENU_ID) Then

            '************ Add RIGHT CLICK CELL drilldown Menu ***********
            Dim cellRightClickMenuBarDrilldownControl As Office.CommandBarControl
            ' The last argument of Controls.Add is Temporary = True, so Excel discards the entry
            ' when it closes rather than keeping it in the user's menu customizations.
            cellRightClickMenuBarDrilldownControl = _app.CommandBars(EXCEL_CELLCONTEXTMENU_COMMANDBAR_NAME).Controls.Add(, , , , True)
            cellRightClickMenuBarDrilldownControl.Caption = StringResourceTable.GetStringByResourceID("LABEL_EXCEL_RIGHTCLICK_DRILLDOWN")
            CType(cellRightClickMenuBarDrilldownControl, Object).Style = Office.MsoButtonStyle.msoButtonCaption

            ' OnAction names the macro DrillDown3 that Excel runs on click. The Tag lets the
            ' existence checks and RemoveDrillDownMenuIfExists find this control later.
            cellRightClickMenuBarDrilldownControl.OnAction = "DrillDown3"
            cellRightClickMenuBarDrilldownControl.Tag = DRILLDOWN_MENU_ID
        End If

        If Not DoesTableDrillMenuExist(DRILLDOWN_MENU_ID) Then
            Dim tableCellRightClickMenuBarDrilldownControl As Office.CommandBarControl
            tableCellRightClickMenuBarDrilldownControl = _app.CommandBars(EXCEL_TABLECONTEXTMENU_COMMANDBAR_NAME).Controls.Add(, , , , True)
            tableCellRightClickMenuBarDrilldownControl.Caption = StringResourceTable.GetStringByResourceID("LABEL_EXCEL_RIGHTCLICK_DRILLDOWN")
            CType(tableCellRightClickMenuBarDrilldownControl, Object).Style = Office.MsoButtonStyle.msoButtonCaption

            tableCellRightClickMenuBarDrilldownControl.OnAction = "DrillDown3"
            tableCellRightClickMenuBarDrilldownControl.Tag = DRILLDOWN_MENU_ID
        End If

    End Sub
    ''' <summary>
    ''' Runs when the drill-down menu entry is clicked and drills down on the active cell with a
    ''' DrillDownManager built from the application and current store. Any exception goes to
    ''' HandleError, and the Finally block hides the busy indicator on both the success and error
    ''' paths.
    ''' </summary>
    Public Shared Sub DrillDown3()

        Try
            _itp.ShowBusy(StringResourceTable.GetStringByResourceID("LABEL_DRILLDOWN_PROGRESS"))

            Dim drilldownMgr As DrillDownManager
            drilldownMgr = New DrillDownManager(_app, CurrentWBMemStore)
            drilldownMgr.ExecuteDrillDownOnActiveCell()
        Catch ex As Exception
            HandleError(ex)
        Finally
            _itp.HideBusy()
        End Try

    End Sub


#End Region '/Shared Methods

#Region "Private Methods"

    ''' <summary>
    ''' Builds the path of a strings file named after the executing assembly with a .dat extension,
    ''' in the folder of the loaded XLL joined through IOUtilities.WrapPath. SetDefaultLanguage uses
    ''' it as the fallback file.
    ''' </summary>
    Private Shared Function GetDefaultLanguageResourceFilePath() As String

        Dim loc_Path As String = ""
        Dim loc_AssemblyName As String = ""
        Dim loc_ResourceFileName As String = ""

        loc_Path = New System.IO.FileInfo(ExcelDnaUtil.XllPath).Directory.FullName
        loc_AssemblyName = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
        loc_ResourceFileName = loc_AssemblyName

        Return IOUtilities.WrapPath(loc_Path) & loc_ResourceFileName & ".dat"

    End Function
    ''' <summary>
    ''' Same file name as the default, but inside a subfolder named by the language code, so "fr"
    ''' points into a fr folder beside the XLL.
    ''' </summary>
    Private Shared Function GetLanguageResourceFilePath(ByVal languageCode As String) As String

        Dim loc_Path As String = ""
        Dim loc_AssemblyName As String = ""
        Dim loc_ResourceFileName As String = ""

        loc_Path = New System.IO.FileInfo(ExcelDnaUtil.XllPath).Directory.FullName
        loc_AssemblyName = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name

        loc_ResourceFileName = loc_AssemblyName

        Return IOUtilities.WrapPath(loc_Path) & languageCode & "\" & loc_ResourceFileName & ".dat"

    End Function
    ''' <summary>
    ''' Returns silently when the file is missing, keeping whatever strings are already loaded.
    ''' Otherwise it parses the CSV resource file and loads the strings under the given language
    ''' code.
    ''' </summary>
    Private Shared Sub TrySetLanguage(ByVal languageCode As String)

        Dim resourcePath As String = GetLanguageResourceFilePath(languageCode)

        If System.IO.File.Exists(resourcePath) = False Then
            Return
        Else
            Dim resourceLoader As New StringResourceLoader
            resourceLoader.GetStringsFromCSVResourceFile(resourcePath)
            StringResourceTable.Load(languageCode, resourceLoader.GetStringsFromCSVResourceFile(resourcePath))
        End If

    End Sub
    ''' <summary>
    ''' Prefers the file in the en subfolder and falls back to the one beside the XLL. Either file
    ''' is loaded under "en", and an exception is thrown when the chosen file is missing.
    ''' </summary>
    Private Shared Sub SetDefaultLanguage()

        Dim defaultResourcePath As String = GetDefaultLanguageResourceFilePath()
        Dim enResourcePath As String = GetLanguageResourceFilePath("en")

        If System.IO.File.Exists(enResourcePath) Then
            defaultResourcePath = enResourcePath
        End If

        If System.IO.File.Exists(defaultResourcePath) = False Then
            Throw New Exception("Default resource file " & defaultResourcePath & " doesn't exist")
        Else

            Dim resourceLoader As New StringResourceLoader
            StringResourceTable.Load("en", resourceLoader.GetStringsFromCSVResourceFile(defaultResourcePath))
        End If


    End Sub
    ''' <summary>
    ''' A defined name's Value is formula text such as ="de", so removing quotes and "=" leaves de.
    ''' Any exception, such as no current workbook or no such name, yields "en".
    ''' </summary>
    Private Shared Function GetLanguageCodeFromCurrentWorkbook() As String

        Dim returnValue As String = "en"

        Try
            returnValue = _currwb.Names.Item("ENG_BI_LANG_CODE").Value
            returnValue = returnValue.Replace("""", "")
            returnValue = returnValue.Replace("=", "")
        Catch ex As Exception
            returnValue = "en"
        End Try

        Return returnValue

    End Function
    ''' <summary>
    ''' Lowercases the code from GetLanguageCodeFromExcel so it matches lowercase folder names such
    ''' as en.
    ''' </summary>
    Private Shared Function GetLanguageCode() As String
        Return GetLanguageCodeFromExcel.ToLower
    End Function
    ''' <summary>
    ''' Maps Excel's UI language id through mdictLanguageMap and returns "en" when the map is
    ''' missing or has no entry for that language.
    ''' </summary>
    Private Shared Function GetLanguageCodeFromExcel() As String
        Dim langCode As MsoLanguageID = _app.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI)

        Dim loc_LanguageCode As String = "en"

        If mdictLanguageMap IsNot Nothing AndAlso mdictLanguageMap.ContainsKey(langCode) Then
            loc_LanguageCode = mdictLanguageMap(langCode).Value
        End If

        Return loc_LanguageCode

    End Function
    ''' <summary>
    ''' Resets the finance task pane for a workbook. It sets companies first, then pane paths, then
    ''' clears the layout, list and function lists, sets tab visibility, refills the lists and
    ''' refreshes. Clearing before adding stops items from the previous workbook from staying in the
    ''' pane.
    ''' </summary>
    Private Shared Sub SetupIntelligenceTaskPaneForWorkbook(ByVal workbook As Excel.Workbook)
        ' First populate company drop down list before reporting trees
        ' are set as tree population also requires company info
        Dim defaultCo As String = ""
        Dim config As RDAConfiguration = CurrentWBMemStore.Config

        ' Set active company from workbook
        If CurrentWBMemStore.Companies.Count > 0 Then
            ' The first company in the store becomes the default; an empty company list leaves the
            ' default as "".
            defaultCo = CurrentWBMemStore.Companies(0)
        End If

        ' Populate task pane company drop down
        _itp.intelliFinTaskPane.SetCompaniesDropDown(defaultCo, CurrentWBMemStore.Companies)
        _itp.intelliFinTaskPane.InitMissingAccountsDropDown()
        _itp.intelliFinTaskPane.InitNewAccountsDetailDropDown()

        Dim wbInf As ExcelFunctionsWorkbookInfo
        wbInf = New ExcelFunctionsWorkbookInfo(workbook, config.DataModel)

        _itp.intelliFinTaskPane.SetExcelInstance(workbook.Application)
        _itp.intelliFinTaskPane.SetReportingTreesPath(wbInf.ReportingTreesPath)
        ' Resets the reporting-trees config instance so the pane does not keep one from the
        ' previous workbook.
        _itp.intelliFinTaskPane.SetReportingTreesConfigInstance(Nothing)
        _itp.intelliFinTaskPane.SetPublishingDirectivesPath(wbInf.PublishingDirectivesPath)

        _itp.intelliFinTaskPane.ClearLayoutsList()
        _itp.intelliFinTaskPane.ClearListsList()
        _itp.intelliFinTaskPane.ClearFunctionsList()

        Dim layouts As New List(Of String)

        ' Layout names are loaded only with a report designer license plus layout generator config
        ' and a compatible format. The tab below needs only the config and format, so without a
        ' license it shows an empty list.
        If wbInf.HasReportDesignerLicense AndAlso wbInf.HasLayoutGeneratorConfig AndAlso wbInf.IsFormatCompatibleForLayoutGenerator Then
            layouts = GetLayoutListFromWorkbook(workbook)
        End If

        If wbInf.HasLayoutGeneratorConfig AndAlso wbInf.IsFormatCompatibleForLayoutGenerator Then
            _itp.intelliFinTaskPane.ShowLayoutsTab()
        Else
            _itp.intelliFinTaskPane.HideLayoutsTab()
        End If

        If config.ReportingTrees.Disabled = False Then
            _itp.intelliFinTaskPane.ShowReportingTreesTab()
        Else
            _itp.intelliFinTaskPane.HideReportingTreesTab()
        End If

        ' Populate this workbook's config
        For Each l As String In layouts
            _itp.intelliFinTaskPane.AddLayoutsListItem(l)
        Next

        For Each l As ConfigList In config.Lists
            _itp.intelliFinTaskPane.AddListsListItem(l.Name)
        Next

        For Each f As ConfigFunctionListItem In config.FunctionListItems
            _itp.intelliFinTaskPane.AddFunctionsListItem(f.Name)
        Next

        ' The refresh runs last, after companies and lists are in place.
        RefreshIntelligenceTaskPaneForSelectedCompany()

    End Sub
    ''' <summary>
    ''' Returns ReportManager's report names sorted with the default string comparer. The declared
    ''' type is Object, while the value is a List(Of String).
    ''' </summary>
    Private Shared Function GetLayoutListFromWorkbook(ByVal workbook As Excel.Workbook) As Object

        Dim layouts As New List(Of String)
        Dim reportMgr As ReportManager
        reportMgr = New ReportManager(workbook)
        layouts = reportMgr.GetReportNameList

        ' Get everything into a standardised format
        If layouts.Count > 0 Then layouts.Sort()
        If layouts Is Nothing Then layouts = New List(Of String)

        Return layouts

    End Function
    ''' <summary>
    ''' Builds an exception whose message is the ERROR_RDBRIDGE_TIMEOUT resource string, formatted
    ''' with one empty-string argument.
    ''' </summary>
    Public Shared Function GetRDBridgeTimeOutError() As Exception
        Return New Exception(StringResourceTable.GetStringByResourceID("ERROR_RDBRIDGE_TIMEOUT", New String() {""}))
    End Function
    ''' <summary>
    ''' Does nothing while _itp is Nothing, so it can be called before the task pane exists;
    ''' AddLayoutsListItem follows the same rule.
    ''' </summary>
    Public Shared Sub ClearLayoutsList()
        If _itp IsNot Nothing Then
            _itp.intelliFinTaskPane.ClearLayoutsList()
        End If
    End Sub
    Public Shared Sub AddLayoutsListItem(ByVal layoutItem As String)

        If _itp IsNot Nothing Then
            _itp.intelliFinTaskPane.AddLayoutsListItem(layoutItem)
        End If
    End Sub
    ''' <summary>
    ''' The key is the INFO_INSTANCE_NAME value, then "^", then workbook.Name; without that name it
    ''' is the workbook name alone. A value V in Book1.xlsx gives V^Book1.xlsx. Unlike the language
    ''' code, the value is used as returned, without removing "=" or quotes.
    ''' </summary>
    Private Shared Function GetWorkbookMemStoreKey(ByVal workbook As Excel.Workbook) As String

        Dim key As String = ""

        If ExcelUtilities.DoesNameExistInWorkbook("INFO_INSTANCE_NAME", workbook) Then
            key = workbook.Names.Item("INFO_INSTANCE_NAME").Value
        End If

        key = key & If(String.IsNullOrEmpty(key) = True, "", "^") & workbook.Name

        Return key

    End Function

    ''' <summary>
    ''' Finds the store cached for the workbook's key or creates one from the workbook's
    ''' configuration, initialising it before caching. It then makes that store current and points
    ''' IPCServer at its report database.
    ''' </summary>
    Private Shared Sub SetCurrentWBMemStore(ByVal workbook As Excel.Workbook)

        Dim currMemStore As MemStore = Nothing

        Dim wbMemStoreKey As String = GetWorkbookMemStoreKey(workbook)

        If (mdictMemStores.TryGetValue(wbMemStoreKey, currMemStore) = False) Then
            currMemStore = New MemStore(wbMemStoreKey, GetRDAConfigurationForWorkbook(workbook))
            currMemStore.Initialise()
            mdictMemStores.Add(wbMemStoreKey, currMemStore)

            _currmemstore = currMemStore

            ' wire up loading progress
            AddHandler _currmemstore.LoadStart, AddressOf LoadStartNoHeading
            AddHandler _currmemstore.LoadProgress, AddressOf LoadProgress
            AddHandler _currmemstore.LoadComplete, AddressOf LoadEnd
            AddHandler _currmemstore.ProgressComplete, AddressOf ProgressCompleted
            AddHandler _currmemstore.ProgressStart, AddressOf LoadStart
            AddHandler _currmemstore.LoadError, AddressOf LoadError
            AddHandler _currmemstore.LoadWarning, AddressOf LoadWarning

        Else
            _currmemstore = currMemStore
        End If

        ' Runs on both the cached and the new-store path, so IPC requests query the report
        ' database of the workbook just made current.
        IPCServer.SetMemDB(_currmemstore.ReportDB)

    End Sub
    ''' <summary>
    ''' Handles the store's ProgressStart event by passing the heading to the task pane's progress
    ''' display; it does nothing while the pane does not exist.
    ''' </summary>
    Public Shared Sub LoadStart(ByVal heading As String)
        If _itp IsNot Nothing Then
            _itp.LoadingProgressStart(heading)
        End If
    End Sub

#End Region 'Private Methods
End Class
