' Collects report parameter values in a dialog with one row per parameter, built from parallel
' control arrays (caption label, operator label, type label, text box and lookup button) that
' share one index. The Tags of each row's type and operator labels hold its data type and
' operator, and the Tag of its lookup button names the source of its list. The write-only list
' properties append one value per assignment, so they must be set in text box order. ShowModal
' pumps messages until OK or Cancel hides the form, after which Cancelled and the text boxes can
' be read. Lookup buttons and F5 call GetLookup, and OK runs type checks, then mandatory checks,
' then lookup membership, staying open on any failure.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Friend Class frmParam
    Inherits System.Windows.Forms.Form

    Private BUTTON_HEIGHT As Integer
    Private BUTTON_WIDTH As Integer
    Private FORM_CAPTION_HEIGHT As Integer

    ''' <summary>
    ''' Set True by Cancel, and False by OK only after every check passes; a failed check leaves it
    ''' unchanged and the form open.
    ''' </summary>
    Public Cancelled As Boolean
    ''' <summary>
    ''' Passed to the SQL lookup query in GetLookup.
    ''' </summary>
    Public ConnectionString As String
    Public ContainerSource As String
    Public UseTimeControlWithDates As Boolean
    ''' <summary>
    ''' When this is set, SQLPlannerObject is handed to each SQL lookup; otherwise no planner is
    ''' passed.
    ''' </summary>
    Public UseSQLPlannerOnLookups As Boolean
    Public SQLPlannerObject As CSQLPlanner

    Private WithEvents oExec As CXLentExec

    Private mblnErrorOnStackNeedsPop As Boolean
    ''' <summary>
    ''' Passed as a 32-bit integer to the date picker and popup selectors.
    ''' </summary>
    Public ParentHWND As IntPtr
    ''' <summary>
    ''' False until the first Activated event; the text box Enter and Leave handlers do nothing
    ''' while it is False, so no row is highlighted during setup.
    ''' </summary>
    Private mblnInitialised As Boolean
    Private mblnUsingPastelAutoConnectionSystem As Boolean

    ''' <summary>
    ''' Lists that grow by one element per property assignment. The mandatory and input-mask lists
    ''' start with an unused slot 0, so their first value sits at index 1; the lookup-validation
    ''' list starts at index 0, so its entry k belongs to the kth text box.
    ''' </summary>
    Private mvntMandatoryParameters, mvntParamterInputMasks, mvntParamterLookupValidationRequired As Object
    Private mblnUsingInputMasks As Boolean
    ''' <summary>
    ''' Becomes True once any parameter asks for lookup validation and stays True;
    ''' AssertValuesAreWithinLookups does nothing while it is False.
    ''' </summary>
    Private mblnUsingLookupValidation As Boolean

    ''' <summary>
    ''' Appends one text box index to the mandatory list, since AssertMandatoryFieldsSupplied
    ''' searches the list for each row index. A first assignment of 2 gives {empty, 2}; a following
    ''' 0 gives {empty, 2, 0}.
    ''' </summary>
    Public WriteOnly Property MandatoryParameter() As Short
        Set(ByVal Value As Short)

            If IsArray(mvntMandatoryParameters) Then
                ReDim Preserve mvntMandatoryParameters(UBound(mvntMandatoryParameters) + 1)
            Else
                ReDim mvntMandatoryParameters(1)
            End If
            mvntMandatoryParameters(UBound(mvntMandatoryParameters)) = Value

        End Set
    End Property

    ''' <summary>
    ''' The nth assignment lands at index n and is applied to txtSelect(n - 1), so the first mask
    ''' goes to the first box. A zero value is recorded but changes no casing.
    ''' </summary>
    Public WriteOnly Property ParamterInputMasks() As CXLentRptEntity.eParamEntryFormats
        Set(ByVal Value As CXLentRptEntity.eParamEntryFormats)
            Dim intTextBoxArrayIndex As Integer

            If IsArray(mvntParamterInputMasks) Then
                ReDim Preserve mvntParamterInputMasks(UBound(mvntParamterInputMasks) + 1)
            Else
                ReDim mvntParamterInputMasks(1)
            End If
            mvntParamterInputMasks(UBound(mvntParamterInputMasks)) = Value
            intTextBoxArrayIndex = UBound(mvntParamterInputMasks) - 1

            If Value Then
                Call SetTextBoxEntryFormat(txtSelect(intTextBoxArrayIndex), Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Appends one flag per parameter in text box order; any nonzero value also switches lookup
    ''' validation on for the whole form.
    ''' </summary>
    Public WriteOnly Property ParamterLookupValidationRequired() As Short
        Set(ByVal Value As Short)

            If IsArray(mvntParamterLookupValidationRequired) Then
                ReDim Preserve mvntParamterLookupValidationRequired(UBound(mvntParamterLookupValidationRequired) + 1)
            Else
                ReDim mvntParamterLookupValidationRequired(0)
            End If
            mvntParamterLookupValidationRequired(UBound(mvntParamterLookupValidationRequired)) = Value

            mblnUsingLookupValidation = mblnUsingLookupValidation Or Value

        End Set
    End Property

    Public Property UsingPastelAutoConnectionSystem() As Boolean
        Get
            UsingPastelAutoConnectionSystem = mblnUsingPastelAutoConnectionSystem
        End Get
        Set(ByVal Value As Boolean)
            mblnUsingPastelAutoConnectionSystem = Value
        End Set
    End Property

    ''' <summary>
    ''' Raises MANDATORY_PARAM_NOT_SUPPLIED with the row's caption for the first listed row whose
    ''' text is empty; a string comparison &lt;= "" holds only for the empty string. Does nothing
    ''' when no mandatory index was ever set.
    ''' </summary>
    Private Sub AssertMandatoryFieldsSupplied()
        Dim intLoop As Integer

        If IsArray(mvntMandatoryParameters) Then

            For intLoop = txtSelect.LBound To txtSelect.UBound

                If IsIn(mvntMandatoryParameters, intLoop) Then
                    If txtSelect(intLoop).Text <= "" Then
                        GLOB.AXLentAdmin.Errors("MANDATORY_PARAM_NOT_SUPPLIED").RaiseMe(New Object() {lblSelect(intLoop).Text})
                    End If
                End If

            Next intLoop

        End If
    End Sub

    ''' <summary>
    ''' For each flagged row, fetches the lookup values without showing a picker and checks the
    ''' typed text against them as text, case-sensitively. The flag list is walked by its own
    ''' counter from its lower bound, so flag k pairs with the kth text box. A lookup that returns
    ''' no rows gives Nothing, which makes every flagged value fail.
    ''' </summary>
    Private Sub AssertValuesAreWithinLookups()
        Dim intLoop, intLookupArrayIndex As Integer
        Dim oLookup As Object
        Dim strSourceOfError As String
        Dim val As Object

        On Error GoTo AssertValuesAreWithinLookups_ERR

        If mblnUsingLookupValidation Then
            Call status("Validating Values against Lookups")

            If IsArray(mvntParamterLookupValidationRequired) Then

                intLookupArrayIndex = LBound(mvntParamterLookupValidationRequired)

                For intLoop = txtSelect.LBound To txtSelect.UBound

                    If (mvntParamterLookupValidationRequired(intLookupArrayIndex)) Then
                        oLookup = GetLookup(intLoop, True)
                        val = txtSelect(intLoop).Text

                        ' Dimension 2 walks the rows of the fields-by-rows array that GetRows
                        ' produces, comparing field 0 of each row.
                        If Not IsInAdvanced(oLookup, val, 2, False, True) Then
                            Call status("")
                            txtSelect(intLoop).Focus()
                            CoverText(txtSelect(intLoop))
                            ' Turning the handler off first lets the not-in-lookup error reach the
                            ' caller as it is, instead of being rewrapped below with the generic
                            ' message.
                            On Error GoTo 0
                            GLOB.AXLentAdmin.Errors("PARAM_VALUE_NOT_IN_LOOKUP_LIST").RaiseMe(New Object() {val, lblSelect(intLoop).Text})
                        End If

                    End If

                    intLookupArrayIndex += 1

                Next intLoop
            End If

            Call status("")
        End If

        Exit Sub

' Any other failure, such as a failing lookup query, is re-raised with the caption of the row
' being checked and the original description.
AssertValuesAreWithinLookups_ERR:

        strSourceOfError = Err.Description
        On Error GoTo 0
        Call status("")
        Err.Raise(vbObjectError, , "An unexpected error occurred attempting to validate the input values for the Parameter [" & lblSelect(intLoop).Text & "]. The error was : [" & strSourceOfError & "]. To continue to use this report you can switch off 'Input Paramter Value Validation' for the parameter.")

    End Sub

    ''' <summary>
    ''' Shows the form modelessly and pumps messages until it is hidden; OK and Cancel both hide it,
    ''' which ends the loop and returns control to the caller.
    ''' </summary>
    Public Sub ShowModal()
        MyBase.Show()
        Do While Me.Visible
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Cancelled = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' A type failure shows a message, focuses the row and returns with the form still open. Errors
    ''' raised by the two assert calls go to the handler at the end instead.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim str As String
        Dim i As Integer
        Dim enumDataType As ADODB.DataTypeEnum
        Dim enumOp As CXLentOperator.eOperators
        Dim MapToolTip As String

        On Error GoTo cmdOk_Click_Error

        For i = lblType.LBound To lblType.UBound
            ' Each row's data type and operator are stored as numbers in the Tags of its type and
            ' operator labels.
            enumDataType = CShort(lblType(i).Tag)
            enumOp = CShort(lblOp(i).Tag)
            ' Rows with an In or Not In operator whose text contains a comma hold a list, so the
            ' type check is skipped: with In, "10,20" is not checked, while "10" is checked as a
            ' single value.
            If Not (IsIn(New Object() {CXLentOperator.eOperators.eNotIn, CXLentOperator.eOperators.eIn}, enumOp) And InStr(txtSelect(i).Text, ",") > 0) Then
                If Not IsCorrectType(txtSelect(i).Text, enumDataType) Then
                    ' When the text box has a tooltip, its text goes into the message as a format
                    ' hint.
                    If ToolTip1.GetToolTip(txtSelect(i)) > "" Then MapToolTip = GLOB.AXLentAdmin.GetLabel("PARAM_FORMAT_HINT", New Object() {gstrSystemName, ToolTip1.GetToolTip(txtSelect(i))})
                    If IsIn(New Object() {ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTime, ADODB.DataTypeEnum.adDBTimeStamp}, enumDataType) Then
                        ' The regional date format only adds help to the message, so a failure to
                        ' read it is ignored and the message still shows.
                        On Error Resume Next
                        str = GetRegionalDateFormat()
                        On Error GoTo 0
                        Call MsgBox(GLOB.AXLentAdmin.Errors("INVALID_INPUT_DATE").DDescription(New Object() {txtSelect(i).Text, str, lblSelect(i).Text, MapToolTip}), MsgBoxStyle.Information, MsgHeadInvalidInput())
                    Else
                        Call MsgBox(GLOB.AXLentAdmin.Errors("INVALID_INPUT").DDescription(New Object() {txtSelect(i).Text, GetDataTypeAttribute(enumDataType, "FRIENDLYDESC", ""), lblSelect(i).Text, MapToolTip}), MsgBoxStyle.Information, MsgHeadInvalidInput())
                    End If
                    txtSelect(i).Focus()
                    Exit Sub
                End If
            End If
        Next i

        Call AssertMandatoryFieldsSupplied()
        Call AssertValuesAreWithinLookups()
        Cancelled = False
        Me.Hide()
        ' A nonzero parent task id brings that application forward; any failure doing so is
        ' ignored.
        If glngParentAppTaskID Then
            On Error Resume Next
            AppActivate(glngParentAppTaskID)
        End If
        Exit Sub

cmdOk_Click_Error:
        ' Retry re-runs the statement that failed; any other choice leaves the form open.
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then
            Call status("")
            Resume
        End If

    End Sub

    ''' <summary>
    ''' Fills row Index from the source that suits its type and operator, or, with JustReturnValues,
    ''' returns the raw lookup array without showing anything. Date rows use a date picker,
    ''' sub-query and parallel-query operators use a report picker, and all other rows read their
    ''' source from the Tag of their lookup button.
    ''' </summary>
    Private Function GetLookup(ByRef Index As Short, Optional ByVal JustReturnValues As Boolean = False) As Object
        Dim rs As ADODB.Recordset
        Dim selected As Object
        Dim str As String
        Dim enumDataType As ADODB.DataTypeEnum
        Dim enumOp As CXLentOperator.eOperators
        Dim arr As Object
        Dim blnMulti As Boolean
        Dim strCancelMsg As String
        Dim blnTextCodeDescLookup As Boolean
        Dim blnMultiSelect As Boolean
        Dim uSQLPlanner As CSQLPlanner
        Dim blnContainTextAndCodeDescripitonPair As Boolean = True
        Dim ob As PLLIB.IBrowsable
        Dim blnSorted As Boolean

        ' Read before the handler is armed; the handler compares error descriptions with it so
        ' that a user cancel ends quietly.
        strCancelMsg = GLOB.AXLentAdmin.Errors("USER_CANCELLED").DDescription(Nothing)
        On Error GoTo GetLookup_Err

        If Not JustReturnValues Then
            Call status("Retrieving Lookup Data")
        End If

        enumDataType = CShort(lblType(Index).Tag)
        enumOp = CShort(lblOp(Index).Tag)

        ' Date rows write the first picked value in a day, full month name, year format, with
        ' hh:mm:ss added when UseTimeControlWithDates is set.
        If IsIn(TreatAsDates(), enumDataType) Then

            ob = Nothing
            blnSorted = False
            selected = UserSelectMultiple(ob, blnSorted, IIf(UseTimeControlWithDates, enumSelectMode.ePickDateTime, enumSelectMode.ePickDate), GLOB.AXLentAdmin.GetLabel("SELECT_DATE"), , , Me, CInt(ParentHWND))

            If IsArray(selected) Then
                If UseTimeControlWithDates Then
                    txtSelect(Index).Text = VB6.Format(selected(0), "dd mmmm yyyy hh:mm:ss")
                Else
                    txtSelect(Index).Text = VB6.Format(selected(0), "dd mmmm yyyy")
                End If

                txtSelect(Index).Focus()  ' the text will cover on the enter event
            End If
        Else
            ' For these operators the text box receives the first chosen report instead of lookup
            ' values; no choice clears the box.
            If IsIn(New Object() {CXLentOperator.eOperators.eNotInSubQuery, CXLentOperator.eOperators.eInSubQuery, CXLentOperator.eOperators.eInParallelQuery, CXLentOperator.eOperators.eNotInParallelQuery}, enumOp) Then
                selected = UserSelectReport(Me, CXLentGroup.enumReportTypes.eSubQueryReport, IsBIEngine())

                If IsArray(selected) Then
                    selected = selected(LBound(selected)) 'Result is a single value, and so is the object that gets it.
                Else
                    selected = ""
                End If

                txtSelect(Index).Text = selected
                txtSelect(Index).Focus()
            Else
                str = cmdSelect(Index).Tag

                ' The Tag is a prefix followed by the source text, and the prefixes are tested in
                ' turn on the stripped string: "<SQLPAIR>:select a, b from t" leaves "select a, b
                ' from t" with the pair flag set. "<SQLPAIRMULTISELECT>:" cannot match
                ' "<SQLPAIR>:" because its ninth character is M, not >.
                If Strings.Left(str, 4) = "<SQL" Then
                    If Strings.Left(str, 6) = "<SQL>:" Then str = Mid(str, 7)
                    If Strings.Left(str, 10) = "<SQLPAIR>:" Then
                        str = Mid(str, 11)
                        blnTextCodeDescLookup = True
                    End If
                    If Strings.Left(str, 17) = "<SQLMULTISELECT>:" Then
                        str = Mid(str, 18)
                        blnMultiSelect = True
                    End If
                    If Strings.Left(str, 21) = "<SQLPAIRMULTISELECT>:" Then
                        str = Mid(str, 22)
                        blnTextCodeDescLookup = True
                        blnMultiSelect = True
                    End If
                    If UseSQLPlannerOnLookups Then uSQLPlanner = SQLPlannerObject
                    ' Row limit and timeout are read under the keys LookupLimit and
                    ' SQLLookupTimeout.
                    rs = goIxsaNixFactory.GetLookupData(ConnectionString, str, CInt(GSesh("LookupLimit")), CInt(GSesh("SQLLookupTimeout")), True, mblnUsingPastelAutoConnectionSystem, , uSQLPlanner)
                    uSQLPlanner = Nothing
                    ' EOF and BOF both true means no rows; arr stays Nothing, which later shows
                    ' NO_LOOKUP or, in value-only mode, is returned as Nothing.
                    If rs.EOF And rs.BOF Then
                        arr = Nothing
                    Else
                        If blnTextCodeDescLookup Then
                            ' Pair lookups need two columns; fewer than two fields raises an error
                            ' that ends in the handler below.
                            If rs.Fields.Count < 2 Then
                                GLOB.AXLentAdmin.Errors("SQL_ID_CODE_PAR_EXPECTS_2_FIELDS").RaiseMe()
                            End If
                            If enumOp = CXLentOperator.eOperators.eIn Or enumOp = CXLentOperator.eOperators.eNotIn Then
                                arr = rs.GetRows(, , New Object() {0, 1})
                            Else
                                arr = rs.GetRows(, , New Object() {0, 1})
                            End If
                        Else
                            ' GetRows returns a fields-by-rows array, so arr(0, r) is the value of
                            ' row r.
                            arr = rs.GetRows(, , New Object() {0})
                        End If
                    End If
                Else
                    ' A Tag with none of the known prefixes leaves arr Nothing, which reports that
                    ' no lookup is available.
                    If Strings.Left(str, 7) = "<FILE>:" Then
                        str = Mid(str, 8)
                        arr = GetLookupFromFile(str)
                    Else
                        If Strings.Left(str, 10) = "<CSVLIST>:" Then
                            str = Mid(str, 11)
                            arr = GetLookupFromCSVList(str)
                        End If
                    End If
                End If

                ' Value-only mode leaves here, before any picker or message, so validation can run
                ' without user interaction.
                If JustReturnValues Then
                    GetLookup = arr
                    Exit Function
                End If

                If Not JustReturnValues Then
                    Call status("Waiting for User Selection")
                End If

                If Not IsNothing(arr) Then
                    ' Multiple selection applies to In and Not In operators, or when the Tag asked
                    ' for it.
                    blnMulti = IsIn(New Object() {CXLentOperator.eOperators.eIn, CXLentOperator.eOperators.eNotIn}, enumOp) Or blnMultiSelect
                    If blnMulti Or blnContainTextAndCodeDescripitonPair Then
                        Dim blnBookend As Boolean = False
                        If IsSimplyAccounting() Then
                            blnBookend = False          '  just return values 
                        Else
                            blnBookend = True
                        End If

                        If blnTextCodeDescLookup Then
                            blnSorted = False
                            ' Pair lookups show Name and Value columns and return the Value
                            ' column. Picker width is 4500 twips for multiple selection and 3500
                            ' otherwise; its height is 3150 twips less the OK button height and
                            ' another 100.
                            selected = UserSelectMultiple(ArrayToIBrowsable(arr, New Object() {"Name", "Value"}), blnSorted, IIf(blnMulti, enumSelectMode.eSelectMultipleExtra, enumSelectMode.eSelectExtra), GLOB.AXLentAdmin.GetLabel("SELECT_OBJECT", New Object() {lblSelect(Index).Text}), New Object() {"Value"}, , Me, Me.Handle.ToInt32, "", New Object() {IIf(blnMulti, 4500, 3500), 3150 - VB6.PixelsToTwipsY(cmdOk.Height) - 100}, , , LookupButtonMode.eLookupCombo, , , GLOB.AXLentAdmin.GetLabel("CODE_ID_COMBO"), , IsBIEngine(), , , blnBookend)
                        Else
                            blnSorted = False
                            selected = UserSelectMultiple(ArrayToIBrowsable(arr, New Object() {"name"}), blnSorted, IIf(blnMulti, enumSelectMode.eMultiple, enumSelectMode.eSingle), GLOB.AXLentAdmin.GetLabel("SELECT_OBJECT", New Object() {lblSelect(Index).Text}), , , Me, Me.Handle.ToInt32, "", New Object() {IIf(blnMulti, 4500, 3500), 3150 - VB6.PixelsToTwipsY(cmdOk.Height) - 100, IIf(blnMulti, 4200, 3500)}, , , LookupButtonMode.eLookupCombo, , , GLOB.AXLentAdmin.GetLabel("CODE_ID_COMBO"), , IsBIEngine(), , , blnBookend)
                        End If

                        If IsArray(selected) Then
                            ' Selections are joined with commas before going into the text box,
                            ' the same comma form that cmdOk accepts for In and Not In rows
                            ' without a type check.
                            selected = Array1DToString(selected, ",", , blnMulti)
                            txtSelect(Index).Text = selected
                            txtSelect(Index).Focus()
                        Else
                            selected = ""
                        End If

                    Else
                        If blnTextCodeDescLookup Then
                            selected = GetSelectedPopup(arr, True, lblSelect(Index).Text, Me, CInt(ParentHWND))
                        Else
                            selected = GetSelectedPopup(arr, False, lblSelect(Index).Text, Me, CInt(ParentHWND))
                        End If
                        txtSelect(Index).Text = selected(0)
                        txtSelect(Index).Focus()
                    End If
                Else
                    MsgBox(GLOB.AXLentAdmin.Messages("NO_LOOKUP").Value, MsgBoxStyle.Information)
                End If
            End If
        End If

        oExec = Nothing

        Call status("")

        Exit Function

GetLookup_Err:

        fraParam(0).SendToBack()
        Call status("")
        fraParam(0).BringToFront()

        ' When only the values are asked for, the failure goes to the caller, which reports it.
        If JustReturnValues Then
            Err.Raise(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext)
        End If
        ' An error whose description contains the user-cancel text, in any letter case, ends the
        ' lookup without a message; other errors go to the shared handler, where Retry re-runs the
        ' failing statement.
        If InStr(UCase(Err.Description), UCase(strCancelMsg)) <= 0 Then
            If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then
                Resume
            End If
        End If

        fraParam(0).SendToBack()
        Call status("")
        fraParam(0).BringToFront()

    End Function

    Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
        Dim index As Short = cmdSelect.GetIndex(eventSender)
        Call GetLookup(index)
    End Sub

    ''' <summary>
    ''' Focus on a lookup button highlights its row through the text box Enter handler, and
    ''' cmdSelect_Leave clears it the same way.
    ''' </summary>
    Private Sub cmdSelect_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Enter
        Dim index As Short = cmdSelect.GetIndex(eventSender)
        Call txtSelect_Enter(txtSelect.Item(index), New System.EventArgs())
    End Sub

    Private Sub cmdSelect_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Leave
        Dim index As Short = cmdSelect.GetIndex(eventSender)
        Call txtSelect_Leave(txtSelect.Item(index), New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Only the first activation refreshes the form and focuses the first parameter; setting
    ''' mblnInitialised afterwards enables row highlighting from then on. Errors here are ignored.
    ''' </summary>
    Private Sub frmParam_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next

        If Not mblnInitialised Then
            Me.Refresh()
            txtSelect(0).Focus()
        End If

        mblnInitialised = True

    End Sub

    ''' <summary>
    ''' Attaches the hook only when the DisableFormsToTaskBar setting is off and the system is
    ''' Windows XP or later; frmParam_Load detaches it under the same conditions.
    ''' </summary>
    Private Sub Form_Initialize()
        On Error Resume Next

        If GSesh("DisableFormsToTaskBar") = False Then
            If IsThisWinXPOrLater() Then
                HookAttach()
            End If
        End If

        mblnInitialised = False

    End Sub

    Private Sub frmParam_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        If GSesh("DisableFormsToTaskBar") = False Then
            If IsThisWinXPOrLater() Then
                HookDetach()
            End If
        End If

        On Error Resume Next
        ' The page view starts with no pages; SizeToFit later places the parameter frame over its
        ' content area.
        tabEdit.Pages.Clear()

        If IsBICore() Then
            Me.Text = GLL("ENTER_REPORT_PARAMETERS")
            cmdCancel.Text = GRR("frmPicker", "CMDCANCEL", "Cancel")
        Else

            ' With branding on and one of the listed product checks true, both images show the
            ' branding icon; otherwise each is linked to the home page through ToolTip1.
            If (GSesh("BrandingEnabled") And (gblnPastelLowVer _
                                                Or gblnPastelHighVer _
                                                Or gblnSageBICVer _
                                                Or IsCalvefenVisionBIProduct() _
                                                Or IsVIPBIProduct() _
                                                Or IsPastelAuditorBIProduct() _
                                                Or IsPastel2009BIProduct() _
                                                Or IsPastelXpress2009BIProduct() _
                                                Or IsPastelV11BIProduct() _
                                                Or IsPastelXpressV11BIProduct() _
                                                Or IsBIEngine() Or IsEvdaviaWGE() Or IsAllarixBI())) Then
                BrandingBlobToPictureCtrl("icon_rmng", imgRep)
                BrandingBlobToPictureCtrl("icon_rmng", imgRep2)
            Else
                HyperlinkControlToEvdavia(imgRep, ToolTip1, , GetWebURL(eWebContentItems.eHomePage))
                HyperlinkControlToEvdavia(imgRep2, ToolTip1, , GetWebURL(eWebContentItems.eHomePage))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Opens the address held in the image's Tag, if there is one; failures are ignored.
    ''' </summary>
    Private Sub imgRep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgRep.Click
        On Error Resume Next
        If imgRep.Tag > "" Then LaunchWebPage(imgRep.Tag)
    End Sub

    Private Sub imgRep2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgRep2.Click
        On Error Resume Next
        If imgRep2.Tag > "" Then LaunchWebPage(imgRep2.Tag)
    End Sub

    ''' <summary>
    ''' Holds the last applied scroll value, so scrParams_Change moves rows by the difference
    ''' instead of to an absolute offset.
    ''' </summary>
    Dim cl As Integer            'Current value of the Scroll Bar
    ''' <summary>
    ''' Moves the parameter controls by one fifth of a row per scroll unit. The row height here
    ''' (text box, 100 twips, label) matches SizeToFit, whose 2 * FORM_BORDERS is 100 twips. With a
    ''' 300-twip box and a 200-twip label a row is 600 twips, so going from 0 to 5 shifts everything
    ''' up 600 twips, one row. Errors are ignored except when running in the IDE.
    ''' </summary>
    Private Sub scrParams_Change(ByVal newScrollValue As Integer)

        If Not RunningInIDE() Then
            On Error Resume Next
        End If

        Dim intDeltaFactor As Integer
        Dim intFieldSpacing As Integer
        Dim ctl As System.Windows.Forms.Control

        ' Each call shifts by as many units as the scroll value moved, in either direction.
        intDeltaFactor = newScrollValue - cl

        intFieldSpacing = ((VB6.PixelsToTwipsY(txtSelect(0).Height) + 100) + VB6.PixelsToTwipsY(lblSelect(0).Height))

        For Each ctl In Me.Controls
            If (IsIn(New Object() {"txtSelect"}, ctl.Name) Or (TypeOf ctl Is System.Windows.Forms.Label And ctl.Name <> "lblRepName") Or ctl.Name = "cmdSelect") Then
                ' Text boxes, lookup buttons and every label except the report name move;
                ' positions go from pixels to twips and back around the shift.
                ctl.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ctl.Top) - intDeltaFactor * (intFieldSpacing / 5))
            End If
        Next ctl

        ' Recording the value only after moving keeps repeated calls from applying the same move
        ' twice.
        cl = newScrollValue

        fraParamBoxes.Refresh()

    End Sub

    ''' <summary>
    ''' Highlights the row, then scrolls one unit at a time until the box is fully inside the frame
    ''' or its label is no longer above the top. The downward loop stops at Maximum - LargeChange +
    ''' 1, the highest value a user can reach on a Windows Forms scroll bar.
    ''' </summary>
    Private Sub txtSelect_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSelect.Enter
        Dim index As Short = txtSelect.GetIndex(eventSender)
        On Error Resume Next

        If Not mblnInitialised Then
            Exit Sub
        End If

        Call CoverText(txtSelect(index))
        txtSelect(index).ForeColor = System.Drawing.SystemColors.Highlight
        lblSelect(index).ForeColor = System.Drawing.SystemColors.Highlight
        lblOp(index).ForeColor = System.Drawing.SystemColors.Highlight

        If Not IsBICore() Then
            lblSelect(index).Font = VB6.FontChangeUnderline(lblSelect(index).Font, True)
            lblOp(index).Font = VB6.FontChangeUnderline(lblOp(index).Font, True)
        End If

        Do While (VB6.PixelsToTwipsY(txtSelect(index).Top) + VB6.PixelsToTwipsY(txtSelect(index).Height)) > VB6.PixelsToTwipsY(fraParamBoxes.Height) And scrParams.Value < ((scrParams.Maximum - scrParams.LargeChange) + 1)
            scrParams.Value = scrParams.Value + 1
            Call scrParams_Change(scrParams.Value)
        Loop

        Do While VB6.PixelsToTwipsY(lblSelect(index).Top) < 0 And scrParams.Value > scrParams.Minimum
            scrParams.Value = scrParams.Value - 1
            Call scrParams_Change(scrParams.Value)
        Loop


    End Sub

    ''' <summary>
    ''' Undoes the Enter highlighting; like Enter, it does nothing before the first activation.
    ''' </summary>
    Private Sub txtSelect_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSelect.Leave
        Dim index As Short = txtSelect.GetIndex(eventSender)

        If Not mblnInitialised Then
            Exit Sub
        End If

        txtSelect(index).ForeColor = System.Drawing.SystemColors.ControlText
        lblSelect(index).ForeColor = System.Drawing.SystemColors.ControlText
        lblOp(index).ForeColor = System.Drawing.SystemColors.ControlText

        If Not IsBICore() Then
            lblSelect(index).Font = VB6.FontChangeUnderline(lblSelect(index).Font, False)
            lblOp(index).Font = VB6.FontChangeUnderline(lblOp(index).Font, False)
        End If

    End Sub

    ''' <summary>
    ''' Lays out every row in pixels, each taking one label, one text box and 100 twips of padding.
    ''' It then limits the visible block to 55% of the primary screen height, trimming whole rows
    ''' and turning the scroll bar on if any are cut. Finally it sizes the form, page view and
    ''' frames around the visible block and places the buttons below it.
    ''' </summary>
    Public Sub SizeToFit()
        Dim intPickerIndex As Integer
        Dim FORM_BORDERS As Integer = VB6.TwipsToPixelsY(50)
        Dim LABEL_HEIGHT As Integer = 14
        Dim intFieldSpacing As Integer
        Dim intRemainder As Integer
        Dim intSpaceAvl As Integer
        Dim blnScrollReq As Boolean

        lblRepName.Top = FORM_BORDERS
        imgRep.Top = lblRepName.Top
        imgRep2.Top = lblRepName.Top
        tabEdit.Top = imgRep.Top + imgRep.Height
        fraParam(0).Top = RadPageViewHelper.GetContentAreaTop(tabEdit)
        fraParam(0).Left = RadPageViewHelper.GetContentAreaLeft(tabEdit)
        fraParam(0).Width = RadPageViewHelper.GetContentAreaWidth(tabEdit)
        fraParamBoxes.Width = RadPageViewHelper.GetContentAreaWidth(tabEdit)
        fraParamBoxes.Top = LABEL_HEIGHT
        fraParamBoxes.Left = 0
        fraParamBoxes.BorderStyle = System.Windows.Forms.BorderStyle.None
        intRemainder = 100
        intSpaceAvl = 0
        intFieldSpacing = txtSelect(0).Height + (2 * FORM_BORDERS) + lblSelect(0).Height

        ' Tab order follows the row index, so Tab moves down through the parameters.
        For intPickerIndex = txtSelect.LBound To txtSelect.UBound
            lblSelect(intPickerIndex).Top = intSpaceAvl
            lblOp(intPickerIndex).Top = intSpaceAvl
            lblOp(intPickerIndex).Left = (txtSelect(intPickerIndex).Left + txtSelect(intPickerIndex).Width) - lblOp(intPickerIndex).Width
            txtSelect(intPickerIndex).Top = (intSpaceAvl + lblSelect(intPickerIndex).Height) + FORM_BORDERS
            cmdSelect(intPickerIndex).Top = (intSpaceAvl + lblSelect(intPickerIndex).Height) + FORM_BORDERS
            lblType(intPickerIndex).Top = intSpaceAvl
            intSpaceAvl = intSpaceAvl + intFieldSpacing
            txtSelect(intPickerIndex).TabIndex = intPickerIndex
        Next intPickerIndex

        ' After the loop intPickerIndex is one past the last row, so the scroll bar and buttons
        ' come after every text box in tab order.
        scrParams.TabIndex = intPickerIndex + 1
        cmdOk.TabIndex = intPickerIndex + 2
        cmdCancel.TabIndex = intPickerIndex + 3

        ' For example, 20 rows of 50 pixels take 1000; on a 1080-pixel screen the limit is 594, so
        ' nine rows are trimmed and 550 pixels stay visible with scrolling on.
        Do While intSpaceAvl > (Screen.PrimaryScreen.Bounds.Height * 0.55)
            intSpaceAvl = intSpaceAvl - intFieldSpacing
            blnScrollReq = True
        Loop

        cmdCancel.Top = intSpaceAvl + (LABEL_HEIGHT * 2)
        cmdOk.Top = intSpaceAvl + (LABEL_HEIGHT * 2)
        scrParams.Top = intSpaceAvl + LABEL_HEIGHT
        intSpaceAvl = (Me.cmdOk.Height + ((2 * FORM_BORDERS) + (LABEL_HEIGHT * 2))) + intSpaceAvl
        tabEdit.Height = (intSpaceAvl + (tabEdit.Height - RadPageViewHelper.GetContentAreaHeight(tabEdit)))
        fraParam(0).Width = RadPageViewHelper.GetContentAreaWidth(tabEdit)
        fraParam(0).Height = RadPageViewHelper.GetContentAreaHeight(tabEdit)
        fraParamBoxes.Width = RadPageViewHelper.GetContentAreaWidth(tabEdit)
        fraParamBoxes.Height = (fraParam(0).Height - intFieldSpacing) - (2 * FORM_BORDERS)
        Me.Height = imgRep.Height + (tabEdit.Height + ((Me.Height - Me.ClientRectangle.Height) * 1) + FORM_BORDERS + stsMain.Height)
        tabEdit.Width = Me.Width

        With scrParams
            .Minimum = 0
            ' Five units per row, matching scrParams_Change. With rows 0 to 3 and a LargeChange of
            ' 10, Maximum is 24 and the highest reachable value is 24 - 10 + 1 = 15, three rows
            ' down, which brings the last row to the top.
            .Maximum = ((intPickerIndex - 1) * 5) + .LargeChange - 1
            .Value = 0
            .Visible = blnScrollReq
        End With

    End Sub

    ''' <summary>
    ''' F5 in a parameter box opens the same lookup as the row's button.
    ''' </summary>
    Private Sub txtSelect_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtSelect.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim index As Short = txtSelect.GetIndex(eventSender)

        Select Case KeyCode

            Case System.Windows.Forms.Keys.F5
                Call cmdSelect_Click(cmdSelect(index), New System.EventArgs())

        End Select
    End Sub

    ''' <summary>
    ''' Shift holds the modifier bits of KeyData moved down: Shift gives 1, Control 2 and Alt 4, so
    ''' Control+Shift gives 3. Errors from ActionKeyCode go to the shared handler, where Retry runs
    ''' it again.
    ''' </summary>
    Private Sub frmParam_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        On Error GoTo ErrHandler
        ActionKeyCode(KeyCode, Shift, Me)
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then
            Resume
        End If

    End Sub

    ''' <summary>
    ''' An empty value restores the default cursor and clears the status bar; other text is wrapped
    ''' in the BUSY_STATUS label and shown with a wait cursor. Messages are pumped before and after
    ''' setting the text so the change is painted while long work runs on this thread.
    ''' </summary>
    Private Sub status(Optional ByVal value As String = "")
        If value = "" Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Else
            value = GLOB.AXLentAdmin.GetLabel("BUSY_STATUS", New Object() {value})
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        End If
        System.Windows.Forms.Application.DoEvents()
        stsMain.Text = value
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Walks dimension DimensionToScroll of a two-dimensional array while the other index stays 0:
    ''' 1 reads DataArray(i, 0), and any other value reads DataArray(0, i). Nothing returns False at
    ''' once.
    ''' </summary>
    Public Function IsInAdvanced(ByRef DataArray As Object, ByVal value As Object, ByVal DimensionToScroll As Integer, Optional ByVal IgnoreCase As Boolean = False, Optional ByVal DoTextualCompare As Boolean = True) As Boolean
        Dim intLoop As Short
        Dim found As Boolean = False
        Dim looper As Object

        If IsNothing(DataArray) Then
            'Purposefully there is not error handling logic in the case that the result array is empty.
            Exit Function
        End If

        For intLoop = LBound(DataArray, DimensionToScroll) To UBound(DataArray, DimensionToScroll)

            If DimensionToScroll = 1 Then
                looper = DataArray(intLoop, 0)
            Else
                looper = DataArray(0, intLoop)
            End If

            ' Textual comparison turns both sides into strings, so a number 5 in the array matches
            ' the text "5"; letter case counts unless IgnoreCase is set.
            If DoTextualCompare Then
                looper = CStr(looper)
                value = CStr(value)
            End If

            If IgnoreCase Then
                looper = UCase(looper)
                value = UCase(value)
            End If

            If looper = value Then
                found = True
                Exit For
            End If

        Next intLoop

        Return found

    End Function


    ''' <summary>
    ''' Any value other than these three formats leaves the text box casing as it is.
    ''' </summary>
    Private Sub SetTextBoxEntryFormat(ByRef TheTextBox As System.Windows.Forms.TextBox, ByVal EntryFormat As CXLentRptEntity.eParamEntryFormats)
        If EntryFormat = CXLentRptEntity.eParamEntryFormats.eLowerCase Then
            TheTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        ElseIf EntryFormat = CXLentRptEntity.eParamEntryFormats.eUpperCase Then
            TheTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        ElseIf EntryFormat = CXLentRptEntity.eParamEntryFormats.eMixedCase Then
            TheTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        End If
    End Sub

    ''' <summary>
    ''' Only the end of a scroll gesture moves the rows; because scrParams_Change works from the
    ''' last applied value, one call covers however far the thumb travelled.
    ''' </summary>
    Private Sub scrParams_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrParams.Scroll
        Dim Direction As System.Windows.Forms.ScrollEventType = eventArgs.Type

        Select Case Direction
            Case System.Windows.Forms.ScrollEventType.EndScroll
                Call scrParams_Change(eventArgs.NewValue)

        End Select

    End Sub

End Class
