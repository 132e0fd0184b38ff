Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Call Build before showing the dialog. After it hides, read Cancelled and CallSyntax.
''' </summary>
Friend Class frmWizard
	Inherits System.Windows.Forms.Form

    '**********************************************************************************
    '   Description: Form to help wizardize generation of syntax for plug-ins.
    '**********************************************************************************


    Public Parent_Renamed As CDescribedMacro

    Public Cancelled As Boolean

    Public CallSyntax As String

    ''' <summary>
    ''' Holds the library keys passed to Build, indexed by cboDLL position.
    ''' </summary>
    Private arrPlugInDLLs As Object


    '**********************************************************************************
    '   Procedure: cboDLL_SelectedIndexChanged
    ' Description: Handles change of Add-In library.
    '**********************************************************************************
    Private Sub cboDLL_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDLL.SelectedIndexChanged

        Dim MyArr As Object


        '** Now reload the modules for the selected item
        On Error GoTo RType_Err

        '** Clear out current modules list
        cboModule.Items.Clear()

        '** Clear out function description
        txtDescription.Text = ""

        '** Clear the list view
        lvwFunc.Items.Clear()
        ' With no focused item, ToggleState disables OK until a function is picked again.
        lvwFunc.FocusedItem = Nothing

        MyArr = Parent_Renamed.PlugInsModuleList(CStr(arrPlugInDLLs((cboDLL.SelectedIndex))), True)

        '** Add this list of modules to the wizard
        If IsArray(MyArr) Then

            For iInsert As Integer = LBound(MyArr) To UBound(MyArr)
                ' Inserting at the array index keeps combo positions equal to array positions.
                ' This requires arrays that start at 0, since inserting at 1 into an empty list
                ' fails.
                cboModule.Items.Insert(iInsert, MyArr(iInsert))
            Next iInsert

        End If
        Call ToggleState()
        Exit Sub

RType_Err: 
        ' Retry re-runs the failing statement. Cancel leaves the module and function lists empty.
        Select Case MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "Error")
            Case MsgBoxResult.Retry : Resume
        End Select

    End Sub

    '**********************************************************************************
    '   Procedure: Build
    ' Description: Initial setup for form elements.
    '**********************************************************************************
    Public Sub Build(ByVal SupportedPlugInDLLs As Object, ByVal SupportedPlugInDLLsDescs As Object)

        ' Library keys are kept by position, so item i in cboDLL must describe key i. The two
        ' arrays passed in must be parallel.
        arrPlugInDLLs = SupportedPlugInDLLs
        cboDLL.Items.Clear()

        '** Clear out function description
        txtDescription.Text = ""

        '** Add each plug-in to the wizard dialog
        If IsArray(SupportedPlugInDLLsDescs) Then
            For iInsert As Integer = LBound(SupportedPlugInDLLsDescs) To UBound(SupportedPlugInDLLsDescs)
                cboDLL.Items.Insert(iInsert, SupportedPlugInDLLsDescs(iInsert))
            Next iInsert
        End If
        Call ToggleState()
    End Sub

    '**********************************************************************************
    '   Procedure: cboModule_SelectedIndexChanged
    ' Description: Handles change to Add-In module.
    '**********************************************************************************
    Private Sub cboModule_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboModule.SelectedIndexChanged

        Dim iModuleIndex As Integer
        Dim MyArr As Object
        Dim arrFunctionNames As Object
        Dim sModuleName As String

        '** Get the newly selected index of the cb 
        iModuleIndex = cboModule.SelectedIndex

        On Error GoTo RType_Err

        '** Clear the list view
        lvwFunc.Items.Clear()

        '** Clear out function description
        txtDescription.Text = ""

        '** Reset list of modules
        MyArr = Parent_Renamed.PlugInsModuleList(CStr(arrPlugInDLLs((cboDLL.SelectedIndex))), False)
        ' The module key is the library key, a dot, then the module name; for example library "A"
        ' and module "B" give "A.B".
        sModuleName = arrPlugInDLLs((cboDLL.SelectedIndex)) & "." & (MyArr(iModuleIndex))

        '** Reset list of functions
        MyArr = Parent_Renamed.PlugInModuleFunctionsList(sModuleName, True)
        ' The True list supplies each description and the False list each function name. The loop
        ' takes its bounds from the first list but indexes both, so they must match in length.
        arrFunctionNames = Parent_Renamed.PlugInModuleFunctionsList(sModuleName, False)

        '** Add this list of FUNCTIONS to the WIZARD DIALOG
        If IsArray(MyArr) Then
            For iInsert As Integer = LBound(MyArr) To UBound(MyArr)
                ' "PIN" is the image key set on imgWizard in the designer.
                With lvwFunc.Items.Insert(iInsert, CStr(arrFunctionNames(iInsert)), "PIN")
                    If .SubItems.Count > 1 Then
                        .SubItems(1).Text = CStr(MyArr(iInsert))
                    Else
                        ' Every item gets a second subitem, which the selection handler reads
                        ' without checking the count.
                        .SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, CStr(MyArr(iInsert))))
                    End If
                    .ToolTipText = CStr(MyArr(iInsert))
                    .Selected = False

                End With

            Next iInsert
        End If

        ' Items start unselected and unfocused so the user must choose one before OK is enabled.
        lvwFunc.FocusedItem = Nothing
        Call ToggleState()
        Exit Sub

RType_Err: 
        Select Case MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "Error")
            Case MsgBoxResult.Retry : Resume
        End Select

    End Sub

    '**********************************************************************************
    '   Procedure: cmdCancel_Click
    ' Description: Handles clicking the close button on this form. 
    '**********************************************************************************
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Hide rather than close, so the caller can still read CallSyntax and Cancelled
        ' afterwards.
        CallSyntax = ""
        Cancelled = True
        Hide()
    End Sub


    '**********************************************************************************
    '   Procedure: cmdOk_Click
    ' Description: Handles clicking the OK button on this form to 
    '              produce the call syntax.
    '**********************************************************************************
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim TempKey As String, TempModule As String, TempFunction As String
        Dim ModList As Object, FuncList As Object

        TempKey = CStr(arrPlugInDLLs(cboDLL.SelectedIndex))
        ModList = Parent_Renamed.PlugInsModuleList(TempKey, False)
        TempModule = CStr(ModList(cboModule.SelectedIndex))

        FuncList = Parent_Renamed.PlugInModuleFunctionsList(TempKey + "." + TempModule, False)
        ' The focused item's index is its position in FuncList because items were inserted in
        ' array order. OK stays disabled while nothing is focused, so this is not Nothing here.
        TempFunction = CStr(FuncList(lvwFunc.FocusedItem.Index))

        ' For example, "A", "B" and "F" give "A.B.F()", always with empty parentheses.
        CallSyntax = TempKey + "." + TempModule + "." + TempFunction + "()"
        Cancelled = False

        Hide()

    End Sub

    '**********************************************************************************
    '   Procedure: Command1_Click
    ' Description: Handles cycling to next method of displaying in list view. 
    '**********************************************************************************
    Private Sub Command1_Click()

        If CInt(lvwFunc.View) >= 3 Then
            lvwFunc.View = View.LargeIcon
        Else
            lvwFunc.View = CInt(lvwFunc.View) + 1
        End If

    End Sub

    '**********************************************************************************
    '   Procedure: frmWizard_KeyUp
    ' Description: Handles key events on this form.  Specifically, opening
    '              Help if the F1 key is pressed.
    '**********************************************************************************
    Private Sub frmWizard_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        On Error GoTo RType_Err

        If (KeyCode = System.Windows.Forms.Keys.F1) Then
            OpenHelp()
        End If
        Exit Sub
RType_Err: 
        If Parent_Renamed IsNot Nothing Then
            If Parent_Renamed.ParentForm IsNot Nothing Then
                Select Case Parent_Renamed.ParentForm.EvdaviaErrorHandler(Err.Number, "GALVALIO", Err.Description, "", "", False)
                    Case MsgBoxResult.Retry : Resume
                End Select
            End If
        End If
    End Sub

    '**********************************************************************************
    '   Procedure: OpenHelp
    ' Description: Opens help
    '**********************************************************************************
    Private Sub OpenHelp()
        If Parent_Renamed IsNot Nothing Then
            If Parent_Renamed.ParentForm IsNot Nothing Then
                Parent_Renamed.ParentForm.OpenHelpTopic("TOPICREFERENCE_REPORT_ADDINSWIZARD")
            End If
        End If
    End Sub

    '**********************************************************************************
    '   Procedure: frmWizard_Load
    ' Description: Handles initial display of form.
    '**********************************************************************************
    Private Sub frmWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        lvwFunc.SmallImageList = imgWizard
        lvwFunc.LargeImageList = imgWizard
        lvwFunc.Columns.Add("Addin Function")
        lvwFunc.Columns.Add("Description")
        ' Pixels are converted to twips and back. For a 241-pixel list at 96 DPI (15 twips per
        ' pixel), 3615 twips gives a first column of about 904 twips (60 px).
        lvwFunc.Columns(0).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lvwFunc.Width) / 4)
        ' The second column takes three quarters less 200 twips, about 2511 twips (167 px),
        ' leaving room for the border.
        lvwFunc.Columns(1).Width = VB6.TwipsToPixelsX(3 * (VB6.PixelsToTwipsX(lvwFunc.Width) / 4) - 200)
    End Sub

    '**********************************************************************************
    '   Procedure: lstFunc_Click
    ' Description: Handles click of functions. Empty
    '**********************************************************************************
    Private Sub lstFunc_Click()

    End Sub

    '**********************************************************************************
    '   Procedure: ToggleState
    ' Description: Decides if the OK button is enabled or not.
    '**********************************************************************************
    Private Sub ToggleState()

        '** Toggle Ok button based on whether all correct items are selected
        cmdOk.Enabled = (cboDLL.SelectedIndex >= 0) And (cboModule.SelectedIndex >= 0) And lvwFunc.FocusedItem IsNot Nothing
    End Sub


    '**********************************************************************************
    '   Procedure: lvwFunc_SelectedIndexChanged
    ' Description: Handles change to selected index.
    '**********************************************************************************
    Private Sub lvwFunc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwFunc.SelectedIndexChanged

        If lvwFunc.SelectedItems.Count > 0 Then
            txtDescription.Text = lvwFunc.SelectedItems(0).SubItems(1).Text
        Else
            txtDescription.Text = ""
        End If
        Call ToggleState()
        Exit Sub

    End Sub

End Class
