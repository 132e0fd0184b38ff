Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
''' <summary>
''' Wizard form that collects a source account column, a target account column, an insert row and a
''' template row on a workbook, then lists the accounts returned by GetMissingList and inserts the
''' checked ones into the target sheet. Next and Back call SaveState to write the current step's
''' choices into the CAccountAdder held in ParentObject, then change mlngStep and call WizardStep,
''' which rebuilds the controls for the new step. ParentObject and TheBook must be set before the
''' form loads, since Load and every step read them.
''' </summary>
Friend Class frmWizardAddAcc
	Inherits System.Windows.Forms.Form
	'-----------------------------------------------------------
	Public Cancel As Boolean
	''' <summary>
	''' Current wizard step: 1 to 4 select ranges, 5 shows the account list, and 6 inserts and then
	''' falls back to 5. SaveState and WizardStep both branch on it.
	''' </summary>
	Private mlngStep As Integer
	''' <summary>
	''' True when the last move was Next; steps 1 to 4 auto-advance only while it is True.
	''' </summary>
	Private mlngDirectionForward As Boolean
	''' <summary>
	''' Set by Back and not cleared again after Load, so once the user goes back, the auto-advance
	''' in steps 1 to 4 stops and RangeSelectStep is asked to select the default ranges in Excel
	''' instead.
	''' </summary>
	Private mlngManualNavigate As Boolean

	Public Previous As Boolean

    ''' <summary>
    ''' Declared WithEvents so the workbook's BeforeClose can close this form.
    ''' </summary>
    Private WithEvents moBook As Excel.Workbook
	''' <summary>
	''' Rebound when the sheet combo changes and by ConfigureAccountsList; in step 5 it is the
	''' source sheet whose cells feed the list sub items and whose account cells lose their fill in
	''' InsertAccounts.
	''' </summary>
	Private moSourceSheet As Excel.Worksheet
	
	Private mobjParent As CAccountAdder
	
	Private mblnDisplayFriendlyNames As Boolean
	
	''' <summary>
	''' Sheet column numbers of optional named ranges on the source sheet, set by
	''' ConfigureAccountsList; 0 means the name is absent and no list column is built for it.
	''' </summary>
	Private mlngAcctDescCol As Integer
	Private mlngCatCodeCol As Integer
	Private mlngCatDescCol As Integer
	Private mlngTypeCol As Integer
	
	''' <summary>
	''' Result of GetMissingList: a 2-D array whose first index 0 holds the account text and 1 holds
	''' its source sheet row, with the second index running over the entries; Nothing when nothing
	''' came back.
	''' </summary>
	Private mvntToAdd As Object
	
	Private lngXLHWnd As Integer
	
	''' <summary>
	''' Raised while a step is built and while inserted rows are selected, and lowered afterwards.
	''' </summary>
	Private mblnBypassExcelSelectEvent As Boolean
	
	''' <summary>
	''' Guards Activated so WizardStep runs for the first activation only.
	''' </summary>
	Private mblnFirstActivateComplete As Boolean

    ''' <summary>
    ''' Holds the chosen sheets and ranges across steps; SaveState writes it and WizardStep reads it
    ''' back as each step's defaults.
    ''' </summary>
    Public Property ParentObject() As CAccountAdder
        Get
            ParentObject = mobjParent
        End Get
        Set(ByVal Value As CAccountAdder)
            mobjParent = Value
        End Set
    End Property
    Public WriteOnly Property TheBook() As Excel.Workbook
        Set(ByVal Value As Excel.Workbook)
            moBook = Value
        End Set
    End Property

    Private Sub cboSourceSheet_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboSourceSheet.SelectedIndexChanged

        On Error GoTo LocalError

        ' Activating a hidden sheet fails in Excel, so only a visible sheet is brought to the
        ' front.
        moSourceSheet = BindExistingSheet(moBook, cboSourceSheet.Text)
        If moSourceSheet.Visible Then moSourceSheet.Activate()

        Exit Sub
LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")
    End Sub

    Private Sub cboType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboType.SelectedIndexChanged

        On Error GoTo LocalError

        ' The selected index becomes the account type, which GetMissingAccounts passes to
        ' GetMissingList, so the list is recomputed and the filter call then rebuilds it with the
        ' current filter text. Setting SelectedIndex in step 5 also fires this handler.
        Dim strIndex As String = cboType.SelectedIndex
        ParentObject.AccountType = strIndex
        GetMissingAccounts()
        txtFilterAcc_TextChanged(txtFilterAcc.Item(0), New System.EventArgs())

        Exit Sub

LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")

    End Sub

    Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click

        On Error GoTo LocalError


        ' SaveState runs before mlngStep changes, so a validation error jumps to LocalError and
        ' the wizard stays on its step; the manual flag is already set by then.
        mlngManualNavigate = True
        SaveState()
        mlngDirectionForward = False
        mlngStep = mlngStep - 1
        WizardStep()

        Exit Sub
LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        On Error GoTo LocalError
        ' Public flag the caller can read after the form closes to tell a cancel from a finish.
        Cancel = True
        Me.Close()
        Exit Sub
LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")

    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        On Error GoTo LocalError

        ' Same order as Back: an error in SaveState stops here before the step advances. At step 5
        ' this moves to 6, which inserts the checked accounts.
        SaveState()
        mlngDirectionForward = True
        mlngStep = mlngStep + 1
        WizardStep()

        Exit Sub
LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")

    End Sub
    ''' <summary>
    ''' Replaces "{0}", "{1}", ... with the arguments in order by plain text replacement. Example:
    ''' "{0} row {1}" with "Target" and "5" gives "Target row 5". With no arguments the loop does
    ''' not run and the format comes back unchanged.
    ''' </summary>
    Private Function StringDotFormat(ByVal strFormat As String, ByVal ParamArray aryPlaceHolders() As Object) As String

        Dim intPlaceHolderIndex As Short
        StringDotFormat = strFormat
        For intPlaceHolderIndex = LBound(aryPlaceHolders) To UBound(aryPlaceHolders)
            StringDotFormat = Replace(StringDotFormat, "{" & intPlaceHolderIndex & "}", aryPlaceHolders(intPlaceHolderIndex))
        Next

    End Function


    Private Sub frmWizardAddAcc_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo LocalError

        Dim XLapp As String
        Dim frm As System.Windows.Forms.Form

        ' Wizard state is reset here, but the first step is not drawn until the first Activated
        ' event.
        mlngStep = 1
        mlngDirectionForward = True
        mlngManualNavigate = False
        Previous = False

        'Assign text values from Global Resource File to all control labels to ensure that correct caption is shown
        Me.Text = GRES.FORM_HEADER_TEXT_ADD_ACC_WIZ
        fraSelectRange.Text = GRES.GROUP_BOX_RANGE
        Label7.Text = GRES.LBLWORKSHEET & ":"
        lblRange.Text = GRES.lblRange & ":"
        lblStep.Text = GRES.lblStep
        cmdBack.Text = GRES.cmdBack
        cmdOk.Text = GRES.CMD_NEXT
        cmdCancel.Text = GRES.cmdCancel
        fraAddAcc.Text = GRES.GROUP_BOX_MISSING_ACC
        cmdSelectAll.Text = GRES.cmdSelectAll
        cmdClearAll.Text = GRES.cmdClearAll
        lblInsertRow.Text = GRES.lblInsertRow & ":"
        chkHighlight.Text = GRES.chkHighlight
        lblSelectTip.Text = GRES.lblSelectTip

        lblMissingAcc.Text = GRES.LBLMISSINGACCOUNT
        lblInstruct.Text = GRES.lblInstruct

        'Position the fraSelectRange and fraAddAcc groupboxes --> Both have identical size and position, so frmSetup can be resized for both every time
        fraAddAcc.Top = fraSelectRange.Top
        fraAddAcc.Left = fraSelectRange.Left
        fraAddAcc.Width = fraSelectRange.Width
        fraAddAcc.Height = fraSelectRange.Height

        ' Form height is set to reach 50 units below the Next button.
        Me.Height = cmdOk.Top + cmdOk.Height + 50

        ' The Excel window caption is used to find the host window for parenting and centering.
        XLapp = moBook.Application.Caption

        PutFormIntoExcel(Me.Handle.ToInt32, XLapp)
        frm = Me
        CenterFormInExcel(frm, XLapp)

        ' arsRange is the shared selector for steps 1 to 4; arsInsertRow is the row selector shown
        ' in step 5.
        arsRange.DisplayFriendlyNames = True
        arsRange.TheWorkBook = moBook

        arsInsertRow.DisplayFriendlyNames = True
        arsInsertRow.SelectRangeType = CRangeSelector.eRangeSelectType.eRow
        arsInsertRow.TheWorkBook = moBook

        Exit Sub
LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")

    End Sub
    '===============================================================================

    '================================================================================
    ' Procedure : RangeSelectStep
    ' Called by : WizardStep
    '================================================================================
    Public Sub RangeSelectStep(ByVal wizardStep As Integer, ByVal Message As String, ByVal RangeSelectType As CRangeSelector.eRangeSelectType, Optional ByVal Title As String = "", Optional ByVal DefaultSheet As String = "", Optional ByVal LockSheetSelection As Boolean = False, Optional ByVal DefaultRange As String = "", Optional ByVal DefaultRangeFriendly As String = "", Optional ByVal OmitSheets As Object = Nothing, Optional ByRef AttemptSelectDefaultRanges As Boolean = False)

        ' Standard housekeeping code. Turn off the relevant groupboxes, and
        ' also the message label (if any) and initialize for the specific step.
        ' Then show the basic controls relevant to this step, and initialize
        ' to the values passed in the call to the subroutine

        Dim ctl As System.Windows.Forms.Control
        Dim strMessage As String

        ' Records the step so SaveState knows which properties to write.
        mlngStep = wizardStep

        ' Only group boxes placed directly on the form are hidden; the step then shows
        ' fraSelectRange again.
        For Each ctl In Me.Controls
            If TypeOf ctl Is System.Windows.Forms.GroupBox Then
                ctl.Visible = False
            End If
        Next ctl
        ' OmitSheets keeps the named sheets out of the list; step 2 uses it to exclude "Lookup".
        FillComboWithSheets(moBook, cboSourceSheet, DefaultSheet, OmitSheets, Nothing)
        lblRange.Text = ParentObject.RangeSelectTypeDesc(RangeSelectType)

        'Lock userselectable sheet list when this is specified in WizardStep
        If LockSheetSelection Then
            ' DropDownList stops typing a sheet name, and the combo is also disabled, so steps 3
            ' and 4 stay on the target sheet chosen in step 2.
            cboSourceSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Else
            cboSourceSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        End If

        cboSourceSheet.Enabled = Not LockSheetSelection

        arsRange.SelectRangeType = RangeSelectType
        arsRange.RangeAddress = DefaultRange
        arsRange.RangeAddressFriendly = DefaultRangeFriendly

        'OK, now set up and show the basic controls.  In this case, they are
        'a passed message (the step is in the caption of lblStep),
        ' the title in the Form caption, the O/K and Back buttons.
        With fraSelectRange
            .Visible = True
        End With
        lblSelectRange.Text = Message
        lblSelectRange.Visible = True
        ' The tip resource has a {0} placeholder filled with the description of the range kind.
        strMessage = StringDotFormat(GRES.lblSelectTip, ParentObject.RangeSelectTypeDesc(RangeSelectType))

        lblSelectTip.Text = strMessage

        ' For example, step 3 with title T shows "3. T".
        lblStep.Text = mlngStep & ". " & Title
        lblStep.Visible = True
        picQuestion.Visible = False
        ' Back is hidden on step 1, so Back cannot take mlngStep below 1.
        cmdBack.Visible = (wizardStep > 1)
        cmdOk.Enabled = True
        cmdOk.Text = GRES.CMD_NEXT
        ' The string comparison > "" is True only for a non-empty title.
        If Title > "" Then Me.Text = Title

        ' The default range is selected in Excel only on request and when both the sheet and the
        ' range are known; WizardStep passes mlngManualNavigate here, so this happens after the
        ' user has gone Back.
        If AttemptSelectDefaultRanges And DefaultSheet > "" And DefaultRange > "" Then
            AttemptSelectRange(moBook, DefaultSheet, DefaultRange)
        End If

    End Sub
    '===============================================================================
    ' Procedure : MsgBoxForeFront
    ' Called by :
    ' Purpose   : Displays a message box
    ' Notes     :
    '===============================================================================
    Private Function MsgBoxForeFront(ByVal Msg As String, Optional ByVal MsgFlags As Integer = 0, Optional ByVal Title As String = "") As Object

        ' Thin wrapper around MsgBox that returns its result; every error handler in the form uses
        ' it.
        MsgBoxForeFront = MsgBox(Msg, MsgFlags, Title)

    End Function
    '***************************************************************************
    'Purpose:   Core function that handles each step of the Wizard,
    '           using RangeSelectStep for the range selection steps
    '===============================================================================
    Public Function WizardStep() As Object
        '-----------------------------------------------------------------------------------
        '   We only use the Next >> and Back << for the Wizard, and cancel closes
        '   everything. This simplifies the coding of Wizard to a major extent, thanks to the clean
        '   modularization of the Wizard code.
        '------------------------------------------------------------------------------------

        Dim strMessage As String
        ' Raised for the duration of the step setup and lowered near the end of this function.
        mblnBypassExcelSelectEvent = True
        ''''''''''''''''''
        '   STEP #1
        '''''''''''''''''
        If mlngStep = 1 Then
            strMessage = GRES.MSG_SELECT_SOURCE_LOOKUP
            strMessage = Replace(strMessage, "\n\l", vbNewLine & vbNewLine)
            RangeSelectStep(mlngStep, strMessage, CRangeSelector.eRangeSelectType.eColumn, GRES.MSG_SELECT_SOURCE_LOOKUP_HEADER, ParentObject.SourceAccSheet, False, ParentObject.SourceAccRange, ParentObject.SourceAccRangeFriendly, Nothing, mlngManualNavigate)
            ' Auto-advance: a forward move into step 1 that finds sheet "Lookup" with column $A:$A
            ' already set presses Next by code, which calls SaveState and WizardStep again nested
            ' inside this call. Steps can cascade this way, e.g. 1 to 2 to 3, when each step's
            ' defaults pass its test.
            If cboSourceSheet.Text = "Lookup" And arsRange.RangeAddress = "$A:$A" And mlngDirectionForward And Not mlngManualNavigate Then cmdOk_Click(cmdOk, New System.EventArgs())
            '''''''''''''''''''
            '   STEP #2
            '''''''''''''''''
        ElseIf mlngStep = 2 Then

            ' "Lookup" is left out of the sheet list when picking the target column.
            RangeSelectStep(mlngStep, GRES.MSG_SELECT_TARGET_SHEET, CRangeSelector.eRangeSelectType.eColumn, GRES.MSG_SELECT_TARGET_SHEET_HEADER, ParentObject.TargetAccSheet, False, ParentObject.TargetAccRange, ParentObject.TargetAccRangeFriendly, New Object() {"Lookup"}, mlngManualNavigate)
            ' Step 2 auto-advances only when the chosen sheet is neither "Lookup" nor empty and
            ' column $A:$A is set.
            If Not modGeneral.IsIn(New Object() {"Lookup", ""}, cboSourceSheet.Text) And arsRange.RangeAddress = "$A:$A" And mlngDirectionForward And Not mlngManualNavigate Then cmdOk_Click(cmdOk, New System.EventArgs())
            '''''''''''''''''
            '   STEP #3
            '''''''''''''''''
        ElseIf mlngStep = 3 Then
            strMessage = GRES.MSG_SELECT_INSERT_TARGET
            strMessage = Replace(strMessage, "\n\l", vbNewLine & vbNewLine)
            ' Steps 3 and 4 lock the sheet to the target sheet and pick a whole row; each
            ' auto-advances once a row address is present.
            RangeSelectStep(mlngStep, strMessage, CRangeSelector.eRangeSelectType.eRow, GRES.MSG_SELECT_INSERT_TARGET_HEADER, ParentObject.TargetAccSheet, True, ParentObject.TargetRowPaste, ParentObject.TargetRowPasteFriendly, Nothing, mlngManualNavigate)
            If arsRange.RangeAddress > "" And mlngDirectionForward And Not mlngManualNavigate Then cmdOk_Click(cmdOk, New System.EventArgs())
            '''''''''''''''''
            '   STEP #4
            '''''''''''''''''
        ElseIf mlngStep = 4 Then
            strMessage = GRES.MSG_SELECT_COPY_TARGET
            strMessage = Replace(strMessage, "\n\l", vbNewLine & vbNewLine)
            RangeSelectStep(mlngStep, strMessage, CRangeSelector.eRangeSelectType.eRow, GRES.MSG_SELECT_COPY_TARGET_HEADER, ParentObject.TargetAccSheet, True, ParentObject.TargetRowCopy, ParentObject.TargetRowCopyFriendly, Nothing, mlngManualNavigate)
            If arsRange.RangeAddress > "" And mlngDirectionForward And Not mlngManualNavigate Then cmdOk_Click(cmdOk, New System.EventArgs())
            '''''''''''''''''
            '   STEP #5
            '''''''''''''''''
        ElseIf mlngStep = 5 Then
            ' ConfigureAccountsList must run before GetMissingAccounts, because it sets the column
            ' numbers and moSourceSheet that list building and filtering read.
            ConfigureAccountsList()
            ' When AccountType is not -1, the stored index is put back into the combo.
            If ParentObject.AccountType <> -1 Then
                cboType.SelectedIndex = ParentObject.AccountType
            End If

            GetMissingAccounts()
            ' Rebuilds the list through the filter boxes, so filter text typed earlier is applied
            ' to the fresh result.
            txtFilterAcc_TextChanged(txtFilterAcc.Item(0), New System.EventArgs())

            ' The insert row selector starts at the row chosen in step 3; SaveState at step 5
            ' writes it back, so the row InsertAccounts uses can be changed here.
            arsInsertRow.RangeAddressFriendly = ParentObject.TargetRowPasteFriendly
            arsInsertRow.RangeAddress = ParentObject.TargetRowPaste

            'Show Insert Missing Accounts Dialog
            fraAddAcc.Visible = True

            'Process Instructions
            cmdOk.Text = GRES.CMD_INSERT_CAPTION
            ' Disabled until an item is checked; ItemCheck and Select All can turn it back on.
            cmdOk.Enabled = False
            Me.Text = GRES.MSG_SELECT_INSERT_ACCOUNTS
            strMessage = GRES.LBLMISSINGACCOUNT
            ' The missing-account label fills {0} with the target sheet and {1} with the copy row
            ' text.
            strMessage = StringDotFormat(strMessage, ParentObject.TargetAccSheet, ParentObject.TargetRowCopyFriendly)
            strMessage = Replace(strMessage, "\n\l", vbNewLine)
            lblMissingAcc.Text = strMessage

            strMessage = GRES.lblInstruct
            strMessage = StringDotFormat(strMessage, GRES.MSG_INSTRUCT_ROW)
            lblInstruct.Text = strMessage

            AttemptSelectRange(moBook, ParentObject.TargetAccSheet, ParentObject.TargetRowPaste)

        ElseIf mlngStep = 6 Then
            ' Step 6 has no page of its own: it inserts, then steps back to 5 and redraws, so the
            ' list is recomputed after the insert and the user can insert again.
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            InsertAccounts()
            Me.Cursor = System.Windows.Forms.Cursors.Default

            mlngStep = mlngStep - 1
            WizardStep()

        Else
            ' Any other step number closes the form.
            Me.Close()
        End If

        mblnBypassExcelSelectEvent = False

        ' Returns focus to the Excel window, found by its caption, after each step.
        AppActivate(moBook.Application.Caption)


    End Function

    ''' <summary>
    ''' Writes the current step's selections into ParentObject. An empty sheet combo raises an error
    ''' on every step, including 5; the calling handler shows it as a message, and because callers
    ''' change mlngStep only after this returns, the wizard stays where it is.
    ''' </summary>
    Private Sub SaveState()

        With ParentObject
            'Map each step to an object property
            'Raise an error when a validation error is found in the current step
            If Not cboSourceSheet.Text > "" Then
                Err.Raise(vbObjectError, "", GRES.MSG_SELECT_SOURCE_SHEET)
            Else
                If mlngStep = 1 Then
                    .SourceAccSheet = cboSourceSheet.Text
                    .SourceAccRange = arsRange.RangeAddress
                    .SourceAccRangeFriendly = arsRange.RangeAddressFriendly
                ElseIf mlngStep = 2 Then
                    .TargetAccSheet = cboSourceSheet.Text
                    .TargetAccRange = arsRange.RangeAddress
                    .TargetAccRangeFriendly = arsRange.RangeAddressFriendly
                ElseIf mlngStep = 3 Then
                    .TargetRowPaste = arsRange.RangeAddress
                    .TargetRowPasteFriendly = arsRange.RangeAddressFriendly
                ElseIf mlngStep = 4 Then
                    .TargetRowCopy = arsRange.RangeAddress
                    .TargetRowCopyFriendly = arsRange.RangeAddressFriendly
                ElseIf mlngStep = 5 Then
                    ' Step 5 overwrites the paste row with the insert row selector, and
                    ' InsertAccounts reads it in step 6.
                    .TargetRowPaste = arsInsertRow.RangeAddress
                    .TargetRowPasteFriendly = arsInsertRow.RangeAddressFriendly
                End If
            End If
        End With

    End Sub
    ''' <summary>
    ''' Binds the source and target sheets by name, turns the saved column ranges into column
    ''' numbers, stores GetMissingList's result in mvntToAdd and fills the list from it. If either
    ''' sheet cannot be bound, the list is left empty and mvntToAdd is not reassigned.
    ''' </summary>
    Private Sub GetMissingAccounts()

        Dim lngListItem As Integer
        Dim varMissing As Object
        Dim lngFromRow As Integer
        Dim blnBackSheet As Boolean
        Dim objAddItem As System.Windows.Forms.ListViewItem
        Dim strFromColumn As String
        Dim strFromSheet As String
        Dim strToColumn As String
        Dim strToSheet As String
        Dim objToSheet As Excel.Worksheet
        Dim objFromSheet As Excel.Worksheet
        Dim lngFromColumn As Integer
        Dim lngToColumn As Integer


        lstMissingAccts.Items.Clear()


        strFromColumn = Trim(ParentObject.SourceAccRange)
        strFromSheet = ParentObject.SourceAccSheet
        strToColumn = Trim(ParentObject.TargetAccRange)
        strToSheet = ParentObject.TargetAccSheet


        objToSheet = BindExistingSheet(moBook, strToSheet)
        objFromSheet = BindExistingSheet(moBook, strFromSheet)

        If Not objFromSheet Is Nothing And Not objToSheet Is Nothing Then
            blnBackSheet = objFromSheet.Visible

            varMissing = moBook.ActiveSheet

            lngFromColumn = GetRangeColIndex(objFromSheet, strFromColumn)
            lngToColumn = GetRangeColIndex(objToSheet, strToColumn)

            ' The chosen account type is passed as the last argument of GetMissingList.
            lngFromRow = ParentObject.AccountType


            mvntToAdd = GetMissingList(objFromSheet, objToSheet, lngFromColumn, lngToColumn, lngFromColumn, lngToColumn, Nothing, New Object() {""}, 10, False, lngFromRow)


            If Not IsNothing(mvntToAdd) Then
                ' Entries with no account text are skipped; each item keeps its source row in Tag
                ' so InsertAccounts can point formulas at it.
                For lngListItem = LBound(mvntToAdd, 2) To UBound(mvntToAdd, 2)
                    If mvntToAdd(0, lngListItem) Is Nothing Then
                        GoTo NextItem
                    Else
                        ''Key and Text are required fields
                        objAddItem = lstMissingAccts.Items.Add(mvntToAdd(0, lngListItem))
                    End If

                    ' Sub items are added in the order type, description, category code, category
                    ' description, matching the column order built by ConfigureAccountsList; any
                    ' absent column is skipped.
                    If mlngTypeCol > 0 Then
                        objAddItem.SubItems.Add(objFromSheet.Cells(mvntToAdd(1, lngListItem), mlngTypeCol).Text)
                    End If

                    If mlngAcctDescCol > 0 Then
                        objAddItem.SubItems.Add(objFromSheet.Cells(mvntToAdd(1, lngListItem), mlngAcctDescCol).Text)
                    End If

                    If mlngCatCodeCol > 0 Then
                        objAddItem.SubItems.Add(objFromSheet.Cells(mvntToAdd(1, lngListItem), mlngCatCodeCol).Text)
                    End If

                    If mlngCatDescCol > 0 Then
                        objAddItem.SubItems.Add(objFromSheet.Cells(mvntToAdd(1, lngListItem), mlngCatDescCol).Text)
                    End If

                    objAddItem.Tag = mvntToAdd(1, lngListItem)
NextItem:
                Next lngListItem
            Else

            End If

        End If


    End Sub
    ''' <summary>
    ''' Rebuilds the list columns from named ranges on the source sheet. The account code column
    ''' comes first, then one column for each of "Type", "GL_Account_Description", "GL_Cat_Code" and
    ''' "GL_Cat_Description" that exists, with the sheet column numbers recorded for later cell
    ''' reads. One filter box is then placed above each column.
    ''' </summary>
    Private Sub ConfigureAccountsList()
        Dim objCol As System.Windows.Forms.ColumnHeader
        Dim lngWidth As Integer


        'Config Combo
        cboType.Visible = False
        cboType.Items.Clear()


        cboType.Items.Add(GRES.CBOTYPE_ITEM1)
        cboType.Items.Add(GRES.CBOTYPE_ITEM2)
        cboType.Items.Add(GRES.CBOTYPE_ITEM3)

        'Clear Existing Headers
        lstMissingAccts.Columns.Clear()
        lstMissingAccts.Items.Clear()

        If ParentObject.SourceAccSheet <> "" Then
            moSourceSheet = BindExistingSheet(moBook, ParentObject.SourceAccSheet)

            If DoesRangeExist("Type", moSourceSheet, False) Then
                cboType.Visible = True
            Else
                cboType.Visible = False
            End If

            ' Reset first, so a name removed since the last visit leaves no stale column number.
            mlngTypeCol = 0
            mlngAcctDescCol = 0
            mlngCatCodeCol = 0
            mlngCatDescCol = 0

            'Enum Next Field and Make Header
            lstMissingAccts.Columns.Add("Acct Code", GRES.COL_ACC_CODE, 80)
            If DoesRangeExist("Type", moSourceSheet, False) Then
                mlngTypeCol = moSourceSheet.Range("Type").Column
                lstMissingAccts.Columns.Add("Type", GRES.COL_ACCT_TYPE, 40)
            End If
            'Enum Next Field and Make Header
            If DoesRangeExist("GL_Account_Description", moSourceSheet, False) Then
                mlngAcctDescCol = moSourceSheet.Range("GL_Account_Description").Column
                lstMissingAccts.Columns.Add("Acct Desc", GRES.COL_ACCT_DESC, 90)
            End If
            'Enum Next Field and Make Header
            If DoesRangeExist("GL_Cat_Code", moSourceSheet, False) Then
                mlngCatCodeCol = moSourceSheet.Range("GL_Cat_Code").Column
                lstMissingAccts.Columns.Add("Cat Code", GRES.COL_ACCT_CAT_CODE, 50)
            End If
            'Enum Next Field and Make Header
            If DoesRangeExist("GL_Cat_Description", moSourceSheet, False) Then
                mlngCatDescCol = moSourceSheet.Range("GL_Cat_Description").Column
                lstMissingAccts.Columns.Add("Cat Desc", GRES.COL_ACCT_CAT_DESC, 90)
            End If

            'Anchor Filter Textbox to First Column in List
            txtFilterAcc.Item(0).Width = lstMissingAccts.Columns.Item(0).Width
            'Anchor Combobox to Type Column
            If mlngTypeCol > 0 Then
                cboType.Width = lstMissingAccts.Columns.Item("Type").Width
                cboType.Left = lstMissingAccts.Columns.Item(0).Width + lstMissingAccts.Left
            End If

            ' Highlight clearing is switched on only when the source sheet has the name
            ' "Lookup_GL_Account"; the box is hidden in both cases, so the user cannot change it.
            If DoesRangeExist("Lookup_GL_Account", moSourceSheet, False) Then
                chkHighlight.CheckState = System.Windows.Forms.CheckState.Checked
                chkHighlight.Visible = False
            Else
                chkHighlight.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkHighlight.Visible = False
            End If

            'Place fields in Required Order

            lngWidth = 0
            ' One filter text box per list column, laid side by side above the headers. Example:
            ' widths 80, 40 and 90 give left offsets 0, 81 and 122 from the list's left edge,
            ' since each column adds a gap of one unit.
            For Each objCol In lstMissingAccts.Columns
                ' Boxes beyond the control array's current upper bound are loaded; existing ones
                ' are reused.
                If objCol.Index > 0 And txtFilterAcc.UBound < objCol.Index Then
                    txtFilterAcc.Load(CShort(objCol.Index))
                End If

                With txtFilterAcc.Item(CShort(objCol.Index))
                    .Width = objCol.Width
                    .Left = lstMissingAccts.Left + lngWidth
                    .Top = lstMissingAccts.Top - .Height()
                    .Visible = True
                End With

                lngWidth = lngWidth + objCol.Width + 1
            Next objCol
        Else
            ' Without a source sheet there is nothing to read, so the columns stay cleared and the
            ' type combo is hidden.
            moSourceSheet = Nothing
            cboType.Visible = False
        End If

    End Sub
    Private Sub frmWizardAddAcc_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Gives the form's window a zero parent as the form closes.
        SetParent(Me.Handle.ToInt32, 0)

        arsRange.TheWorkBook = moBook
        arsInsertRow.TheWorkBook = moBook

    End Sub
    Private Sub lstMissingAccts_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lstMissingAccts.ColumnClick

        ' Static keeps the last sorted column index between clicks; it starts at 0.
        Static lngLastSort As Integer
        Dim objColumn As System.Windows.Forms.ColumnHeader

        objColumn = lstMissingAccts.Columns.Item(eventArgs.Column)


        On Error GoTo LocalError

        ' A new comparer is made on each click; setting Sorting below triggers the sort, and the
        ' comparer reads Sorting to decide the direction.
        lstMissingAccts.ListViewItemSorter = New ListViewColumnSorter(objColumn.Index, lstMissingAccts)


        ' Clicking the same column again toggles the direction, and clicking another column starts
        ' ascending. Example: clicking column 2 twice gives ascending, then descending.
        If lngLastSort = objColumn.Index Then
            If lstMissingAccts.Sorting = System.Windows.Forms.SortOrder.Ascending Then
                lstMissingAccts.Sorting = System.Windows.Forms.SortOrder.Descending
            Else
                lstMissingAccts.Sorting = System.Windows.Forms.SortOrder.Ascending
            End If
        Else
            lstMissingAccts.Sorting = System.Windows.Forms.SortOrder.Ascending
        End If

        lngLastSort = objColumn.Index


        Exit Sub
LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")
    End Sub

    Private Sub lstMissingAccts_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles lstMissingAccts.ItemCheck

        ' ItemCheck fires before the item's Checked changes, so on uncheck the item is passed to
        ' AreAnyListItemsChecked, whose result decides whether Next stays enabled.
        If eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then
            cmdOk.Enabled = True
        Else
            cmdOk.Enabled = AreAnyListItemsChecked(lstMissingAccts, lstMissingAccts.Items.Item(eventArgs.Index))
        End If

    End Sub

    ''' <summary>
    ''' Dropping the reference and closing keeps the form from using a workbook that is closing;
    ''' Cancel is left unchanged, so Excel goes on closing.
    ''' </summary>
    Private Sub moBook_BeforeClose(ByRef Cancel As Boolean) Handles moBook.BeforeClose
        moBook = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from mvntToAdd, keeping the entries that pass every filter box;
    ''' GetMissingAccounts' callers also call it directly, with box 0 as the sender.
    ''' </summary>
    Private Sub txtFilterAcc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFilterAcc.TextChanged

        Dim int As Short = txtFilterAcc.GetIndex(CType(eventSender, System.Windows.Forms.TextBox))
        Dim lngMissingRow As Short
        Dim objAddItem As System.Windows.Forms.ListViewItem
        Dim strType As String
        Dim strAcctCCCode As String
        Dim strAcctDesc As String = ""
        Dim strAcctCatCode As String = ""
        Dim strAcctCatDesc As String = ""
        ' Box indexes follow the list columns. With a Type column, box 2 filters the description,
        ' box 3 the category code and box 4 the category description; without one (intOff 1) they
        ' shift to 1, 2 and 3. A box that does not exist drops its test.
        Dim intOff As Short = If(mlngTypeCol > 0, 0, 1)

        On Error GoTo LocalError

        lstMissingAccts.Items.Clear()

        If Not IsNothing(mvntToAdd) Then
            For lngMissingRow = 0 To CShort(UBound(mvntToAdd, 2))
                strType = mvntToAdd(0, lngMissingRow)
                If mlngTypeCol > 0 Then
                    strAcctCCCode = moSourceSheet.Cells(mvntToAdd(1, lngMissingRow), mlngTypeCol).Text
                End If

                If mlngAcctDescCol > 0 Then
                    strAcctDesc = moSourceSheet.Cells(mvntToAdd(1, lngMissingRow), mlngAcctDescCol).Text
                End If

                If mlngCatCodeCol > 0 Then
                    strAcctCatCode = moSourceSheet.Cells(mvntToAdd(1, lngMissingRow), mlngCatCodeCol).Text
                End If

                If mlngCatDescCol > 0 Then
                    strAcctCatDesc = moSourceSheet.Cells(mvntToAdd(1, lngMissingRow), mlngCatDescCol).Text
                End If


                'Filter List
                If UCase(strType) Like UCase(Replace(txtFilterAcc.Item(0).Text, "%", "*") & "*") And (txtFilterAcc.UBound < 2 - intOff OrElse UCase(strAcctDesc) Like UCase(Replace(txtFilterAcc.Item(CShort(2 - intOff)).Text, "%", "*") & "*")) And (txtFilterAcc.UBound < 3 - intOff OrElse UCase(strAcctCatCode) Like UCase(Replace(txtFilterAcc.Item(CShort(3 - intOff)).Text, "%", "*") & "*")) And (txtFilterAcc.UBound < 4 - intOff OrElse UCase(strAcctCatDesc) Like UCase(Replace(txtFilterAcc.Item(CShort(4 - intOff)).Text, "%", "*") & "*")) Then
                    If mvntToAdd(0, lngMissingRow) Is Nothing Then
                        GoTo NextAccount
                    Else
                        ''Key and Text are required fields
                        objAddItem = lstMissingAccts.Items.Add(mvntToAdd(0, lngMissingRow))
                    End If

                    If mlngTypeCol > 0 Then
                        objAddItem.SubItems.Add(moSourceSheet.Cells(mvntToAdd(1, lngMissingRow), mlngTypeCol).Text)
                    End If

                    If mlngAcctDescCol > 0 Then
                        objAddItem.SubItems.Add(moSourceSheet.Cells(mvntToAdd(1, lngMissingRow), mlngAcctDescCol).Text)
                    End If


                    If mlngCatCodeCol > 0 Then
                        objAddItem.SubItems.Add(moSourceSheet.Cells(mvntToAdd(1, lngMissingRow), mlngCatCodeCol).Text)
                    End If

                    If mlngCatDescCol > 0 Then
                        objAddItem.SubItems.Add(moSourceSheet.Cells(mvntToAdd(1, lngMissingRow), mlngCatDescCol).Text)
                    End If

                    ' Tag keeps the source row for InsertAccounts.
                    objAddItem.Tag = mvntToAdd(1, lngMissingRow)

                End If

NextAccount:
            Next lngMissingRow
        End If

        Exit Sub
LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")
    End Sub

    Private Sub cmdClearAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClearAll.Click

        Dim lngMissingRow As Short

        On Error GoTo LocalError

        If lstMissingAccts.Items.Count > 0 Then
            For lngMissingRow = 0 To lstMissingAccts.Items.Count - 1
                lstMissingAccts.Items(lngMissingRow).Checked = False
            Next lngMissingRow
        End If
        ' Once every item is unchecked there is nothing to insert, so Next is disabled directly.
        cmdOk.Enabled = False

        Exit Sub
LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")

    End Sub

    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click

        Dim lngMissingRow As Short

        On Error GoTo LocalError

        If lstMissingAccts.Items.Count > 0 Then
            For lngMissingRow = 0 To lstMissingAccts.Items.Count - 1
                lstMissingAccts.Items(lngMissingRow).Checked = True
            Next lngMissingRow
        End If
        ' Next is left to AreAnyListItemsChecked, with no item to exclude.
        cmdOk.Enabled = AreAnyListItemsChecked(lstMissingAccts, Nothing)

        Exit Sub
LocalError:
        MsgBoxForeFront(Err.Description, vbExclamation, "Report Tools Add-in")

    End Sub

    ''' <summary>
    ''' For each checked item in list order, inserts a row at the paste row of the target sheet,
    ''' copies the template row into it, and rewrites references to the source sheet so they point
    ''' at the account's source row. Only items visible under the current filter can be inserted.
    ''' Afterwards the inserted items are removed from the list and the new rows are selected.
    ''' </summary>
    Private Sub InsertAccounts()

        Dim lngItems As Integer
        Dim lngInsertTotal As Integer

        Dim objRange As Excel.Range
        Dim objToSheet As Excel.Worksheet
        Dim objFromSheet As Excel.Worksheet

        Dim strFromSheet As String
        Dim lngCell As Integer
        Dim lngAcctCol As Integer
        Dim lngPasteRow As Integer
        Dim strFormula As String
        Dim lngCopyRow As Integer
        Dim lngStartPos As Integer
        Dim lngEndPos As Integer
        Dim lngFirstCol As Integer
        Dim lngLastCol As Integer
        Dim lngAcctRow As Integer
        Dim strSheetRef As String

        strFromSheet = ParentObject.SourceAccSheet

        'Start Filling in the Gaps
        objToSheet = BindExistingSheet(moBook, ParentObject.TargetAccSheet)
        objFromSheet = BindExistingSheet(moBook, ParentObject.SourceAccSheet)
        lngAcctCol = GetRangeColIndex(objFromSheet, ParentObject.SourceAccRange)
        lngPasteRow = GetRangeRowIndex(objToSheet, ParentObject.TargetRowPaste)
        lngCopyRow = GetRangeRowIndex(objToSheet, ParentObject.TargetRowCopy)

        'Add Items
        If lstMissingAccts.Items.Count > 0 Then
            For lngItems = 0 To lstMissingAccts.Items.Count - 1
                If lstMissingAccts.Items.Item(lngItems).Checked Then


                    lngInsertTotal = lngInsertTotal + 1

                    ' Inserting at the paste row pushes every row from there down by one.
                    moBook.Worksheets(ParentObject.TargetAccSheet).Rows(lngPasteRow).Insert(Shift:=Excel.XlDirection.xlDown)

                    ' A template row at or below the paste row has moved down. Example: with paste
                    ' row 10, copy row 12 becomes 13, while copy row 8 stays 8.
                    If lngCopyRow >= lngPasteRow Then lngCopyRow = lngCopyRow + 1


                    CopyRowToRow(moBook, ParentObject.TargetAccSheet, lngCopyRow, lngPasteRow)


                    'Update Copied Formulae
                    lngFirstCol = objToSheet.UsedRange.Column
                    ' Column span of the used range; a used range starting at column 2 with 5
                    ' columns gives columns 2 to 6.
                    lngLastCol = objToSheet.UsedRange.Columns.Count + objToSheet.UsedRange.Column - 1

                    lngAcctRow = CInt(lstMissingAccts.Items.Item(lngItems).Tag)

                    For lngCell = lngFirstCol To lngLastCol
                        strFormula = objToSheet.Cells(lngPasteRow, lngCell).Formula

                        strSheetRef = strFromSheet & "!"
                        ' The quoted form is used when the formula contains the sheet name in
                        ' quotes, as Excel writes names that contain spaces.
                        If InStr(strFormula, "'" & strFromSheet & "'!") > 0 Then strSheetRef = "'" & strFromSheet & "'!"
                        lngStartPos = 1
                        ' For each reference to the source sheet, the first run of digits after it
                        ' is replaced by the account's source row. Example: with source "Lookup"
                        ' and Tag 120, "=Lookup!$B$45" becomes "=Lookup!$B$120".
                        While InStr(lngStartPos, strFormula, strSheetRef) > 0
                            'Search for Cell Number from "strCellSaveBackSheet!"
                            lngStartPos = InStr(lngStartPos, strFormula, strSheetRef) + Len(strSheetRef)
                            While Not IsNumeric(Mid(strFormula, lngStartPos, 1)) And lngStartPos <= Len(strFormula)
                                lngStartPos = lngStartPos + 1
                            End While
                            lngEndPos = lngStartPos
                            'Search for the Occurence of a non-Integer after the first occurence of an Integer
                            'ie. find where the number ends
                            While IsNumeric(Mid(strFormula, lngEndPos, 1)) And lngEndPos <= Len(strFormula)
                                lngEndPos = lngEndPos + 1
                            End While
                            'Replace The Source Sheet and Cell Number with the Insert Position on Target
                            If lngEndPos <> lngStartPos Then strFormula = Mid(strFormula, 1, lngStartPos - 1) & lngAcctRow & Mid(strFormula, lngEndPos, Len(strFormula))

                            objRange = objToSheet.Cells(lngPasteRow, lngCell)
                            With objRange
                                ' A cell formatted as Text would store the formula as literal
                                ' text, so the format is switched to General for the write and
                                ' then restored.
                                If .NumberFormat = "@" Then
                                    .NumberFormat = "General"
                                    .Formula = strFormula
                                    .NumberFormat = "@"
                                Else
                                    .Formula = strFormula
                                End If
                            End With

                            'Move To next Item
                            lngStartPos = lngEndPos + 1
                        End While
                    Next lngCell

                    If chkHighlight.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ' Removes the fill colour from the account's cell on the source sheet.
                        moSourceSheet.Cells(lngAcctRow, lngAcctCol).Interior.ColorIndex = Excel.Constants.xlNone
                    End If

                    ' The next account goes below the previous one, keeping list order on the
                    ' sheet.
                    lngPasteRow = lngPasteRow + 1
                End If
            Next lngItems
            ' Runs in reverse so RemoveAt does not shift items not yet visited.
            For lngItems = lstMissingAccts.Items.Count - 1 To 0 Step -1
                If lstMissingAccts.Items.Item(lngItems).Checked = True Then lstMissingAccts.Items.RemoveAt(lngItems)
            Next lngItems

            If lngInsertTotal > 0 Then
                'reset Active Selection
                On Error Resume Next
                mblnBypassExcelSelectEvent = True
                ' Selects the inserted block: starting at row 10 with 3 inserts leaves lngPasteRow
                ' at 13 and selects "$10:$12". Any error from Select is ignored by Resume Next.
                objToSheet.Range("$" & CStr(lngPasteRow - lngInsertTotal) & ":$" & CStr(lngPasteRow - 1)).Select()
                mblnBypassExcelSelectEvent = False
            End If
        End If

    End Sub

    Private Sub frmWizardAddAcc_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not mblnFirstActivateComplete Then
            ' The first step is drawn once, on the first activation after Load; later activations
            ' leave the current step alone.
            WizardStep()
            mblnFirstActivateComplete = True
        End If
    End Sub

    ''' <summary>
    ''' Compares items by the text of one column, ignoring case, and negates the result when the
    ''' list's Sorting is Descending. Column 0 is the item's own text. An item with no sub item for
    ''' the column compares as empty, so such rows come first in ascending order.
    ''' </summary>
    Private Class ListViewColumnSorter
        Implements System.Collections.IComparer
        Private mlngColumn As Integer
        Private mobjList As System.Windows.Forms.ListView
        Public Sub New(ByVal lngColumn As Integer, ByVal objList As System.Windows.Forms.ListView)
            mlngColumn = lngColumn
            mobjList = objList
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim objX As System.Windows.Forms.ListViewItem = CType(x, System.Windows.Forms.ListViewItem)
            Dim objY As System.Windows.Forms.ListViewItem = CType(y, System.Windows.Forms.ListViewItem)
            Dim strX As String = ""
            Dim strY As String = ""
            If mlngColumn < objX.SubItems.Count Then strX = objX.SubItems(mlngColumn).Text
            If mlngColumn < objY.SubItems.Count Then strY = objY.SubItems(mlngColumn).Text
            Compare = String.Compare(strX, strY, True)
            If mobjList.Sorting = System.Windows.Forms.SortOrder.Descending Then Compare = -Compare
        End Function
    End Class
End Class
