Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module modGUI

    ' *********************************************************************************
    '  Module:      modGUI
    ' *********************************************************************************
    Private Const APP_TOOLBAR_LEFT As Integer = 200
    Private Const APP_TOOLBAR_TOP As Integer = 200
    Public Const MAX_COLS_FOR_LIST_VIEW As Integer = 300
    Declare Function LockWindowUpdate Lib "user32" (ByVal hwnd As Integer) As Integer

    Declare Function CreateEllipticRgn Lib "gdi32" (ByVal x1 As Integer, ByVal Y1 As Integer, ByVal x2 As Integer, ByVal Y2 As Integer) _
     As Integer

    Declare Function SetWindowRgn Lib "user32" (ByVal hwnd As Integer, ByVal hRgn As Integer, ByVal bRedraw As Boolean) As Integer
    ''' <summary>
    ''' LockWindowUpdate locks only one window at a time, and UnlockWindow releases it.
    ''' </summary>
    Public Sub LockWindow(ByRef hwnd As Integer)
        ' The lock only defers painting; off Windows the window paints as it goes.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then LockWindowUpdate(hwnd)
    End Sub
    Public Sub UnlockWindow()
        ' Passing 0 releases whichever window is currently locked.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then LockWindowUpdate(0&)
    End Sub
    Public Function VisHeight(ByRef Ctrl As Control) As Integer
        ' *********************************************************************************
        '**Summary: Returns the height of a control, only if it is visible;
        '          otherwise returns zero
        '********************************************************************************
        If Not Ctrl.Visible Then
            VisHeight = 0
        Else
            ' The height is returned in twips. At 96 DPI a pixel is 15 twips, so a 20-pixel
            ' control returns 300.
            VisHeight = VB6.PixelsToTwipsY(Ctrl.Height)
        End If
    End Function
    Public Sub PopulateListBox(ByRef lstX As Object, ByRef rstData As Recordset, Optional ByVal UseFields As Object = Nothing)
        ' *********************************************************************************
        '  Description: Populates a single or multiple column listbox
        '               The recordset must be open
        '********************************************************************************
        Dim x As Short
        Dim y As Integer
        Dim k As Short

        lstX.Clear()
        If Not IsNothing(UseFields) Then
            ' With UseFields, only fields named in it take a column. k is the next free column, so
            ' skipped fields leave no gaps.
            lstX.ColumnCount = UBound(UseFields) - LBound(UseFields) + 1
        Else
            lstX.ColumnCount = rstData.Fields.Count
        End If
        lstX.ColumnWidths = 0 'remove column definition
        ' BOF and EOF are both true only for an empty recordset. In that case the list is cleared
        ' and its columns set, but it gets no rows.
        If rstData.EOF And rstData.BOF Then
        Else
            rstData.MoveFirst()
            y = 0
            Do Until rstData.EOF
                lstX.AddItem()
                k = 0
                For x = 0 To rstData.Fields.Count - 1
                    If Not IsNothing(UseFields) Then
                        If modCommonExtensions.IsIn(UseFields, rstData.Fields.Item(x).Name) Then
                            lstX.List(y, k) = rstData.Fields.Item(x).Value
                            k = k + 1
                        End If
                    Else
                        lstX.List(y, k) = rstData.Fields.Item(x).Value
                        k = k + 1
                    End If
                Next x
                rstData.MoveNext()
                y = y + 1
            Loop
        End If
    End Sub
    Public Sub MoveSelectedItems(ByRef FromListBox As Object, ByRef ToListBox As Object, Optional ByVal All As Boolean = False, Optional ByVal DontRemoveSourceItems As Boolean = False)
        ' *********************************************************************************
        '  If <All> is <True> then move all items
        '      otherwise just the selected ones
        '********************************************************************************
        Dim x As Integer
        Dim y As Integer
        With FromListBox
            y = 0
            ' The For bound is read once, so x walks the original count. y counts the entries
            ' already removed, so x - y is where entry x now sits: once entry 0 is removed, the
            ' old entry 1 is at index 0.
            For x = 0 To .ListCount - 1
                'if all selected or this item is selected then
                If .Selected(x - y) Or All Then
                    ToListBox.AddItem()
                    ToListBox.List(ToListBox.ListCount - 1, 0) = .List(x - y, 0)
                    ToListBox.List(ToListBox.ListCount - 1, 1) = .List(x - y, 1)
                    If Not DontRemoveSourceItems Then
                        .RemoveItem(x - y)
                        y = y + 1
                    End If
                End If
            Next
        End With
    End Sub
    Public Sub MoveListItemPosition(ByRef lstX As Object, ByVal PositionIncr As Integer)
        ' *********************************************************************************
        '  Moves the current item of the list by <PositionIncr> positions
        '********************************************************************************
        Dim x As Integer
        Dim CurIndex As Integer
        Dim PreservedIndex As Integer

        With lstX
            CurIndex = .ListIndex
            ' The target must lie within the list. Anything below 0 or at ListCount or above
            ' leaves the list unchanged.
            If CurIndex + PositionIncr < 0 _
             Or CurIndex + PositionIncr >= .ListCount Then
                'out of range
            Else
                ' This holds the selected state of the current entry so it can be given to the new
                ' entry before the original is removed.
                PreservedIndex = .Selected(CurIndex)
                'insert a temporary entry at the new position; moving down inserts one past it,
                'since the original above it is removed afterwards
                lstX.AddItem(, CurIndex + PositionIncr + IIf(PositionIncr > 0, 1, 0))
                'shift the column values, from the old to the new
                For x = 0 To lstX.ColumnCount - 1
                    ' Moving up inserts the new entry before the original, which pushes the
                    ' original one place down, so it is read and later removed at CurIndex + 1.
                    ' Moving down leaves it at CurIndex. Null cells keep the new entry's default
                    ' value.
                    If Not IsDBNull(lstX.List(CurIndex + IIf(PositionIncr > 0, 0, 1), x)) Then
                        lstX.List(CurIndex + PositionIncr + IIf(PositionIncr > 0, 1, 0), x) = lstX.List(CurIndex + IIf(PositionIncr > 0, 0, 1), x)
                    End If
                Next
                .Selected(CurIndex + PositionIncr + IIf(PositionIncr > 0, 1, 0)) = PreservedIndex
                'remove the original entry
                .RemoveItem(CurIndex + IIf(PositionIncr > 0, 0, 1))
                ' Removing the original shifts everything after it up by one, so the moved entry
                ' ends at CurIndex + PositionIncr either way.
                .ListIndex = CurIndex + PositionIncr
            End If
        End With
    End Sub
    Public Function FindListItem(ByRef lstX As Object, ByVal Key As Object)
        ' *********************************************************************************
        ' Description: Searches the first column in the listbox for the specified key
        '********************************************************************************
        Dim x As Integer

        ' Values are compared as strings, and the first match wins. If nothing matches, the result
        ' is never assigned and stays Nothing.
        For x = 0 To lstX.ListCount - 1
            If CStr(lstX.List(x, 0)) = CStr(Key) Then
                FindListItem = x
                Exit For
            End If
        Next
    End Function
    Public Sub PopulateComboBox(ByRef lstX As System.Windows.Forms.ComboBox, ByRef rstData As Recordset, Optional ByVal blnClearFirst As Boolean = True)
        ' *********************************************************************************
        '  Description: Populates a single column listbox
        '               The recordset must be open and can have only two fields
        '               The first field will be used for the ItemData property of the
        '               list box
        '********************************************************************************
        If blnClearFirst Then
            lstX.Items.Clear()
        End If
        ' Reading starts from the recordset's current position, not the first record, and leaves
        ' it at EOF.
        Do Until rstData.EOF
            lstX.Items.Add(CStr(rstData.Fields(1).Value))
            ' Field 0 must convert to Integer for ItemData, and field 1 becomes the displayed
            ' text.
            VB6.SetItemData(lstX, lstX.Items.Count - 1, CInt(rstData.Fields(0).Value))
            rstData.MoveNext()
        Loop
    End Sub
    Public Sub RecordSetToListView(ByRef List As ListView, ByRef Data As Recordset, ByVal IDFieldName As String, ByVal DescFieldName As String, Optional ByVal AutoKey As Boolean = False, Optional ByVal UseColumnHeaderKeys As Boolean = True, Optional ByRef LimitRows As Integer = -1, Optional ByVal NoColumnHeadings As Boolean = False, Optional ByRef AliasData As Recordset = Nothing, Optional ByVal FieldNames As Object = Nothing, Optional ByVal FormatValuesByType As Boolean = False, Optional ByVal FormatDouble As String = "", Optional ByVal FormatDate As String = "", Optional ByRef LimitCols As Integer = -1, Optional ByRef MaxColsExceded As Boolean = False)
        ' *********************************************************************************
        '  Description: Populates a ListView control with the given fields of the given
        '               recordset, using the first field as the key. Note that primary keys
        '               and unique identifiers have to be the first fields on the select
        '               statement
        '  Parameters:
        '               AutoKey - if the first column is not identity or primary key
        '               UseColumnHeaderKeys - if <AliasData> is passed , setting to
        '                   <True> means that keys will be generated for the returned
        '                   field names in addition to the aliases specifed in
        '                   <AliasData> . When the ListView columns are defined
        '                   the <key> is set to the values in <Data.Fields.Name>
        '               LimitRows - if > 0 then check when retrieving the recordset
        '               NoColumnHeadings - you may have a strange reason to not display
        '                   column headings but need them for keys
        '      FieldNames  - return only these fields (if blank then return all)
        ' *********************************************************************************
        Dim objColumn As ColumnHeader
        Dim x As Field
        Dim lngRowCount As Integer
        Dim strKey, strDesc, strValue As String
        Dim objItem As ListViewItem
        Dim lngR As Integer
        Dim colCount As Integer

        lngRowCount = 1
        colCount = 0
        ' reset
        List.Columns.Clear()
        List.Items.Clear()
        ' add column headers
        If IDFieldName = "" And AutoKey Then
            ' add a dummy key field to increment the row count for no key
            objColumn = List.Columns.Add("Row")
        Else
            objColumn = List.Columns.Add(IDFieldName)
        End If
        ' The first column is always tagged Numeric, whatever type the key field has.
        objColumn.Tag = "Numeric"
        If AliasData Is Nothing Then
            For Each x In Data.Fields
                ' The key field gets no data column because it is already the first column. Key
                ' and field names are matched as in the row loop below, so each header has its value.
                If (UCase(x.Name) <> UCase(IDFieldName) Or x.Name = "") And (modCommonExtensions.IsIn(FieldNames, x.Name) Or IsNothing(FieldNames)) Then ' Skip
                    colCount = colCount + 1
                    ' colCount is counted before the test, so LimitCols = 3 adds two data columns,
                    ' then sets MaxColsExceded at the third field and stops adding headers.
                    If Not LimitCols = -1 Then
                        If Not colCount < LimitCols Then
                            MaxColsExceded = True
                            Exit For
                        End If
                    End If
                    If UseColumnHeaderKeys Then
                        objColumn = List.Columns.Add(x.Name, x.Name)
                    Else
                        objColumn = List.Columns.Add(IIf(NoColumnHeadings, "", x.Name))
                    End If
                    'dates and numbers are to be processed in a way that
                    If modCommonExtensions.IsIn(modPLGUI.TreatAsDates, x.Type) Then
                        objColumn.Tag = "Date"
                    ElseIf modCommonExtensions.IsIn(modPLGUI.TreatAsNumerics, x.Type) Then
                        objColumn.Tag = "Numeric"
                    ElseIf x.Type = ADODB.DataTypeEnum.adCurrency Then ' Currency
                        objColumn.Tag = "Currency"
                    End If
                End If
            Next
        Else
            With AliasData
                Dim recIndex As Integer = 0
                Do While Not .EOF
                    ' Each alias row adds one column, and a Null alias is shown as [Null].
                    ' AliasData is left at EOF afterwards.
                    objColumn = List.Columns.Add(MapNull(AliasData.Fields.Item(0).Value, "[Null]"))

                    ' Alias rows take their type tag from the Data field at the same position, so
                    ' AliasData must not have more rows than Data has fields.
                    If modCommonExtensions.IsIn(modPLGUI.TreatAsDates, Data.Fields(recIndex).Type) Then
                        objColumn.Tag = "Date"
                    ElseIf modCommonExtensions.IsIn(modPLGUI.TreatAsNumerics, Data.Fields(recIndex).Type) Then
                        objColumn.Tag = "Numeric"
                    ElseIf Data.Fields(recIndex).Type = ADODB.DataTypeEnum.adCurrency Then ' Currency
                        objColumn.Tag = "Currency"
                    End If
                    recIndex += 1
                    .MoveNext()
                Loop
            End With
        End If
        ' MoveFirst runs only on an open, non-empty recordset. An empty one leaves only the
        ' headers.
        If (Data.State = ADODB.ObjectStateEnum.adStateOpen And Not (Data.BOF And Data.EOF)) Then
            Data.MoveFirst()
        End If
        ' LimitRows = -1 means no limit. Because lngRowCount starts at 1, LimitRows = 5 adds
        ' exactly five rows.
        Do While Not Data.EOF And (lngRowCount <= LimitRows Or LimitRows = -1)
            If AutoKey = 0 Then
                strKey = Trim(Data.Fields(IDFieldName).Value)
                ' See if they've asked to use something else for the displayed key
                If Not DescFieldName = "" Then
                    strDesc = Trim(Data.Fields(DescFieldName).Value)
                Else
                    strDesc = Trim(Data.Fields(IDFieldName).Value)
                End If
            Else
                ' Auto keys number the rows from K1, so they are unique within one fill.
                strKey = "K" & lngRowCount
                If DescFieldName = "" Then
                    strDesc = lngRowCount
                Else
                    If Not DescFieldName = "" Then
                        strDesc = Trim(Data.Fields(DescFieldName).Value)
                    End If
                End If
            End If
            objItem = List.Items.Add(strKey, strDesc, "")
            For Each x In Data.Fields
                If modCommonExtensions.IsIn(FieldNames, x.Name) Or IsNothing(FieldNames) Then
                    ' The key field is skipped here ignoring case, so "ID" and "id" count as the
                    ' same field.
                    If UCase(x.Name) <> UCase(IDFieldName) Or x.Name = "" Then
                        On Error Resume Next
                        ' Byte-array values are shown as UTF-8 text instead of being passed to
                        ' Trim.
                        If Not x.Value Is Nothing AndAlso TypeOf x.Value Is Byte() Then
                            strValue = System.Text.Encoding.UTF8.GetString(x.Value)
                        Else
                            strValue = Trim(MapNull(x.Value, "[Null]"))
                        End If
                        If Err.Number = 0 Then
                            On Error GoTo 0
                            If FormatValuesByType Then
                                If x.Type = ADODB.DataTypeEnum.adDouble Then
                                    If FormatDouble > "" And IsNumeric(strValue) Then
                                        If InStr(strValue, ".") > 0 Then
                                            strValue = VB6.Format(strValue, FormatDouble)
                                        Else
                                            ' Whole numbers drop the ".00" part of the format.
                                            ' With "#,##0.00", the value 1234 shows as 1,234 while
                                            ' 1234.5 shows as 1,234.50.
                                            strValue = VB6.Format(strValue, Replace(FormatDouble, ".00", ""))
                                        End If
                                    End If
                                ElseIf modCommonExtensions.IsIn(modPLGUI.TreatAsDates, x.Type) Then
                                    If FormatDate > "" And strValue > "" Then
                                        strValue = VB6.Format(strValue, FormatDate)
                                    End If
                                End If
                            End If
                        ElseIf Err.Number = -2147217887 Then
                            ' This error number is written into the cell so the rest of the fill
                            ' carries on. Any other error is stored and raised again through
                            ' PopError, which stops the fill.
                            strValue = "##ERROR READING FIELD# " & Err.Description
                            Err.Clear()
                            On Error GoTo 0
                        Else
                            PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
                            Err.Clear()
                            On Error GoTo 0
                            PopError(CError.RaiseActions.eRaiseAndClear)
                        End If
                        objItem.SubItems.Add(strValue)
                    End If
                End If
            Next
            Data.MoveNext()
            lngRowCount = lngRowCount + 1
        Loop
    End Sub
    Public Function GetSubItemIndex(ByRef lstX As ListView, ByVal SubItemName As String) As Short
        ' *********************************************************************************
        ' Description:Returns the index of a subitem within a listview as specified by
        '             the column header.
        ' *********************************************************************************
        Dim x As Integer

        GetSubItemIndex = -1
        ' Names are the column keys set by Columns.Add(key, text).
        For x = 0 To lstX.Columns.Count - 1
            If lstX.Columns.Item(x).Name = SubItemName Then
                ' The result is the column index, which is also the sub item's index. No match
                ' returns -1.
                GetSubItemIndex = x
                Exit For
            Else
                GetSubItemIndex = -1
            End If
        Next
    End Function
    Public Function GetColumnHeaderIndex(ByRef lstX As ListView, ByVal ColumnHeaderText As String) As Short
        ' *********************************************************************************
        ' Description:Returns the index of a column header within a listview as specified
        '             by the text
        ' *********************************************************************************
        Dim x As Integer

        ' A miss, or a list view with no columns, returns -1.
        GetColumnHeaderIndex = -1
        For x = 0 To lstX.Columns.Count - 1
            If lstX.Columns.Item(x).Text = ColumnHeaderText Then
                GetColumnHeaderIndex = x
                Exit For
            Else
                GetColumnHeaderIndex = -1
            End If
        Next
    End Function
    Public Function PopUnexpectedUserError() As Integer
        ' *********************************************************************************
        '  Description: Outputs a message to the user and lets them choose whether to
        '               proceed or not
        '********************************************************************************
        Dim strError As String
        Dim intX As Integer

        ' Resume Next keeps an error raised by PopError from leaving this function, so its number,
        ' description and source can be read from Err below.
        On Error Resume Next
        PopError(CError.RaiseActions.eRaiseAndClear)
        strError = "An unexpected error occurred. The details of the error are: - " & vbCrLf & vbCrLf & "Number: " & Err.Number & vbCrLf & "Description: " & Err.Description & vbCrLf & "Source: " & Err.Source
        intX = MsgBox(strError, MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Application Error")
        Err.Clear()
        ' The button pressed comes back as its MsgBoxResult value.
        Return intX
    End Function
    Public Sub ShowBusy(Optional ByRef frmX As Form = Nothing)
        ' Without a form, the wait cursor applies to the whole application. ShowReady with the
        ' same argument undoes this.
        If frmX Is Nothing Then
            Application.UseWaitCursor = True
        Else
            frmX.Cursor = Cursors.WaitCursor
            ' Disabling the form blocks input until ShowReady enables it again.
            frmX.Enabled = False
        End If
        ' DoEvents lets the cursor change paint before the caller starts blocking work.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Public Sub ShowReady(Optional ByRef frmX As Form = Nothing)
        If frmX Is Nothing Then
            Application.UseWaitCursor = False
        Else
            frmX.Cursor = Cursors.Default
            frmX.Enabled = True
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Centres on the full bounds of the primary screen, taskbar included. A 1920-pixel-wide screen
    ''' and an 800-pixel-wide form give Left = 560.
    ''' </summary>
    Public Sub CentreFormOnScreen(ByRef frmX As Form)
        ' __________________________________________________________________________________
        '**Summary: Puts a form in the centre of the screen
        '__________________________________________________________________________________
        frmX.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - frmX.Width) / 2
        frmX.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - frmX.Height) / 2
    End Sub
    Public Sub CentreFormInMDI(ByRef frmX As Form, ByRef frmParent As Form)
        ' *********************************************************************************
        '  Description: Centres form <frmX> in the context of form <frmParent> presumed to be
        '               a child of an MDI form
        '********************************************************************************
        On Error Resume Next
        ' The converted value is relative to the parent's client area. Resume Next ignores any
        ' failure to position the form.
        frmX.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmParent.ClientRectangle.Width) - VB6.PixelsToTwipsX(frmX.Width)) / 2)
        frmX.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(frmParent.ClientRectangle.Height) - VB6.PixelsToTwipsY(frmX.Height)) / 2)
    End Sub
    Public Sub CentreFormOverMDIChild(ByRef frmX As Form, ByRef frmParent As Form, ByRef frmMDI As Form)
        Dim sngL As Integer
        Dim sngT As Integer
        ' Horizontal centring uses client widths, and the MDI and parent offsets are added to
        ' reach the outer position.
        sngL = VB6.PixelsToTwipsX(frmMDI.Left) + VB6.PixelsToTwipsX(frmParent.Left) + (VB6.PixelsToTwipsX(frmParent.ClientRectangle.Width) - VB6.PixelsToTwipsX(frmX.ClientRectangle.Width)) / 2
        ' Vertical centring uses outer heights, not client heights.
        sngT = VB6.PixelsToTwipsY(frmMDI.Top) + VB6.PixelsToTwipsY(frmParent.Top) + (VB6.PixelsToTwipsY(frmParent.Height) - VB6.PixelsToTwipsY(frmX.Height)) / 2
        frmX.Left = VB6.TwipsToPixelsX(sngL)
        frmX.Top = VB6.TwipsToPixelsY(sngT)
    End Sub
    Public Sub CentreFormOverForm(ByRef frmX As Form, ByRef frmParent As Form)
        ' *********************************************************************************
        '  Description: Centres form <frmX> in the context of form <frmParent>
        ' *********************************************************************************
        frmX.Left = (frmParent.ClientRectangle.Width - frmX.Width) / 2
        frmX.Top = (frmParent.ClientRectangle.Height - frmX.Height) / 2
        ' Top is held at zero so the title bar stays reachable when the form is taller than the
        ' parent. Left is not limited.
        If frmX.Top < 0 Then
            frmX.Top = 0
        End If
    End Sub
    Public Sub Delay(ByVal Seconds As Integer, Optional ByVal YieldToEvents As Boolean = True)
        ' __________________________________________________________________________________
        '**Summary: Waits for <Seconds> seconds, optionally yielding to events every
        '           three seconds
        '__________________________________________________________________________________
        Dim strTime As System.DateTime
        Dim strTargetTime As System.DateTime
        Dim CheckTime As System.DateTime

        strTime = VB.DateAndTime.Now
        strTargetTime = VB.DateAndTime.DateAdd(VB.DateInterval.Second, Seconds, strTime)
        CheckTime = VB.DateAndTime.DateAdd(VB.DateInterval.Second, 3, VB.DateAndTime.Now)
        ' This is a busy wait. With YieldToEvents False, the window does not respond for the whole
        ' delay, and Seconds of zero or less returns at once.
        Do While VB.DateAndTime.Now < strTargetTime
            If YieldToEvents Then
                ' Events are handled at most about every three seconds, so the window may respond
                ' slowly during the wait.
                If VB.DateAndTime.Now > CheckTime Then
                    System.Windows.Forms.Application.DoEvents()
                    CheckTime = VB.DateAndTime.DateAdd(VB.DateInterval.Second, 3, VB.DateAndTime.Now)
                End If
            End If
        Loop
    End Sub
    Public Function PopulatSimpleList(ByRef lstX As Object, ByVal Data As Object, Optional ByVal UseItemDataFirstField As Boolean = False)
        ' __________________________________________________________________________________
        '**Summary: Populates a simple ListBox/Combo with 1 column
        '**Description: Usese 1st column of <Data> as key
        '**Parameters: <Data> - may be a 2D array.
        '                     The first dimension is used for the index and <lstX>
        '                     will be populated with the second dimention
        '                     Only the first two columns will be put/stored in the list
        '              <UseItemDataFirstField> - this has been imlemented for combos only
        '                     When <Data> is a 2D aray then the first element of the first
        '                     fprst dimension of the array is used as the ItemData
        '                     With normal arrays the index is the Item Data
        ' __________________________________________________________________________________
        Dim intTotalRows As Integer
        Dim l As Integer
        Dim lngRowCount As Integer

        ' For a 2D array, the text comes from the first row of dimension 1, and each entry is
        ' inserted at its column index. Only ListBox and ComboBox are filled from a 1D array; any
        ' other control is left unchanged.
        If Is2DArray(Data) Then
            intTotalRows = UBound(Data, 2)
            lngRowCount = LBound(Data, 2)
            For l = lngRowCount To intTotalRows
                If UseItemDataFirstField Then
                    lstX.Items.Insert(l, MapNull(Data(LBound(Data, 1), l), "[Null]"))
                Else
                    lstX.Items.Insert(l, MapNull(Data(LBound(Data, 1), l), "[Null]"))
                End If
            Next l
        Else
            intTotalRows = UBound(Data)
            lngRowCount = LBound(Data)
            For l = lngRowCount To intTotalRows
                'populate list box
                If TypeOf lstX Is ListBox Then
                    DirectCast(lstX, ListBox).Items.Add(MapNull(Data(l), "[Null]"))
                ElseIf TypeOf lstX Is ComboBox Then
                    DirectCast(lstX, ComboBox).Items.Add(MapNull(Data(l), "[Null]"))
                End If
            Next l
        End If
    End Function
    Public Sub CoverText(ByRef txtX As Object)
        ' Controls without SelectionStart or SelectionLength are ignored. Selecting all the text
        ' lets the next keystroke replace it.
        On Error Resume Next
        txtX.SelectionStart = 0
        txtX.SelectionLength = Len(txtX.Text)
    End Sub
    Public Function CommonEventErrorHandler(ByRef lngNumber As Integer, ByRef strSource As String, ByRef strDescription As String, ByRef strHelpFile As String, ByRef strHelpContext As String, Optional ByVal AttemptToLogError As Boolean = True) As Integer
        ' __________________________________________________________________________________
        '**Summary: Shows an error to the user and attempts to log it
        '__________________________________________________________________________________
        Dim lngErrNumber As Integer

        If Len(strDescription) > 1000 Then
            'don;t do anything - no a meaningless string
        End If
        ' See if it's a user error
        If modPLPLUGD.GLOB.IsUSerError(lngNumber) Then
            MsgBox(Err.Description, MsgBoxStyle.Information, modSharedEvdaviaConstants.gstrSystemName)
            ' 2 is the value of MsgBoxResult.Cancel, so a user error reports the same result as
            ' pressing Cancel.
            lngErrNumber = 2
        Else
            lngErrNumber = MsgBox(strDescription, MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Unexpected [" & strSource & "] Error")
        End If
        ' attempt to log the error
        If AttemptToLogError Then
            ' A logging failure is shown in its own message box and never replaces the error being
            ' reported.
            On Error Resume Next
            modPLPLUGD.GLOB.Logger.LogError(lngNumber, strSource, strDescription, CLogging.eLogErrorStyles.eSimple)
            If Err.Number Then
                MsgBox("There is a problem attempting to log errors. The error was: " & Err.Description, MsgBoxStyle.Exclamation)
            End If
        End If
        Return lngErrNumber
    End Function
    Public Function SeekListBoxEntry(ByRef lstX As System.Windows.Forms.ListBox, ByVal value As Object) As Integer
        ' __________________________________________________________________________________
        '**Summary: Returns the index of the line containing <value> in te first column
        '           of a list box
        '          Returns -1 if not found
        '__________________________________________________________________________________
        Dim x As Integer
        Dim lngLineNo As Integer

        lngLineNo = -1
        For x = 0 To lstX.Items.Count - 1
            ' The first entry equal to value wins, compared as text.
            If VB6.GetItemString(lstX, x) = value Then
                lngLineNo = x
                Exit For
            End If
        Next
        Return lngLineNo
    End Function
    Public Sub ArrayToListView(ByRef List As ListView, ByRef Data As Object, ByVal IDFieldIndex As Integer, ByVal ColHeadNames As Object, Optional ByVal AutoKey As Boolean = False, Optional ByVal UseColumnHeaderKeys As Boolean = True, Optional ByRef LimitRows As Integer = -1, Optional ByRef NoKeyOnRows As Boolean = False)
        ' *********************************************************************************
        '  Description: Populates a ListView control with the given 2D array, using the
        '               element at <IDFieldIndex> as the key
        '  Parameters:
        '               AutoKey - if the array has no identity or primary key column
        '               UseColumnHeaderKeys - setting to <True> means that keys will be
        '                   generated for the columns from <ColHeadNames>
        '               LimitRows - if > 0 then check when adding the rows
        '               NoKeyOnRows - add the rows without a key
        ' *********************************************************************************
        Dim objColumn As ColumnHeader
        Dim lngRowCount As Integer
        Dim strKey As String
        Dim objItem As ListViewItem
        Dim lngR, x As Integer
        Dim strValue As String

        ' Column names are rebased to the array's first lower bound, so a column name and its data
        ' share the same index.
        ColHeadNames = Array1DChangeBase(ColHeadNames, LBound(Data, 1))
        ' With no key index and no AutoKey, the first column of the array becomes the key.
        If IDFieldIndex = -1 Then
            If AutoKey = False Then
                IDFieldIndex = LBound(Data, 1)
            End If
        End If
        lngRowCount = 1
        'Add column headers
        List.Columns.Clear()
        List.Items.Clear()
        If IDFieldIndex = -1 And AutoKey Then
            List.Columns.Add("Row")
        ElseIf Not IDFieldIndex = -1 Then ' Add a column header for the key if no identity field
            List.Columns.Add(ColHeadNames(IDFieldIndex))
        End If
        For x = LBound(ColHeadNames, 1) To UBound(ColHeadNames, 1)
            ' *********************************************************************************
            '  Description: Adds column headers, passing in column key if required
            '********************************************************************************
            If x <> IDFieldIndex Or ColHeadNames(x) = "" Then ' Skip
                If UseColumnHeaderKeys Then
                    List.Columns.Add(ColHeadNames(x), ColHeadNames(x))
                Else
                    List.Columns.Add(ColHeadNames(x))
                End If
            End If
        Next
        ' Row limit as in RecordSetToListView: LimitRows = 5 adds five rows, and -1 means no
        ' limit.
        For lngR = LBound(Data, 2) To UBound(Data, 2)
            ' *********************************************************************************
            ' Add the row to the list
            ' *********************************************************************************
            If lngRowCount > LimitRows And Not LimitRows = -1 Then
                Exit Sub
                ' pop off indexed key value
            End If
            If AutoKey = 0 Then
                strKey = Trim(Data(IDFieldIndex, lngR))
            Else
                strKey = "K" & lngRowCount
            End If

            ' This adds only the item text, with no item key.
            If NoKeyOnRows Then
                objItem = List.Items.Add(strKey)
            Else
                objItem = List.Items.Add(strKey, strKey, "")
            End If
            For x = LBound(Data, 1) To UBound(Data, 1)
                ' *********************************************************************************
                '  Description: Popup value in database column or alias if the first column
                '               is not the primary key
                '********************************************************************************
                If x <> IDFieldIndex Then
                    On Error Resume Next
                    strValue = Trim(MapNull(Data(x, lngR), "[Null]"))
                    If Err.Number = 0 Then
                        On Error GoTo 0
                    ElseIf Err.Number = -2147217887 Then
                        ' This error number is written into the cell, and any other error is
                        ' raised again through PopError.
                        strValue = "##ERROR READING FIELD# " & Err.Description
                        Err.Clear()
                        On Error GoTo 0
                    Else
                        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
                        Err.Clear()
                        On Error GoTo 0
                        PopError(CError.RaiseActions.eRaiseAndClear)
                    End If
                    objItem.SubItems.Add(strValue)
                End If
            Next
            lngRowCount = lngRowCount + 1
        Next
    End Sub
    Public Sub AppendToRTFBox(ByRef RTFBox As Object, ByVal TextString As String, ByVal Color As Color)
        With RTFBox
            ' The caret is moved to the end so the colour applies only to the appended text.
            .SelStart = Len(.Text)
            ' SelColor takes an OLE colour value, not a Color.
            .SelColor = System.Drawing.ColorTranslator.ToOle(Color)
            .SelText = TextString
            ' The caret is moved to the end again so the next append or keystroke follows the new
            ' text.
            .SelStart = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Negative widths become zero, and any other width is returned unchanged.
    ''' </summary>
    Public Function ValidControlWidth(Width As Integer) As Integer
        If Width >= 0 Then ValidControlWidth = Width Else ValidControlWidth = 0
    End Function
End Module
