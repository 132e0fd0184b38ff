' Fills list, combo and list-view controls from a PLLIB.IBrowsable cursor, and runs the frmPicker
' dialog that lets a user pick records, type a value, or choose a date, time or path.
' UserSelectMultiple builds the form through GetIxsaNixPicker and hands record modes to
' DisplayData. It then shows the dialog modally and turns the chosen items into an array, while
' DisplayData calls AssignIcon to key list-view images by each record's TypeKEY. The KeyValuePair
' items and item Tags written by DisplayData are what UserSelectMultiple reads back, so the two
' must stay in step. The console helpers read the shared gobjUIConsole and return 0 or -1 when it
' is not set, and UserInputBox wraps the picker as a single text prompt.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports ADODB

Module modPLGUI
    ''' <summary>
    ''' Late-bound console object. UIConsoleHWND, UIConsoleMouseX and UIConsoleMouseY read its hwnd,
    ''' mX, mY and picExplore members and fall back to 0 or -1 while it is Nothing.
    ''' </summary>
    Public gobjUIConsole As Object 'PLBIC.clsConsole

    ''' <summary>
    ''' Used only by ImageToIcon to release the handle that Bitmap.GetHicon creates, because an icon
    ''' made with Icon.FromHandle does not free that handle when disposed.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Passed to GetIxsaNixPicker as the frmPicker Mode. UserSelectMultiple also uses it to choose
    ''' both how the form is filled before it is shown and how its result is read afterwards.
    ''' </summary>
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
        eText = eInputSingle
        ''' <summary>
        ''' Each alias shares its value with an earlier member, so passing eText (3) takes every
        ''' eInputSingle branch in UserSelectMultiple, and eSelectUpdateParent (1) behaves exactly
        ''' as eSingle.
        ''' </summary>
        SELECT_TEXT = eInputSingle
        SS_SINGLE_SELECT_WITH_SELECTFROMLIST = eSingle
        eSelectUpdateParent = eSingle
    End Enum
    
    ''' <summary>
    ''' Passed through UserSelectMultiple and GetIxsaNixPicker to frmPicker.eLookupButtonMode;
    ''' nothing else in this module reads it.
    ''' </summary>
    Public Enum LookupButtonMode
        eLookupCombo = 1
        eLookupMultiple = 2
        eLookupMultipleWithCode = 3
        eLookupSingle = 4
        eLookupSingleWithCode = 5
    End Enum
    
    
    Public Structure PickerSizing
        
        Dim Height As Integer
        
        Dim Width As Integer
        
        Dim Column1 As Integer
        
        Dim Column2 As Integer
        
        Dim Column3 As Integer
    End Structure
    
    ''' <summary>
    ''' Fills Display from Data's cursor, which is moved to the first record and left at EOF
    ''' afterwards. Items and columns are appended, so anything already in the control stays. A
    ''' record counts as pre-selected when its ID is in DefaultIdSelections or its Name is in
    ''' DefaultDescSelections; either match is enough, and each argument is ignored unless it is an
    ''' array.
    ''' </summary>
    Public Sub DisplayData(ByRef Data As PLLIB.IBrowsable, ByRef Display As System.Windows.Forms.Control, Optional ByVal ImageIndex As String = "-1", Optional ByRef FieldsAsSubItems As Object = Nothing, Optional ByVal CustomSize As Object = Nothing, Optional ByRef MapNullChar As String = "[Null]", Optional ByVal OverrideNameHeading As String = "Name", Optional ByVal DefaultIdSelections As Object = Nothing, Optional ByVal DefaultDescSelections As Object = Nothing)

        'Displays common data from a IBrowsable object to a display box in the GUI
        'Looks at the type of the display control and decides whether to use
        'ListView, Combo or List

        'Only works with certain classes

        Dim objItem As ListViewItem
        Dim i, w As Integer
        Dim s As String

        ' CheckedListBox derives from ListBox, so it takes this branch too and is told apart only
        ' when pre-selecting.
        If TypeOf Display Is System.Windows.Forms.ListBox Or TypeOf Display Is System.Windows.Forms.ComboBox Then

            If TypeOf Display Is System.Windows.Forms.ListBox Then
                ''Listboxes don't set these values, unlike combos
                CType(Display, System.Windows.Forms.ListBox).ValueMember = "Key"
                ' With Key bound to the record's ID and Value to its Name, the control shows the
                ' Name, while UserSelectMultiple reads Key or Value from each KeyValuePair item.
                CType(Display, System.Windows.Forms.ListBox).DisplayMember = "Value"
            ElseIf TypeOf Display Is System.Windows.Forms.ComboBox Then
                CType(Display, System.Windows.Forms.ComboBox).ValueMember = "Key"
                CType(Display, System.Windows.Forms.ComboBox).DisplayMember = "Value"
            End If

            With Data
                ' EOF and BOF both true means an empty cursor; nothing is added and MoveFirst is
                ' not called.
                If Not (.EOF And .BOF) Then
                    .MoveFirst()

                    Do While Not .EOF
                        s = .Name
                        Dim objKey As KeyValuePair(Of Object, Object) = New KeyValuePair(Of Object, Object)(.ID, s)

                        Dim IsSelectedInList As Boolean = False

                        If TypeOf Display Is System.Windows.Forms.ListBox Then
                            CType(Display, System.Windows.Forms.ListBox).Items.Add(objKey)
                        ElseIf TypeOf Display Is System.Windows.Forms.ComboBox Then
                            CType(Display, System.Windows.Forms.ComboBox).Items.Add(objKey)
                        End If


                        If IsArray(DefaultIdSelections) Then
                            If IsIn(DefaultIdSelections, .ID) Then
                                IsSelectedInList = True
                            End If
                        End If

                        If IsArray(DefaultDescSelections) Then
                            If IsIn(DefaultDescSelections, .Name) Then
                                IsSelectedInList = True
                            End If
                        End If

                        If IsSelectedInList Then
                            'Tell the control we want this item to be selected currently
                            If TypeOf Display Is System.Windows.Forms.CheckedListBox Then
                                ' The item just added sits at Count - 1, so this checks that
                                ' record's row without searching for it.
                                CType(Display, System.Windows.Forms.CheckedListBox).SetItemChecked(CType(Display, System.Windows.Forms.CheckedListBox).Items.Count - 1, True)
                            ElseIf TypeOf Display Is System.Windows.Forms.ListBox Then
                                CType(Display, System.Windows.Forms.ListBox).SelectedItems.Add(objKey)
                            ElseIf TypeOf Display Is System.Windows.Forms.ComboBox Then
                                ' Because SelectedItem is assigned on each match, the last
                                ' matching record in cursor order is the one left selected.
                                CType(Display, System.Windows.Forms.ComboBox).SelectedItem = objKey
                            End If
                        End If

                        .MoveNext()
                    Loop
                End If
            End With

        ElseIf TypeOf Display Is System.Windows.Forms.ListView Then

            With Data
                If Not (Data.EOF And Data.BOF) Then
                    ' With no FieldsAsSubItems the list gets two columns, ID and then the name
                    ' heading. With fields, the Name is the first column and each field adds one
                    ' more.
                    If IsNothing(FieldsAsSubItems) Then
                        CType(Display, System.Windows.Forms.ListView).Columns.Add("ID")
                        CType(Display, System.Windows.Forms.ListView).Columns.Add(OverrideNameHeading)
                    Else
                        CType(Display, System.Windows.Forms.ListView).Columns.Add(OverrideNameHeading)
                    End If

                    ' CustomSize is read at offsets from its lower bound: element LBound+2 is the
                    ' name column width in twips, and LBound+3+i is the width of extra field i.
                    ' For example, CustomSize = {h, w, 1500, 900} with one field at index 0 gives
                    ' the name column 1500 twips and the field 900, each converted to pixels; the
                    ' first two elements are not read here.
                    If IsArray(CustomSize) Then
                        If UBound(CustomSize) >= LBound(CustomSize) + 2 Then
                            CType(Display, System.Windows.Forms.ListView).Columns(CType(Display, System.Windows.Forms.ListView).Columns.Count - 1).Width = VB6.TwipsToPixelsX(CustomSize(LBound(CustomSize) + 2))
                        End If
                    End If

                    w = VB6.PixelsToTwipsX(CType(Display, System.Windows.Forms.ListView).Columns(CType(Display, System.Windows.Forms.ListView).Columns.Count - 1).Width)

                    If IsArray(FieldsAsSubItems) Then

                        For i = LBound(FieldsAsSubItems) To UBound(FieldsAsSubItems)

                            s = FieldsAsSubItems(i)
        
                            ' A leading dot marks a field read through Data.Item. For the heading
                            ' the dot is dropped and underscores become spaces, so ".Due_Date" is
                            ' shown as "Due Date", while plain field names are shown unchanged.
                            If VB.Left(s, 1) = "." Then
                                s = Mid(s, 2)

                                s = Replace(s, "_", " ")

                            End If

                            CType(Display, System.Windows.Forms.ListView).Columns.Add(s)

                            If IsArray(CustomSize) Then
                                If UBound(CustomSize) >= LBound(CustomSize) + 3 + i Then
                                    CType(Display, System.Windows.Forms.ListView).Columns(CType(Display, System.Windows.Forms.ListView).Columns.Count - 1).Width = VB6.TwipsToPixelsX(CustomSize(LBound(CustomSize) + 3 + i))
                                End If
                            End If

                            w = w + VB6.PixelsToTwipsX(CType(Display, System.Windows.Forms.ListView).Columns(CType(Display, System.Windows.Forms.ListView).Columns.Count - 1).Width)

                        Next

                    End If

                    .MoveFirst()

                    Do While Not .EOF

                        If IsNothing(FieldsAsSubItems) Then
                            ' Without extra fields the item text is the ID and the Name becomes
                            ' subitem 1. That is why eSelectExtra in UserSelectMultiple returns
                            ' the ID as text in that case and the Name otherwise.
                            objItem = CType(Display, System.Windows.Forms.ListView).Items.Add(CType(.ID, String))
                            objItem.SubItems.Add(.Name)
                        Else
                            objItem = CType(Display, System.Windows.Forms.ListView).Items.Add(.Name)
                        End If

                        'Pass back the object handling this request as well as the ID (or secondary value) id
                        objItem.Tag = New Object() {Data, .ID}

                        'Determine if this item is the currently selected items
                        'In a shell screen we need this to pre select an item
                        If IsArray(DefaultIdSelections) Then
                            ' On a ListView, pre-selection uses the Checked box, which is what
                            ' eSelectMultipleExtra reads back.
                            If IsIn(DefaultIdSelections, .ID) Then objItem.Checked = True
                        End If
                        If IsArray(DefaultDescSelections) Then
                            If IsIn(DefaultDescSelections, .Name) Then objItem.Checked = True
                        End If

                        ' ImageIndex is a string. "-1" means no image, "USE_TYPE" takes the image
                        ' from the record's type through AssignIcon and the SmallImageList, and
                        ' any other value is parsed as a number, so "3" uses image 3 and
                        ' non-numeric text throws.
                        If ImageIndex <> "-1" And ImageIndex <> "USE_TYPE" Then
                            objItem.ImageIndex = System.Convert.ToInt32(ImageIndex)
                        ElseIf ImageIndex = "USE_TYPE" Then
                            AssignIcon(objItem, Data, CType(Display, System.Windows.Forms.ListView).SmallImageList)
                        End If

                        If IsArray(FieldsAsSubItems) Then

                            For i = LBound(FieldsAsSubItems) To UBound(FieldsAsSubItems)

                                ' Subitem i + 1 holds field i because subitem 0 is the item's own
                                ' text, the Name, so FieldsAsSubItems is expected to start at
                                ' index 0. A new item has only subitem 0, so each field is
                                ' inserted; otherwise the existing subitem's text is overwritten.
                                ' Names starting with "." are read through Data.Item
                                ' without the dot, keeping underscores. Other names are read from
                                ' RawData.Fields.
                                If VB.Left(FieldsAsSubItems(i), 1) <> "." Then

                                    ' Map NULL values to the supplied placeholder text
                                    If objItem.SubItems.Count > i + 1 Then
                                        objItem.SubItems(i + 1).Text = CType(MapNull(.RawData.Fields(FieldsAsSubItems(i)), MapNullChar), String)
                                    Else
                                        objItem.SubItems.Insert(i + 1, New ListViewItem.ListViewSubItem(Nothing, CType(MapNull(.RawData.Fields(FieldsAsSubItems(i)).Value, MapNullChar), String)))
                                    End If
                                Else
                                    If objItem.SubItems.Count > i + 1 Then
                                        objItem.SubItems(i + 1).Text = CType(MapNull(Data.Item(Mid(FieldsAsSubItems(i), 2)), MapNullChar), String)
                                    Else
                                        objItem.SubItems.Insert(i + 1, New ListViewItem.ListViewSubItem(Nothing, CType(MapNull(Data.Item(Mid(FieldsAsSubItems(i), 2)), MapNullChar), String)))
                                    End If
                                End If


                            Next

                        End If


                        .MoveNext()
                    Loop
                End If
                ' Clears any selection so the list opens with nothing highlighted; items checked
                ' above stay checked.
                CType(Display, System.Windows.Forms.ListView).SelectedItems.Clear()


            End With
        Else
            ' Controls of any other type raise this error before anything is added.
            Err.Raise(vbObjectError, "DisplayData", "Type mismatch.")
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the dialog is cancelled. Otherwise it returns ReturnArray: a one-element
    ''' array for the single, input, date, time and path modes, or one element per checked item in
    ''' the multiple modes. If nothing is checked in eMultiple or eSelectMultipleExtra, the array is
    ''' never created and Nothing is returned, so callers must test IsArray and not just check for
    ''' False. ReturnItemData returns IDs instead of names, and raises an error for modes that have
    ''' no item data.
    ''' </summary>
    Public Function UserSelectMultiple(ByRef SelFrom As PLLIB.IBrowsable, ByRef ReturnItemData As Boolean, Optional ByVal SelectMode As enumSelectMode = modPLGUI.enumSelectMode.eMultiple, Optional ByVal Prompt As String = "", Optional ByVal ExtraFields As Object = Nothing, Optional ByVal LookupDetails As Object = Nothing, Optional ByRef Parent As System.Windows.Forms.Form = Nothing, Optional ByVal ParentContainerHWND As Integer = 0, Optional ByVal DefaultText As String = "", Optional ByVal CustomFormSize As Object = Nothing, Optional ByVal MapNullChar As String = "[Null]", Optional ByVal LongPrompt As String = "", Optional ByVal LookupBtnStyle As LookupButtonMode = modPLGUI.LookupButtonMode.eLookupCombo, Optional ByVal PositionX As Integer = -1, Optional ByVal PositionY As Integer = -1, Optional ByVal OverrideNameHeading As String = "Name", Optional ByVal CentreOnScreen As Boolean = False, Optional ByVal BringToFrontForVistaProblem As Boolean = False, Optional ByVal DefaultIdSelections As Object = Nothing, Optional ByVal DefaultDescSelections As Object = Nothing, Optional ByVal DefaultFirstEntryInList As Boolean = False, Optional ByVal MaxInputLength As Integer = -1, Optional ByVal SQLPlannerObjectToUseIfRequired As CSQLPlanner = Nothing)

        'Display the passed data in a GUI for a list selection
        'Optionally provide a prompt / title for the choose box

        ' If ReturnItem data is set to true we return the ItemData value of the selected item.
        'This could be any arbitrary value specified at Add item time.
        'Avoid using this on large lists due to performance issues with the VB ListBox

        Dim i As Integer
        Dim objFrm As frmPicker
        ' Stays Nothing until the first checked item is found, which is how the multiple modes
        ' tell the first append (ReDim to one element) from later ones.
        Dim ReturnArray As Object = Nothing
        Dim lSelectedID As Integer

        'initialize form
        objFrm = GetIxsaNixPicker(SelectMode, CustomFormSize, LongPrompt, LookupBtnStyle, MaxInputLength)

        If Not (Parent Is Nothing) Then
            'Parent option is no longer supported and therefore has no effect
        Else
            ' CentreOnScreen is applied before the position and BringToFrontForVistaProblem steps
            ' below, so either of those overrides it.
            If CentreOnScreen Then modGUI.CentreFormOnScreen(objFrm)
        End If

        ' The override needs all three values set. PositionX and PositionY are in twips, and -1
        ' means unset, which is also what UIConsoleMouseX and UIConsoleMouseY return when the
        ' console is missing or fails.
        If ParentContainerHWND <> 0 And PositionX <> -1 And PositionY <> -1 Then
            'Change the Location here to override that done by the SuperForm code
            objFrm.Left = VB6.TwipsToPixelsX(PositionX)
            objFrm.Top = VB6.TwipsToPixelsY(PositionY)
        End If

        ' Runs after the position override, so when set it re-centres the form even if PositionX
        ' and PositionY were applied.
        If BringToFrontForVistaProblem Then
            Call modGUI.CentreFormOnScreen(objFrm)
            objFrm.TopMost = True
        End If

        If Prompt <> "" Then
            objFrm.Text = Prompt
        End If

        ' DefaultText is placed only in the two typed-input modes and ePickPath; all other modes
        ' ignore it.
        If SelectMode = enumSelectMode.eInputSingle Or SelectMode = enumSelectMode.eInputSinglePassword Then
            objFrm.txtInput.Text = DefaultText

            If Len(DefaultText) > 0 Then CoverText(objFrm.txtInput)
        End If

        If SelectMode = enumSelectMode.ePickPath Then
            objFrm.txtLockedInput.Text = DefaultText
        End If

        If SelectMode = enumSelectMode.eMultiple Or SelectMode = enumSelectMode.eSingle Or SelectMode = enumSelectMode.eSelectExtra Or SelectMode = modPLGUI.enumSelectMode.eSelectMultipleExtra Then

            ' CustomFormSize goes both to the form, through GetIxsaNixPicker, and to DisplayData
            ' as column widths, so one array sizes both.
            DisplayData(SelFrom, objFrm.List, "-1", ExtraFields, CustomFormSize, MapNullChar, OverrideNameHeading, DefaultIdSelections, DefaultDescSelections)

            If DefaultFirstEntryInList Then
                objFrm.SetDefaultFirstItem()

            End If

        End If
        If SelectMode = enumSelectMode.eComboInput Then
            ' LookupDetails must hold five elements from its lower bound, in this order: SQL,
            ' connection string, limit, ADO data type, and the flag passed to
            ' UseTimeControlWithDates. A shorter array fails on indexing, and a non-array leaves
            ' the lookup unset.
            If IsArray(LookupDetails) Then
                Dim sSQL As String, sConnect As String
                Dim lLimit As Integer
                Dim lType As DataTypeEnum
                Dim FirstXaction As Boolean
                Dim LString As Integer = LBound(LookupDetails)

                sSQL = CStr(LookupDetails(LString))
                sConnect = CStr(LookupDetails(LString + 1))
                lLimit = CType(LookupDetails(LString + 2), Integer)
                lType = CType(LookupDetails(LString + 3), DataTypeEnum)
                FirstXaction = CBool(LookupDetails(LString + 4))

                With objFrm
                    .LookupConnectionString = sConnect
                    .LookupSQL = sSQL
                    .LookupLimit = lLimit
                    .DataType = lType
                    .UseTimeControlWithDates = FirstXaction

                End With

            End If
        End If

        ' The Finally block closes and disposes the form on every path, including the Err.Raise
        ' calls below, so results must be copied out of the controls inside the Try.
        Try
        objFrm.ShowDialog()

        If objFrm.Cancelled Then
            UserSelectMultiple = False
        Else
            Select Case SelectMode
                Case enumSelectMode.eMultiple
                    ' objFrm.List must be a CheckedListBox in this mode. Each checked KeyValuePair
                    ' from DisplayData gives its Key (the record ID) when ReturnItemData is set,
                    ' and its Value (the Name) otherwise.
                    With CType(objFrm.List, System.Windows.Forms.CheckedListBox)
                        Dim item As Object
                        For Each item In .CheckedItems
                            Dim itmObj As KeyValuePair(Of Object, Object)
                            If item Is Nothing Then
                                ' A Nothing entry becomes an empty pair whose Key and Value are
                                ' Nothing, so Nothing is appended for it instead of failing the
                                ' DirectCast.
                                itmObj = New KeyValuePair(Of Object, Object)
                            Else
                                itmObj = DirectCast(item, KeyValuePair(Of Object, Object))
                            End If

                            If Not IsArray(ReturnArray) Then
                                ReDim ReturnArray(0)
                            Else
                                ' Growing the array by one element per checked item keeps results
                                ' in list order; for n items the array is copied n - 1 times.
                                ReDim Preserve ReturnArray(UBound(ReturnArray) + 1)
                            End If

                            If ReturnItemData Then
                                ReturnArray(UBound(ReturnArray)) = itmObj.Key
                            Else
                                ReturnArray(UBound(ReturnArray)) = itmObj.Value
                            End If
                        Next
                    End With

                Case enumSelectMode.eSingle
                    If ReturnItemData Then
                        ReturnArray = New Object() {(CType(objFrm.List, ListBox).SelectedItem.Key)}
                    Else
                        ReturnArray = New Object() {CType(objFrm.List, ListBox).SelectedItem.Value}
                    End If

                ' The typed modes have no items, so ReturnItemData set to True is raised as an
                ' error instead of returning text.
                Case enumSelectMode.eInputSingle, enumSelectMode.eInputSinglePassword
                    If ReturnItemData Then
                        Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for an Input selection. This option is not valid.")
                    Else
                        ReturnArray = New Object() {objFrm.txtInput.Text}
                    End If

                Case enumSelectMode.eComboInput
                    If ReturnItemData Then
                        Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for an Input selection. This option is not valid.")
                    Else
                        ReturnArray = New Object() {CStr(objFrm.cboSelect.Text)}
                    End If

                Case enumSelectMode.ePickDate
                    If ReturnItemData Then
                        Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for a Date selection. This option is not valid.")
                    Else
                        ' The result is whatever value frmPicker left in calSelect.Tag.
                        ReturnArray = New Object() {objFrm.calSelect.Tag}
                    End If

                Case enumSelectMode.ePickTime
                    If ReturnItemData Then
                        Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for a time selection. This option is not valid.")
                    Else
                        ReturnArray = New Object() {objFrm.SelectedTime}
                    End If

                Case enumSelectMode.ePickDateTime
                    If ReturnItemData Then
                        Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for a Date selection. This option is not valid.")
                    Else
                        ReturnArray = New Object() {objFrm.SelectedDateTime}
                    End If

                Case enumSelectMode.ePickPath
                    If ReturnItemData Then
                        Err.Raise(vbObjectError, "UserSelectMultiple", "Itemdata was specified for a Path selection. This option is not valid.")
                    Else
                        ReturnArray = New Object() {objFrm.txtLockedInput.Text}
                    End If

                Case enumSelectMode.eSelectExtra
                    If ReturnItemData Then
                        'need to get the details of what the record was
                        Dim vTag As Object
                        ' Tag holds the {Data, ID} pair that DisplayData stored, so element 1 is
                        ' the record ID. Reading SelectedItems(0) needs a selected row.
                        vTag = CType(objFrm.List, System.Windows.Forms.ListView).SelectedItems(0).Tag
                        ReturnArray = New Object() {vTag(1)}

                    Else
                        'we just want the text of the selected item
                        ReturnArray = New Object() {objFrm.List.SelectedItems(0).Text}

                    End If

                Case enumSelectMode.eSelectMultipleExtra
                    'Multiselect capability

                    Dim lCount As Integer = objFrm.List.Items.Count - 1
                    ' Walks every row rather than CheckedItems, so results follow list order; the
                    ' upper bound is fixed before the loop starts.
                    For i = 0 To lCount
                        If objFrm.List.Items(i).Checked = True Then

                            If Not IsArray(ReturnArray) Then
                                ReDim ReturnArray(0)
                            Else
                                ReDim Preserve ReturnArray(UBound(ReturnArray) + 1)
                            End If

                            If ReturnItemData Then
                                'need to get the details of what the record was
                                ReturnArray(UBound(ReturnArray)) = objFrm.List.Items(i).Tag
                                ' The Tag array is stored first; then its ID element passes
                                ' through the Integer lSelectedID and replaces it. IDs therefore
                                ' come back as Integer, and an ID that cannot convert raises an
                                ' error.
                                lSelectedID = ReturnArray(UBound(ReturnArray))(1)
                                ReturnArray(UBound(ReturnArray)) = lSelectedID
                            Else
                                'we just want the text of the selected item
                                ReturnArray(UBound(ReturnArray)) = objFrm.List.Items(i).Text
                            End If
                        End If
                    Next


            End Select

            ' Still Nothing here if a multiple mode found no checked items.
            UserSelectMultiple = ReturnArray

        End If

        Finally
            objFrm.Close()
            objFrm.Dispose()
            objFrm = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a frmPicker, not yet shown, with its mode, sizing array, long prompt, lookup button
    ''' style and input limit set. The caller owns the form and must show and dispose it, as
    ''' UserSelectMultiple does in its Finally block.
    ''' </summary>
    Public Function GetIxsaNixPicker(ByVal Mode As enumSelectMode, Optional ByVal CustomSize As Object = Nothing, Optional ByVal LongPrompt As String = "", Optional ByVal LookupBtnStyle As LookupButtonMode = modPLGUI.LookupButtonMode.eLookupCombo, Optional ByVal MaxInputLength As Integer = -1) As frmPicker

        Dim myFrm As New frmPicker

        With myFrm
            .Mode = Mode
            .CustomSize = CustomSize
            .LongPrompt = LongPrompt
            .eLookupButtonMode = LookupBtnStyle
            .MaxInputLength = MaxInputLength
        End With

        GetIxsaNixPicker = myFrm
    End Function

    ''' <summary>
    ''' Images are keyed by the record's TypeKEY, so the first record of each type adds its icon and
    ''' later records of that type only set ImageKey. Non-IDisplay records get the key "Broken" and
    ''' no image is added, so the list must already hold that key for anything to show. The
    ''' "Missing" fallback must likewise already be in the list and be a Bitmap, since ImageToIcon
    ''' casts it.
    ''' </summary>
    Public Sub AssignIcon(ByRef Item As ListViewItem, ByRef O As PLLIB.IBrowsable, ByRef imgList As ImageList)

        Dim i As Icon = Nothing


        ''If the object has an icon, use it.
        '   Do not add icons to imagelist collection
        '   unless they are specifically displayable
        If TypeOf O Is PLLIB.IDisplay Then
            ' Root is handled separately when IsBICore or the BrandingEnabled session variable is
            ' true, and its icon is added at its own size. Every other type goes through the
            ' downscaling branch below.
            If Not imgList.Images.ContainsKey(O.TypeKEY) Then
                If IsBICore() And O.TypeKEY = "Root" Then
                    If i Is Nothing Then
                        i = UpgradeSupport.PLLIBICast_definst.CastXDisplay(O).SmallIcon
                        If i Is Nothing Then
                            i = ImageToIcon(imgList.Images.Item("Missing"))
                        End If
                    End If
                    imgList.Images.Add(O.TypeKEY, i)
                ElseIf GSesh.SessionVariable("BrandingEnabled") And O.TypeKEY = "Root" Then
                    If Not i Is Nothing Then
                        imgList.Images.Add(O.TypeKEY, i)
                    Else
                        i = UpgradeSupport.PLLIBICast_definst.CastXDisplay(O).SmallIcon
                        If i Is Nothing Then
                            i = ImageToIcon(imgList.Images.Item("Missing"))
                        End If
                        imgList.Images.Add(O.TypeKEY, i)
                    End If
                Else
                    i = UpgradeSupport.PLLIBICast_definst.CastXDisplay(O).SmallIcon
                    If i Is Nothing Then
                        i = ImageToIcon(imgList.Images.Item("Missing"))
                    End If
                    Dim RawImage As System.Drawing.Image
                    RawImage = i.ToBitmap
                    'The entity icons should be converted to 16x16 when large icons are enabled
                    If RawImage.Size.Height > 16 Or RawImage.Size.Width > 16 Then
                        ' Icons wider or taller than 16 pixels are redrawn onto a new 16x16 bitmap
                        ' with bicubic interpolation, so a 32x32 icon becomes 16x16, while one of
                        ' 16x16 or smaller is added unchanged. The image is stretched, so a
                        ' non-square source loses its aspect ratio.
                        Dim memoryImage As System.Drawing.Image
                        memoryImage = New System.Drawing.Bitmap(16, 16)
                        Using graphicsHandle = System.Drawing.Graphics.FromImage(memoryImage)
                            graphicsHandle.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                            graphicsHandle.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
                            graphicsHandle.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
                            graphicsHandle.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
                            graphicsHandle.DrawImage(RawImage, 0, 0, 16, 16)
                        End Using
                        RawImage = memoryImage
                    End If
                    imgList.Images.Add(O.TypeKEY, RawImage)
                End If
            End If

            Item.ImageKey = O.TypeKEY
        Else
            Item.ImageKey = "Broken"

        End If
    End Sub

    ''' <summary>
    ''' The image must be a Bitmap for the cast, and it is scaled to 16x16. The returned icon is a
    ''' copy that owns its own handle; on Windows the handle from GetHicon is released here, and
    ''' elsewhere there is no user32 to release it with.
    ''' </summary>
    Private Function ImageToIcon(ByVal image As System.Drawing.Image) As System.Drawing.Icon
        'a kludgy method to convert from image to icon
        Dim myImage As Bitmap
        ' The cast to Bitmap throws for non-bitmap images, and the resize fixes the icon at 16x16
        ' whatever the source size.
        myImage = New Bitmap(CType(image, Bitmap), New System.Drawing.Size(16, 16))

        'keep in mind, iconHandle is an unmanaged resource -- you will need to release it
        Dim iconHandle As IntPtr = myImage.GetHicon()
        'We can now wrap it in a managed class
        Dim tempIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(iconHandle)
        ' Cloning before DestroyIcon gives an icon that does not depend on iconHandle, because
        ' tempIcon becomes unusable once that handle is destroyed.
        Dim result As System.Drawing.Icon = CType(tempIcon.Clone(), System.Drawing.Icon)
        tempIcon.Dispose()
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(iconHandle)
        myImage.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Returns the ADO field types to be handled as dates, as an Object array so callers can test a
    ''' type with IsIn.
    ''' </summary>
    Public Function TreatAsDates() As Object

        TreatAsDates = New Object() {DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTime, DataTypeEnum.adDBTimeStamp}

    End Function

    ''' <summary>
    ''' Returns the ADO field types to be handled as numbers. Besides the integer and decimal types,
    ''' the list includes binary, Boolean, IUnknown and variant types.
    ''' </summary>
    Public Function TreatAsNumerics() As Object

        TreatAsNumerics = New Object() {DataTypeEnum.adBigInt, DataTypeEnum.adBinary, DataTypeEnum.adBoolean, DataTypeEnum.adCurrency, DataTypeEnum.adDecimal, DataTypeEnum.adDouble, DataTypeEnum.adInteger, DataTypeEnum.adIUnknown, DataTypeEnum.adNumeric, DataTypeEnum.adVarNumeric, DataTypeEnum.adPropVariant, DataTypeEnum.adSingle, DataTypeEnum.adSmallInt, DataTypeEnum.adTinyInt, DataTypeEnum.adUnsignedBigInt, DataTypeEnum.adUnsignedInt, DataTypeEnum.adUnsignedSmallInt, DataTypeEnum.adUnsignedTinyInt, DataTypeEnum.adVarBinary, DataTypeEnum.adVariant}

        ' treat DataTypeEnum.adVariant? normally treat as string but when from a field comes back as unknown 
        'i.e. NULL handle as integer generally seems to be adInteger
    End Function

    ''' <summary>
    ''' Returns 0 when no console is set; otherwise returns the console's hwnd, read late-bound.
    ''' </summary>
    Public Function UIConsoleHWND() As Integer
        If gobjUIConsole Is Nothing Then
            UIConsoleHWND = 0
        Else
            UIConsoleHWND = gobjUIConsole.hwnd
        End If
    End Function

    ''' <summary>
    ''' The result is 15 times the console window's absolute left, plus mX and picExplore.Left; a
    ''' window left of 100, mX of 300 and picExplore.Left of 0 give 1800. Any error, such as a
    ''' missing member, yields -1, the same unset value UserSelectMultiple uses for PositionX.
    ''' </summary>
    Public Function UIConsoleMouseX() As Integer
        On Error GoTo Err_Handler
        If gobjUIConsole Is Nothing Then
            UIConsoleMouseX = -1
        Else
            UIConsoleMouseX = 15 * GetWindowAbsoluteLeft(gobjUIConsole.hwnd) + gobjUIConsole.mX + gobjUIConsole.picExplore.Left
        End If
        Exit Function
Err_Handler: 
        UIConsoleMouseX = -1
    End Function

    ''' <summary>
    ''' Works like UIConsoleMouseX on the vertical axis, using the absolute top, mY and
    ''' picExplore.Top, and returns -1 when there is no console or on any error.
    ''' </summary>
    Public Function UIConsoleMouseY() As Integer
        On Error GoTo Err_Handler
        If gobjUIConsole Is Nothing Then
            UIConsoleMouseY = -1
        Else
            UIConsoleMouseY = 15 * GetWindowAbsoluteTop(gobjUIConsole.hwnd) + gobjUIConsole.mY + gobjUIConsole.picExplore.Top
        End If
        Exit Function
Err_Handler: 
        UIConsoleMouseY = -1
    End Function

    ''' <summary>
    ''' A cancelled dialog returns False rather than an array, and that becomes "" here. Otherwise
    ''' the typed text is returned, with DefaultText shown pre-filled.
    ''' </summary>
    Public Function UserInputBox(ByVal Caption As String, Optional ByRef DefaultText As String = "") As String

        ' Nothing is passed as the data because eInputSingle fills no list. ParentContainerHWND of
        ' 0 skips the position override, so only CentreOnScreen places the form.
        Dim o As Object = UserSelectMultiple(Nothing, False, modPLGUI.enumSelectMode.eInputSingle, Caption, , , Nothing, 0, DefaultText, CentreOnScreen:=True)

        If IsArray(o) Then
            ' Reads from LBound rather than 0 so the first element is taken whatever the array's
            ' lower bound.
            o = CStr(o(LBound(o)))
        Else
            o = ""
        End If

        UserInputBox = o

    End Function
    
End Module
