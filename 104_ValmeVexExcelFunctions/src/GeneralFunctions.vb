' Runs confirmed refresh and save actions against the current workbook's memory store, and
' recalculates the worksheets that use particular functions. Refresh and Save check isOnline
' first, which shows an error when the store is offline. They then ask the user for a Yes/No
' confirmation before calling the store methods and ThisAddIn.ProgressDone. EvaluateSheets scans
' each sheet's formulas through ReCalutateSheet and IsValidCell and forces matching sheets to
' recalculate, reporting start, progress and completion to ThisAddIn through private events wired
' in the constructor. GeneralHelperFunctions turns whole "{KEY}" strings into text from the string
' resource table for dialogs, controls and NotificationPush.
Imports System.Windows.Forms
Public Class GeneralFunctions
    ''' <summary>
    ''' Resolves the brace-wrapped resource keys used for every dialog heading and text in this
    ''' class.
    ''' </summary>
    Dim helper As New GeneralHelperFunctions
    Private Event LoadStart(ByVal heading As String)
    Private Event LoadProgress(ByVal percentage As Integer, ByVal status As String)
    Private Event ProgressComplete(ByVal heading As String)

    ''' <summary>
    ''' Each instance hooks its private events to ThisAddIn's handlers, so RaiseEvent calls in
    ''' EvaluateSheets and RaiseLoadEvent reach ThisAddIn; being private, the events can only be
    ''' raised from inside this class.
    ''' </summary>
    Public Sub New()
        AddHandler LoadStart, AddressOf ThisAddIn.LoadStart
        AddHandler LoadProgress, AddressOf ThisAddIn.LoadProgress
        AddHandler ProgressComplete, AddressOf ThisAddIn.ProgressCompleted
    End Sub

    ''' <summary>
    ''' Tell the imdb to refresh and then re-evaluate the workbook..
    ''' </summary>
    Public Function Refresh() As Boolean

        ' Stays False when the store is offline or when the user answers No.
        Dim RefreshResult As Boolean = False
        ' Called with the default showMessage, so an offline store also shows the offline error
        ' before False is returned.
        If Me.isOnline Then
            Dim heading As String = helper.GetRealtext("{CLICK_REFRESH_CONFIRM_HEADING}")

            If MessageBox.Show(helper.GetRealtext("{CLICK_REFRESH_CONFIRM_TEXT}"), heading, MessageBoxButtons.YesNo) = DialogResult.Yes Then
                RefreshResult = Me.RefreshFromIMDB
                ' Reached only on the confirmed path, after the refresh has returned.
                ThisAddIn.ProgressDone()
            End If
        End If
        Return RefreshResult
    End Function

    Public Function RefreshFromIMDB() As Boolean
        Return Nothing
    End Function

    ''' <summary>
    ''' The extension interface - always call first, before calling any other functions.. 
    ''' if the imdb is offline will display error
    ''' </summary>
    Public Function isOnline(Optional ByVal showMessage As Boolean = True) As Boolean
        ' Reads the online flag of the current workbook's memory store on each call; nothing is
        ' cached here.
        If Not ThisAddIn.CurrentWBMemStore.isOnline Then

            ' Passing False checks silently; the returned value is the same either way.
            If showMessage Then
                ThisAddIn.ShowError(New ErrorOccured("{IMDB_IS_OFFLINE_HEADING}", "{IMDB_IS_OFFLINE_TEXT}"))
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Before you save.. this will refresh from the imdb (live values).. then you save
    ''' </summary>
    Public Function Save() As Boolean
        Dim SaveResult As Boolean = False
        If Me.isOnline() Then

            Dim heading As String = helper.GetRealtext("{CLICK_SAVE_CONFIRM_HEADING}")
            If MessageBox.Show(helper.GetRealtext("{CLICK_SAVE_CONFIRM_TEXT}"), heading, MessageBoxButtons.YesNo) = DialogResult.Yes Then
                ' The returned value reflects only the save; the refresh that follows runs whether
                ' or not the save succeeded, and its result is discarded.
                SaveResult = Me.SaveToIMDB()
                Me.RefreshFromIMDB()
                ThisAddIn.ProgressDone()
            End If
        End If
        Return SaveResult
    End Function

    Public Function SaveToIMDB() As Boolean
        Return Nothing
    End Function

    ''' <summary>
    ''' Recalculates the worksheets that hold a formula calling one of the function names for the
    ''' given type, reporting start, per-sheet progress and completion through the events.
    ''' </summary>
    Private Sub EvaluateSheets(ByVal type As AttributeUtilities.FormulaType)
        Dim workingMessage As String = ""
        If type = AttributeUtilities.FormulaType.DelayedWrite Then
            workingMessage = helper.GetRealtext("{PROGRESS_WHEN_REEVALUATE_OCCURES_Write_INFO}")
            Dim successMessage As String = helper.GetRealtext("{PROGRESS_WHEN_REEVALUATE_OCCURES_Write_COMPLETE}")
        ElseIf type = AttributeUtilities.FormulaType.ReEvaluate Then
            workingMessage = helper.GetRealtext("{PROGRESS_WHEN_REEVALUATE_OCCURES_READ_INFO}")
            Dim successMessage As String = helper.GetRealtext("{PROGRESS_WHEN_REEVALUATE_OCCURES_READ_COMPLETE}")
        End If

        workingMessage = workingMessage
        ' Raised before any sheet is touched, so the start is reported even if fetching the
        ' worksheets fails.
        RaiseEvent LoadStart(workingMessage)

        Try
            Dim sheets As Microsoft.Office.Interop.Excel.Sheets = ThisAddIn.CurrentApplication.Worksheets


            ' With 4 sheets, progress is reported as 0, 25, 50 and 75 before each sheet and as 100
            ' once the last one finishes; with no sheets the loop never runs.
            Dim totalcounter As Double = sheets.Count
            Dim counter As Integer = 0
            Dim requiredFormulaNames As Object
            If type = AttributeUtilities.FormulaType.DelayedWrite Then
                requiredFormulaNames = AttributeUtilities.GetDelayedWriteFormulaNames()
            ElseIf type = AttributeUtilities.FormulaType.ReEvaluate Then
                requiredFormulaNames = AttributeUtilities.GetReEvaluateFormulaNames()
            End If


            For Each sheet As Microsoft.Office.Interop.Excel._Worksheet In sheets
                RaiseLoadEvent(counter, totalcounter, sheet.Name)
                ' Only sheets containing at least one matching formula are recalculated; the
                ' others are just counted.
                If ReCalutateSheet(sheet, requiredFormulaNames) Then
                    ' recalculate sheet
                    Dim current_calculation_state As Microsoft.Office.Interop.Excel.XlCalculation = sheet.Application.Calculation
                    sheet.Application.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationManual
                    ' Turning EnableCalculation off and back on makes Excel treat the sheet's
                    ' formulas as needing recalculation; a sheet whose calculation is already
                    ' disabled is left as it is.
                    If sheet.EnableCalculation = True Then
                        sheet.EnableCalculation = False
                        sheet.EnableCalculation = True
                    End If
                    sheet.Application.Calculation = current_calculation_state
                End If
                counter = counter + 1
                ' The 100% event is raised after the last sheet, because the event raised before
                ' each sheet never reaches 100.
                If counter = totalcounter Then
                    RaiseLoadEvent(counter, totalcounter, sheet.Name)
                End If
                ' Each sheet's COM wrapper is released as soon as that sheet is done; the sheets
                ' collection follows after the loop, and GC.Collect runs at the end.
                ReleaseObject(sheet)
            Next

            ReleaseObject(sheets)
        Catch ex As Exception
            ' Errors whose message mentions cells are shown to the user and end the loop; any
            ' other error propagates to the caller.
            If ex.Message.Contains("cells") Then
                MessageBox.Show(ex.Message)
            Else
                Throw
            End If
        Finally
            ' Runs after success, a shown error or a rethrow alike, so a completion event always
            ' follows the start event.
            RaiseEvent ProgressComplete(workingMessage + " complete")
        End Try
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' FinalReleaseComObject drops every reference count the runtime wrapper holds, so the object
    ''' must not be used after this call.
    ''' </summary>
    Private Sub ReleaseObject(ByVal obj As Object)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(obj)
        obj = Nothing
    End Sub

    ''' <summary>
    ''' maxCount must be positive: counter 1 of 3 gives CInt(33.33) = 33 and 2 of 3 gives 67,
    ''' producing text such as "Sheet1( 67% )"; a zero maxCount makes the quotient infinite or NaN,
    ''' which CInt cannot convert.
    ''' </summary>
    Public Sub RaiseLoadEvent(ByVal counter As Integer, ByVal maxCount As Double, ByVal text As String)
        Dim percent = CInt(counter / maxCount * 100)
        RaiseEvent LoadProgress(percent, text & "( " & percent.ToString & "% )")
    End Sub

    ''' <summary>
    ''' Uses the same formula scan as GetRequiredCells, but returns True at the first matching cell
    ''' instead of collecting them.
    ''' </summary>
    Private Function ReCalutateSheet(ByVal theSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal formulaNames As List(Of String)) As Boolean
        ' Checks whether there is any formula of specified(formulaNameS) type in given sheet
        Dim usedRangeInSheet = theSheet.UsedRange
        Try
            ' SpecialCells throws when the used range has no formula cells; that error and any
            ' other raised during the scan end in the catch below with a False result.
            Dim allFormaulesInSheet = usedRangeInSheet.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeFormulas)

            ' The formula cells may be non-contiguous, so each rectangular area is walked with
            ' 1-based row and column indexes relative to that area.
            For Each thisArea As Microsoft.Office.Interop.Excel.Range In allFormaulesInSheet.Areas
                For row As Integer = 1 To thisArea.Rows.Count
                    For col As Integer = 1 To thisArea.Columns.Count
                        Dim cell = thisArea(row, col)
                        If IsValidCell(cell, formulaNames) Then
                            Return True
                        End If
                    Next
                Next
            Next

        Catch ex As Exception
            If ex.Message.Contains("No cells were found.") Then
            End If
            'no formulas
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Same scan as ReCalutateSheet, but every matching cell is collected; if an error is raised
    ''' part way through, the cells found so far are returned.
    ''' </summary>
    Private Function GetRequiredCells(ByVal theSheet As Object, ByVal formulaNames As List(Of String)) As List(Of Microsoft.Office.Interop.Excel.Range)
        ' With in a Sheet, get cells with all type of formulas specified(for all formulaNames)
        Dim allCellsWithTargetFormaules As New List(Of Microsoft.Office.Interop.Excel.Range)
        Dim usedRangeInSheet As Microsoft.Office.Interop.Excel.Range = theSheet.UsedRange
        Try
            Dim allFormaulesInSheet = usedRangeInSheet.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeFormulas)

            For Each thisArea As Microsoft.Office.Interop.Excel.Range In allFormaulesInSheet.Areas
                For row As Integer = 1 To thisArea.Rows.Count
                    For col As Integer = 1 To thisArea.Columns.Count
                        Dim cell = thisArea(row, col)
                        If IsValidCell(cell, formulaNames) Then
                            allCellsWithTargetFormaules.Add(cell)
                        End If
                    Next
                Next
            Next
        Catch ex As Exception
            If ex.Message.Contains("No cells were found.") Then
                Return allCellsWithTargetFormaules
            End If
        End Try
        Return allCellsWithTargetFormaules
    End Function

    ''' <summary>
    ''' A cell matches when its formula text contains a listed name immediately followed by "("; the
    ''' test is a case-sensitive substring check, so "VX(" is found in both "=VX(A1)" and
    ''' "=SUM(1,MYVX(A1))".
    ''' </summary>
    Private Function IsValidCell(ByVal cell As Microsoft.Office.Interop.Excel.Range, ByVal formulaNames As List(Of String)) As Boolean
        ' Any required type of formula present in the given cell?
        Dim cellStr As String = cell.Formula.ToString
        If formulaNames.Any(Function(rf) cellStr.Contains(rf & "(")) Then
            Return True
        End If
        Return False
    End Function

End Class

''' <summary>
''' General helper functions.. any function thats just to help out and not interact with any classes should be added to this class..
''' </summary>
Public Class GeneralHelperFunctions

    ''' <summary>
    ''' Nothing until isInDesignMode is first read; after that it holds the cached answer for this
    ''' instance.
    ''' </summary>
    Dim _DesignMode As Boolean?

    Public ReadOnly Property isInDesignMode() As Boolean
        Get
            If Not _DesignMode.HasValue Then
                ' Running inside the Visual Studio process (devenv) counts as design mode.
                _DesignMode = System.Diagnostics.Process.GetCurrentProcess().ProcessName = "devenv"
            End If
            Return _DesignMode
        End Get
    End Property
    ''' <summary>
    ''' replace any text with {WORDS} with the real data (from resource string table).. replace KEY with WORDS
    ''' </summary>
    Public Sub GetRealtext(ByVal control As Control)
        ' In design mode the control text is left exactly as authored; otherwise it is trimmed and
        ' then resolved, so " {OK} " becomes the resource text for OK.
        If Not isInDesignMode Then
            control.Text = GetRealtext(control.Text.Trim)
        End If
    End Sub

    ''' <summary>
    ''' replace any text with {WORDS} with the real data (from resource string table).. replace KEY with WORDS
    ''' </summary>
    Public Function GetRealtext(ByVal Text As String) As String
        ' Only a string that is wholly one key is resolved: "{SAVE}" looks up SAVE, while "Press
        ' {SAVE}" is returned unchanged; the looked-up text is trimmed, and a Nothing argument
        ' throws here.
        If Text.StartsWith("{") And Text.EndsWith("}") Then
            Text = StringResourceTable.GetStringByResourceID(Text.Substring(1, Text.Length - 2)).Trim
        End If
        Return Text
    End Function

    ''' <summary>
    ''' set the maximum width a label can be for word wrap purposes
    ''' </summary>
    Public Sub labelWidth(ByVal control As Control, ByVal lessWidth As UInt16)
        ' A height of 0 leaves the height unconstrained so the label grows downward as it wraps; a
        ' parent 300 wide with lessWidth 20 gives a maximum width of 280, and the control must
        ' already have a parent.
        control.MaximumSize = New System.Drawing.Size(control.Parent.Width - lessWidth, 0)
    End Sub

End Class
