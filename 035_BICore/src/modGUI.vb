Imports Microsoft.VisualBasic.Compatibility.VB6

Module modGUI
    '###################################################################################################
    '## Module Overview:
    '##
    '## Description: General GUI Control routines
    '###################################################################################################
    Private Const APP_TOOLBAR_LEFT = 200
    Private Const APP_TOOLBAR_TOP = 200 'used for positioning forms in MDI child mode relative to the parent.

    Public Const MAX_COLS_FOR_LIST_VIEW = 300 'The maximum no. of cols to show in a RecordSetToListView if column limiting is turned ON. >>modPLGUI1

    Public Declare Function LockWindowUpdate Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function CreateEllipticRgn Lib "gdi32" ( _
              ByVal x1 As Integer, _
              ByVal Y1 As Integer, _
              ByVal x2 As Integer, _
              ByVal Y2 As Integer) As Integer
    Public Declare Function SetWindowRgn Lib "user32" ( _
              ByVal hwnd As Integer, _
              ByVal hRgn As Integer, _
              ByVal bRedraw As Boolean) As Integer
    ''' <summary>
    ''' LockWindowUpdate holds one window at a time, and UnlockWindow releases it by passing 0.
    ''' </summary>
    Public Sub LockWindow(ByRef hwnd As Integer)

        ' The lock only defers painting; off Windows the window paints as it goes. A check, not a
        ' caught error, so an error handler that unlocks still reads its own error.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then LockWindowUpdate(hwnd)

    End Sub
    Public Sub UnlockWindow()

        If Environment.OSVersion.Platform = PlatformID.Win32NT Then LockWindowUpdate(0)

    End Sub
    ''' <summary>
    ''' A hidden control counts as 0 height, and the result is in twips.
    ''' </summary>
    Public Function VisHeight(ByRef Ctrl As Control) As Integer

        If Not Ctrl.Visible Then
            VisHeight = 0
        Else
            VisHeight = PixelsToTwipsY(Ctrl.Height)
        End If

    End Function
    Public Sub PopulateListBox(ByRef lstX As Object, ByRef rstData As ADODB.Recordset, Optional ByVal UseFields As Object = Nothing)

        Dim intRow As Integer
        Dim intCounter As Short
        Dim intIndex As Short

        lstX.Clear()

        If Not IsNothing(UseFields) Then
            ' The column count is the number of elements in UseFields, whatever its lower bound.
            lstX.ColumnCount = UBound(UseFields) - LBound(UseFields) + 1
        Else
            lstX.ColumnCount = rstData.Fields.Count
        End If

        lstX.ColumnWidths = 0

        ' An empty recordset has both BOF and EOF set. MoveFirst is skipped for it, and the list
        ' stays cleared with its columns set.
        If Not (rstData.EOF And rstData.BOF) Then

            rstData.MoveFirst()

            intRow = 0
            Do While Not rstData.EOF

                lstX.AddItem()
                intIndex = 0
                For intCounter = 0 To rstData.Fields.Count - 1
                    If Not IsNothing(UseFields) Then
                        ' Values go into the next free column in recordset field order, not in
                        ' UseFields order.
                        If IsIn(UseFields, rstData.Fields.Item(intCounter).Name) Then
                            lstX.List(intRow, intIndex) = rstData.Fields.Item(intCounter).Value
                            intIndex = intIndex + 1
                        End If
                    Else
                        lstX.List(intRow, intIndex) = rstData.Fields.Item(intCounter).Value
                        intIndex = intIndex + 1
                    End If
                Next intCounter

                rstData.MoveNext()

                intRow = intRow + 1

            Loop

        End If

    End Sub
    Public Sub MoveSelectedItems(ByRef FromListBox As Object, ByRef ToListBox As Object, Optional ByVal All As Boolean = False, Optional ByVal DontRemoveSourceItems As Boolean = False)
        'Moves a maximum of 2 items selected from the first col of a listbox to a 2 colum listbox.
        Dim intCounter As Integer
        Dim intTotalItemsRemoved As Integer 'Tallys the number of items removed from the first list. Used to offset the parm being passed to .removeitems due to the list getting smaller as they are removed. To get around this problem we simply offset the value passed into .RemoveItems

        intTotalItemsRemoved = 0
        'Get the record details and move to the second listbox

        With FromListBox

            For intCounter = 0 To .ListCount - 1

                ' Each removal shifts later items up by one, so the original loop index is offset
                ' by the number already removed. With items 0 to 4 and items 1 and 2 selected,
                ' item 1 is removed at intCounter 1, and at intCounter 2 the check reads index 1,
                ' which now holds the former item 2. The loop end is fixed at the starting
                ' ListCount.
                If (.Selected(intCounter - intTotalItemsRemoved) Or All) Then
                    'maintain a 2 col listbox for efficiency. Only works for a 2 col listbox hence the absolute number
                    'of cols being hard coded to 2.
                    ToListBox.AddItem()
                    ' Only columns 0 and 1 are copied, so the target listbox needs at least two
                    ' columns.
                    ToListBox.List(ToListBox.ListCount - 1, 0) = .List(intCounter - intTotalItemsRemoved, 0)
                    ToListBox.List(ToListBox.ListCount - 1, 1) = .List(intCounter - intTotalItemsRemoved, 1)

                    If Not DontRemoveSourceItems Then
                        'Delete from the left hand listbox
                        .RemoveItem(intCounter - intTotalItemsRemoved)
                        intTotalItemsRemoved = intTotalItemsRemoved + 1
                    End If

                End If

            Next intCounter

        End With

    End Sub
    Public Sub MoveListItemPosition(ByRef lstX As Object, ByVal PositionIncr As Integer)
        'Use a positive number to move an item down or a negative number to move it up
        'NOTE: Currently only works with the selected item as the first item.
        Dim lngIndex As Integer
        Dim intCounter As Integer
        Dim strDataTemp As Integer

        With lstX

            lngIndex = .ListIndex

            ' The target position must lie within the list. A downward move inserts one past it,
            ' which AddItem accepts as the end of the list when it equals ListCount.
            If (lngIndex + PositionIncr < 0 Or lngIndex + PositionIncr >= .ListCount) Then
                Exit Sub
            End If

            'store data on selected item
            strDataTemp = .Selected(lngIndex)
            'Insert a duplicate of the currently selected item (the item to be moved) at its new position
            lstX.AddItem(, lngIndex + PositionIncr + IIf(PositionIncr > 0, 1, 0))
            'copy multipe cols data into duplicate
            For intCounter = 0 To lstX.ColumnCount - 1
                ' For a negative increment the new row is inserted above the original, which
                ' pushes the original down to lngIndex + 1. Moving index 2 by -1 inserts at 1 and
                ' then reads the original from 3. Null cells are left empty in the copy.
                If Not IsDBNull(lstX.List(lngIndex + IIf(PositionIncr > 0, 0, 1), intCounter)) Then 'changed from lstx.list(lngindex,intcounter) 03.05.2004
                    lstX.List(lngIndex + PositionIncr + IIf(PositionIncr > 0, 1, 0), intCounter) = lstX.List(lngIndex + IIf(PositionIncr > 0, 0, 1), intCounter)
                End If
            Next

            'Switch the seleced property so after the items are switched the new position is selected to preserve the highlighted bar
            .Selected(lngIndex + PositionIncr + IIf(PositionIncr > 0, 1, 0)) = strDataTemp
            'Finally remove the now duplicated original selected item.
            .RemoveItem(lngIndex + IIf(PositionIncr > 0, 0, 1))
            ' For a positive increment the original sat above the copy, so its removal shifts the
            ' copy up by one. Index 2 moved by 3 is inserted at 6 and ends at 5.
            .ListIndex = lngIndex + PositionIncr
        End With

    End Sub
    Public Function FindListItem(ByRef lstX As Object, ByVal Key As Object) As Object

        Dim intCounter As Integer

        For intCounter = 0 To lstX.ListCount - 1
            ' Items match on the string form of column 0, and the first match wins. With no match
            ' the result is Nothing.
            If CStr(lstX.List(intCounter, 0)) = CStr(Key) Then
                FindListItem = intCounter
                Exit For
            End If
        Next intCounter

    End Function
    Public Sub PopulateComboBox(ByRef lstX As System.Windows.Forms.ComboBox, ByRef rstData As ADODB.Recordset, Optional ByVal blnClearFirst As Boolean = True)

        If blnClearFirst Then
            lstX.Items.Clear()
        End If

        ' Reading starts at the current record, not the first, and leaves the recordset at EOF.
        ' Field 1 is the display text and field 0 is the item data.
        Do While Not rstData.EOF

            lstX.Items.Add(CStr(rstData.Fields.Item(1).Value))
            SetItemData(lstX, lstX.Items.Count - 1, rstData.Fields.Item(0).Value)

            rstData.MoveNext()
        Loop

    End Sub
    Public Sub RecordSetToListView(ByRef List As System.Windows.Forms.ListView, ByRef Data As ADODB.Recordset, ByVal IDFieldName As String, ByVal DescFieldName As String, Optional ByVal AutoKey As Boolean = False, Optional ByVal UseColumnHeaderKeys As Boolean = True, Optional ByRef LimitRows As Integer = (-1), Optional ByVal NoColumnHeadings As Boolean = False, Optional ByRef AliasData As ADODB.Recordset = Nothing, Optional ByVal FieldNames As Object = Nothing, Optional ByVal FormatValuesByType As Boolean = False, Optional ByVal FormatDouble As String = "", Optional ByVal FormatDate As String = "", Optional ByRef LimitCols As Integer = (-1), Optional ByRef MaxColsExceded As Boolean = False)
        'COMMENTS: 
        'Originally a cut down version of ADORecordsetToListView in modADO.
        'Faster and more appropriate to populate datahicharts and other graphs.
        'UPDATED: Originally required DFields() to be the column headers if IncludeColumnHeaders =
        'false, now they can simply be either.

        Dim RowCounter As Integer
        Dim intColCount As Integer
        Dim intAliasIndex As Integer
        Dim FieldID As ADODB.Field
        Dim UseKey As String
        Dim UseText As String
        Dim NewItem As System.Windows.Forms.ListViewItem
        Dim NewSubItemText As String
        Dim ColHead As System.Windows.Forms.ColumnHeader

        RowCounter = 1
        intColCount = 0

        'Clear fields and add field headings from the recordset of the ListView

        List.Columns.Clear()
        List.Items.Clear()

        'If the Column header or the RefID is not specified
        If IDFieldName = "" And AutoKey Then
            ColHead = List.Columns.Add("Row")
        Else
            ColHead = List.Columns.Add(IDFieldName)
        End If
        ' The first column is always tagged Numeric, whatever the ID field type.
        ColHead.Tag = "Numeric"
        If AliasData Is Nothing Then
            For Each FieldID In Data.Fields
                ' The ID field is skipped here because it already has the first column.
                If (UCase(FieldID.Name) <> UCase(IDFieldName) Or FieldID.Name = "") And (IsIn(FieldNames, FieldID.Name) Or IsNothing(FieldNames)) Then
                    intColCount = intColCount + 1
                    ' LimitCols counts non-ID columns, and the column that brings the count up to
                    ' LimitCols is not added. With LimitCols = 3, two data columns are added and
                    ' the third sets MaxColsExceded.
                    If Not LimitCols = -1 Then
                        If Not intColCount < LimitCols Then
                            MaxColsExceded = True
                            Exit For
                        End If
                    End If

                    If UseColumnHeaderKeys Then
                        ColHead = List.Columns.Add(FieldID.Name, FieldID.Name)
                    Else
                        ColHead = List.Columns.Add(IIf(NoColumnHeadings, "", FieldID.Name))
                    End If

                    If IsIn(TreatAsDates(), FieldID.Type) Then
                        ColHead.Tag = "Date"
                    ElseIf IsIn(TreatAsNumerics(), FieldID.Type) Then
                        ColHead.Tag = "Numeric"
                    ElseIf FieldID.Type = ADODB.DataTypeEnum.adCurrency Then
                        ColHead.Tag = "Currency" 'boeui2.dll
                    End If

                End If
            Next FieldID
        Else
            With AliasData
                intAliasIndex = 0
                Do While Not .EOF
                    ' AliasData supplies one header per row. The column type is read from the Data
                    ' field at the same position, so AliasData must not have more rows than Data
                    ' has fields. It is read from its current position and is not rewound.
                    ColHead = List.Columns.Add(MapNull(AliasData.Fields(0).Value, "[Null]"))
                    If IsIn(TreatAsDates(), Data.Fields(intAliasIndex).Type) Then
                        ColHead.Tag = "Date"
                    ElseIf IsIn(TreatAsNumerics(), Data.Fields(intAliasIndex).Type) Then
                        ColHead.Tag = "Numeric"
                    ElseIf Data.Fields(intAliasIndex).Type = ADODB.DataTypeEnum.adCurrency Then
                        ColHead.Tag = "Currency" 'boeui2.dll
                    End If
                    intAliasIndex = intAliasIndex + 1
                    .MoveNext()
                Loop
            End With
        End If

        'Move Each Line From the recordset to the listview
        If Data.State = ADODB.ObjectStateEnum.adStateOpen And Not (Data.BOF And Data.EOF) Then
            Data.MoveFirst()
        End If

        ' RowCounter starts at 1, so LimitRows = 10 adds ten rows. -1 means no limit.
        Do While Not Data.EOF And (RowCounter <= LimitRows Or LimitRows = -1)

            'Grab the key and description for AddItem
            If Not AutoKey Then
                UseKey = Trim(Data.Fields.Item(IDFieldName).Value)
                If DescFieldName <> "" Then
                    UseText = Trim(Data.Fields.Item(DescFieldName).Value)
                Else
                    UseText = Trim(Data.Fields.Item(IDFieldName).Value)
                End If
            Else
                ' Auto keys run K1, K2 and so on, matching RowCounter.
                UseKey = "K" & RowCounter
                If DescFieldName = "" Then
                    UseText = RowCounter
                Else
                    If Not DescFieldName = "" Then
                        UseText = Trim(Data.Fields.Item(DescFieldName).Value)
                    End If
                End If
            End If

            'Add the key and field description to the ListView
            NewItem = List.Items.Add(UseKey, UseText, "")

            'Add the sub items to the ListViews ListItem
            For Each FieldID In Data.Fields

                If IsIn(FieldNames, FieldID.Name) Or IsNothing(FieldNames) Then

                    ' The ID field is already the item text, so it is not repeated as a sub item.
                    ' This comparison ignores case.
                    If UCase(FieldID.Name) <> UCase(IDFieldName) Or FieldID.Name = "" Then

                        ' Errors are trapped only while the field value is read. 0x80040E21 puts
                        ' the error text in the cell and the row continues. Any other error is
                        ' passed to PushError and then PopError.
                        On Error Resume Next

                        ' If these fields are of type BLOB (image), convert to string
                        If (FieldID.Value IsNot Nothing AndAlso TypeOf FieldID.Value Is Byte()) Then
                            ' Byte array values are decoded as UTF-8 text rather than shown as a
                            ' type name.
                            NewSubItemText = System.Text.Encoding.UTF8.GetString(CType(FieldID.Value, Byte()))
                        Else
                            NewSubItemText = Trim(MapNull(FieldID.Value, "[Null]"))
                        End If

                        If Err.Number = 0 Then
                            On Error GoTo 0
                            If FormatValuesByType Then


                                If FieldID.Type = ADODB.DataTypeEnum.adDouble Then
                                    If FormatDouble > "" And IsNumeric(NewSubItemText) Then
                                        ' Values without a decimal point use the format with ".00"
                                        ' removed, so "#,##0.00" becomes "#,##0".
                                        If InStr(NewSubItemText, ".") > 0 Then
                                            NewSubItemText = Format(NewSubItemText, FormatDouble)
                                        Else
                                            NewSubItemText = Format(NewSubItemText, Replace(FormatDouble, ".00", ""))
                                        End If
                                    End If
                                ElseIf IsIn(TreatAsDates(), FieldID.Type) Then
                                    If FormatDate > "" And NewSubItemText > "" Then
                                        NewSubItemText = Format(NewSubItemText, FormatDate)
                                    End If
                                End If
                            End If
                        ElseIf Err.Number = &H80040E21 Then
                            NewSubItemText = "##ERROR READING FIELD# " & Err.Description
                            Err.Clear()
                            On Error GoTo 0
                        Else
                            PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
                            Err.Clear()
                            On Error GoTo 0
                            PopError(CError.RaiseActions.eRaiseAndClear)
                        End If

                        NewItem.SubItems.Add(NewSubItemText)

                    End If
                End If

            Next FieldID

            Data.MoveNext()
            RowCounter = RowCounter + 1
        Loop

    End Sub
    Public Function GetSubItemIndex(ByRef lstX As System.Windows.Forms.ListView, ByVal SubItemName As String) As Short

        Dim intCounter As Integer

        GetSubItemIndex = -1
        For intCounter = 0 To lstX.Columns.Count - 1

            ' This matches the column Name, which is the key set when columns are added with keys.
            If lstX.Columns.Item(intCounter).Name = SubItemName Then
                GetSubItemIndex = intCounter
                Exit Function
            Else
                GetSubItemIndex = -1
            End If

        Next intCounter

    End Function
    Public Function GetColumnHeaderIndex(ByRef lstX As System.Windows.Forms.ListView, ByVal ColumnHeaderText As String) As Short

        Dim intCounter As Integer

        ' This matches the visible header text. With no columns the loop does not run and -1 is
        ' returned.
        GetColumnHeaderIndex = -1
        For intCounter = 0 To lstX.Columns.Count - 1

            If lstX.Columns.Item(intCounter).Text = ColumnHeaderText Then
                GetColumnHeaderIndex = intCounter
                Exit Function
            Else
                GetColumnHeaderIndex = -1
            End If

        Next intCounter

    End Function
    Public Function PopUnexpectedUserError() As Integer
        ' ********************************************************************************
        ' Prototype             modGUI.PopUnexpectedUserError
        ' Written               Tuesday, 25 April 2000
        '
        ' Description           Just an enhanced version of a function I have tired toi
        '                           impliment in numerous programs already. Frees the
        '                           programmer from the annoying task of having to do
        '                           error handling.
        ' ********************************************************************************


        ' Local variable(s) to this procedure.
        Dim strMessage As String

        ' Errors are trapped so that the error raised by PopError stays in Err for the message.
        ' The result is the Retry or Cancel button pressed.
        On Error Resume Next

        PopError(CError.RaiseActions.eRaiseAndClear)

        strMessage = "An unexpected error occurred. The details of the error are: - " & vbCrLf & vbCrLf & "Number: " & Err.Number & vbCrLf & "Description: " & Err.Description & vbCrLf & "Source: " & Err.Source

        PopUnexpectedUserError = MsgBox(strMessage, MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "Application Error", "", 0)

        Err.Clear()

    End Function
    ''' <summary>
    ''' When a form is passed it is also disabled, so ShowReady must be called with the same form to
    ''' enable it again. DoEvents lets the cursor change paint before the work starts.
    ''' </summary>
    Public Sub ShowBusy(Optional ByRef frmX As System.Windows.Forms.Form = Nothing)

        If frmX Is Nothing Then
            System.Windows.Forms.Application.UseWaitCursor = True
        Else
            frmX.Cursor = System.Windows.Forms.Cursors.WaitCursor
            frmX.Enabled = False
        End If

        System.Windows.Forms.Application.DoEvents()

    End Sub
    Public Sub ShowReady(Optional ByRef frmX As System.Windows.Forms.Form = Nothing)

        If frmX Is Nothing Then
            System.Windows.Forms.Application.UseWaitCursor = False
        Else
            frmX.Cursor = System.Windows.Forms.Cursors.Default
            frmX.Enabled = True
        End If

        System.Windows.Forms.Application.DoEvents()

    End Sub
    Public Sub CentreFormOnScreen(ByRef frmX As Form)

        ' Centres the form on the primary screen, which may not be the screen the form is on.
        frmX.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - frmX.Width) / 2
        frmX.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - frmX.Height) / 2

    End Sub
    Public Sub CentreFormInMDI(ByRef frmX As Form, ByRef frmParent As Form)

        On Error Resume Next

        ' The position is relative to the parent client area, which suits a child inside an MDI
        ' parent. Any error leaves the form where it was.
        frmX.Left = TwipsToPixelsX((PixelsToTwipsX(frmParent.ClientRectangle.Width) - PixelsToTwipsX(frmX.Width)) / 2)
        frmX.Top = TwipsToPixelsY((PixelsToTwipsY(frmParent.ClientRectangle.Height) - PixelsToTwipsY(frmX.Height)) / 2)

    End Sub
    Public Sub CentreFormOverMDIChild(ByRef frmX As Form, ByRef frmParent As Form, ByRef frmMDI As Form)

        'Centralizes one form over another form when the target form is an MDI form and the other
        'forms are children of it.

        'Positional co-ordinates in twips
        Dim X As Integer
        Dim Y As Integer

        ' Screen position is the MDI offset plus the parent offset plus half the spare space. X
        ' uses client widths, while Y uses full heights.
        X = PixelsToTwipsX(frmMDI.Left) + PixelsToTwipsX(frmParent.Left) + (PixelsToTwipsX(frmParent.ClientRectangle.Width) - PixelsToTwipsX(frmX.ClientRectangle.Width)) / 2
        Y = PixelsToTwipsY(frmMDI.Top) + PixelsToTwipsY(frmParent.Top) + (PixelsToTwipsY(frmParent.Height) - PixelsToTwipsY(frmX.Height)) / 2

        frmX.Left = TwipsToPixelsX(X)
        frmX.Top = TwipsToPixelsY(Y)

    End Sub
    Public Sub CentreFormOverForm(ByRef frmX As Form, ByRef frmParent As Form)
        'Centralizes one form over another

        frmX.Left = (frmParent.ClientRectangle.Width - frmX.Width) / 2
        frmX.Top = (frmParent.ClientRectangle.Height - frmX.Height) / 2
        ' Only Top is clamped, so a form taller than the parent stays visible at the top. Left can
        ' still go negative.
        If frmX.Top < 0 Then frmX.Top = 0

    End Sub
    ''' <summary>
    ''' This is a busy wait. Seconds of zero or less returns at once. With YieldToEvents, DoEvents
    ''' runs at most once every 3 seconds, and first after 3 seconds.
    ''' </summary>
    Public Sub Delay(ByVal Seconds As Integer, Optional ByVal YieldToEvents As Boolean = True)
        'Variables
        Dim TimeNow As Date
        Dim DelayUntil As Date
        Dim YieldTime As Date

        'Get the time that we can leave this sub
        TimeNow = Now
        DelayUntil = DateAdd(DateInterval.Second, Seconds, TimeNow)
        YieldTime = DateAdd(DateInterval.Second, 3, Now)

        'Use a simple Do until loop
        Do Until Now >= DelayUntil
            If YieldToEvents Then
                If Now > YieldTime Then
                    System.Windows.Forms.Application.DoEvents()
                    YieldTime = DateAdd(DateInterval.Second, 3, Now)
                End If
            End If
        Loop

    End Sub
    Public Function PopulatSimpleList(ByRef lstX As Object, ByVal Data As Object, Optional ByVal UseItemDataFirstField As Boolean = False) As Object

        Dim intCounter As Integer

        ' A 2D array is read as Data(field, row), and only the first field of each row is shown.
        ' Rows are inserted at their array index, so the second lower bound must not be above the
        ' current item count.
        If Is2DArray(Data) Then
            For intCounter = LBound(Data, 2) To UBound(Data, 2)
                If UseItemDataFirstField Then
                    lstX.Items.Insert(intCounter, MapNull(Data(LBound(Data, 1), intCounter), "[Null]"))
                Else
                    lstX.Items.Insert(intCounter, MapNull(Data(LBound(Data, 1), intCounter), "[Null]"))
                End If
            Next intCounter
        Else
            For intCounter = LBound(Data, 1) To UBound(Data, 1)
                ' A 1D array fills only a ListBox or a ComboBox. Any other control is left
                ' unchanged.
                If TypeOf lstX Is System.Windows.Forms.ListBox Then
                    CType(lstX, System.Windows.Forms.ListBox).Items.Add(MapNull(Data(intCounter), "[Null]"))
                ElseIf TypeOf lstX Is System.Windows.Forms.ComboBox Then
                    CType(lstX, System.Windows.Forms.ComboBox).Items.Add(MapNull(Data(intCounter), "[Null]"))
                End If
            Next intCounter
        End If

    End Function
    ''' <summary>
    ''' Selects all the text so that typing replaces it. Errors from controls without these
    ''' properties are ignored.
    ''' </summary>
    Public Sub CoverText(ByRef txtX As Object)

        On Error Resume Next

        txtX.SelectionStart = 0
        txtX.SelectionLength = Len(txtX.Text)

    End Sub
    Public Function CommonEventErrorHandler(ByRef lngNumber As Integer, ByRef strSource As String, ByRef strDescription As String, ByRef strHelpFile As String, ByRef strHelpContext As String, Optional ByVal AttemptToLogError As Boolean = True) As Integer
        ' ********************************************************************************
        ' Prototype             modGUI.CommonEventErrorHandler
        ' Return type           Integer.
        ' Date                  06/03/00 Time: 10:24:44
        ' ********************************************************************************

        ' Local variable(s) to this procedure.
        Dim intUserResponse As Integer

        If Len(strDescription) > 1000 Then
        End If

        ' User errors show the current Err.Description, not strDescription, and always return
        ' vbCancel.
        If GLOB.IsUSerError(lngNumber) Then

            'Simply inform the user, no need for MsgBox2.
            MsgBox(Err.Description, MsgBoxStyle.Information, gstrSystemName, "", 0)

            CommonEventErrorHandler = vbCancel

        Else

            intUserResponse = MsgBox(strDescription, MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "Unexpected [" & strSource & "] Error", "", 0)

            CommonEventErrorHandler = intUserResponse

        End If


        If AttemptToLogError Then
            ' A logging failure is reported but does not change the returned response.
            On Error Resume Next
            GLOB.Logger.LogError(lngNumber, strSource, strDescription, CLogging.eLogErrorStyles.eSimple)

            If Err.Number Then
                MsgBox("There is a problem attempting to log errors. The error was: " & Err.Description, MsgBoxStyle.Exclamation, "", "", 0)
            End If
        End If

    End Function
    Public Function SeekListBoxEntry(ByRef lstX As System.Windows.Forms.ListBox, ByVal value As Object) As Integer
        ' ********************************************************************************
        ' Prototype             modGUI.SeekListBoxEntry
        ' Parameters            lstX As Control (listbox) – |ByRef|.
        ' Return type           Integer.
        ' Date                  29/03/00 Time: 15:54:31
        ' ********************************************************************************

        ' Local variable(s) to this procedure.
        Dim intCounter As Integer

        ' The result is -1 when there is no match, and the first matching entry wins.
        SeekListBoxEntry = -1
        For intCounter = 0 To lstX.Items.Count - 1
            If GetItemString(lstX, intCounter) = value Then
                SeekListBoxEntry = intCounter
                Exit Function
            End If
        Next intCounter

    End Function
    Public Sub ArrayToListView(ByRef List As System.Windows.Forms.ListView, ByRef Data As Object, ByVal IDFieldIndex As Integer, ByVal ColHeadNames As Object, Optional ByVal AutoKey As Boolean = False, Optional ByVal UseColumnHeaderKeys As Boolean = True, Optional ByRef LimitRows As Integer = (-1), Optional ByRef NoKeyOnRows As Boolean = False)

        Dim RowCounter As Integer
        Dim FieldID As Integer
        Dim UseKey As String
        Dim NewItem As System.Windows.Forms.ListViewItem
        Dim NewSubItemText As String
        Dim i As Object

        ' Header names are rebased to the first dimension of Data, so a header index equals the
        ' field index of Data(field, row).
        ColHeadNames = Array1DChangeBase(ColHeadNames, LBound(Data, 1))

        ' With no ID index and no auto key, the first field becomes the key.
        If IDFieldIndex = -1 Then
            If Not AutoKey Then
                IDFieldIndex = LBound(Data, 1)
            End If
        End If

        RowCounter = 1

        List.Columns.Clear()
        List.Items.Clear()

        'If the Column header or the RefID is not specified 
        If IDFieldIndex = -1 And AutoKey Then
            List.Columns.Add("Row")
        Else
            If IDFieldIndex <> -1 Then List.Columns.Add(ColHeadNames(IDFieldIndex))
        End If

        For FieldID = LBound(ColHeadNames, 1) To UBound(ColHeadNames, 1)
            If FieldID <> IDFieldIndex Or ColHeadNames(FieldID) = "" Then
                If UseColumnHeaderKeys Then
                    List.Columns.Add(ColHeadNames(FieldID), ColHeadNames(FieldID))
                Else
                    List.Columns.Add(ColHeadNames(FieldID))
                End If
            End If
        Next FieldID

        'Move Each Line From the array to the listview

        For FieldID = LBound(Data, 2) To UBound(Data, 2)

            ' LimitRows -1 means no limit. Otherwise RowCounter, starting at 1, stops the fill
            ' after LimitRows rows.
            If RowCounter > LimitRows And LimitRows <> -1 Then Exit Sub

            'Grab the key for AddItem
            If Not AutoKey Then
                UseKey = Trim(Data(IDFieldIndex, FieldID))
            Else
                UseKey = "K" & RowCounter
            End If

            'Add the key and field description to the ListView
            If NoKeyOnRows Then
                NewItem = List.Items.Add(UseKey)
            Else
                NewItem = List.Items.Add(UseKey, UseKey, "")
            End If

            'Add the sub items to the ListViews ListItem
            For i = LBound(Data, 1) To UBound(Data, 1)

                If i <> IDFieldIndex Then

                    On Error Resume Next
                    NewSubItemText = Trim(MapNull(Data(i, FieldID), "[Null]"))

                    If Err.Number = 0 Then
                        On Error GoTo 0
                    ElseIf Err.Number = &H80040E21 Then
                        NewSubItemText = "##ERROR READING FIELD# " & Err.Description
                        Err.Clear()
                        On Error GoTo 0
                    Else
                        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
                        Err.Clear()
                        On Error GoTo 0
                        PopError(CError.RaiseActions.eRaiseAndClear)
                    End If

                    NewItem.SubItems.Add(NewSubItemText)

                End If

            Next i

            RowCounter = RowCounter + 1

        Next FieldID

    End Sub
    Public Sub AppendToRTFBox(ByRef RTFBox As Object, ByVal TextString As String, ByVal Color As System.Drawing.Color)

        With RTFBox

            ' Moving the caret to the end first makes the colour and text apply to an appended
            ' run. The caret is moved to the end again afterwards so later appends follow on.
            .SelStart = Len(.Text)
            .SelColor = System.Drawing.ColorTranslator.ToOle(Color)
            .SelText = TextString
            .SelStart = Len(.Text)

        End With

    End Sub
    Public Function Msgbox2(ByVal Prompt As String, Optional ByVal Buttons As frmMsgbox2.Msgbox2Style = frmMsgbox2.Msgbox2Style.eOKOnly, Optional ByVal Title As String = "") As frmMsgbox2.Msgbox2Result
        Dim frmX As New frmMsgbox2

        frmX.ShowMsgbox(Prompt, Buttons, Title)
        ShowForm(frmX, 1)
        ' The result is read after ShowForm returns and before the form is closed.
        Msgbox2 = frmX.MsgBoxResult

        frmX.Close()
        frmX = Nothing

    End Function
    ''' <summary>
    ''' A negative width becomes 0, so -15 gives 0.
    ''' </summary>
    Public Function ValidControlWidth(ByVal Width As Integer) As Integer

        If Width >= 0 Then
            ValidControlWidth = Width
        Else
            ValidControlWidth = 0
        End If

    End Function
End Module
