' Runs a dialog in which the user assigns names from an unmapped list to groups, and can add or
' delete groups. The constructor keeps three collections passed by the caller: groups keyed by a
' hidden key, a name-to-group-key map, and the unmapped list. Each button edits these collections
' in place, then RefreshMapTo, RefreshMapped or RefreshUnmapped rebuilds the matching ListView
' from them. The group selected in lvwMapTO decides what the mapped list shows and what Add,
' Remove and Unmap All act on. OK is accepted only when nothing is left unmapped, and the caller
' then reads MappedItems.
Imports Microsoft.VisualBasic


Public Class frmMAPDATA

    ''' <summary>
    ''' Group key to display name. This is the caller's own Dictionary object, so adding or deleting
    ''' a group changes it for the caller even if the dialog is cancelled.
    ''' </summary>
    Private mdictmapTO As Dictionary(Of String, String)
    ''' <summary>
    ''' Mapped name to the key of its group in mdictmapTO. Each name appears once, because it is the
    ''' dictionary key.
    ''' </summary>
    Private mdictmapped As Dictionary(Of String, String)
    ''' <summary>
    ''' Names not yet mapped. A name moves between this list and mdictmapped on Add, Remove and
    ''' Unmap All.
    ''' </summary>
    Private mlstunMapped As List(Of String)
    Private mblnDesignMode As Boolean = False
    ''' <summary>
    ''' Set by the Cancel and OK buttons and read in frmMAPDATA_FormClosing. They are never reset
    ''' once set.
    ''' </summary>
    Dim blnCancelPressed As Boolean
    Dim blnOKPressed As Boolean

    ''' <summary>
    ''' Folder expected to hold evdavia.chm, used by ShowMappingToolHelp.
    ''' </summary>
    Private mstrHelpFilePath As String

    ''' <summary>
    ''' Frees the unmanaged icon handle that Bitmap.GetHicon creates.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' The description arguments fill the form's labels. The three collections are stored by
    ''' reference and become the dialog's working state.
    ''' </summary>
    Public Sub New(ByVal titleDesc As String, ByVal description As String, _
        ByVal mapTODesc As String, ByVal mapFROMDesc As String, ByVal unMappedDesc As String, _
        ByVal mapTO As Dictionary(Of String, String), ByVal mapped As Dictionary(Of String, String), ByVal unMapped As List(Of String), ByVal MapColumnName As String, ByVal NewColumnMappedName As String, ByVal HelpFilePath As String)


        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' GetHicon allocates a native handle that the caller must free. Icon.FromHandle does not
        ' take ownership, so the icon is cloned into an independent copy before the handle is
        ' destroyed.
        Dim hIcon As IntPtr = My.Resources.Resources._32_do_account_mappings.GetHicon()
        Dim r As System.Drawing.Icon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone(), System.Drawing.Icon)
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
        Me.Icon = r

        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(153, 180, 209)
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(153, 180, 209)
        ' Add any initialization after the InitializeComponent() call.
        mstrHelpFilePath = HelpFilePath
        Me.Text = titleDesc
        Me.lblDescription.Text = description
        Me.lblMapTO.Text = mapTODesc
        Me.lblMapFROM.Text = mapFROMDesc
        Me.lblUnmapped.Text = unMappedDesc
        Me.lblMapColumnName.Text = MapColumnName
        Me.lblNewColumnMappedName.Text = NewColumnMappedName
        m_wndToolTip.IsBalloon = True
        m_wndToolTip.ShowAlways = True

        Me.lblMapTO.Text = mapTODesc
        Me.lblMapFROM.Text = mapFROMDesc

        Me.lblMapColumnName.Visible = False
        Me.lblNewColumnMappedName.Visible = False

        ' Assigned before any Refresh call, because every Refresh method reads these fields.
        Me.mdictmapTO = mapTO
        Me.mdictmapped = mapped
        Me.mlstunMapped = unMapped


        Me.RefreshMapTo()

        ' Fills the unmapped list directly, doing the same work as RefreshUnmapped.
        Dim key As String
        For Each key In Me.mlstunMapped
            Dim itm As New ListViewItem(New String() {key})
            Me.lvwUnmapped.Items.Add(itm)
        Next key

        ' Column 0 holds the hidden key and gets zero width. Column 1, the visible name, is made
        ' twice the list's width so long names are not cut off.
        Me.lvwMapTO.Columns(0).Width = 0
        Me.lvwMapTO.Columns(1).Width = Me.lvwMapTO.Width * 2

        Me.lvwMapFROM.Columns(0).Width = 0
        Me.lvwMapFROM.Columns(1).Width = Me.lvwMapFROM.Width * 2

        ' The unmapped list has only one column, the name itself.
        Me.lvwUnmapped.Columns(0).Width = Me.lvwUnmapped.Width * 2


        ' Preselects the first group, if there is one, so Add has a target without a click.
        If Me.lvwMapTO.Items.Count > 0 Then
            Me.lvwMapTO.Items(0).Selected = True
        End If

        ' Controls for editing the form's text and for adding or deleting groups through these
        ' buttons start hidden. btnAdd and btnDelete stay available and call the same handlers.
        Me.cmdEditBigDesc.Visible = False
        Me.cmdEditOKAYButton.Visible = False
        Me.cmdEditTitle.Visible = False
        Me.cmdEditMapFromListDesc.Visible = False
        Me.cmdEditMapToListDesc.Visible = False
        Me.cmdEditUnmappedListDesc.Visible = False
        Me.cmdAddCat.Visible = False
        Me.cmdDeleteCat.Visible = False

        ' Cancel is the starting result. Only cmdOK_Click sets OK.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

	End Sub


#Region "Public Properties"

    Public ReadOnly Property MapperDesignMode() As Boolean
        Get
            Return mblnDesignMode
        End Get
    End Property

    ''' <summary>
    ''' Returns the same dictionary the caller passed in, with all edits made in the dialog.
    ''' </summary>
    Public ReadOnly Property MappedItems() As Dictionary(Of String, String)
        Get
            Return mdictmapped
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Rebuilds the group list from mdictmapTO as key and name pairs. Any selection in the list is
    ''' lost, because all items are recreated.
    ''' </summary>
    Private Sub RefreshMapTo()

        Me.lvwMapTO.Items.Clear()

        Dim kvp As New KeyValuePair(Of String, String)

        For Each kvp In Me.mdictmapTO
            Dim itm As New ListViewItem(New String() {kvp.Key, kvp.Value})
            Me.lvwMapTO.Items.Add(itm)
        Next kvp

    End Sub

    ''' <summary>
    ''' Rebuilds the unmapped list from mlstunMapped, in list order.
    ''' </summary>
    Private Sub RefreshUnmapped()

        Me.lvwUnmapped.Items.Clear()

        Dim key As String
        For Each key In Me.mlstunMapped
            Dim itm As New ListViewItem(New String() {key})
            Me.lvwUnmapped.Items.Add(itm)
        Next key

    End Sub
    ''' <summary>
    ''' When no group is selected, lvwMapFROM is left as it was and not cleared.
    ''' </summary>
    Private Sub RefreshMapped()
        If Not Me.lvwMapTO.SelectedItems.Count = 0 Then
            Me.lvwMapFROM.Items.Clear()
            Dim itmSelected As System.Windows.Forms.ListViewItem = Me.lvwMapTO.SelectedItems.Item(0)
            Me.lvwMapFROM.Items.Clear()

            Dim kvp As KeyValuePair(Of String, String)
            For Each kvp In Me.mdictmapped
                ' A group item's Text is its hidden key, so this matches mappings whose value is
                ' that key.
                If kvp.Value = itmSelected.Text Then
                    ' Columns are ordered to match lvwMapFROM: the hidden group key first, then
                    ' the visible mapped name. Remove and Unmap All read the name from
                    ' SubItems(1).
                    Dim itm As New ListViewItem(New String() {kvp.Value, kvp.Key})
                    Me.lvwMapFROM.Items.Add(itm)
                End If
            Next kvp
        End If
    End Sub


    ''' <summary>
    ''' Fires on both deselection and selection. RefreshMapped ignores the moment when nothing is
    ''' selected.
    ''' </summary>
    Private Sub lvwMapTO_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvwMapTO.ItemSelectionChanged
        Me.RefreshMapped()
    End Sub

#End Region
#Region "UI Event Handlers"
    ''' <summary>
    ''' Maps each selected unmapped name to the selected group's key and takes it off the unmapped
    ''' list.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            If Me.lvwMapTO.SelectedItems.Count = 0 Then Exit Sub
            
            For Each itmSelected In Me.lvwUnmapped.SelectedItems
                ' Dictionary.Add throws if the name is already a key. The catch then shows the
                ' message and skips both refreshes, while names handled before it stay moved.
                Me.mdictmapped.Add(CType(itmSelected, ListViewItem).Text, Me.lvwMapTO.SelectedItems.Item(0).Text())
                Me.mlstunMapped.Remove(CType(itmSelected, ListViewItem).Text)
            Next

            Me.RefreshMapped()
            Me.RefreshUnmapped()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ERROR_OCCURRED1", "An error occurred"))
        End Try
    End Sub

    ''' <summary>
    ''' Returns each selected mapped name to the unmapped list and drops its mapping.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Try
            If Me.lvwMapTO.SelectedItems.Count = 0 Then Exit Sub
            If Me.lvwMapFROM.SelectedItems.Count = 0 Then Exit Sub

            Dim itmSelected
            Dim kvp As KeyValuePair(Of String, String)
            For Each itmSelected In Me.lvwMapFROM.SelectedItems
                ' SubItems(1) is the name column written by RefreshMapped.
                Me.mlstunMapped.Add(CType(itmSelected, ListViewItem).SubItems.Item(1).Text)
                ' The loop exits right after Remove, because changing the dictionary invalidates
                ' the For Each enumerator and the next step would throw.
                For Each kvp In Me.mdictmapped
                    If kvp.Key = CType(itmSelected, ListViewItem).SubItems.Item(1).Text Then
                        Me.mdictmapped.Remove(kvp.Key)
                        Exit For
                    End If
                Next kvp
            Next

            Me.RefreshMapped()
            Me.RefreshUnmapped()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ERROR_OCCURRED2", "An error occurred"))
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only when every name is mapped, or when design mode is on. Otherwise it shows a
    ''' notice and leaves the dialog open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try

            blnOKPressed = True
            ' And evaluates both sides. The condition is true only when names remain unmapped and
            ' design mode is off.
            If Not Me.mlstunMapped.Count = 0 And Not Me.MapperDesignMode Then
                MessageBox.Show(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_NEED_TO_BE_MAPPED", "All of your unmapped system categories need to be mapped to a reporting group to be used in reporting layouts. Please complete the mapping process."), _
                        LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_SYSTEM_CATEGORIES_MAPPING1", "System Categories Mapping"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                MessageBox.Show(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_SUCCESSFULLY_MAPPED", "You have successfully mapped all your System Categories to Reporting Groups. Please note that to save these mappings for continued use you will need to use the save excel template function to link this workbook to your report."), _
                                LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_SYSTEM_CATEGORIES_MAPPING2", "System Category Mapping"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Hide ends a modal ShowDialog and returns OK to the caller, with the form not
            ' disposed.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ERROR_OCCURRED3", "An error occurred"))
        End Try
    End Sub

    ''' <summary>
    ''' Late-bound: element can be any object with a Text property, such as the form, a label or a
    ''' button.
    ''' </summary>
    Private Sub EditFormElementText(ByVal element As Object)
        Dim str As String = ""
        str = InputBox(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ENTER_VALUE", "Enter value"), "", element.Text)

        ' An empty result, which is also what InputBox returns on Cancel, leaves the text
        ' unchanged.
        If Not String.IsNullOrEmpty(str) Then
            element.Text = str
        End If
    End Sub

    Private Sub cmdEditTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditTitle.Click
        Me.EditFormElementText(Me)
    End Sub

    Private Sub lvwMapTO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwMapTO.KeyDown
    End Sub

    Private Sub cmdEditBigDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditBigDesc.Click
        Me.EditFormElementText(Me.lblDescription)
    End Sub

    Private Sub cmdEditMapToListDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditMapToListDesc.Click
        Me.EditFormElementText(Me.lblMapTO)
    End Sub

    Private Sub cmdEditMapFromListDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditMapFromListDesc.Click
        Me.EditFormElementText(Me.lblMapFROM)
    End Sub

    Private Sub cmdEditUnmappedListDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditUnmappedListDesc.Click
        Me.EditFormElementText(Me.lblUnmapped)
    End Sub

    Private Sub cmdEditOKAYButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditOKAYButton.Click
        Me.EditFormElementText(Me.cmdOK)
    End Sub

#End Region

    
    'Form appeared on top. Lost focus. Restore topmost property
    Private Sub frmMAPDATA_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Clears TopMost each time the form is activated, so afterwards it no longer stays above
        ' other windows.
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Makes a new group name unique by trailing spaces. Among existing names that match once
    ''' trailing spaces are trimmed, it finds the most trailing spaces and appends one more. For
    ''' example, with "Sales" and "Sales " present, "Sales" has one trailing space at most and
    ''' becomes "Sales" plus two spaces.
    ''' </summary>
    Private Function GetNewCategoryPaddedIfExists(ByVal newCategory As String) As String
        Dim paddedNewCategory As String = newCategory
        Dim numSpaces As Integer = 0
        Dim counter As Integer = 0

        If Not String.IsNullOrEmpty(paddedNewCategory) Then
            ' Only display names are compared. Keys are GUIDs and never collide.
            For Each kvpTO As String In Me.mdictmapTO.Values
                If RTrim(kvpTO) = RTrim(newCategory) Then
                    counter = counter + 1
                    If Len(kvpTO) - Len(RTrim(kvpTO)) > numSpaces Then
                        numSpaces = Len(kvpTO) - Len(RTrim(kvpTO))
                    End If
                End If
            Next
            If counter > 0 Then
                ' With no match, counter is 0 and the name is returned unchanged.
                paddedNewCategory = paddedNewCategory & New String(" "c, numSpaces + 1)
            End If
        End If

        Return paddedNewCategory

    End Function


    ''' <summary>
    ''' Asks for a group name and stores it under a new GUID key.
    ''' </summary>
    Private Sub cmdAddCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddCat.Click

        Dim newCategory As String = ""

        newCategory = InputBox(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ENTER_NAME", "Please enter a name for the new Row Reporting Group"), LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ENTER_NEW_GROUP", "Enter new Group"))


        ' An empty name, including a cancelled InputBox, adds nothing, but the group list is still
        ' rebuilt.
        If Not String.IsNullOrEmpty(newCategory) Then
            newCategory = GetNewCategoryPaddedIfExists(newCategory)
            ' Add cannot meet a duplicate key here, because each GUID is new.
            Me.mdictmapTO.Add(Guid.NewGuid.ToString, newCategory)
        End If

        Me.RefreshMapTo()

    End Sub

    ''' <summary>
    ''' Deletes only the first selected group, and only if no mapping points at its key.
    ''' </summary>
    Private Sub cmdDeleteCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteCat.Click

        For Each itm As ListViewItem In Me.lvwMapTO.Items
            If itm.Selected = True Then
                For Each kvp As KeyValuePair(Of String, String) In Me.mdictmapTO
                    ' itm.Text is the hidden key column, which is matched against the dictionary
                    ' keys.
                    If kvp.Key = itm.Text Then
                        For Each kvpMapped As KeyValuePair(Of String, String) In Me.mdictmapped
                            ' A group in use stops the whole delete. Exit Sub also skips the
                            ' refresh.
                            If kvpMapped.Value = kvp.Key Then
                                MessageBox.Show(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_CANNOT_REMOVE", "This Row Reporting Group is in use an therefore cannot be removed."), _
                                    LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_GROUP_IN_USE", "Group in use"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        Next
                        ' Exit For follows at once, because removing during the For Each over
                        ' mdictmapTO would make the next step throw.
                        Me.mdictmapTO.Remove(kvp.Key)
                        Exit For
                    End If
                Next kvp
                ' Stops after the first selected item, so any other selected groups are kept.
                Exit For
            End If
        Next

        Me.RefreshMapTo()

    End Sub

#Region "Button bar code"

    ''' <summary>
    ''' Sets Cancel and hides. Edits already made to the shared collections are not rolled back.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            blnCancelPressed = True
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ERROR_OCCURRED4", "An error occurred"))
        End Try

    End Sub
    Private Function confirmCancel() As Boolean
        If MessageBox.Show(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ALL_UNMAPPED_CATEGORIES", "All of your unmapped system categories need to be mapped to a reporting group to be used in reporting layouts. If you choose to cancel, any mapping you have done will be lost and you will be required to start the mapping process again." + Environment.NewLine + Environment.NewLine + " Would you like to cancel?"), LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_SYSTEM_CATEGORIES_MAPPING3", "System Categories Mapping"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' When the window is closed with neither button pressed, the close is allowed to go ahead.
    ''' </summary>
    Private Sub frmMAPDATA_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If blnCancelPressed = False And blnOKPressed = False Then
            e.Cancel = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Applies the localized captions when the form loads, with each English default used if no
    ''' resource value is found.
    ''' </summary>
    Private Sub frmMAPDATA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.lblGroupFrom.Text = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_GROUP_FROM", "Group from:")
        Me.lblGroupInto.Text = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_GROUP_INTO", "Group into:")
        Me.cmdAdd.Text = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ADD1", "Add")
        Me.btnAdd.Text = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ADD2", "Add")
        Me.cmdRemove.Text = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_REMOVE", "Remove")
        Me.btnDelete.Text = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_DELETE", "Delete")
        Me.Button1.Text = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_UNMAPALL", "Unmap All")
        Me.cmdOK.Text = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_OK", "OK")
        Me.cmdCancel.Text = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_CANCEL", "Cancel")
    End Sub

    Private Sub lblDescription_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDescription.Click
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles m_wndToolTip.Popup

    End Sub

    Private Sub picTipInstructions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTipInstructions.Click

        ShowMappingToolHelp()

    End Sub

    ''' <summary>
    ''' Opens the compiled help file in the configured folder at a topic chosen by language.
    ''' </summary>
    Private Sub ShowMappingToolHelp()

        Dim strHelpUrl As String
        Dim strFilePath As String
        strFilePath = mstrHelpFilePath & "\" & "evdavia.chm"
        If IO.File.Exists(strFilePath) Then
            Dim strLang As String = GetLanguageFromPath(strFilePath).ToLower()
            ' The French topic is used only when the two characters from GetLanguageFromPath are
            ' "fr". Any other value gets the English topic.
            If strLang = "fr" Then
                strHelpUrl = "ReportDesigner/Onglet_Outil_BI/Outil_de_mappage/Processus_d_outil_de_mappage.htm"
            Else
                strHelpUrl = "Report_Designer/Excel_Workbook/BI_Tools_Tab/Mapping_Tool/Mapping_Categories_into_Reporting_Groups.htm"
            End If
            Help.ShowHelp(Me, strFilePath, HelpNavigator.Topic, strHelpUrl)
        Else
            ' A missing help file is reported in a message box.
            MessageBox.Show(String.Format(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_HELP_FILE_NOT_EXISTS", "The help file {0} does not exist."), strFilePath), _
                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub
    ''' <summary>
    ''' After lowering the path and removing "\evdavia.chm", Mid (1-based) takes two characters
    ''' starting at Length - 2, which are the two before the last one. Example:
    ''' "C:\Help\abc\evdavia.chm" becomes "c:\help\abc" (11 characters) and yields "ab".
    ''' </summary>
    Private Function GetLanguageFromPath(ByVal Path As String) As String
        Path = Path.ToLower.Replace("\evdavia.chm", "")
        Return Mid(Path, Path.Length - 2, 2)
    End Function


    Private Sub picTipInstructions_Hover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTipInstructions.MouseHover

    End Sub

    ''' <summary>
    ''' Shows a modal tip form near the cursor, 20 pixels below it, and disposes it once closed.
    ''' </summary>
    Private Sub picTipUnmapped_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTipUnmapped.Click
        Dim frmToolClick As New ToolTipForm(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_UNMAPPED_CATEGORIES_TO_DESIGNATED_ROW", "Unmapped System Categories need to be mapped to designated Row Reporting Groups in order to be used in report layouts"), _
                                    3000, MousePosition.X, MousePosition.Y + 20)
        frmToolClick.ShowDialog()
        frmToolClick.Dispose()
    End Sub

    ''' <summary>
    ''' Hovering does the same as clicking. The tip handlers for the mapped list and for reporting
    ''' groups follow the same pattern.
    ''' </summary>
    Private Sub picTipUnmapped_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTipUnmapped.MouseHover
        Me.picTipUnmapped_Click(sender, e)
    End Sub

    Private Sub picTipMapped_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTipMapped.Click
        Dim frmToolClick As New ToolTipForm(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_SYSTEM_CATEGORIES_MAPPED", "System Categories have been mapped to designated Reporting Groups and can be used in report layouts"), _
                                    3000, MousePosition.X, MousePosition.Y + 20)
        frmToolClick.ShowDialog()
        frmToolClick.Dispose()
    End Sub

    Private Sub picTipMapped_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTipMapped.MouseHover
        Me.picTipMapped_Click(sender, e)
    End Sub

    Private Sub picTipReportingGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTipReportingGroup.Click
        Dim frmToolClick As New ToolTipForm(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_MULTIPLE_REPORT_LAYOUTS", "These Reporting Groups can be used to generate multiple report layouts"), _
                                    3000, MousePosition.X, MousePosition.Y + 20)
        frmToolClick.ShowDialog()
        frmToolClick.Dispose()
    End Sub

    Private Sub picTipReportingGroup_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTipReportingGroup.MouseHover
        Me.picTipReportingGroup_Click(sender, e)
    End Sub

    ''' <summary>
    ''' btnDelete and btnAdd reuse the group delete and add handlers unchanged.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Me.cmdDeleteCat_Click(sender, e)
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.cmdAddCat_Click(sender, e)
    End Sub

    Private Sub lvwMapTO_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwMapTO.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Unmap All: returns every name shown for the selected group to the unmapped list. It works
    ''' like cmdRemove_Click over all items instead of only the selected ones.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim itmSelected
            Dim kvp As KeyValuePair(Of String, String)
            ' Loops over the ListView items rather than the dictionary, so removing mappings does
            ' not disturb this loop. The view is rebuilt afterward.
            For Each itmSelected In Me.lvwMapFROM.Items
                Me.mlstunMapped.Add(CType(itmSelected, ListViewItem).SubItems.Item(1).Text)
                For Each kvp In Me.mdictmapped
                    If kvp.Key = CType(itmSelected, ListViewItem).SubItems.Item(1).Text Then
                        Me.mdictmapped.Remove(kvp.Key)
                        Exit For
                    End If
                Next kvp
            Next

            Me.RefreshMapped()
            Me.RefreshUnmapped()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_FRMMAPDATA_ERROR_OCCURRED5", "An error occurred"))
        End Try

    End Sub

End Class
