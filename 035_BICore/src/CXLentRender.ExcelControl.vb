' Applies performance settings to Excel and to a workbook while a render runs, and later puts the
' saved values back. TightControlExcel and TightControlWorkBook each read a comma-separated list
' of property names from an application properties section, save each current value into an array
' slot with the same index, and set the configured value. UnTightControlExcel and
' UnTightControlWorkBook write the saved values back, so the matching Tight call must run first to
' fill those arrays. Two flags record whether the settings are applied, and Class_Terminate uses
' them to restore Excel settings that are still applied. ForceBookClose closes a book without
' saving, and Calculate recalculates each worksheet in turn.
Partial Friend Class CXLentRender

  Public Sub New()
    Class_Initialize()
  End Sub

  Private Sub TightControlExcel()
    Dim lngLoop As Integer
    Dim oXL As Object

    '
    ' Lifts Excel performance by preventing recalcs
    '
    Me.mblnExcelIsTight = True
    ' In unattended runs the Excel instance is marked hidden before it is fetched.
    If gblnUnattendedExec Then 'this should make it more likely to work in later builds of office
      goIxsaNixFactory.XLHidden = True
    End If

    If gblnUnattendedExec Then 'this should make it more likely to work in later builds of office
      goIxsaNixFactory.XLHidden = True
    End If


    oXL = goIxsaNixFactory.XLApp(True, True, False, False)
    ' This flag is set only after XLApp returns, so if fetching Excel fails Class_Terminate skips
    ' the restore even though mblnExcelIsTight is already True.
    Me.mblnCanProgrammaticallyInteractWithExcel = True

    Me.mblnCachedStartInteractivity = oXL.Interactive

    With oXL
      .Interactive = False
      .AskToUpdateLinks = False
    End With

    '
    ' Put the properties into an Array
    '
    If Not IsArray(Me.marrExcelPropNames) Then
      Me.marrExcelPropNames = GAPP.Properties("Properties", "EXCEL Control")

      If Me.marrExcelPropNames > "" Then
        Me.marrExcelPropNames = Split(Me.marrExcelPropNames, ",")
        Me.marrOriginalExcelPropValues = New Object(UBound(Me.marrExcelPropNames)) {}
      End If
    End If

    If IsArray(Me.marrExcelPropNames) Then
      For lngLoop = LBound(Me.marrExcelPropNames) To UBound(Me.marrExcelPropNames)
        ' Calculation is changed only while a workbook is open. Otherwise "NOTSET" is stored, and
        ' the restore skips that slot because it fails IsNumeric.
        If Me.marrExcelPropNames(lngLoop) = "Calculation" Then
          If oXL.Workbooks.count > 0 Then
            Me.marrOriginalExcelPropValues(lngLoop) = oXL.Calculation
            oXL.Calculation = CInt(GAPP.Properties(Me.marrExcelPropNames(lngLoop), "EXCEL Control"))
          Else
            Me.marrOriginalExcelPropValues(lngLoop) = "NOTSET"
          End If
        Else
          ' Other properties are read and written by name through late binding, and the configured
          ' value is converted with CInt.
          Me.marrOriginalExcelPropValues(lngLoop) = CallByName(oXL, Me.marrExcelPropNames(lngLoop), CallType.Get)
          CallByName(oXL, Me.marrExcelPropNames(lngLoop), CallType.Let, CInt(GAPP.Properties(Me.marrExcelPropNames(lngLoop), "EXCEL Control")))
        End If
      Next lngLoop
    End If

    oXL = Nothing
  End Sub

  Private Sub UnTightControlExcel(Optional ByVal ThrowErrorOnFail As Boolean = True)
    Dim lngLoop As Integer
    Dim oXL As Object

    ' When ThrowErrorOnFail is False, errors stay suppressed until the loop resets the error
    ' handling.
    If ThrowErrorOnFail Then
      On Error GoTo 0 ' Reinstate standard error behaviour
    Else
      On Error Resume Next
    End If

    oXL = goIxsaNixFactory.XLApp(True, True, False, False)

    If IsArray(Me.marrOriginalExcelPropValues) Then
      For lngLoop = LBound(Me.marrOriginalExcelPropValues) To UBound(Me.marrOriginalExcelPropValues)

        ' Each restore runs under Resume Next so that a failure shows up in Err.Number. It is then
        ' raised as vbObjectError naming the property and its value only when ThrowErrorOnFail is
        ' True.
        On Error Resume Next

        If Me.marrExcelPropNames(lngLoop) = "Calculation" Then
          If oXL.Workbooks.count > 0 Then
            If IsNumeric(Me.marrOriginalExcelPropValues(lngLoop)) Then oXL.Calculation = CInt(Me.marrOriginalExcelPropValues(lngLoop))
          End If
        Else
          CallByName(oXL, Me.marrExcelPropNames(lngLoop), CallType.Let, Me.marrOriginalExcelPropValues(lngLoop))
        End If

        If Err.Number <> 0 And ThrowErrorOnFail Then
          On Error GoTo 0
          Err.Raise(vbObjectError, "CXLentRender", "Error trying to set the Excel Property : " & Me.marrExcelPropNames(lngLoop) & " to : " & Me.marrOriginalExcelPropValues(lngLoop))
        End If
        On Error GoTo 0
      Next lngLoop
    End If
    ' Interactive and AskToUpdateLinks are set back to True whatever value they held before
    ' tightening.
    With goIxsaNixFactory.XLApp(True, True, False, False)
      .Interactive = True
      .AskToUpdateLinks = True
    End With

    oXL = Nothing

    Me.mblnExcelIsTight = False
  End Sub

  Private Sub TightControlWorkBook(ByRef TheBook As Object)
    Dim lngLoop As Integer
    Dim strProp As String
    Dim oFrom As Object
    Dim strObj As String, lngDotPos As Integer


    ' Lifts Workbook performance by preventing recalcs
    '
    Me.mblnWorkBookIsTight = True

    '
    ' Put the properties into an Array
    '
    If Not IsArray(Me.marrWorkBookPropNames) Then
      Me.marrWorkBookPropNames = GAPP.Properties("Properties", "WorkBook Control")

      If Me.marrWorkBookPropNames > "" Then
        Me.marrWorkBookPropNames = Split(Me.marrWorkBookPropNames, ",")
        Me.marrOriginalWorkBookPropValues = New Object(UBound(Me.marrWorkBookPropNames)) {}
      End If
    End If

    If IsArray(Me.marrWorkBookPropNames) Then
      For lngLoop = LBound(Me.marrWorkBookPropNames) To UBound(Me.marrWorkBookPropNames)
        strProp = Me.marrWorkBookPropNames(lngLoop)
        ' Only the first dot splits the name. For "X.Y", InStr gives 2, so Left takes "X", which
        ' is fetched from the book, and Mid from position 3 gives "Y".
        lngDotPos = InStr(strProp, ".")
        If lngDotPos > 0 Then
          strObj = Left(strProp, lngDotPos - 1)
          strProp = Mid(strProp, lngDotPos + 1)
          oFrom = CallByName(TheBook, strObj, CallType.Get)
        Else
          oFrom = TheBook
        End If

        Me.marrOriginalWorkBookPropValues(lngLoop) = CallByName(oFrom, strProp, CallType.Get)
        ' The configured value is looked up under the full, possibly dotted, name.
        CallByName(oFrom, strProp, CallType.Let, CInt(GAPP.Properties(Me.marrWorkBookPropNames(lngLoop), "WorkBook Control")))
      Next lngLoop
    End If

  End Sub

  Private Sub UnTightControlWorkBook(ByRef TheBook As Object, Optional ByVal ThrowErrorOnFail As Boolean = True)
    Dim lngLoop As Integer
    Dim strProp As String
    Dim oTo As Object
    Dim strObj As String, lngDotPos As Integer

    If ThrowErrorOnFail Then
      On Error GoTo 0 ' Reinstate standard error behaviour
    Else
      On Error Resume Next
    End If

    ' The loop runs over the values array bounds and reads the names array at the same index,
    ' which TightControlWorkBook sized to match.
    If IsArray(Me.marrOriginalWorkBookPropValues) Then
      For lngLoop = LBound(Me.marrOriginalWorkBookPropValues) To UBound(Me.marrOriginalWorkBookPropValues)
        strProp = Me.marrWorkBookPropNames(lngLoop)
        lngDotPos = InStr(strProp, ".")
        If lngDotPos > 0 Then
          strObj = Left(strProp, lngDotPos - 1)
          strProp = Mid(strProp, lngDotPos + 1)
          oTo = CallByName(TheBook, strObj, CallType.Get)
        Else
          oTo = TheBook
        End If
        On Error Resume Next
        ' The comparison ignores case, and Calculation is assigned directly rather than through
        ' CallByName.
        If UCase(strProp) = "CALCULATION" Then
          oTo.Calculation = Me.marrOriginalWorkBookPropValues(lngLoop)
        Else
          CallByName(oTo, strProp, CallType.Let, Me.marrOriginalWorkBookPropValues(lngLoop))
        End If

        If Err.Number <> 0 And ThrowErrorOnFail Then
          On Error GoTo 0
          Err.Raise(vbObjectError, "CXLentRender", "Error trying to set the WorkBook Property : " & Me.marrWorkBookPropNames(lngLoop) & " to : " & Me.marrOriginalWorkBookPropValues(lngLoop))
        End If
        On Error GoTo 0
      Next lngLoop
    End If

    Me.mblnWorkBookIsTight = False
  End Sub

  Private Sub Class_Initialize()
    Me.mlngOutputSheetSetCursor = -1
    Me.mlngChildReportCursor = -1
    Me.mlngChildReportTypeCursor = -1
    Me.mlngChildReportSourceContainerTypeCursor = -1

    ' A new instance defaults to XLS output with at least one sheet required.
    Me.mlngMinimumSheetsRequired = 1

    Me.meOutPutFormat = eSupportedOutputFormats.eXLS
  End Sub

  Private Sub Class_Terminate()

    If Me.mblnExcelIsTight And Me.mblnCanProgrammaticallyInteractWithExcel Then Me.UnTightControlExcel()


  End Sub


  Private Sub ForceBookClose(ByRef TheBook As Object)

    Dim strTempFile As String
    Dim strTitle As String

    ' The book name is captured first so that the failure message can name the book.
    On Error Resume Next

    strTempFile = TheBook.Name


    TheBook.Close(False)
    If Err.Number <> 0 Then

      Call MsgBox(GLOB.AXLentAdmin.GetLabel("FAIL_FORCE_BOOK_CLOSE", strTempFile, Err.Description), MsgBoxStyle.Exclamation, gstrSystemName & " : Error Cleaning Up")
      ' On failure mblnBookIsOpen keeps its current value.
      Exit Sub

    End If

    Me.mblnBookIsOpen = False

  End Sub


  Private Sub Calculate(ByRef TheBook As Object)
    Dim oSht As Object

    RaiseEvent Calculating("Sheets")

    For Each oSht In TheBook.Worksheets
      ' YieldUserControl is called with True before each sheet recalculates and with False after
      ' it, and the Calculating and Calculated events bracket the whole loop.
      YieldUserControl(True)
      oSht.Calculate()
      YieldUserControl(False)
    Next oSht

    RaiseEvent Calculated("Sheets")
  End Sub


End Class
