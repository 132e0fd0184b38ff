' Obtains and caches a late-bound Excel application object, either by attaching to a running Excel
' or by starting one, and can show, minimise or hide it and release it. Every convenience property
' goes through XLInst, so reading any of them can launch Excel. The same object also runs lookup
' queries through a CXLentExec. Failures come back through its Error event and are turned into
' named errors, and a timeout is retried without the governor limit. It also opens browser and
' parameter forms. The shared state is moXLApp, the hide flag, and mblnErrorOnStackNeedsPop, which
' oExec_Error sets and GetLookupData reads.
Imports PLLIB
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class CXLentFactory
    ''' <summary>
    ''' Most recent browser form from GetIxsaNixBrowser, kept only so Class_Terminate can drop the
    ''' reference.
    ''' </summary>
    Private moLastBrowser As frmIxsaNixAdmin 'Store reference to permit release in class term
    '************************************************************************************
    'Description:   Spawn/Release Excel instance and (if applicable) utilty window.
    '************************************************************************************
    '*********************************************************************************************************
    'Excel Application Object
    '*********************************************************************************************************
    Private Const EXCEL_APP_PROGID As String = "Excel.Application"
    ''' <summary>
    ''' Cached Excel object. It is Nothing until XLInst stores one, and is reset by ReleaseExcel, by
    ''' XLInst when its ReleaseExcel argument is True, and by Class_Terminate.
    ''' </summary>
    Private moXLApp As Object
    Public mhwndXLApp As Integer
    Public mhwndXLDeskTop As Integer
    Public MyWorkBooks As Collection
    Public WithEvents oExec As CXLentExec
    ''' <summary>
    ''' Set by oExec_Error and cleared at the start of each pass in GetLookupData. If it is still
    ''' set after the loop, the pushed error is raised.
    ''' </summary>
    Private mblnErrorOnStackNeedsPop As Boolean
    ''' <summary>
    ''' When True, XLInst creates its own Excel instead of attaching to a running one;
    ''' Class_Initialize sets it False.
    ''' </summary>
    Private mblnNewXLInstOnFirstReference As Boolean
    ''' <summary>
    ''' True from Class_Initialize until XLInst creates the first instance in new-instance mode.
    ''' </summary>
    Private mblnIsFirstXLInstCall As Boolean
    ''' <summary>
    ''' Set through XLHidden while no instance is held. It hides a newly created instance in
    ''' new-instance mode and, in either mode, stops XLInst from making a hidden Excel visible.
    ''' </summary>
    Private mblnHideExcelOnLaunch As Boolean

    ''' <summary>
    ''' Replaces any error from the executor with a generic "Data Access" error whose text embeds
    ''' the original description, and flags it for GetLookupData to raise after its loop.
    ''' </summary>
    Private Sub oExec_Error(ByVal Description As String, ByVal Number As Integer, ByVal Source As String, ByVal SQLState As String, ByVal NativeError As Integer) Handles oExec.Error
        'Change all errors reported to be generic to data collections
        mblnErrorOnStackNeedsPop = True
        PushError(Number, "Data Access", GLOB.AXLentAdmin.GetLabel("ERR_RETRIEVE_LOOKUP", New Object() {Description}), "", "-1")
    End Sub

    ''' <summary>
    ''' Only eAggregates is handled; any other value raises error 1. The three arrays are parallel
    ''' by index, so index 2 pairs eCount with display text "Count" and keyword "COUNT". New entries
    ''' must go at the same position in all three.
    ''' </summary>
    Public Function GetLookupDataObject(ByVal LookupObjectType As eSupportedLookupObjects) As CLookupData
        Dim oLookupdata As New CLookupData
        Select Case LookupObjectType
            Case eSupportedLookupObjects.eAggregates
                oLookupdata.Construct(New Object() {CXLentRptEntity.eAggregators.eNone, _
                                                    CXLentRptEntity.eAggregators.eAvg, _
                                                    CXLentRptEntity.eAggregators.eCount, _
                                                    CXLentRptEntity.eAggregators.eMax, _
                                                    CXLentRptEntity.eAggregators.eMin, _
                                                    CXLentRptEntity.eAggregators.eSum}, _
                                      New Object() {"[None]", _
                                                    "Average", _
                                                    "Count", _
                                                    "Maximum", _
                                                    "Minimum", _
                                                    "Sum"}, _
                                      New Object() {"[None]", _
                                                    "AVG", _
                                                    "COUNT", _
                                                    "MAX", _
                                                    "MIN", _
                                                    "SUM"})
            Case Else
                Err.Raise(1, "CXLentFactory.GetLookupDataObject", "Unsupported lookup object requested.")
        End Select
        '
        Return oLookupdata
    End Function

    ''' <summary>
    ''' Releases the COM wrapper and then forces a collection and waits for finalizers so the
    ''' reference is actually dropped. It does nothing when no instance is held.
    ''' </summary>
    Public Sub ReleaseExcel()
        If Not moXLApp Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(moXLApp)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(moXLApp)
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            moXLApp = Nothing
            If gblnTracing Then TraceLogMsg("Excel Instance Released by Request", "CALL ROUTINE")
        End If
    End Sub

    ''' <summary>
    ''' In new-instance mode the first call, or any call after the cache was cleared, creates Excel;
    ''' later calls reuse the cache. Otherwise each call tries GetObject to attach to a running
    ''' Excel and, when LaunchIfNone is True, falls back to CreateObject.
    ''' </summary>
    Public ReadOnly Property XLInst(Optional ByVal EnsureVisible As Boolean = True, Optional ByVal LaunchIfNone As Boolean = True, _
                                    Optional ByVal ReleaseExcel As Boolean = False, Optional ByVal ErrIfExcelBusy As Boolean = False) As Object
        Get
            Dim lngErrNumber As Integer
            Dim strErrDescription As String
            If mblnNewXLInstOnFirstReference Then
                If mblnIsFirstXLInstCall OrElse moXLApp Is Nothing Then
                    moXLApp = CreateObject(EXCEL_APP_PROGID)
                    If gblnTracing Then
                        TraceLogMsg("Excel Instance Created", "CALL ROUTINE")
                    End If
                    If mblnHideExcelOnLaunch Then
                        moXLApp.Visible = False
                    End If
                    mblnIsFirstXLInstCall = False
                Else
                    moXLApp = moXLApp
                    If gblnTracing Then
                        TraceLogMsg("Existing Excel Instance Referenced", "CALL ROUTINE")
                    End If
                End If
            Else
                ' If GetObject raises, the assignment is skipped, so moXLApp keeps whatever it
                ' held before. That is Nothing unless an earlier call stored an instance.
                On Error Resume Next
                If gblnTracing Then
                    TraceLogMsg("Attempt Get Excel Instance", "CALL ROUTINE")
                End If
                moXLApp = GetObject(, EXCEL_APP_PROGID)
                On Error GoTo 0
                If gblnTracing Then
                    If moXLApp Is Nothing Then
                        TraceLogMsg("No Open Excel Instance Found", "CALL ROUTINE")
                    Else
                        TraceLogMsg("Excel Instance Found and Referenced", "CALL ROUTINE")
                    End If
                End If
                If LaunchIfNone Then
                    If moXLApp Is Nothing Then
                        ' A failure to create Excel jumps to L1, which raises XL_INSTANTIATE_ERR
                        ' in place of the original error.
                        On Error GoTo L1
                        moXLApp = CreateObject(EXCEL_APP_PROGID)
                        On Error GoTo 0
                        If gblnTracing Then
                            If moXLApp Is Nothing Then
                                TraceLogMsg("Could not instantiate Excel Instance", "CALL ROUTINE")
                            Else
                                TraceLogMsg("New Excel Instance Instantiated", "CALL ROUTINE")
                            End If
                        End If
                    End If
                End If
            End If
            ' Errors while changing visibility go to L0.
            On Error GoTo L0
            If Not moXLApp Is Nothing Then
                If EnsureVisible Then
                    ' Only an invisible Excel is shown, and only when hide-on-launch is off. It is
                    ' then minimised at once, so it appears without covering the caller's windows.
                    If moXLApp.Visible = False And Not mblnHideExcelOnLaunch Then
                        moXLApp.Visible = True
                        SetExcelMinimized()
                    End If
                End If
            End If
            On Error GoTo 0
            XLInst = moXLApp
            ' Only the cached field is cleared; the caller still receives the object and no COM
            ' release is done. The next call has to attach or launch again.
            If ReleaseExcel Then
                moXLApp = Nothing
                If gblnTracing Then
                    TraceLogMsg("Excel Instance Released", "CALL ROUTINE")
                End If
            End If
            Exit Property
L0:
            ' Error -2147418111 is reported as the EXCEL_BUSY error; any other error is pushed
            ' with its own details. Either way the stack is raised and cleared.
            If Err.Number = -2147418111 Then
                With GLOB.AXLentAdmin.Errors("EXCEL_BUSY")
                    PushError(.Number, .Source, .DDescription(Nothing), "", "")
                End With
            Else
                PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
            End If
            PopError(CError.RaiseActions.eRaiseAndClear)
            Exit Property
' Reached only from the CreateObject call in the launch-if-none path. gstrSystemName is passed to
' the named error.
L1:
            With Err()
                lngErrNumber = Err.Number
                strErrDescription = Err.Description
            End With
            On Error GoTo 0
            GLOB.AXLentAdmin.Errors("XL_INSTANTIATE_ERR").RaiseMe(gstrSystemName)
        End Get
    End Property

    ''' <summary>
    ''' The Excel instance, as XLInst gives it; the factory's default member.
    ''' </summary>
    Default Public ReadOnly Property XLApp(ByVal EnsureVisible As Boolean, Optional ByVal LaunchIfNone As Boolean = True, _
                                    Optional ByVal ReleaseExcel As Boolean = False, Optional ByVal ErrIfExcelBusy As Boolean = False) As Object
        Get
            Return XLInst(EnsureVisible, LaunchIfNone, ReleaseExcel, ErrIfExcelBusy)
        End Get
    End Property

    Public ReadOnly Property Application() As Object
        Get
            ' Uses all defaults: make visible, launch if none, keep cached.
            Return XLInst
        End Get
    End Property

    Public ReadOnly Property Workbooks() As Object
        Get
            ' Goes through XLInst on every read, so it can attach to or launch Excel.
            Return XLInst.Workbooks
        End Get
    End Property

    Private Sub SetExcelMinimized()
        ' Called only from XLInst after moXLApp has just been made visible, so it relies on
        ' moXLApp being set.
        moXLApp.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized
    End Sub

    Public WriteOnly Property NewXLInstOnFirstReference() As Boolean
        Set(ByVal value As Boolean)
            ' Sets only the mode flag; mblnIsFirstXLInstCall is untouched, so turning the mode on
            ' later still creates on the next XLInst call only if that flag is still True or no
            ' instance is cached.
            mblnNewXLInstOnFirstReference = value
        End Set
    End Property

    Public ReadOnly Property XLInstActiveCell() As Object
        Get
            ' The arguments mean visible, launch if none, and keep cached.
            Return XLInst(True, True, False, True).ActiveCell
        End Get
    End Property

    Public ReadOnly Property XLInstActiveSheet() As Object
        Get
            ' Returns cell A1 of the active sheet, not the sheet itself.
            Return XLInst(True, True, False, True).ActiveSheet.Cells(1, 1)
        End Get
    End Property

    Public ReadOnly Property XLInstActiveBookNewSheet() As Object
        Get
            ' With no active workbook a new workbook is added and A1 of its first sheet is
            ' returned. Otherwise a new sheet is added to the active workbook and its A1 is
            ' returned.
            If XLInst(True, True, False, True).ActiveWorkbook Is Nothing Then
                Return (XLInst(True, True, False, True).Workbooks.Add).Worksheets(1).Cells(1, 1)
            Else
                Return (XLInst(True, True, False, True).ActiveWorkbook.Worksheets.Add).Cells(1, 1)
            End If
        End Get
    End Property

    Public ReadOnly Property XLInstNewBook() As Object
        Get
            ' Always adds a new workbook and returns A1 of its first sheet.
            Return (XLInst(True, True, False, True).Workbooks.Add).Worksheets(1).Cells(1, 1)
        End Get
    End Property

    ''' <summary>
    ''' With a live instance, visibility changes immediately and the flag is left as it was. With
    ''' none, the value is stored for XLInst to use later.
    ''' </summary>
    Public WriteOnly Property XLHidden() As Boolean
        Set(ByVal value As Boolean)
            If moXLApp Is Nothing Then
                mblnHideExcelOnLaunch = value
            Else
                moXLApp.Visible = Not value
            End If
        End Set
    End Property

    Public ReadOnly Property Initialised() As Boolean
        Get
            ' True whenever a cached object is held; it does not check that the Excel process is
            ' still running.
            Return Not moXLApp Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Version is a string such as "16.0". If IsNumeric accepts it, CInt gives 16. Otherwise, for
    ''' example in a locale with a comma decimal separator, the part before the first dot is
    ''' converted, so "16.0" still gives 16. With neither, the result stays 0.
    ''' </summary>
    Public Function ExcelVersion() As Integer
        Dim sTemp As String
        'ensure no crash when Excel is not closed properlly when cancelled
        sTemp = XLInst().Version
        If IsNumeric(sTemp) Then
            ExcelVersion = CInt(sTemp)
        Else
            ' InStr returns the dot's position, and any non-zero position counts as True.
            If InStr(sTemp, ".") Then
                ExcelVersion = CInt(Left(sTemp, InStr(sTemp, ".") - 1))
            End If
        End If
    End Function

    ''' <summary>
    ''' From version 10 the window handle comes from hwnd. For older versions the caption is set to
    ''' a fresh GUID, the XLMAIN window with that caption is found, and the caption is then cleared.
    ''' The window's process id is written into the function result through the second argument.
    ''' </summary>
    Public Function XLInstProcID() As Integer
        Dim nwin As Integer
        With XLInst()
            If ExcelVersion() >= 10 Then
                nwin = .hwnd
            Else
                .Caption = GetGUID()
                nwin = FindWindow("XLMAIN", .Caption)
                .Caption = vbNullString
            End If
        End With
        GetWindowThreadProcessId(nwin, XLInstProcID)
    End Function

    ''' <summary>
    ''' Normally a single pass. The loop repeats only when the first stacked error is -2147217887
    ''' and GovernorLimit is above 0. It then retries with GovernorLimit 0, so that condition cannot
    ''' match again and there are at most two passes. A Nothing recordset with an empty error stack
    ''' leaves the loop and Nothing is returned.
    ''' </summary>
    Public Function GetLookupData(ByVal ConnectionString As String, ByVal SQL As String, ByVal LimitRows As Integer, _
                                  ByVal GovernorLimit As Integer, Optional ByVal FilterOutNulls As Boolean = False, _
                                  Optional ByVal blnUsingPastelAutoConnectionSystem As Boolean = False, _
                                  Optional ByVal CursorLocation As ADODB.CursorLocationEnum = ADODB.CursorLocationEnum.adUseClient, _
                                  Optional ByRef SQLPlannerObject As Object = Nothing) As ADODB.Recordset
        '//     Calls the oExec object to retrieve lookup data
        Dim LookupRecordset As ADODB.Recordset
        Dim Field1Name As String
        Dim strDesc As String
        While True
            ' A new executor on each pass; WithEvents routes its Error event to oExec_Error.
            oExec = New CXLentExec
            oExec.Interative = False
            oExec.UsingPastelAutoConnectionSystem = blnUsingPastelAutoConnectionSystem
            If Not SQLPlannerObject Is Nothing Then _
                oExec.SQLPlannerObject = SQLPlannerObject
            ' Cleared so that only errors from this pass are raised after the loop.
            mblnErrorOnStackNeedsPop = False
            'Passing LimitRows ByRef
            LookupRecordset = oExec.Exec(ConnectionString, SQL, False, GovernorLimit, LimitRows, Nothing, False, False, False, CursorLocation, ADODB.CursorTypeEnum.adOpenStatic)
            If LookupRecordset Is Nothing Then
                If ErrorStack.Count > 0 Then
                    ' The timeout check reads the first stack entry, while the branches below read
                    ' the last one.
                    If ErrorStack(1).Number = -2147217887 And GovernorLimit > 0 Then
                        '\\ We catch Server TimeOut Error and Redo without the Expensive Operation Detection thingy
                        '//     Was it the governor limit - see if there is message on the stack?
                        PopError(CError.RaiseActions.eClearNoRaise)
                        GovernorLimit = 0
                    Else
                        ' Known connection and missing date-dimension errors are cleared and
                        ' replaced by specific named errors. Anything else becomes
                        ' SQL_EXEC_ERROR_0 carrying the original text.
                        If GLOB.IsPVSDBConnectionError(ErrorStack.Item(ErrorStack.Count).Number) Then
                            PopError(CError.RaiseActions.eClearNoRaise)
                            GLOB.AXLentAdmin.Errors("NO_PERVASIVE_DATABASE_NAME").RaiseMe()
                        ElseIf GLOB.IsMissingDateDimError(ErrorStack.Item(ErrorStack.Count).Number) Then
                            PopError(CError.RaiseActions.eClearNoRaise)
                            GLOB.AXLentAdmin.Errors("ALC_DATE_DIM_TABLE_DOES_NOT_EXIST").RaiseMe("ixmerix_tbl_date_dimension")
                        ElseIf GLOB.IsMissingDateDimErrorII(ErrorStack.Item(ErrorStack.Count).Number) Then
                            PopError(CError.RaiseActions.eClearNoRaise)
                            GLOB.AXLentAdmin.Errors("ALC_DATE_DIM_TABLE_II_DOES_NOT_EXIST").RaiseMe("ixmerix_date_dim")
                        Else
                            ' The description is captured before PopError clears the stack.
                            strDesc = ErrorStack.Item(ErrorStack.Count).Description
                            PopError(CError.RaiseActions.eClearNoRaise)
                            GLOB.AXLentAdmin.Errors("SQL_EXEC_ERROR_0").RaiseMe(strDesc)
                        End If
                        Exit While
                    End If
                Else
                    Exit While
                End If
            Else
                Exit While
            End If
        End While
        '
        If FilterOutNulls Then
            Field1Name = LookupRecordset.Fields(0).Name
            On Error Resume Next
            'filter nulls out of supplement data recordsets
            LookupRecordset.Filter = Field1Name & " <> null"
            'assume the error will be a bad field name error
            If Err.Number = 3265 Or Err.Number = 3001 Then
                Err.Clear()
                'assume its double quotes
                LookupRecordset.Filter = ""
                LookupRecordset.Filter = """" & Field1Name & """ <> null"
                '
                If Err.Number = 3265 Or Err.Number = 3001 Then
                    Err.Clear()
                    'assume then that it is square brakers
                    LookupRecordset.Filter = ""
                    LookupRecordset.Filter = "[" & Field1Name & "] <> null"
                    If Err.Number Then
                        LookupRecordset.Filter = ""
                    End If
                    On Error GoTo 0
                End If
            End If
            On Error GoTo 0
        End If
        '
        If mblnErrorOnStackNeedsPop Then PopError(CError.RaiseActions.eRaiseAndClear)
        GetLookupData = LookupRecordset
    End Function

    ''' <summary>
    ''' Numbering starts at 1, and GetLookupDataObject accepts only this member.
    ''' </summary>
    Public Enum eSupportedLookupObjects
        eAggregates = 1
    End Enum

    ''' <summary>
    ''' Builds the browser form and binds the node and mode. If the node implements ISignalUI, the
    ''' form becomes its UI. If the form reports ErrorsLoading, the function returns Nothing and
    ''' raises the stacked error. Sizes are passed in twips and converted to pixels, and -1 means
    ''' keep the form's own value.
    ''' </summary>
    Public Function GetIxsaNixBrowser(ByRef BrowseNode As PLLIB.IBrowsable, ByVal Mode As frmIxsaNixAdmin.enumModes, _
                            Optional ByVal LaunchWinState As Integer = -1, Optional ByVal LaunchWidth As Integer = -1, _
                            Optional ByVal LaunchHeight As Integer = -1, Optional ByVal ScreenCaption As String = "", _
                            Optional ByVal PropertyTabCaption As String = "", Optional ByVal NonMDI As Boolean = False, _
                            Optional ByVal CallerWindowHandle As Integer = -1, Optional ByVal DoNotHideLoadingCover As Boolean = False) As frmIxsaNixAdmin
        Dim oBrowser As New frmIxsaNixAdmin
        oBrowser.RootNode = BrowseNode
        oBrowser.Mode = Mode
        If TypeOf BrowseNode Is PLLIB.ISignalUI Then
            UpgradeSupport.PLLIBICast_definst.CastXSignalUI(BrowseNode).UI = oBrowser
        End If
        If TypeOf BrowseNode Is PLLIB.ISnapCheckUIDetails Then
        End If
        If Not oBrowser Is Nothing Then
        End If
        If oBrowser.ErrorsLoading Then
            GetIxsaNixBrowser = Nothing
            PopError(CError.RaiseActions.eRaiseAndClear)
        Else
            '\\Set up the form on launch based on mode!!!
            If Mode = frmIxsaNixAdmin.enumModes.ePropertyView Then
                If Not LaunchWinState = -1 Then oBrowser.WindowState = LaunchWinState
                If Not LaunchWidth = -1 Then oBrowser.Width = TwipsToPixelsX(LaunchWidth)
                If Not LaunchHeight = -1 Then oBrowser.Height = TwipsToPixelsY(LaunchHeight)
            End If
            If oBrowser.WindowState = FormWindowState.Normal Then
                If Not LaunchWidth = -1 Then oBrowser.Width = TwipsToPixelsX(LaunchWidth)
                If Not LaunchHeight = -1 Then oBrowser.Height = TwipsToPixelsY(LaunchHeight)
            End If
            If ScreenCaption <> "" Then DirectCast(oBrowser, Form).Text = ScreenCaption
            If PropertyTabCaption <> "" Then
            End If
            oBrowser.NonMDI = NonMDI
            If CallerWindowHandle <> -1 Then oBrowser.SetParentWindow(CallerWindowHandle)

            ' Shown before the loading cover is closed and before the window state is set again.
            oBrowser.Show()

            If Not DoNotHideLoadingCover Then oBrowser.CloseLoadingCover()

            If Not LaunchWinState = -1 Then oBrowser.WindowState = LaunchWinState
            'Just ensure that focus is given to the newly shown browse window
            SetActiveWindow(oBrowser.Handle.ToInt32)
            moLastBrowser = oBrowser
            GetIxsaNixBrowser = oBrowser
            '
            If Mode = frmIxsaNixAdmin.enumModes.ePropertyView Then
                tmrResize = New Timer
                tmrResize.Interval = 10
                tmrResize.Tag = New Tuple(Of frmIxsaNixAdmin, Size)(oBrowser, New Size(If(LaunchWidth = -1, oBrowser.Width, TwipsToPixelsX(LaunchWidth)), If(LaunchHeight = -1, oBrowser.Height, TwipsToPixelsY(LaunchHeight))))
                AddHandler tmrResize.Tick, AddressOf tmrResize_Tick
                tmrResize.Start()
            End If
        End If
    End Function

    Private tmrResize As Timer

    ''' <summary>
    ''' Stops first so it fires once. It reads form and size from the sender's Tag rather than the
    ''' tmrResize field, so each timer resizes its own form even after a later call has replaced the
    ''' field. The form is then centred over InstantiatingForm when one is set.
    ''' </summary>
    Private Sub tmrResize_Tick(ByVal sender As Object, ByVal e As EventArgs)
        DirectCast(sender, Timer).Stop()
        With DirectCast(DirectCast(sender, Timer).Tag, Tuple(Of frmIxsaNixAdmin, Size))
            .Item1.Width = .Item2.Width
            .Item1.Height = .Item2.Height
            If Not .Item1.InstantiatingForm Is Nothing Then
                CentreFormOverForm(.Item1, .Item1.InstantiatingForm)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Creates a parameter form, passes it to modContentLinks.Load, and returns it.
    ''' </summary>
    Public Function GetIxsaNixParamEntry(ByRef oParams As PLLIB.IBrowsable) As frmParam
        Dim oFrm As New frmParam
        modContentLinks.Load(oFrm)
        If Not moLastBrowser Is Nothing Then
        End If
        GetIxsaNixParamEntry = oFrm
    End Function

    ''' <summary>
    ''' Run from New. It sets the first-call flag so new-instance mode creates Excel on the first
    ''' XLInst call.
    ''' </summary>
    Private Sub Class_Initialize()
        MyWorkBooks = New Collection
        mblnNewXLInstOnFirstReference = False
        mblnIsFirstXLInstCall = True
    End Sub

    ''' <summary>
    ''' Errors are ignored so that every field is still cleared. The Excel release matches
    ''' ReleaseExcel.
    ''' </summary>
    Private Sub Class_Terminate()
        '\\\ Make sure release form "collapses the stack"
        On Error Resume Next
        MyWorkBooks = Nothing
        moLastBrowser = Nothing
        If Not moXLApp Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(moXLApp)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(moXLApp)
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
        End If
        moXLApp = Nothing
        oExec = Nothing
    End Sub

    ''' <summary>
    ''' Runs Class_Initialize so the collection and flags are set before any member is used.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
End Class
