Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing.Drawing2D
Imports System.IO
Imports PLLIB
Imports ADODB
Imports BICore.modMain

Module modPLGUI
    Public Enum LookupButtonMode
        eLookupCombo = 1
        eLookupMultiple = 2
        eLookupMultipleWithCode = 3
        eLookupSingle = 4
        eLookupSingleWithCode = 5
    End Enum

    Public Enum enumSelectMode
        eSingle = 1
        eMultiple = 2
        eInputSingle = 3
        eSelectExtra = 4
        eSelectMultipleExtra = 5
        eComboInput = 6
        ePickDate = 7
        ePickTime = 8
        ePickDateTime = 9
        ePickPath = 10
        eInputSinglePassword = 11
        ' further names callers use for the modes above
        eSelect = eSingle
        eSimpleSelect = eSingle
        eFullNodeSelect = eSingle
        eLookupKey = eSingle
        eUserLookup = eSingle
        eMultiSelect = eMultiple
        esMultiSelect = eMultiple
        eSelectMultiple = eMultiple
        eSelect_Multiple = eMultiple
        eSelectMultipleEntries = eMultiple
        eSelectMultipleButNotAll = eMultiple
        eSelectAllNone = eMultiple
        eFullNodeMultiSelect = eMultiple
        eInputMultiple = eMultiple
        eGrid = eMultiple
        eSingleSelect = eInputSingle
        eSelectSpecial = eInputSingle
        eLookupKeyFromNewInput = eInputSingle
        esExisting = eComboInput
        eLookupCombo = eComboInput
        eFolderSelect = ePickPath
        eSaveAs = ePickPath
        eSingleRecord = ePickPath
        eSelectComboList = eInputSinglePassword
    End Enum

    Public Structure PickerSizing
        Dim Height As Integer
        Dim Width As Integer
        Dim Column1 As Integer
        Dim Column2 As Integer
        Dim Column3 As Integer
    End Structure

    ''' <summary>
    ''' Late-bound console object. The members used here are hwnd, mX, mY and picExplore.
    ''' </summary>
    Public gobjUIConsole As Object

    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    Public Sub DisplayData(ByRef Data As IBrowsable, ByRef Display As Control,
                           Optional ImageIndex As String = "-1",
                           Optional ByRef FieldsAsSubItems As Object = Nothing,
                           Optional CustomSize As Object = Nothing, Optional ByRef MapNullChar As String = "[Null]",
                           Optional OverrideNameHeading As String = "Name",
                           Optional DefaultIdSelections As Object = Nothing,
                           Optional DefaultDescSelections As Object = Nothing)

        Dim X As ListViewItem
        Dim i As Integer
        Dim objBrowse As IBrowsable
        Dim objCombo As ComboBox
        Dim lobjListBox As ListBox
        Dim lobjList As ListView
        Dim lngTotalWidth As Integer
        Dim strFieldName As String

        'XP / Vista mod
        If TypeOf Display Is ListBox Or TypeOf Display Is ComboBox Then
            'Instantiate rs based on sql string and connection string passed in SelFrom.  i.esss.
            If TypeOf Display Is ListBox Then
                CType(Display, ListBox).ValueMember = "Key"
                CType(Display, ListBox).DisplayMember = "Value"
            ElseIf TypeOf Display Is ComboBox Then
                CType(Display, ComboBox).ValueMember = "Key"
                CType(Display, ComboBox).DisplayMember = "Value"
            End If

            objBrowse = Data
            ' EOF and BOF both true means the source is empty, and nothing is added. Otherwise the
            ' source is rewound so every record is listed, wherever its cursor was.
            If Not (Data.EOF And Data.BOF) Then
                objBrowse.MoveFirst()
                Do Until objBrowse.EOF
                    ' Each entry is a KeyValuePair of ID and Name. The Key/Value member settings
                    ' above make the control show the Name.
                    Dim kvDat As New KeyValuePair(Of Object, Object)(objBrowse.ID, objBrowse.Name)
                    Dim IsSelection As Boolean = False
                    If TypeOf Display Is ListBox Then
                        CType(Display, ListBox).Items.Add(kvDat)
                    ElseIf TypeOf Display Is ComboBox Then
                        CType(Display, ComboBox).Items.Add(kvDat)
                    End If
                    If IsArray(DefaultIdSelections) Then If IsIn(DefaultIdSelections, objBrowse.ID) Then IsSelection = True
                    If IsArray(DefaultDescSelections) Then If IsIn(DefaultDescSelections, objBrowse.Name) Then IsSelection = True
                    If IsSelection Then
                        If TypeOf Display Is CheckedListBox Then
                            CType(Display, CheckedListBox).SetItemChecked(CType(Display, CheckedListBox).Items.Count - 1, True)
                        ElseIf TypeOf Display Is ListBox Then
                            CType(Display, ListBox).SelectedItems.Add(kvDat)
                        ElseIf TypeOf Display Is ComboBox Then
                            ' A combo holds one selection, so when several records match, the last
                            ' match wins.
                            CType(Display, ComboBox).SelectedItem = kvDat
                        End If
                    End If
                    objBrowse.MoveNext()
                Loop
            End If

            objBrowse = Nothing

        ElseIf TypeOf Display Is ListView Then

            'Instantiate rs based on sql string and connection string passed in SelFrom.  i.esss.
            objBrowse = Data
            lobjList = Display

            If Not (Data.EOF And Data.BOF) Then

                ' Determine what the columns will be called, based on last reference if any
                If IsNothing(FieldsAsSubItems) Then
                    lobjList.Columns.Add("ID")
                    lobjList.Columns.Add(OverrideNameHeading)
                Else
                    lobjList.Columns.Add(OverrideNameHeading)
                End If

                ' Apply sizing based on saved profile
                If IsArray(CustomSize) Then
                    ' CustomSize holds twip widths by position: element LBound+2 sizes the Name
                    ' column and element LBound+3+i sizes extra field i. A shorter array leaves
                    ' the remaining columns at their default width.
                    If UBound(CustomSize, 1) >= LBound(CustomSize, 1) + 2 Then lobjList.Columns(lobjList.Columns.Count - 1).Width = VB6.TwipsToPixelsX(CustomSize(LBound(CustomSize, 1) + 2))
                End If

                ' Calculate the total width by this point (needed mainly if in a picker form to set the overall sizing)
                lngTotalWidth = VB6.PixelsToTwipsX(lobjList.Columns(lobjList.Columns.Count - 1).Width)
                If IsArray(FieldsAsSubItems) Then 'Check if any extra/user-defined fields were requested
                    For i = LBound(FieldsAsSubItems) To UBound(FieldsAsSubItems)
                        ' Format the column title for usage as a selector
                        strFieldName = FieldsAsSubItems(i)
                        ' A leading "." marks a derived object field rather than a recordset
                        ' column. Its heading drops the dot and turns underscores into spaces, so
                        ' ".Created_By" shows as "Created By".
                        If Left(strFieldName, 1) = "." Then
                            ' It's an object field (not a raw table field)
                            strFieldName = Mid(strFieldName, 2)
                            strFieldName = Replace(strFieldName, "_", " ")
                        End If
                        lobjList.Columns.Add(strFieldName)

                        ' Apply sizing based on saved profile
                        If IsArray(CustomSize) Then
                            ' The offset uses i as it stands, so a FieldsAsSubItems array that
                            ' does not start at 0 shifts which CustomSize element each field
                            ' reads.
                            If UBound(CustomSize, 1) >= LBound(CustomSize, 1) + 3 + i Then lobjList.Columns(lobjList.Columns.Count - 1).Width = VB6.TwipsToPixelsX(CustomSize(LBound(CustomSize, 1) + 3 + i))
                        End If

                        ' Calculate the total width by this point (needed mainly if in a picker form to set the overall sizing)
                        lngTotalWidth = lngTotalWidth + VB6.PixelsToTwipsX(lobjList.Columns(lobjList.Columns.Count - 1).Width)
                    Next i
                End If

                ' Total width by this point (needed mainly if in a picker form to set the overall forms sizing)
                If TypeOf Display.Parent Is frmPicker Then
                    ' The form is sized from the summed column widths plus 500 twips only when the
                    ' picker has no saved CustomSize. For example, 3000 + 2000 twips of columns
                    ' gives a 5500-twip form.
                    If Not IsArray(CType(Display.Parent, frmPicker).CustomSize) Then
                        Display.Parent.Width = VB6.TwipsToPixelsX(lngTotalWidth + 500)
                    End If
                End If

                objBrowse.MoveFirst()

                Do Until objBrowse.EOF
                    ' With no extra fields, the columns are ID then Name. When extra fields are
                    ' given, the ID column is left out and the Name heading becomes the item text.
                    If IsNothing(FieldsAsSubItems) Then
                        X = CType(Display, ListView).Items.Add(CStr(objBrowse.ID))
                        X.SubItems.Add(objBrowse.Name)
                    Else
                        X = CType(Display, ListView).Items.Add(objBrowse.Name)
                    End If
                    'Another level of indirection to cater for CT
                    X.Tag = New Object() {Data, objBrowse.ID}

                    ' A row is checked when either its ID or its Name appears in the matching
                    ' default array.
                    If IsArray(DefaultIdSelections) Then If IsIn(DefaultIdSelections, objBrowse.ID) Then X.Checked = True
                    If IsArray(DefaultDescSelections) Then If IsIn(DefaultDescSelections, objBrowse.Name) Then X.Checked = True
                    ' "-1" means no image and "USE_TYPE" picks an icon per record type. Any other
                    ' value must parse as an integer or Convert.ToInt32 throws.
                    If ImageIndex <> "-1" And ImageIndex <> "USE_TYPE" Then
                        X.ImageIndex = Convert.ToInt32(ImageIndex)
                    ElseIf ImageIndex = "USE_TYPE" Then
                        AssignIcon(X, Data, CType(Display, ListView).SmallImageList)
                    End If

                    If IsArray(FieldsAsSubItems) Then 'Check if any extra/user-defined fields were requested
                        For i = LBound(FieldsAsSubItems) To UBound(FieldsAsSubItems)
                            ' Plain names are read as columns of the raw ADO recordset, and dotted
                            ' names go to DerivedField without the dot. Null values show as
                            ' MapNullChar.
                            If Left(FieldsAsSubItems(i), 1) <> "." Then
                                ' Subitem 0 is the item's own text, so extra field i lands at
                                ' subitem i+1. An existing subitem is overwritten; otherwise one
                                ' is inserted at that index.
                                If X.SubItems.Count > i + 1 Then
                                    X.SubItems(i + 1).Text = MapNull(CType(objBrowse.RawData, ADOR._Recordset).Fields(FieldsAsSubItems(i)), MapNullChar)
                                Else
                                    X.SubItems.Insert(i + 1, New ListViewItem.ListViewSubItem(Nothing, CStr(MapNull(CType(objBrowse.RawData, ADOR._Recordset).Fields(FieldsAsSubItems(i)).Value, MapNullChar))))
                                End If
                            Else
                                If X.SubItems.Count > i + 1 Then
                                    X.SubItems(i + 1).Text = MapNull(Data.Item(Mid(FieldsAsSubItems(i), 2)), MapNullChar)
                                Else
                                    X.SubItems.Insert(i + 1, New ListViewItem.ListViewSubItem(Nothing, CStr(MapNull(Data.Item(Mid(FieldsAsSubItems(i), 2)), MapNullChar))))
                                End If
                            End If
                        Next i
                    End If

                    objBrowse.MoveNext()
                Loop
            End If

            ' Clearing the selection leaves no row highlighted, whatever was checked above.
            CType(Display, ListView).SelectedItems.Clear()
            objBrowse = Nothing

        Else
            ' Only ListBox (including CheckedListBox), ComboBox and ListView are supported; any
            ' other control raises this error.
            Err.Raise(vbObjectError, "DisplayData", "Type mismatch.")
        End If
    End Sub

    ''' <summary>
    ''' Allows the user to select items from a list.  Supports either storing a list of objects selected, or their descriptions.
    ''' </summary>
    ''' <param name="SelFrom">List of objects user will select from.  Instance of user selectable object e.g. gblnUser.</param>
    ''' <param name="ReturnItemData">Whether we return a list of objects e.g. selected users, or their associated IDs.</param>
    ''' <param name="SelectMode">One of eSingle, eMultiple, eInputSingle, SelectExtra or SelectMultiple</param>
    ''' <param name="Prompt">Prompt to display to the user.</param>
    ''' <param name="ExtraFields">Array of Fields from the SelFrom object which should appear as a column in a multi-column listview.  Ignored for single column listbox.</param>
    ''' <param name="LookupDetails">PROVISIONAL - for internal use only, will be changed or removed in the future.</param>
    ''' <param name="Parent">Parent form instance which launched delete, to result in this form being modal to the parent.</param>
    ''' <param name="ParentContainerHWND">Hwnd of parent form.  If passed, then this form will contract to within the parent form
    ''' (if PositionX and PositionY specified).</param>
    ''' <param name="DefaultText">For eInputSingle, whether to specify some default text to display to the user, such as a default name.</param>
    ''' <param name="CustomFormSize">For multi-column listview, this array is used to determine column sizes.  It is directly
    ''' settable by the user in the VB6 form designer.</param>
    ''' <param name="PositionX">If Parent is not set but ParentContainerHWnd is, then if left/top are specified, this is used
    ''' to set the absolute X position of the top left of the screen in twips.</param>
    ''' <param name="PositionY">If Parent is not set but ParentContainerHWnd is, then if left/top are specified, this is used
    ''' to set the absolute Y position of the top left of the screen in twips.</param>
    ''' <param name="OverrideNameHeading">If set, overrides 'Name' in the forms column layout.</param>
    ''' <param name="CentreOnScreen">If True, we will centre the form on screen. If False and parent not passed, it will be shown in randon location.</param>
    Public Function UserSelectMultiple(ByRef SelFrom As IBrowsable, ByRef ReturnItemData As Boolean, Optional ByVal SelectMode As enumSelectMode = modPLGUI.enumSelectMode.eMultiple, Optional ByVal Prompt As String = "", Optional ByVal ExtraFields As Object = Nothing, _
                                      Optional ByVal LookupDetails As Object = Nothing, _
                                      Optional ByRef Parent As System.Windows.Forms.Form = Nothing, _
                                      Optional ByVal ParentContainerHWND As Integer = 0, Optional ByVal DefaultText As String = "", _
                                      Optional ByVal CustomFormSize As Object = Nothing, _
                                      Optional ByVal MapNullChar As String = "[Null]", _
                                      Optional ByVal LongPrompt As String = "", _
                                      Optional ByVal LookupBtnStyle As modPLGUI.LookupButtonMode = LookupButtonMode.eLookupCombo, _
                                      Optional ByVal PositionX As Integer = -1, Optional ByVal PositionY As Integer = -1, _
                                      Optional ByVal OverrideNameHeading As String = "Name", _
                                      Optional ByVal CentreOnScreen As Boolean = False, _
                                      Optional ByVal BringToFrontForVistaProblem As Boolean = False, _
                                      Optional DefaultIdSelections As Object = Nothing, _
                                      Optional ByVal DefaultDescSelections As Object = Nothing, _
                                      Optional ByVal DefaultFirstEntryInList As Boolean = False, _
                                      Optional ByVal MaxInputLength As Integer = -1, _
                                      Optional ByVal SQLPlannerObjectToUseIfRequired As CSQLPlanner = Nothing) As Object


        Dim objPickerForm As frmPicker
        Dim objSelected As Object
        Dim i As Integer
        Dim objO As Object
        Dim iD As Object
        Dim j As Integer
        Dim strID As String
        Dim strSelect As String
        Dim ColumnMapping As String
        Dim OptionsConnection As String
        Dim LookupLimit As Integer
        Dim intLBound As Integer
        Dim LookupReturns As ADODB.DataTypeEnum
        Dim objSquashed As Object
        Dim UseTime As Boolean

        objPickerForm = GetIxsaNixPicker(SelectMode, CustomFormSize, LongPrompt, LookupBtnStyle, MaxInputLength)
        ' Centring on screen applies only when no Parent form is passed.
        If Not Parent Is Nothing Then
        Else
            If CentreOnScreen Then CentreFormOnScreen(objPickerForm)
        End If
        ' If we specified a container to use AND a position to put the form into the container at, move the form accordingly
        If ParentContainerHWND Then
            If PositionX <> -1 And PositionY <> -1 Then
                objPickerForm.Left = VB6.TwipsToPixelsX(PositionX)
                objPickerForm.Top = VB6.TwipsToPixelsY(PositionY)
            End If
        End If

        ' 14013: If we specified that a call is coming from an entity shell UI, so set to show the entity shell
        If goShellInfo IsNot Nothing Then
            ' Inside an entity shell, the picker is made a child of the shell window and moved to
            ' the shell's UI position. This replaces any position set above, but only when no
            ' Parent was passed.
            If Parent Is Nothing Then
                If goShellInfo.HWND_Parent <> IntPtr.Zero Then
                    SetParent(objPickerForm.Handle.ToInt32, goShellInfo.HWND_Parent)
                    MoveWindowAbsolute(objPickerForm.Handle.ToInt32, goShellInfo.UI_Left, goShellInfo.UI_Top)
                End If
            End If
        End If

        ' This runs after all other positioning, so it re-centres the form regardless, and TopMost
        ' keeps it above other windows.
        If BringToFrontForVistaProblem Then
            CentreFormOnScreen(objPickerForm)
            objPickerForm.TopMost = True
        End If

        If Prompt <> "" Then objPickerForm.Text = Prompt

        ' If we were passed default text
        If SelectMode = enumSelectMode.eInputSingle Or SelectMode = enumSelectMode.eInputSinglePassword Then
            objPickerForm.txtInput.Text = DefaultText
            ' CoverText runs only when there is default text to act on.
            If Len(DefaultText) > 0 Then CoverText(objPickerForm.txtInput)
        End If
        If SelectMode = enumSelectMode.ePickPath Then
            objPickerForm.txtLockedInput.Text = DefaultText
        End If

        'This is the code that actually gets the SelFrom object to build a sql statement, from which a recordset is opened.
        If SelectMode = enumSelectMode.eMultiple Or SelectMode = enumSelectMode.eSingle Or SelectMode = enumSelectMode.eSelectExtra Or SelectMode = enumSelectMode.eSelectMultipleExtra Then
            ' Only the list modes read SelFrom. The input, date, time and path modes never touch
            ' it, which is why UserInputBox passes Nothing.
            DisplayData(SelFrom, objPickerForm.List, , ExtraFields, CustomFormSize, MapNullChar, OverrideNameHeading, DefaultIdSelections, DefaultDescSelections)
            ' The default first entry is applied after the list is filled, so there is an item to
            ' select.
            If DefaultFirstEntryInList Then objPickerForm.SetDefaultFirstItem()
        End If

        If SelectMode = enumSelectMode.eComboInput Then
            ' LookupDetails is read positionally from its lower bound: column mapping SQL,
            ' connection string, row limit, ADO return type, then the use-time flag. If it is not
            ' an array, the lookup settings on the form stay unset.
            If IsArray(LookupDetails) Then
                intLBound = LBound(LookupDetails)
                ColumnMapping = LookupDetails(intLBound)
                OptionsConnection = LookupDetails(intLBound + 1)
                LookupLimit = LookupDetails(intLBound + 2)
                LookupReturns = LookupDetails(intLBound + 3)
                UseTime = LookupDetails(intLBound + 4)
                With objPickerForm
                    .LookupConnectionString = OptionsConnection
                    .LookupSQL = ColumnMapping
                    .LookupLimit = LookupLimit
                    .SQLPlannerObject = SQLPlannerObjectToUseIfRequired

                    'other lookup patterns refer to the Global GSesh variable in ProcessLookup
                    .LookupTimeout = GSesh("SQLLookupTimeout")
                    .DataType = LookupReturns
                    .UseTimeControlWithDates = UseTime
                End With
            End If
        End If

        If SelectMode = enumSelectMode.ePickDate Then
            'nothing to do
        End If

        If SelectMode = enumSelectMode.ePickTime Then
            'nothing to do
        End If
        If SelectMode = enumSelectMode.ePickDateTime Then
            'nothing to do
        End If

        ' ShowDialog blocks until the user closes the picker. The results below are read from the
        ' form's controls, so Close must come after they are read.
        Try
        objPickerForm.ShowDialog() 'This waits for a response. Always do a ShowModal as opposed to a show to avoid problems.  !
        If objPickerForm.Cancelled Then
            UserSelectMultiple = False
        Else
            objO = objPickerForm.List
            If SelectMode = enumSelectMode.eMultiple Then
                'Instantiate rs based on sql string and connection string passed in SelFrom.  i.esss.
                Dim oListBox As CheckedListBox
                oListBox = objPickerForm.List
                For Each checkedEntry As [Object] In oListBox.CheckedItems

                    Dim item As KeyValuePair(Of Object, Object)
                    ' A Nothing entry becomes an empty KeyValuePair, so its Key and Value come
                    ' back as Nothing.
                    If checkedEntry Is Nothing Then
                        item = New KeyValuePair(Of Object, Object)()
                    Else
                        item = CType(checkedEntry, KeyValuePair(Of Object, Object))
                    End If

                    ' The result array starts at index 0 and grows by one per checked entry.
                    If Not IsArray(objSelected) Then
                        ReDim objSelected(0)
                    Else
                        ReDim Preserve objSelected(UBound(objSelected) + 1)
                    End If
                    ' ReturnItemData picks the record ID (Key); otherwise the display Name (Value)
                    ' is returned.
                    If ReturnItemData Then
                        objSelected(UBound(objSelected)) = item.Key
                    Else
                        objSelected(UBound(objSelected)) = item.Value
                    End If
                Next


            ElseIf SelectMode = enumSelectMode.eSingle Then
                'Instantiate rs based on sql string and connection string passed in SelFrom.  i.esss.
                If ReturnItemData Then
                    objSelected = New Object() {CType(objPickerForm.List, ListBox).SelectedItem.Key}
                Else
                    objSelected = New Object() {CType(objPickerForm.List, ListBox).SelectedItem.Value}
                End If


            ElseIf SelectMode = enumSelectMode.eInputSingle Or SelectMode = enumSelectMode.eInputSinglePassword Then
                ' The input, date, time and path modes have no item data, so asking for it raises
                ' an error instead of returning a value.
                If ReturnItemData Then
                    Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for an Input selection. This option is not valid.")
                Else
                    objSelected = New Object() {objPickerForm.txtInput.Text}
                End If
            ElseIf SelectMode = enumSelectMode.eComboInput Then
                If ReturnItemData Then
                    Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for an Input selection. This option is not valid.")
                Else
                    objSelected = New Object() {objPickerForm.cboSelect.Text}
                End If

            ElseIf SelectMode = enumSelectMode.ePickDate Then
                If ReturnItemData Then
                    Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for a Date selection. This option is not valid.")
                Else
                    objSelected = New Object() {objPickerForm.calSelect.Tag}
                End If

            ElseIf SelectMode = enumSelectMode.ePickTime Then
                If ReturnItemData Then
                    Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for a time selection. This option is not valid.")
                Else
                    objSelected = New Object() {objPickerForm.SelectedTime}
                End If
            ElseIf SelectMode = enumSelectMode.ePickDateTime Then
                If ReturnItemData Then
                    Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for a Date selection. This option is not valid.")
                Else
                    objSelected = New Object() {objPickerForm.SelectedDateTime}
                End If
            ElseIf SelectMode = enumSelectMode.ePickPath Then
                If ReturnItemData Then
                    Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for a Path selection. This option is not valid.")
                Else
                    objSelected = New Object() {objPickerForm.txtLockedInput.Text}
                End If
            ElseIf SelectMode = enumSelectMode.eSelectExtra Then
                If ReturnItemData Then
                    ' The ListView item Tag holds {Data, ID}, so element 1 is the record ID.
                    iD = CType(objPickerForm.List, ListView).SelectedItems(0).Tag
                    objSelected = New Object() {iD(1)}
                Else
                    objSelected = New Object() {objPickerForm.List.SelectedItems(0).Text}
                End If
            ElseIf SelectMode = enumSelectMode.eSelectMultipleExtra Then
                For j = 0 To objO.Items.Count - 1
                    If objO.Items(j).Checked = True Then
                        If Not IsArray(objSelected) Then
                            ReDim objSelected(0)
                        Else
                            ReDim Preserve objSelected(UBound(objSelected) + 1)
                        End If
                        If ReturnItemData Then
                            ' The ID is taken from Tag element 1 and passes through the Integer i,
                            ' so the ID is returned as an Integer.
                            objSelected(UBound(objSelected)) = objO.Items(j).Tag
                            i = objSelected(UBound(objSelected))(1)
                            objSelected(UBound(objSelected)) = i
                        Else
                            objSelected(UBound(objSelected)) = objO.Items(j).Text
                        End If
                    End If
                Next
            End If

            objO = Nothing

            ' In the multi-select modes objSelected stays unassigned when nothing is checked, so
            ' the result is not an array. When cancelled, the result is False. Callers must test
            ' IsArray before indexing.
            UserSelectMultiple = objSelected
        End If
        Finally
            objPickerForm.Close()
            objPickerForm.Dispose()
            objPickerForm = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a picker and sets its mode, sizing, long prompt, lookup button style and input
    ''' limit. The caller positions and shows it.
    ''' </summary>
    Public Function GetIxsaNixPicker(ByVal Mode As enumSelectMode, Optional ByVal CustomSize As Object = Nothing, Optional ByVal LongPrompt As String = "", Optional ByVal LookupBtnStyle As modPLGUI.LookupButtonMode = LookupButtonMode.eLookupCombo, Optional ByVal MaxInputLength As Integer = -1) As frmPicker
        Dim objForm As New frmPicker
        objForm.Mode = Mode
        objForm.CustomSize = CustomSize
        objForm.LongPrompt = LongPrompt
        objForm.eLookupButtonMode = LookupBtnStyle
        objForm.MaxInputLength = MaxInputLength
        GetIxsaNixPicker = objForm
    End Function

    Public Sub AssignIcon(ByRef Item As ListViewItem, ByRef O As IBrowsable, ByRef imgList As ImageList)

        Dim IconImage As Icon
        Dim objIDisplay As IDisplay
        Dim IconImageNET As System.Drawing.Image

        If gblnTracing Then TraceLogMsg("In AssignIcon", "CALL ROUTINE")

        If TypeOf O Is IDisplay Then

            If gblnTracing Then TraceLogMsg("AssignIcon : " & O.TypeKEY, "CALL ROUTINE")

            ' Icons are cached in the image list under the TypeKEY. Each type is resolved once,
            ' and later items of the same type reuse the key.
            If Not imgList.Images.ContainsKey(O.TypeKEY) Then

                ' First see if our sexy shiny entity-base icon takes precendence
                ' For now. this only applies to the "HOME_NODE" in BICore EDMS
                If modSolutionAutoConnect.IsBICore And O.TypeKEY = "Root" Then

                    ' Assign our sexy shiny HOME_NODE icon to represent this node
                    IconImage = TryGetIcon("HOME_NODE")
                    If IconImage Is Nothing Then
                        objIDisplay = UpgradeSupport.PLLIBICast_definst.CastXDisplay(O)
                        IconImage = objIDisplay.SmallIcon
                        ' The fallback needs a "Missing" image already in the list. Otherwise the
                        ' lookup gives Nothing and ImageToIcon fails.
                        If IconImage Is Nothing Then IconImage = ImageToIcon(imgList.Images("Missing"))
                    End If
                    imgList.Images.Add(O.TypeKEY, IconImage)

                ElseIf CBool(GSesh("BrandingEnabled") And O.TypeKEY = "Root") Then

                    ' If branding is enabled, we can just use the icon as defined in the Branding Settings
                    BrandingBlobToPicture("icon_app", IconImageNET)
                    If Not IconImageNET Is Nothing Then IconImage = ImageToIcon(IconImageNET)
                    If Not IconImage Is Nothing Then
                        imgList.Images.Add(O.TypeKEY, IconImage)
                    Else
                        objIDisplay = UpgradeSupport.PLLIBICast_definst.CastXDisplay(O)
                        IconImage = objIDisplay.SmallIcon
                        If IconImage Is Nothing Then IconImage = ImageToIcon(imgList.Images("Missing"))
                        imgList.Images.Add(O.TypeKEY, IconImage)
                    End If

                Else
                    objIDisplay = UpgradeSupport.PLLIBICast_definst.CastXDisplay(O)
                    IconImage = objIDisplay.SmallIcon
                    If IconImage Is Nothing Then IconImage = ImageToIcon(imgList.Images("Missing"))

                    Dim bmp As Image = IconImage.ToBitmap
                    If bmp.Size.Height > 16 Or bmp.Size.Width > 16 Then
                        Dim bmp2 = New Bitmap(16, 16)
                        Using g = Graphics.FromImage(bmp2)
                            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
                            g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
                            g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
                            g.DrawImage(bmp, 0, 0, 16, 16)
                        End Using
                        bmp.Dispose()
                        bmp = bmp2
                    End If
                    imgList.Images.Add(O.TypeKEY, bmp)
                End If
            End If
            Item.ImageKey = O.TypeKEY
        Else
            ' Items that are not IDisplay get the key "Broken"; the list needs an image under that
            ' key for one to show.
            Item.ImageKey = "Broken"
        End If

    End Sub

    Private Function ImageToIcon(ByVal image As System.Drawing.Image) As Icon

        ' The image must be a Bitmap for this cast, and it is scaled to 16x16 pixels before
        ' conversion.
        Dim bitmap As New System.Drawing.Bitmap(CType(image, System.Drawing.Bitmap), New System.Drawing.Size(16, 16))
        Dim ptrToNativeIcon As IntPtr = bitmap.GetHicon
        Dim tempIcon As Icon = System.Drawing.Icon.FromHandle(ptrToNativeIcon)
        ImageToIcon = CType(tempIcon.Clone(), Icon)
        tempIcon.Dispose()
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(ptrToNativeIcon)
        bitmap.Dispose()

    End Function

    Public Function TreatAsDates() As Object
        ' Returns a zero-based Object array of the ADO type codes that are handled as dates.
        TreatAsDates = New Object() {ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTime,
                                 ADODB.DataTypeEnum.adDBTimeStamp}
    End Function
    Public Function TreatAsNumerics() As Object
        ' Returns a zero-based Object array of the ADO type codes that are handled as numbers,
        ' including the binary, variant and IUnknown types.
        TreatAsNumerics = New Object() {ADODB.DataTypeEnum.adBigInt, ADODB.DataTypeEnum.adBinary,
                                    ADODB.DataTypeEnum.adBoolean,
                                    ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDecimal, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adIUnknown,
                                    ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adVarNumeric,
                                    ADODB.DataTypeEnum.adPropVariant,
                                    ADODB.DataTypeEnum.adSingle, ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adTinyInt, ADODB.DataTypeEnum.adUnsignedBigInt, ADODB.DataTypeEnum.adUnsignedInt,
                                    ADODB.DataTypeEnum.adUnsignedSmallInt, ADODB.DataTypeEnum.adUnsignedTinyInt,
                                    ADODB.DataTypeEnum.adVarBinary,
                                    ADODB.DataTypeEnum.adVariant}
    End Function

    ''' <summary>
    ''' Returns 0 when no console is set.
    ''' </summary>
    Public Function UIConsoleHWND() As Integer
        If gobjUIConsole Is Nothing Then
            UIConsoleHWND = 0
        Else
            UIConsoleHWND = gobjUIConsole.hwnd
        End If
    End Function

    Public Function UIConsoleMouseX() As Integer
        ' Returns -1 when there is no console or when any late-bound member call fails.
        On Error GoTo ErrProcError:
        If gobjUIConsole Is Nothing Then
            UIConsoleMouseX = -1
            Exit Function
        End If
        ' The window position is multiplied by 15 (twips per pixel at 96 DPI) and added to mX and
        ' picExplore.Left.
        UIConsoleMouseX = CInt(15 * GetWindowAbsoluteLeft(gobjUIConsole.hwnd) + gobjUIConsole.mX + gobjUIConsole.picExplore.Left)
        Exit Function
ErrProcError:
        UIConsoleMouseX = -1
    End Function

    Public Function UIConsoleMouseY() As Integer

        On Error GoTo ErrProcError:
        If gobjUIConsole Is Nothing Then
            UIConsoleMouseY = -1
            Exit Function
        End If

        ' Same scaling as UIConsoleMouseX, using the top edge, mY and picExplore.Top.
        UIConsoleMouseY = CInt(15 * GetWindowAbsoluteTop(gobjUIConsole.hwnd) + gobjUIConsole.mY + gobjUIConsole.picExplore.Top)

        Exit Function
ErrProcError:
        UIConsoleMouseY = -1
    End Function

    ''///////////////////////////////////////////////////////////////////////////////////////////////////
    ''
    ''Provides a way for the user to interact with the process (if involved)
    ''
    Function SetInterActiveGUI(ByRef ParentProcessorObj As Object, ByRef UIInfo As CShellUIInfo, ByVal Caption As String, ByVal AllowCancel As Boolean) As frmExecute

        Dim objFrmexec As New frmExecute
        objFrmexec.Parent_Renamed = ParentProcessorObj
        Load(objFrmexec)

        ' In unattended runs the form is loaded but never shown or reparented. The caller still
        ' gets the instance.
        If Not gblnUnattendedExec Then
            With objFrmexec
                .Text = Caption
                .AllowCancel = AllowCancel
                If Not UIInfo Is Nothing Then ' 14013: If we specified that a call is coming from an entity shell UI, so set to show the entity shell
                    If UIInfo.HWND_Parent <> IntPtr.Zero Then
                        ' Reparenting happens before Show, and the move to the shell's UI position
                        ' happens after Show.
                        SetParent(objFrmexec.Handle.ToInt32, UIInfo.HWND_Parent)
                    End If
                End If
                .Show()
                If Not UIInfo Is Nothing AndAlso UIInfo.HWND_Parent <> IntPtr.Zero Then
                    MoveWindowAbsolute(objFrmexec.Handle.ToInt32, UIInfo.UI_Left, UIInfo.UI_Top)
                End If
            End With
        End If


        SetInterActiveGUI = objFrmexec
        objFrmexec = Nothing

    End Function

    Public Function UserInputBox(ByVal Caption As String, Optional ByRef DefaultText As String = "") As String
        Dim objO As Object
        Dim vntOrig As Object
        ' The seventeenth argument is CentreOnScreen.
        vntOrig = UserSelectMultiple(Nothing, False, modPLGUI.enumSelectMode.eInputSingle, Caption, , , Nothing, 0, DefaultText, , , , , , , , True)
        ' Cancel returns False, not an array, so it comes back as "", the same as an empty entry.
        If IsArray(vntOrig) Then
            objO = vntOrig(LBound(vntOrig))
        Else
            objO = ""
        End If
        UserInputBox = objO
    End Function

End Module
