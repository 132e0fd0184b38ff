Option Explicit On
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmDriller
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Workbook whose defined names hold the drill definitions. cmdCancel_Click, the error path of
    ''' cmdOk_Click and its non-BICore path set it to Nothing, so it must be assigned again before
    ''' the form is reused.
    ''' </summary>
    Public TheBook As Excel.Workbook
    ''' <summary>
    ''' Item created by the last successful add. mnuAdd_Click focuses it and refreshes the
    ''' parameters from it even after a cancelled or duplicate add, when it still holds an earlier
    ''' item or Nothing.
    ''' </summary>
    Private itmHit As System.Windows.Forms.ListViewItem
    Public DrillSetDefinition As String
    ''' <summary>
    ''' Read once by frmDriller_Shown, which clears it and opens the add dialog.
    ''' </summary>
    Public AddFirstMode As Boolean 'This form gets called in Add mode first time around
    ''' <summary>
    ''' Read only by ReSizeForm during Load, so it has to be set before the form loads.
    ''' </summary>
    Public BICoreMode As Boolean ' This tells me that BICOre is active so we need to resize the ListView.
    ''' <summary>
    ''' Matches the six columns added in frmDriller_Load and the six widths set in ReSizeForm.
    ''' </summary>
    Public Const LSTDRILL_COLUMN_COUNT As Integer = 6

    ''' <summary>
    ''' Set on the first Activated event. Until then, lstDrill_SelectedIndexChanged ignores
    ''' selection changes raised while the form is being built, so they do not read the workbook.
    ''' </summary>
    Private _formActivated As Boolean

    ''' <summary>
    ''' Shares mnuAdd_Click with the first-time add started from frmDriller_Shown.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Call mnuAdd_Click()
    End Sub

    Private Sub cmdConfigure_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConfigure.Click
        On Error GoTo ErrorHandler

        Dim frmC As frmConfigure
        Dim itm As System.Windows.Forms.ListViewItem
        Dim i As Integer

        ' The focused item's Name is the defined name holding its definition, and its Tag holds
        ' the definition text.
        itm = lstDrill.FocusedItem

        If Not itm Is Nothing Then

            frmC = New frmConfigure
            frmC.DrillCode = itm.Name
            frmC.TheWorkBook = TheBook
            frmC.DrillDefinition = CStr(itm.Tag)
            frmC.StartPosition = Windows.Forms.FormStartPosition.CenterParent
            frmC.ShowDialog(Me)

            ' On confirm, the edited definition is written to three places kept in step: the item
            ' Tag, the visible columns through DrillItemDisplay, and the defined name given by the
            ' dialog's DrillCode.
            If Not frmC.Cancelled Then
                itm.Tag = frmC.DrillDefinition
                DrillItemDisplay(itm, frmC.DrillDefinition, frmC.DrillCode)
                TheBook.Names._Default(frmC.DrillCode).Value = frmC.DrillDefinition
            End If
            frmC.Close()
            frmC = Nothing

            ' Refreshes lstParams so it shows the edited parameter columns read against the
            ' current selection.
            Call lstDrill_ItemClick(itm)

        Else
            MsgBox("Please select an item from the Drill Definition list.", MsgBoxStyle.Information, "Report Tools Add-in")
        End If
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click

        Dim strName As String
        Dim strDrillDown As String
        Dim intIndex As Integer
        Dim itm As System.Windows.Forms.ListViewItem

        itm = lstDrill.FocusedItem

        If Not itm Is Nothing Then
            ' The row index is captured before the prompt and is used to remove the row once the
            ' workbook names are updated.
            intIndex = itm.Index
            If MsgBox("Are you sure you want to delete the Drill Down Definition?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Delete") = MsgBoxResult.Yes Then
                strName = itm.Name
                ' The item's own defined name is deleted only when it is present, so a row whose
                ' name is already gone can still be removed.
                If DoesNameExist(strName, TheBook, False) Then TheBook.Names._Default(strName).Delete()

                ' EVDAVIA_DRILL_SET lists every drill code joined by "||", and the code is cut out
                ' whether it sits in the middle, first or last. For "D1||D2||D3": deleting D2
                ' gives "D1||D3", deleting D1 gives Mid from position 5, "D2||D3", and deleting D3
                ' gives Left(10 - 4), "D1||D2".
                strDrillDown = TheBook.Names._Default("EVDAVIA_DRILL_SET").Value
                strDrillDown = NamedRangeToString(strDrillDown)
                If InStr(strDrillDown, "||" & strName & "||") > 0 Then
                    strDrillDown = Replace(strDrillDown, "||" & strName & "||", "||")
                ElseIf Strings.Left(strDrillDown, Len(strName & "||")) = strName & "||" Then
                    strDrillDown = Mid(strDrillDown, Len(strName & "||") + 1)
                ElseIf Strings.Right(strDrillDown, Len("||" & strName)) = "||" & strName Then
                    strDrillDown = Strings.Left(strDrillDown, Len(strDrillDown) - Len(strName & "||"))
                End If
                ' A list holding only this code has no delimiters, so none of the three branches
                ' matched, and it is emptied here instead.
                If strName > "" And strDrillDown = strName Then strDrillDown = ""
                ' An empty list deletes the defined name rather than storing an empty value;
                ' mnuAdd_Click creates the name again when it is missing.
                If strDrillDown > "" Then
                    TheBook.Names._Default("EVDAVIA_DRILL_SET").Value = strDrillDown
                Else
                    TheBook.Names._Default("EVDAVIA_DRILL_SET").Delete()
                End If

                Call lstDrill.Items.RemoveAt(intIndex)

            End If
        Else
            MsgBox("Please select an item to delete.", MsgBoxStyle.Information, "Select Item")
        End If

    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        On Error GoTo ErrorHandler

        ' Hiding the form and pumping messages with DoEvents removes the dialog from the screen
        ' before the drill launches a process or calls the drill component.
        Hide()
        System.Windows.Forms.Application.DoEvents()

        Dim strKey As String
        ' The focused item's definition is passed to the non-BICore drill. With no focused item
        ' this line fails and control goes to the error handler.
        strKey = CStr(lstDrill.FocusedItem.Tag)

        ' A BICore-rendered book is drilled by running an external executable through Shell; any
        ' other book goes through a late-bound COM object created from its ProgID.
        If IsBICorerenderedBook(TheBook) Then
            ' Support drilling into MFS Masters
            If IsDrillDownDebugMode(TheBook) Then
                ' Debug mode shows the full command line in an InputBox so it can be copied. Its
                ' shape is the quoted exe path, -R with the report ID, -X, the -P parameter
                ' string, then the book's own extra parameters. The same string is built again for
                ' Shell.
                InputBox("Debug Drill Command", "Debug Drill Command", """" & BICoreEXEFullPath(TheBook) & """ -R" & BICoreDrillDownreportID(TheBook) & " -X " & BICoreDrillDownParameters & " " & BICoreEXECommandLineParameters(TheBook))
            End If
            Shell("""" & BICoreEXEFullPath(TheBook) & """ -R" & BICoreDrillDownreportID(TheBook) & " -X " & BICoreDrillDownParameters & " " & BICoreEXECommandLineParameters(TheBook), AppWinStyle.NormalFocus)

        Else

            ' DrillDown receives the workbook, the definition text from the Tag, and True.
            Dim objAck = CreateObject("PLPLUGE.CDrillDown", "")
            objAck.DrillDown(TheBook, strKey, True)

            objAck = Nothing
            ' Only this path releases TheBook; the BICore path leaves it set.
            TheBook = Nothing

        End If
        Me.Hide()
        Exit Sub

ErrorHandler:

        ' Any failure, including an unresolved report ID, ends here. The book reference is
        ' released and the form hidden, as on success.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")
        TheBook = Nothing
        Me.Hide()

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Releases the workbook reference so the form no longer holds the book after Cancel.
        TheBook = Nothing
        Me.Hide()

    End Sub

    Private Sub frmDriller_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        _formActivated = True
    End Sub

    ''' <summary>
    ''' Both lists share imgDrill; parameter rows use its "PARAM" key.
    ''' </summary>
    Public Sub SetImageLists()

        lstDrill.LargeImageList = imgDrill
        lstDrill.SmallImageList = imgDrill
        lstParams.LargeImageList = imgDrill
        lstParams.SmallImageList = imgDrill

    End Sub

    Private Sub frmDriller_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        If IsRunningInHostedProcessOtherThanExcel() Then
            ' Parents the form's window into the Excel window of TheBook, so TheBook must be set
            ' before the form loads.
            PutFormIntoExcel(Me.Handle.ToInt32(), TheBook)
        Else
            ' IT bombs in Shell when trying to call it.
        End If
        Call SetImageLists()

        ' Column order fixes the SubItems indexes read elsewhere: 1 is the report ID, 2 the
        ' parameter columns, 3 the source sheet.
        With lstDrill.Columns
            .Add("Description", GRES.COLDESCRIPTION, CInt(VB6.TwipsToPixelsX(1300)))
            .Add("Report ID", GRES.COLREPORTID, CInt(VB6.TwipsToPixelsX(1000)))
            .Add("Parameter Columns", GRES.COLPARAMETERCOLUMNS, CInt(VB6.TwipsToPixelsX(1000)))
            .Add("Source Sheet", GRES.COLSOURCESHEET, CInt(VB6.TwipsToPixelsX(1000)))
            .Add("To Screen", GRES.COLTOSCREEN, CInt(VB6.TwipsToPixelsX(1000)))
            .Add("Defined Name", GRES.COLDEFINEDNAME, CInt(VB6.TwipsToPixelsX(1000)))
        End With

        With lstParams.Columns
            .Add("Param Col", GRES.COLPARMCOL, CInt(VB6.TwipsToPixelsX(1000)))
            .Add("Value", GRES.COLVALUE, CInt(VB6.TwipsToPixelsX(1000)))
        End With

        ' Set the localized form captions

        Me.Text = GRES.FORM_HEADER_TEXT_SEL_DRILL

        cmdAdd.Text = GRES.cmdAdd

        cmdCancel.Text = GRES.cmdCancel

        cmdConfigure.Text = GRES.CMDEDIT

        cmdDelete.Text = GRES.cmdDelete

        cmdOk.Text = GRES.CMDEXECUTE

        lblSelectedRow.Text = GRES.SELECTED_ROW

        ' Runs after the columns exist, because BICore mode sets the widths of columns 0 to 5.
        ReSizeForm()

        ' An item selected by the caller before Load shows its parameters at once. Otherwise
        ' Execute, Edit and Delete stay disabled until a selection is made.
        If lstDrill.SelectedItems.Count > 0 Then
            Call lstDrill_ItemClick(lstDrill.SelectedItems.Item(0))
        Else
            cmdOk.Enabled = False
            cmdConfigure.Enabled = False
            cmdDelete.Enabled = False
        End If

    End Sub

    Public Sub PutDrillerIntoExcel(oBook As Object)
    End Sub

    ' Globals for sorting the Drill Down List or the Params List
    Private m_intSortCol As Integer

    ''' <summary>
    ''' Compares one subitem column as text, ignoring case under the current culture. A row lacking
    ''' that subitem compares as an empty string, and Descending negates the result.
    ''' </summary>
    Private Class DrillColumnSorter
        Implements System.Collections.IComparer
        Private ReadOnly _col As Integer
        Private ReadOnly _order As System.Windows.Forms.SortOrder
        Public Sub New(ByVal col As Integer, ByVal order As System.Windows.Forms.SortOrder)
            _col = col
            _order = order
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim a As System.Windows.Forms.ListViewItem = CType(x, System.Windows.Forms.ListViewItem)
            Dim b As System.Windows.Forms.ListViewItem = CType(y, System.Windows.Forms.ListViewItem)
            ' Sorting on column 4 when an item has only three subitems gives "", which sorts
            ' before any non-empty text in ascending order.
            Dim sa As String = If(_col < a.SubItems.Count, a.SubItems(_col).Text, "")
            Dim sb As String = If(_col < b.SubItems.Count, b.SubItems(_col).Text, "")
            Dim r As Integer = String.Compare(sa, sb, System.StringComparison.CurrentCultureIgnoreCase)
            If _order = System.Windows.Forms.SortOrder.Descending Then r = -r
            Return r
        End Function
    End Class

    Private Sub lstDrill_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lstDrill.ColumnClick

        Dim objHead As System.Windows.Forms.ColumnHeader

        objHead = lstDrill.Columns(eventArgs.Column)

        With lstDrill

            .Sort()

            ' Clicking the same column again toggles the order; a different column starts
            ' ascending. m_intSortCol starts at 0, so a first click on Description toggles the
            ' existing Sorting value.
            If m_intSortCol = objHead.Index Then
                If .Sorting = System.Windows.Forms.SortOrder.Ascending Then
                    .Sorting = System.Windows.Forms.SortOrder.Descending
                Else
                    .Sorting = System.Windows.Forms.SortOrder.Ascending
                End If
            Else
                .Sorting = System.Windows.Forms.SortOrder.Ascending
            End If

            m_intSortCol = objHead.Index
            ' Assigning a new comparer makes the ListView sort again with the chosen column and
            ' order.
            .ListViewItemSorter = New DrillColumnSorter(objHead.Index, .Sorting)

        End With

    End Sub

    Private Sub lstDrill_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDrill.DoubleClick

        If lstDrill.FocusedItem IsNot Nothing Then
            ' Double-click drills only when Execute is enabled, which lstDrill_ItemClick allows
            ' only after it finds the source sheet.
            If cmdOk.Enabled Then Call cmdOk_Click(cmdOk, New System.EventArgs())
        End If
    End Sub

    Private Sub lstDrill_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstDrill.SelectedIndexChanged
        If _formActivated = False Then
            Exit Sub
        End If
        If (sender.SelectedItems.Count > 0) AndAlso (sender.SelectedItems(0) Is Nothing = False) Then
            lstDrill_ItemClick(sender.SelectedItems(0))
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds lstParams from the item's parameter column. The column is split on ";", and each
    ''' part is either a column number, read on the selected row, or a range name resolved by
    ''' GetNamedRangeValue. An item with an empty Tag only disables the action buttons.
    ''' </summary>
    Private Sub lstDrill_ItemClick(ByVal Item As System.Windows.Forms.ListViewItem)

        Dim Arr() As String
        Dim i As Integer
        Dim lstItemP As System.Windows.Forms.ListViewItem
        Dim strValue As String
        Dim varTmp As Object
        Dim strSheetName As String
        Dim objSheet As Excel.Worksheet
        Dim intCurrSelectedRow As Integer

        On Error GoTo ErrorHandler

        Dim sTag As String
        If Item IsNot Nothing Then

            If Item.Tag <> "" Then

                sTag = Item.SubItems(2).Text
                strSheetName = Item.SubItems(3).Text
                'create a new list item object
                If UCase(strSheetName) = "ACTIVESHEET" Or strSheetName = "" Then
                    objSheet = TheBook.ActiveSheet
                Else
                    If DoesSheetExist(TheBook, strSheetName, False) Then
                        objSheet = TheBook.Worksheets(strSheetName)
                    Else
                        ' With the named sheet missing, Execute is disabled and the parameters
                        ' cleared, while Edit and Delete keep their current state.
                        cmdOk.Enabled = False
                        lstParams.Items.Clear()
                        lblSelectedRow.Text = GRES.MISSING_SHEET
                        lblRow.Text = ""
                        GoTo ExitHandler
                    End If
                End If
                Arr = Split(sTag, ";")
                ' Uses the row of the current Excel selection; a multi-row selection gives its
                ' first row.
                intCurrSelectedRow = objSheet.Application.Selection.Row

                With lstParams.Items
                    Call .Clear()

                    For i = LBound(Arr) To UBound(Arr)
                        ' need to check if this is a string range !!!!
                        On Error Resume Next
                        strValue = ""
                        If Not IsNumeric(Arr(i)) Then varTmp = GetNamedRangeValue(Arr(i), objSheet, TheBook, intCurrSelectedRow)
                        If Not IsNumeric(Arr(i)) Then
                            strValue = CStr(GetNamedRangeValue(Arr(i), objSheet, TheBook, intCurrSelectedRow))
                        Else
                            ' For "3;Region", the first parameter reads column C of the selected
                            ' row and the second resolves the name Region.
                            strValue = CStr(objSheet.Cells(objSheet.Application.Selection.Row, CInt(Arr(i))).Value)
                        End If

                        lblSelectedRow.Text = GRES.SELECTED_ROW
                        lblRow.Text = System.Convert.ToString(intCurrSelectedRow)
                        lstItemP = .Add(Arr(i))
                        lstItemP.SubItems.Add(strValue)
                        lstItemP.ImageKey = "PARAM"
                    Next

                End With

                cmdOk.Enabled = True
                cmdConfigure.Enabled = True

                cmdDelete.Enabled = True
            Else
                cmdOk.Enabled = False
                cmdConfigure.Enabled = False
                cmdDelete.Enabled = False

            End If
        End If

ExitHandler:

        Exit Sub

ErrorHandler:

        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub

    ' Handle the system menu for this form
    '
    Private Sub lstDrill_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstDrill.MouseUp

        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = CSng(VB6.PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(VB6.PixelsToTwipsY(eventArgs.Y))

    End Sub

    ''' <summary>
    ''' Opens the configure dialog in add mode with a free name and a default definition. On confirm
    ''' it creates the defined name, adds the list row and appends the code to EVDAVIA_DRILL_SET.
    ''' </summary>
    Sub mnuAdd_Click()

        Dim frmC As frmConfigure
        Dim strServer As String

        On Error GoTo ErrorHandler

        frmC = New frmConfigure

        frmC.TheWorkBook = TheBook

        frmC.DrillCode = GetFreeDrillName(TheBook)

        ' The fields are joined by "||"; for a sheet named Sheet1 this gives "New Drill
        ' Def||1||1||Sheet1||1", since Math.Abs(-1) is 1.
        frmC.DrillDefinition = "New Drill Def" & "||1||1||" & TheBook.ActiveSheet.Name & "||" & System.Math.Abs(-1)

        frmC.AddMode = True
        frmC.StartPosition = Windows.Forms.FormStartPosition.CenterParent
        frmC.ShowDialog(Me)

        If Not frmC.Cancelled Then

            ' A code already used as a defined name is refused, so an add never overwrites an
            ' existing definition.
            If DoesNameExist(frmC.DrillCode, TheBook, False) Then
                MsgBox("The Named Range [" & frmC.DrillCode & "] already exists.", MsgBoxStyle.Information, "Report Tools Add-in")
            Else
                TheBook.Names.Add(frmC.DrillCode, frmC.DrillDefinition)
                itmHit = lstDrill.Items.Add(frmC.DrillCode, "", "")
                itmHit.Tag = frmC.DrillDefinition
                Call DrillItemDisplay(itmHit, frmC.DrillDefinition, frmC.DrillCode)

                If DoesNameExist("EVDAVIA_DRILL_SET", TheBook, False) = True Then
                    ' Appends "||code", so "D1||D2" becomes "D1||D2||D3", the layout
                    ' cmdDelete_Click parses. A newly created list holds just the code, the
                    ' single-entry case it handles separately.
                    TheBook.Names._Default("EVDAVIA_DRILL_SET").Value = NamedRangeToString(TheBook.Names._Default("EVDAVIA_DRILL_SET").Value) & "||" & frmC.DrillCode
                Else
                    TheBook.Names.Add("EVDAVIA_DRILL_SET", frmC.DrillCode)
                End If
            End If

        End If

        frmC.Close()

        frmC = Nothing

        ' Runs whether or not the add succeeded; a Nothing item is ignored by lstDrill_ItemClick.
        lstDrill.FocusedItem = itmHit
        Call lstDrill_ItemClick(itmHit)
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub

    ''' <summary>
    ''' Looks for the name on the given sheet first, then on each workbook sheet in turn, stopping
    ''' at the first match. The column is the range's first column. The row is the range's own row
    ''' for a single-row range, or else the selected row: a name over C2:C100 with row 15 selected
    ''' reads C15. Not found leaves both at 0 and returns Nothing.
    ''' </summary>
    Private Function GetNamedRangeValue(ByVal strRange As String, ByRef oSheet As Object, ByRef TheBook As Object, ByVal CurrSelectedRow As Integer) As Object
        ' drive thought the worksheets looking for the name
        Dim oTargetSheet As Object = oSheet
        Dim iColumn As Integer
        Dim iRow As Integer

        If DoesRangeExist(strRange, oTargetSheet, False) Then

            ' Get the target cell of the named range

            With oTargetSheet.Range(strRange)
                iColumn = CInt(.Column)

                ' Now look at the row. It's the range's row if just one row else the selected row
                If .Rows.Count = 1 Then
                    iRow = CInt(.Row)
                Else
                    iRow = CurrSelectedRow
                End If
            End With

        Else
            For Each oTargetSheet In TheBook.Worksheets
                If DoesRangeExist(strRange, oTargetSheet, False) Then

                    ' Get the target cell of the named range
                    With oTargetSheet.Range(strRange)
                        iColumn = CInt(.Column)

                        ' Now look at the row. It's the range's row if just one row else the selected row
                        If .Rows.Count = 1 Then
                            iRow = CInt(.Row)
                        Else
                            iRow = CurrSelectedRow
                        End If
                    End With
                    Exit For
                End If
            Next

        End If

        If iColumn > 0 And iRow > 0 Then
            GetNamedRangeValue = oTargetSheet.Cells(iRow, iColumn).Value
        End If

    End Function

    ''' <summary>
    ''' Builds one entry per lstParams row from its Value column, numbered from 0 and joined by
    ''' "~~". For values A and B this gives
    ''' "-P{PARAM:0}{/PARAM:0}[_]A[_]Param0~~{PARAM:1}{/PARAM:1}[_]B[_]Param1", and an empty string
    ''' with no rows.
    ''' </summary>
    Private ReadOnly Property BICoreDrillDownParameters As String
        Get
            Dim sParameterString As String
            Dim oItem As System.Windows.Forms.ListViewItem
            Dim iIdx As Integer
            For Each oItem In lstParams.Items
                If iIdx > 0 Then sParameterString = sParameterString & "~~"
                sParameterString = sParameterString & "{PARAM:" & iIdx & "}" & "{/PARAM:" & iIdx & "}[_]" & oItem.SubItems(1).Text & "[_]" & "Param" & iIdx
                iIdx += 1
            Next oItem
            If sParameterString > "" Then sParameterString = "-P" & sParameterString
            BICoreDrillDownParameters = sParameterString
        End Get
    End Property

    ''' <summary>
    ''' A numeric report ID in column 1 is used as is. Any other text is treated as a code looked up
    ''' in the file named by ENG_BI_REPOS_FILE, and a missing name raises an error that reaches the
    ''' handler in cmdOk_Click.
    ''' </summary>
    Private ReadOnly Property BICoreDrillDownreportID(ByVal TheBook As Object) As Integer
        Get
            Dim sRet As String
            Dim oItem As System.Windows.Forms.ListViewItem
            Dim iIdx As Integer
            Dim ReportID As String
            ReportID = lstDrill.FocusedItem.SubItems(1).Text

            If IsNumeric(ReportID) Then
                BICoreDrillDownreportID = CInt(ReportID)
                Exit Property
            Else
                Dim sEncompassFile As String
                If DoesNameExist("ENG_BI_REPOS_FILE", TheBook, False) Then
                    sEncompassFile = NamedRangeToString(TheBook.Names("ENG_BI_REPOS_FILE").Value)
                Else
                    Err.Raise(vbObjectError + 1, , "Named Range ENG_BI_REPOS_FILE does not exist")
                End If

                BICoreDrillDownreportID = GetReportsIDFromCode(ReportID, sEncompassFile)
                Exit Property
            End If
        End Get
    End Property

    ''' <summary>
    ''' Acts only in BICore mode. With the drill list 3000 twips wide and the parameter list 2000,
    ''' the drill list grows by 3000 and the parameter list moves right by 3000 and grows to 3000.
    ''' The extra width is 3000 + 0.5 * 2000 = 4000, so the form widens by 4000, moves left by 2000
    ''' to stay centred, and the buttons move right by 4000.
    ''' </summary>
    Private Sub ReSizeForm()
        Dim DrillColWidthMult As Double
        Dim ParamsColWidthMult As Double
        Dim intDrillWidthInc As Integer
        Dim intExtraWidth As Integer
        ' Should put this into a form resize routine
        On Error Resume Next
        If BICoreMode = True Then
            ' Make the list view wider
            DrillColWidthMult = 2.0#
            ParamsColWidthMult = 1.5#
            intDrillWidthInc = CInt((VB6.PixelsToTwipsX(lstDrill.Width)) * (DrillColWidthMult - 1))
            lstDrill.Width = CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lstDrill.Width)) * (DrillColWidthMult)))
            lstParams.Left = CInt(VB6.TwipsToPixelsX(CInt(VB6.PixelsToTwipsX(lstParams.Left) + intDrillWidthInc)))

            ' Add space for the extra column
            ' Set the width of the columns
            lstDrill.Columns.Item(0).Width = CInt(VB6.TwipsToPixelsX(CInt(2355.024)))
            lstDrill.Columns.Item(1).Width = CInt(VB6.TwipsToPixelsX(CInt(900.2835)))
            lstDrill.Columns.Item(2).Width = CInt(VB6.TwipsToPixelsX(CInt(1590.236)))
            lstDrill.Columns.Item(3).Width = CInt(VB6.TwipsToPixelsX(CInt(1170.142)))
            lstDrill.Columns.Item(4).Width = CInt(VB6.TwipsToPixelsX(CInt(1000.063)))
            lstDrill.Columns.Item(5).Width = CInt(VB6.TwipsToPixelsX(CInt(1289.764)))

            intExtraWidth = CInt(intDrillWidthInc + (ParamsColWidthMult - 1) * VB6.PixelsToTwipsX(lstParams.Width))
            Me.Width = CInt(VB6.TwipsToPixelsX(CDbl(VB6.PixelsToTwipsX(Me.Width)) + intExtraWidth))
            Me.Left = CInt(VB6.TwipsToPixelsX(CDbl(VB6.PixelsToTwipsX(Me.Left)) - intExtraWidth / 2))
            lstParams.Width = CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lstParams.Width)) * ParamsColWidthMult))
            lstParams.Columns.Item(0).Width = CInt(VB6.TwipsToPixelsX(CInt(1000.063)))
            lstParams.Columns.Item(1).Width = CInt(VB6.TwipsToPixelsX(CInt(2640.189)))

            cmdAdd.Left = CInt(VB6.TwipsToPixelsX(CInt(VB6.PixelsToTwipsX(cmdAdd.Left) + intExtraWidth)))
            cmdCancel.Left = CInt(VB6.TwipsToPixelsX(CInt(VB6.PixelsToTwipsX(cmdCancel.Left) + intExtraWidth)))
            cmdConfigure.Left = CInt(VB6.TwipsToPixelsX(CInt(VB6.PixelsToTwipsX(cmdConfigure.Left) + intExtraWidth)))
            cmdDelete.Left = CInt(VB6.TwipsToPixelsX(CInt(VB6.PixelsToTwipsX(cmdDelete.Left) + intExtraWidth)))
            cmdOk.Left = CInt(VB6.TwipsToPixelsX(CInt(VB6.PixelsToTwipsX(cmdOk.Left) + intExtraWidth)))

        End If
    End Sub

    ''' <summary>
    ''' The first-time add runs only after the form is shown, so ShowDialog(Me) can centre the
    ''' configure dialog over it.
    ''' </summary>
    Private Sub frmDriller_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If AddFirstMode Then
            AddFirstMode = False ' Now we have finished first time around
            mnuAdd_Click()
        End If
    End Sub

End Class
