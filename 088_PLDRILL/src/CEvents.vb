' Exposes the add-in's report tools (about box, drill-down, hide-zero-rows, quick and formatted
' pivots, account adding, template linking and a late-bound generator) as a COM-visible class that
' callers reach in two ways. Host code can call the public ReportTools_* wrappers directly, or
' assign CommandBarButton objects to the WithEvents fields so their Click events run the private
' handlers. Each entry point hands the active workbook or application to a private *_Click
' routine. That routine checks that a workbook is open, prepares a form or helper object, shows
' it, and turns run-time errors into message boxes. The global resource object GRES must be
' created through Init_Class or Init_Class_Lang before any routine reads GRES strings.
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

''' <summary>
''' The ProgId fixes the COM name by which hosts create this class, so changing it breaks any caller
''' that creates the object by that string.
''' </summary>
<ProgId("CEvents_NET.CEvents")>
Public Class CEvents

    ''' <summary>
    ''' Each WithEvents button is bound to its handler by a Handles clause below; a handler runs
    ''' only after the host assigns a live button to the field.
    ''' </summary>
    Public WithEvents oBtnDrill As CommandBarButton
    Public WithEvents oBtnHideZeros As CommandBarButton
    Public WithEvents oBtnQuickPivot As CommandBarButton
    Public WithEvents oBtnFormatPivot As CommandBarButton
    Public WithEvents oBtnMngmntPackTools As CommandBarButton
    Public WithEvents oBtnAddAccounts As CommandBarButton
    Public WithEvents oBtnLinkTemplate As CommandBarButton
    Public WithEvents oBtnAbout As CommandBarButton
    ''' <summary>
    ''' Declared without WithEvents, so clicks on this button raise nothing in this class.
    ''' </summary>
    Public oBtnDiv As CommandBarButton

    ''' <summary>
    ''' Clears the button fields so the event bindings to those buttons are dropped.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        oBtnHideZeros = Nothing
        oBtnDrill = Nothing
        oBtnQuickPivot = Nothing
        oBtnFormatPivot = Nothing
        oBtnMngmntPackTools = Nothing
        oBtnLinkTemplate = Nothing
    End Sub


    Public ReadOnly Property DLLVersion() As String
        Get
            DLLVersion = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End Get
    End Property


    Public ReadOnly Property InstallPath() As String
        Get
            InstallPath = My.Application.Info.DirectoryPath
        End Get
    End Property

    ''' <summary>
    ''' Creates the global resource object with its default strings; this must run before any
    ''' routine that reads GRES.
    ''' </summary>
    Public Sub Init_Class()
        GRES = New CResxPLDRILL
    End Sub

    Public Sub Init_Class_Lang(ByVal CultureCode As String)
        GRES = New CResxPLDRILL
        ' An empty culture code leaves the default resources in place, so the resource collection
        ' is switched only when a code is supplied.
        If CultureCode <> "" Then
            TrySetResourceCollection(CultureCode)
        End If
    End Sub


    ''' <summary>
    ''' Passes a literal for CancelDefault because no command bar is involved; the private routine
    ''' never assigns it.
    ''' </summary>
    Public Sub ReportTools_About(ByVal ActiveWorkBook As Excel.Workbook)
        Call About_Click(ActiveWorkBook, False)
    End Sub

    Private Sub About_Click(ByVal ActiveWorkBook As Excel.Workbook, ByRef CancelDefault As Boolean)

        ' Resume Next covers the whole routine, so a failure in any check or form call is skipped
        ' silently and no error message appears.
        On Error Resume Next

        Dim frm As frmAboutReportTools
        Dim BICoreConnected As Boolean
        Dim oBookAsObject As Object

        ' When no workbook is open, oBookAsObject stays Nothing and BICoreConnected stays False,
        ' and the name check below falls into the "no report loaded" branch.
        If Not ActiveWorkBook Is Nothing Then
            oBookAsObject = ActiveWorkBook
            If IsBICorerenderedBook(oBookAsObject) = True Then
                BICoreConnected = True
            End If
        End If

        frm = New frmAboutReportTools
        ' The absence of the solution-id name is taken to mean no report is loaded, so the form
        ' hides its details button and shows the notice label.
        If Not DoesNameExist("SV_SOLUTION_ID", oBookAsObject, False) Then
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.cmdDetails.Visible = False
            frm.lblNoReportLoaded.Visible = True
            ' Runs modeless outside Excel and modal inside Excel; HideZeroRows_Click uses the
            ' opposite choice.
            If IsRunningInHostedProcessOtherThanExcel() = True Then
                frm.Show()
            Else
                frm.ShowDialog()
            End If

        Else
            ' With a solution id present, the routine tries three outcomes in turn: a rendered
            ' workbook gets the form with a details command, a matching install folder gets a
            ' fixed about message, and anything else goes to AboutIntegratedApp.
            If BICoreConnected = True Then
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.cmdDetails.Visible = True
                frm.lblNoReportLoaded.Visible = False
                ' Builds a command line for the details button: the executable path wrapped in
                ' double quotes so spaces survive, then the ABOUTINTEG switch and the book's
                ' parameters.
                frm.ShellAboutDetailsString = Chr(34) & BICoreEXEFullPath(oBookAsObject) & Chr(34) & " ABOUTINTEG" & BICoreEXECommandLineParameters(oBookAsObject)
                If IsRunningInHostedProcessOtherThanExcel() = True Then
                    frm.Show()
                Else
                    frm.ShowDialog()
                End If
            Else
                ' InStr with CompareMethod.Binary is case-sensitive, so the folder name must match
                ' the install path exactly in case.
                If InStr(InstallPath, "Evdavia", CompareMethod.Binary) > 0 Then
                    Call AboutEvdavia()
                Else
                    If InStr(InstallPath, "Quanefen", CompareMethod.Binary) > 0 Then
                        MsgBox("Pastel Business Intelligence Centre Report Tools" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Version : " & Me.DLLVersion, MsgBoxStyle.Information, "About")
                    Else
                        Call AboutIntegratedApp(ActiveWorkBook)
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub ReportTools_Drill(ByVal oActiveBook As Excel.Workbook)
        Call DrillDown_Click(oActiveBook, False)
    End Sub

    Public Sub ReportTools_HideZeroRows(ByVal oApp As Excel.Application)
        Call HideZeroRows_Click(oApp, False)
    End Sub

    ''' <summary>
    ''' Loads the current selection into the zeroing form: the selection's address becomes the row
    ''' block, and either every selected column or just the last one becomes the column choice.
    ''' </summary>
    Private Sub HideZeroRows_Click(ByVal oApp As Excel.Application, ByRef CancelDefault As Boolean)

        Dim frm As frmZeroing
        Dim sColRangeAddress As String
        Dim sRowRangeAddress As String
        Dim bAllowMultiColSelection As Boolean
        Dim oBook As Excel.Workbook
        Dim oFirstSelRng As Excel.Range

        ' Any failure, including one inside the form setup, is reported in one message that
        ' carries the error description.
        On Error GoTo errhand
    
        If oApp.ActiveWorkbook Is Nothing Then
            MsgBox("The Report Tools Add-in requires an open Workbook. Please open a Workbook and try again.", MsgBoxStyle.Information, "Report Tools Add-in")
            Exit Sub
        End If
    
        oBook = oApp.ActiveWorkbook
        ' Assigning Selection to a Range variable fails when something other than cells is
        ' selected, such as a shape, and that failure jumps to errhand.
        oFirstSelRng = oApp.Selection
        ' The workbook decides this; it switches both the column list that is built and the
        ' selector type set on the form.
        bAllowMultiColSelection = FeatureSupport_AllowMultiColHideZeros(oBook)
        sRowRangeAddress = oFirstSelRng.AddressLocal
    
        If bAllowMultiColSelection = True Then
            sColRangeAddress = GetAllSelectedColsList(oFirstSelRng)
        Else
            ' With a selection of B2:D10, only the last column's name is passed, so the column
            ' selector holds a single column.
            sColRangeAddress = GetLastColNameOfRange(oFirstSelRng)
        End If
    
        frm = New frmZeroing
        With frm
            .TheWorkBook = oBook
            .arsColumn.Active = True
            .arsRowSelection.Active = False
            .arsRowSelection.SelectRangeType = CRangeSelector.eRangeSelectType.eBlock
            If bAllowMultiColSelection = True Then
                .arsColumn.SelectRangeType = CRangeSelector.eRangeSelectType.eMultipleColumns
            Else
                .arsColumn.SelectRangeType = CRangeSelector.eRangeSelectType.eColumn
            End If
            .arsColumn.RangeAddress = sColRangeAddress
            .arsRowSelection.RangeAddress = sRowRangeAddress
            .arsColumn.RangeAddressFriendly = sColRangeAddress
            .arsRowSelection.RangeAddressFriendly = sRowRangeAddress
            .arsColumn.DisplayFriendlyNames = True
            .arsRowSelection.DisplayFriendlyNames = False
            ' Modal when hosted outside Excel, modeless inside Excel, so inside Excel the form
            ' stays open while the user goes on working in the sheet.
            If IsRunningInHostedProcessOtherThanExcel() = True Then
                .ShowDialog()
            Else
                .Show()
            End If
        End With
    
        Exit Sub
    
    errhand:
        MsgBox("An error occurred. The error was: - " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub

    ''' <summary>
    ''' Reads the drill set definition from a workbook name, lists each drill name it refers to in
    ''' the driller form, and shows the form modally. Reached through ReportTools_Drill; the button
    ''' handler uses DrillDown_ClickOld instead.
    ''' </summary>
    Private Sub DrillDown_Click(ByVal oBook As Excel.Workbook, ByRef CancelDefault As Boolean)

        Dim sSaveName As String
        Dim sDefs As String
        Dim arrNames
        Dim i As Integer
        Dim frm As frmDriller
        Dim BICoreMode As Boolean
        Dim li As ListViewItem
        Dim sPrompt As String

        On Error GoTo ErNoWorkBookOpen

        If oBook Is Nothing Then
            MsgBox("The Report Tools Add-in requires an open Workbook. Please open a Workbook and try again.", MsgBoxStyle.Information, "Report Tools Add-in")
            Exit Sub
        End If

        'See if this is a BICore workbook and set the BICoreMode
        'which will effectively hide the Drill Down Set Definition
        'options
        BICoreMode = IsBICorerenderedBook(oBook)
        ' The definition is a list of defined-name names separated by "||". If it is absent, the
        ' user may choose to go on with an empty definition, which later puts the form into
        ' AddFirstMode.
        If DoesNameExist("EVDAVIA_DRILL_SET", oBook, False) Then
            sDefs = oBook.Names.Item("EVDAVIA_DRILL_SET").Value & ""
            sDefs = NamedRangeToString(sDefs)
        Else
            ' Rendered workbooks get a localized prompt from GRES, while others get a fixed
            ' English prompt.
            If BICoreMode = True Then
                sPrompt = GRES.DRILL_DOWN_DEF_NOT_DEFINED_CREATE_NOW
            Else
                sPrompt = "The Drill Set Definition Name is not defined in the Workbook. The Drill Down tools cannot function without this definition. Would you like to add a defined Name [EVDAVIA_DRILL_SET] now?"
            End If
            If MsgBox(sPrompt, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Create Drill Definition Name") = MsgBoxResult.Yes Then
                sDefs = ""
            Else
                Exit Sub
            End If
        End If

        ' Stores the solution id in the global gstrSolutionID before the form opens; when the name
        ' is missing, the value left by any earlier call remains.
        If DoesNameExist("SV_SOLUTION_ID", oBook, False) Then
            gstrSolutionID = oBook.Names.Item("SV_SOLUTION_ID").Value & ""
            gstrSolutionID = NamedRangeToString(gstrSolutionID)
        End If

        ' A definition of "SALES||COSTS" splits into two entries; Split on an empty string returns
        ' one empty entry, which is why the loop below is guarded by sDefs <> "".
        arrNames = Split(sDefs, "||")

        'generate the drill set
        frm = New frmDriller
        frm.TheBook = oBook
        frm.BICoreMode = IsBICorerenderedBook(oBook)
        ' TheBook and BICoreMode are set before SetImageLists, and items are added afterwards, so
        ' image keys such as MISSING are only used once the lists exist.
        frm.SetImageLists()

        If sDefs <> "" Then
            For i = LBound(arrNames, 1) To UBound(arrNames, 1)
                ' Once Resume Next is set here, it stays in force for the rest of the routine, so
                ' later errors, including those from the form, are skipped instead of reaching
                ' ErNoWorkBookOpen.
                On Error Resume Next
                If DoesNameExist(arrNames(i), oBook, False) Then
                    sSaveName = oBook.Names.Item(arrNames(i)).Value
                    sSaveName = NamedRangeToString(sSaveName)            'convert to a string representatin of pipesp|brh|2002||cols
                    li = frm.lstDrill.Items.Add(arrNames(i), "", "")
                    DrillItemDisplay(li, sSaveName, arrNames(i))
                Else
                    ' A listed name with no matching defined name still gets a row, marked with
                    ' the MISSING image and an empty Tag, so the user can see the broken entry.
                    li = frm.lstDrill.Items.Add("Missing " & ": " & arrNames(i))
                    With li
                        .ImageKey = "MISSING"
                        .Tag = ""
                        .ToolTipText = "The defined Name [" & arrNames(i) & "] does not exist in the WorkBook"
                    End With
                End If
            Next
        End If

        ' An empty definition opens the form in add-first mode; otherwise the form gets the raw
        ' "||" list so it can edit or rebuild it.
        If sDefs = "" Then
            frm.AddFirstMode = True
        Else
            frm.DrillSetDefinition = sDefs
        End If

        ' Selects the first row so the form opens with an item already chosen; an empty list is
        ' left with nothing selected.
        If frm.lstDrill.Items.Count > 0 Then
            frm.lstDrill.Items.Item(0).Selected = True
        End If

        With frm
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
        End With

        ' Close is called after the modal dialog has returned.
        frm.Close()


        Exit Sub

        ErNoWorkBookOpen:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub

    ''' <summary>
    ''' Used by the drill button. It follows the same steps as DrillDown_Click with these
    ''' differences: SetImageLists is never called, TheBook is set only after the list is filled,
    ''' the first item gets focus instead of selection, and the form is centred on the primary
    ''' screen by hand.
    ''' </summary>
    Private Sub DrillDown_ClickOld(ByVal oBook As Excel.Workbook, ByRef CancelDefault As Boolean)

        Dim sSaveName As String
        Dim sDefs As String
        Dim arrNames
        Dim i As Integer
        Dim frm As frmDriller
        Dim BICoreMode As Boolean
        Dim li As ListViewItem
        Dim sPrompt As String

        On Error GoTo ErNoWorkBookOpen

        If oBook Is Nothing Then
            MsgBox("The Report Tools Add-in requires an open Workbook. Please open a Workbook and try again.", MsgBoxStyle.Information, "Report Tools Add-in")
            Exit Sub
        End If

        'See if this is a BICore workbook and set the BICoreMode
        'which will effectively hide the Drill Down Set Definition
        'options
        BICoreMode = IsBICorerenderedBook(oBook)
        If DoesNameExist("EVDAVIA_DRILL_SET", oBook, False) Then
            sDefs = oBook.Names.Item("EVDAVIA_DRILL_SET").Value & ""
            sDefs = NamedRangeToString(sDefs)
        Else
            If BICoreMode = True Then
                sPrompt = GRES.DRILL_DOWN_DEF_NOT_DEFINED_CREATE_NOW
            Else
                sPrompt = "The Drill Set Definition Name is not defined in the Workbook. The Drill Down tools cannot function without this definition. Would you like to add a defined Name [EVDAVIA_DRILL_SET] now?"
            End If
            If MsgBox(sPrompt, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Create Drill Definition Name") = MsgBoxResult.Yes Then
                sDefs = ""
            Else
                Exit Sub
            End If
        End If

        If DoesNameExist("SV_SOLUTION_ID", oBook, False) Then
            gstrSolutionID = oBook.Names.Item("SV_SOLUTION_ID").Value & ""
            gstrSolutionID = NamedRangeToString(gstrSolutionID)
        End If

        arrNames = Split(sDefs, "||")

        'generate the drill set
        frm = New frmDriller
        frm.BICoreMode = IsBICorerenderedBook(oBook)

        If sDefs <> "" Then
        For i = LBound(arrNames, 1) To UBound(arrNames, 1)
            On Error Resume Next
            If DoesNameExist(arrNames(i), oBook, False) Then
                sSaveName = oBook.Names.Item(arrNames(i)).Value
                sSaveName = NamedRangeToString(sSaveName)            'convert to a string representatin of pipesp|brh|2002||cols
                li = frm.lstDrill.Items.Add(arrNames(i), "", "")
                DrillItemDisplay(li, sSaveName, arrNames(i))
            Else
                li = frm.lstDrill.Items.Add("Missing " & ": " & arrNames(i))
                With li
                    .ImageKey = "MISSING"
                    .Tag = ""
                    .ToolTipText = "The defined Name [" & arrNames(i) & "] does not exist in the WorkBook"
                End With
            End If
        Next
        End If

        If sDefs = "" Then
            frm.AddFirstMode = True
        Else
            frm.DrillSetDefinition = sDefs
        End If

        frm.TheBook = oBook

        If frm.lstDrill.Items.Count > 0 Then
            frm.lstDrill.FocusedItem = frm.lstDrill.Items.Item(0)
        End If

        With frm
            ' Converts the screen and form sizes to twips and back to pixels, so for a
            ' 1920-pixel-wide screen and a 400-pixel form the left edge lands near 760; only
            ' Location is applied, so the size is unchanged.
            .SetBounds(CInt(Compatibility.VB6.Support.TwipsToPixelsX(Compatibility.VB6.Support.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 2 - Compatibility.VB6.Support.PixelsToTwipsX(.Width) / 2)), CInt(Compatibility.VB6.Support.TwipsToPixelsY(Compatibility.VB6.Support.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) / 2 - Compatibility.VB6.Support.PixelsToTwipsY(.Height) / 2)), 0, 0, BoundsSpecified.Location)
            .ShowDialog()
        End With

        frm.Close()


        Exit Sub

        ErNoWorkBookOpen:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub

    ''' <summary>
    ''' Opens the quick-pivot form modally for the given workbook, with its title taken from GRES,
    ''' so Init_Class must have run first.
    ''' </summary>
    Private Sub QuickPivot_Click(ByVal oBook As Excel.Workbook, ByRef CancelDefault As Boolean)

        Dim frm As frmQuickPivot

        On Error GoTo ErNoWorkBookOpen

        If oBook Is Nothing Then
            MsgBox("The Report Tools Add-in requires an open Workbook. Please open a Workbook and try again.", MsgBoxStyle.Information, "Report Tools Add-in")
            Exit Sub
        End If

        frm = New frmQuickPivot
        frm.ActiveWorkBook = oBook

        With frm
            .Text = GRES.FORM_HEADER_TEXT_QUICK_PIVOT
            .ShowDialog()
        End With

        frm.Close()
        frm = Nothing

        Exit Sub

        ErNoWorkBookOpen:
        MsgBox("An error occurred. The error was: - " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub

    ''' <summary>
    ''' Reuses the quick-pivot form in format mode; the Mode is set before Build so the form is
    ''' built for formatting, and Build runs before the dialog is shown.
    ''' </summary>
    Private Sub FormatPivot_Click(ByVal oBook As Excel.Workbook, ByRef CancelDefault As Boolean)

        Dim CalledFrm As frmQuickPivot
        Dim frm As frmQuickPivot

        On Error GoTo ErNoWorkBookOpen

        If oBook Is Nothing Then
            MsgBox("The Report Tools Add-in requires an open Workbook. Please open a Workbook and try again.", MsgBoxStyle.Information, "Report Tools Add-in")
            Exit Sub
        End If

        CalledFrm = New frmQuickPivot
        CalledFrm.ActiveWorkBook = oBook
        CalledFrm.Mode = frmQuickPivot.ePivotMode.eFormatPivot

        With CalledFrm

            .Text = "Pivot Table Format Wizard"
            ' frm and CalledFrm refer to the same form instance, so closing frm closes the one
            ' that was shown.
            frm = CalledFrm
            frm.Build(oBook)
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
        End With

        frm.Close()
        frm = Nothing
        Exit Sub

        ErNoWorkBookOpen:
        MsgBox("An error occurred. The error was: - " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub

    ''' <summary>
    ''' Hands the workbook to CAccountAdder.Run, and any error raised inside Run is reported here.
    ''' </summary>
    Private Sub AddAccounts_Click(ByVal oBook As Excel.Workbook, ByRef CancelDefault As Boolean)

        Dim cAddAcc As CAccountAdder
        On Error GoTo ErNoWorkBookOpen

        If oBook Is Nothing Then
            MsgBox("The Report Tools Add-in requires an open Workbook. Please open a Workbook and try again.", MsgBoxStyle.Information, "Report Tools Add-in")
            Exit Sub
        End If

        cAddAcc = New CAccountAdder

        cAddAcc.Run(oBook)
        cAddAcc = Nothing
        Exit Sub

        ErNoWorkBookOpen:
        MsgBox("An error occurred. The error was: - " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub

    ''' <summary>
    ''' The public wrappers below let a host run each tool without a command bar, passing a literal
    ''' for CancelDefault.
    ''' </summary>
    Public Sub ReportTools_QuickPivot(ByVal oBook As Excel.Workbook)
        Call QuickPivot_Click(oBook, False)
    End Sub

    Public Sub ReportTools_FormatPivot(ByVal oBook As Excel.Workbook)
        Call FormatPivot_Click(oBook, False)
    End Sub

    Public Sub ReportTools_AddAccounts(ByVal oBook As Excel.Workbook)
        Call AddAccounts_Click(oBook, False)
    End Sub

    ''' <summary>
    ''' Every button handler reads the workbook through the clicked control's Application, so the
    ''' tool acts on whichever book is active at the time of the click.
    ''' </summary>
    Private Sub oBtnAbout_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles oBtnAbout.Click
        Call About_Click(Ctrl.Application.ActiveWorkBook, CancelDefault)
    End Sub

    ''' <summary>
    ''' Uses DrillDown_ClickOld, so the button and ReportTools_Drill open the driller form through
    ''' different setup steps.
    ''' </summary>
    Private Sub oBtnDrill_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles oBtnDrill.Click
        Call DrillDown_ClickOld(Ctrl.Application.ActiveWorkBook, CancelDefault)
    End Sub

    Private Sub oBtnFormatPivot_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles oBtnFormatPivot.Click
        Call FormatPivot_Click(Ctrl.Application.ActiveWorkBook, CancelDefault)
    End Sub

    Private Sub oBtnHideZeros_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles oBtnHideZeros.Click
        ' Passes the whole Application because the zeroing routine needs the current Selection as
        ' well as the active workbook.
        Call HideZeroRows_Click(Ctrl.Application, CancelDefault)
    End Sub

    Private Sub oBtnLinkTemplate_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles oBtnLinkTemplate.Click
        On Error GoTo errhand
    
        ' The workbook check comes first, so LinkBookToReport is only reached with an open
        ' workbook.
        If Ctrl.Application.ActiveWorkBook Is Nothing Then
            MsgBox("The Report Tools Add-in requires an open Workbook. Please open a Workbook and try again.", MsgBoxStyle.Information, "Report Tools Add-in")
            Exit Sub
        End If
        
        Dim oBook As Excel.Workbook
        oBook = Ctrl.Application.ActiveWorkBook
        LinkBookToReport(oBook)
        
        oBook = Nothing
        Exit Sub
    
        errhand:
            MsgBox("An error occurred. The error was: - " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")
    End Sub


    ''' <summary>
    ''' A failure in CreateObject or ShowFAGenerator is reported to the user in a message.
    ''' </summary>
    Private Sub oBtnMngmntPackTools_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles oBtnMngmntPackTools.Click
        On Error GoTo errhand
    
        If Ctrl.Application.ActiveWorkBook Is Nothing Then
            MsgBox("The Report Tools Add-in requires an open Workbook. Please open a Workbook and try again.", MsgBoxStyle.Information, "Report Tools Add-in")
        Exit Sub
        End If
    
        Dim oBook As Excel.Workbook
        oBook = Ctrl.Application.ActiveWorkBook
        
        Dim pp
        ' The component is created by ProgID at run time and its method is resolved late, so a
        ' missing registration or method shows up only when the button is clicked.
        pp = CreateObject("PLPLUGE.CEvdaviaFA")
        pp.ShowFAGenerator(oBook)
        pp = Nothing
        Exit Sub

        errhand:
            MsgBox("An error occurred. The error was: - " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")
    End Sub


    Private Sub oBtnQuickPivot_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles oBtnQuickPivot.Click
        Call QuickPivot_Click(Ctrl.Application.ActiveWorkBook, CancelDefault)
    End Sub

    ''' <summary>
    ''' Runs the same account-adding steps as AddAccounts_Click but inline, reading the active
    ''' workbook from the clicked control.
    ''' </summary>
    Private Sub oBtnAddAccounts_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles oBtnAddAccounts.Click

        On Error GoTo ErNoWorkBookOpen
        Dim oBook As Excel.Workbook
        Dim cAddAcc As CAccountAdder

        If Ctrl.Application.ActiveWorkBook Is Nothing Then
            MsgBox("The Report Tools Add-in requires an open Workbook. Please open a Workbook and try again.", MsgBoxStyle.Information, "Report Tools Add-in")
            Exit Sub
        End If

        oBook = Ctrl.Application.ActiveWorkBook
        cAddAcc = New CAccountAdder
        cAddAcc.Run(oBook)
        cAddAcc = Nothing
        Exit Sub

        ErNoWorkBookOpen:
        MsgBox("An error occurred. The error was: - " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")

    End Sub


    ''' <summary>
    ''' Returns a fixed string.
    ''' </summary>
    Private Function GetVFKeyIn() As String
        GetVFKeyIn = "VF_KEY_PLACEHOLDER"
    End Function
End Class
