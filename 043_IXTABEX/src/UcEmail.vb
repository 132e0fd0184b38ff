' Provides a user control for writing and sending an Outlook email, with a formatted body,
' attachments and address autocomplete. The constructor starts BackgroundWorkerOutlook, which
' creates the Outlook application and mail item off the UI thread and attaches any files already
' queued. When that worker finishes, its completion handler attaches files queued in the meantime,
' starts the contact load when Outlook contacts are chosen, and enables Send. Attachments live in
' a locked list shared by the UI thread and that worker, and a pending flag on each entry decides
' when it goes onto the mail item. On Send, the rich-text body is converted to HTML and the single
' mail item is filled in and sent, while autocomplete loads run on a second worker whose result
' becomes the custom source of the To and CC boxes.
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.IO
Public Class UcEmail

#Region "Control Globals"
    ''' <summary>
    ''' Chooses where To and CC suggestions come from; the value is read by LoadContactCollection
    ''' and by both worker completion handlers.
    ''' </summary>
    Public Enum ContactAutoCompleteOptions
        OutlookContacts = 0
        SelfManagedXMLFile = 1
        None = 2
    End Enum

    ''' <summary>
    ''' Left positions of Send and Cancel as laid out in the designer, captured in the constructor
    ''' so ShowCancelButton can move the buttons and later put them back.
    ''' </summary>
    Private gIntButSendOriginalLeft As Integer
    Private gIntButCancelOriginalLeft As Integer
    Private gBlnCancelButtonDisplayed As Boolean
    Private gBlnAutoCloseOnComplete As Boolean
    ''' <summary>
    ''' Created on the Outlook worker thread; oMsg stays Nothing until that worker succeeds, and
    ''' AddAttachment uses this to decide whether a file must be queued.
    ''' </summary>
    Private oApp As Outlook.Application
    Private oMsg As Outlook._MailItem
    ''' <summary>
    ''' Each entry holds, by index, 0 full path, 1 display name, 2 compress flag, 3 still-pending
    ''' flag and 4 target path for the compressed file. Both threads touch the list, so every access
    ''' goes under SyncLock.
    ''' </summary>
    Private gLstAttachments As New List(Of ArrayList)
    ''' <summary>
    ''' Running byte total, shown in txtAttachmentSize as kilobytes.
    ''' </summary>
    Private gIntTotalAttachmentSize As Integer
    Private gStrXMLFileName As String
    Private gIntAutoCompleteOption As ContactAutoCompleteOptions
    Private gACColEmailAddresses As AutoCompleteStringCollection
    Private gStrImagesFolder As String
    ''' <summary>
    ''' Set when a contact load is requested while one is already running, so the completion handler
    ''' runs one more load for the newest option.
    ''' </summary>
    Private gBlnAutoCompleteReloadPending As Boolean
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Shared signature of SetText and AppendText, so each can hand itself to Invoke when called
    ''' from a worker thread.
    ''' </summary>
    Public Delegate Sub SetTextCallback(ByRef textbox As TextBox, ByVal text As String)

    ''' <summary>
    ''' The fields are read before Send is disabled, so the button cannot be clicked again while
    ''' Outlook sends. The button is re-enabled at the end whichever branch runs.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim strTo As String = txtTo.Text
        Dim strCC As String = txtCC.Text
        Dim strSubject As String = txtSubject.Text
        ' RichTextToHTML moves the body's selection while it reads the formatting, so the user's
        ' selection does not survive a send.
        Dim strBody As String = RichTextToHTML(rtxBody)
        btnSend.Enabled = False
        If strTo = "" Then
            MessageBox.Show("An Email Address is Required.", "Invalid To Field", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            SendEmail(strTo, strCC, strSubject, strBody)
            ' Relabelled so that a form kept open by CloseOnComplete = False offers Close after
            ' the send.
            btnCancel.Text = "Close"
            MessageBox.Show("Message Sent Successfully.", "Email Sent", MessageBoxButtons.OK, MessageBoxIcon.Information)

            If CloseOnComplete = True Then
                Me.ParentForm.Close()
            End If
        End If
        btnSend.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills in the one mail item created by the Outlook worker and sends it. With the self-managed
    ''' XML option, the recipient string is then passed to AddEmailAddressToXMLFile.
    ''' </summary>
    Private Sub SendEmail(ByVal Recipient As String, ByVal CC As String, ByVal Subject As String, ByVal Body As String)
        oMsg.Subject = Subject
        oMsg.HTMLBody = Body
        oMsg.To = Recipient
        oMsg.CC = CC
        oMsg.Send()
        If Me.AutoCompleteOption = ContactAutoCompleteOptions.SelfManagedXMLFile Then
            AddEmailAddressToXMLFile(Recipient)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.ParentForm.Close()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. It creates Outlook and the mail item, then attaches every entry
    ''' queued before oMsg existed. Updates to the attachment boxes from here go through SetText and
    ''' AppendText, which marshal to the UI thread.
    ''' </summary>
    Private Sub BackgroundWorkerOutlook_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerOutlook.DoWork
        Try
            oApp = New Outlook.Application()
            oMsg = oApp.CreateItem(Outlook.OlItemType.olMailItem)
            AddAttachmentBatch()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Outlook Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Raised when the Outlook worker finishes. The batch runs a second time to attach files queued
    ''' by AddAttachment while the worker was busy. Entries already taken had their pending flag
    ''' cleared, so none is attached twice. If Outlook creation failed, oMsg is Nothing and the
    ''' batch is skipped, but Send is still enabled.
    ''' </summary>
    Private Sub BackgroundWorkerOutlook_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerOutlook.RunWorkerCompleted
        ' Outlook contacts are loaded only at this point because LoadContactCollection needs oApp.
        ' The AutoCompleteOption setter defers to here while the Outlook worker is still busy.
        If Me.AutoCompleteOption = ContactAutoCompleteOptions.OutlookContacts Then
            StartAutocompleteLoad()
        End If
        If Not IsNothing(oMsg) Then AddAttachmentBatch()
        btnSend.Enabled = True
        btnSend.Text = "Send"
    End Sub

    ''' <summary>
    ''' Builds the collection on a worker thread; it is attached to the text boxes only in the
    ''' completion handler.
    ''' </summary>
    Private Sub BackgroundWorkerAutocomplete_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerAutocomplete.DoWork
        LoadContactCollection()
    End Sub

    ''' <summary>
    ''' RunWorkerAsync throws if the worker is already running, so a busy worker only gets the
    ''' pending flag and the completion handler restarts it.
    ''' </summary>
    Private Sub StartAutocompleteLoad()
        If BackgroundWorkerAutocomplete.IsBusy Then
            gBlnAutoCompleteReloadPending = True
        Else
            BackgroundWorkerAutocomplete.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' When a reload was requested during a load, the collection just built is not applied: the
    ''' handler returns early and starts a fresh load, so the boxes end up with the collection for
    ''' the latest option.
    ''' </summary>
    Private Sub BackgroundWorkerAutocomplete_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerAutocomplete.RunWorkerCompleted
        If gBlnAutoCompleteReloadPending Then
            gBlnAutoCompleteReloadPending = False
            ' If Outlook contacts are wanted but Outlook is still being created, nothing restarts
            ' here and this run's collection is applied; the Outlook worker's completion handler
            ' then starts the load again.
            If Not (Me.AutoCompleteOption = ContactAutoCompleteOptions.OutlookContacts AndAlso BackgroundWorkerOutlook.IsBusy) Then
                BackgroundWorkerAutocomplete.RunWorkerAsync()
                Return
            End If
        End If
        ' With None, the text boxes keep whatever autocomplete settings they already have.
        If Me.AutoCompleteOption = ContactAutoCompleteOptions.None Then
            'do nothing
        Else
            Me.txtTo.AutoCompleteMode = AutoCompleteMode.Suggest
            Me.txtTo.AutoCompleteSource = AutoCompleteSource.CustomSource
            Me.txtTo.AutoCompleteCustomSource = gACColEmailAddresses
            Me.txtCC.AutoCompleteMode = AutoCompleteMode.Suggest
            Me.txtCC.AutoCompleteSource = AutoCompleteSource.CustomSource
            Me.txtCC.AutoCompleteCustomSource = gACColEmailAddresses

        End If
    End Sub

    ''' <summary>
    ''' Called from AddAttachmentToMailItem, which can run on the Outlook worker. Invoke blocks
    ''' until the UI thread has set the text.
    ''' </summary>
    Private Sub SetText(ByRef textbox As TextBox, ByVal text As String)
        If textbox.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetText)
            Me.Invoke(d, New Object() {textbox, text})
        Else
            textbox.Text = text
        End If
    End Sub

    Private Sub AppendText(ByRef textbox As TextBox, ByVal text As String)
        If textbox.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf AppendText)
            Me.Invoke(d, New Object() {textbox, text})
        Else
            textbox.AppendText(text)
        End If
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Builds a plain form around a new control and shows it without blocking. For example, 600 by
    ''' 400 gives a 620 by 410 form holding a 588 by 360 control at (10, 8). Anchoring to all four
    ''' sides makes the control resize with the form. The returned control has already started its
    ''' Outlook worker.
    ''' </summary>
    Public Shared Function ShowOnForm(ByVal FormTitle As String, ByVal FormWidth As Integer, ByVal FormHeight As Integer) As UcEmail
        Dim frm As New Form With {.Text = FormTitle, .Width = FormWidth + 20, .Height = FormHeight + 10, .StartPosition = FormStartPosition.CenterScreen}
        Dim ucEmail As New UcEmail
        frm.Controls.Add(ucEmail)
        ucEmail.Left = 10
        ucEmail.Top = 8
        ucEmail.Width = FormWidth - 12
        ucEmail.Height = FormHeight - 40
        ucEmail.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        frm.Show()
        Return ucEmail
    End Function

    ''' <summary>
    ''' Records a file to attach, and a missing file throws. While oMsg is still Nothing the entry
    ''' is forced into the batch, because there is no mail item yet; the Outlook worker or its
    ''' completion handler attaches it later. Otherwise Batch = False attaches the file at once, and
    ''' Batch = True waits for an AddAttachmentBatch call.
    ''' </summary>
    Public Sub AddAttachment(ByVal FullPath As String, Optional ByVal DisplayName As String = "", Optional ByVal CompressFile As Boolean = True, Optional ByVal Batch As Boolean = False, Optional ByVal NewFullPath As String = "")
        Dim blnBatch As Boolean = Batch
        If DisplayName = "" Then DisplayName = FullPath
        If System.IO.File.Exists(FullPath) Then
            If IsNothing(oMsg) Then blnBatch = True
            Dim lstAttachment As New ArrayList
            lstAttachment.Add(FullPath)
            lstAttachment.Add(DisplayName)
            lstAttachment.Add(CompressFile)
            lstAttachment.Add(blnBatch)
            lstAttachment.Add(NewFullPath)
            ' The lock matters because the Outlook worker may be reading this list in
            ' AddAttachmentBatch at the same moment.
            SyncLock Attachments
                Attachments.Add(lstAttachment)
            End SyncLock

            If blnBatch = False Then
                AddAttachmentToMailItem(lstAttachment)
            End If
            lstAttachment = Nothing
        Else
            Throw New Exception("The Specified File Does Not Exist")
        End If
    End Sub

    ''' <summary>
    ''' Attaches every entry still flagged as pending. Entries are copied out under the lock and
    ''' attached after it is released, so compression and Outlook calls never hold the lock.
    ''' </summary>
    Public Sub AddAttachmentBatch()
        Dim count As Integer
        Dim lstPending As New List(Of ArrayList)
        SyncLock Attachments
            For count = 0 To Attachments.Count - 1
                ' Only entries still flagged as pending are attached, and the flag is cleared when
                ' they are taken, so a second call does not attach the same file twice.
                If Attachments(count)(3) = True Then
                    lstPending.Add(Attachments(count))
                    Attachments(count)(3) = False
                End If
            Next
        End SyncLock
        For Each lstEntry As ArrayList In lstPending
            AddAttachmentToMailItem(lstEntry)
        Next
    End Sub
#End Region

#Region "User Configurable Objects"
    ''' <summary>
    ''' Hiding Cancel moves Send into Cancel's original slot. Showing it puts both buttons back at
    ''' the positions captured in the constructor.
    ''' </summary>
    Public Property ShowCancelButton() As Boolean
        Get
            Return gBlnCancelButtonDisplayed
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Me.btnCancel.Visible = True
                Me.btnSend.Left = gIntButSendOriginalLeft
                Me.btnCancel.Left = gIntButCancelOriginalLeft
            Else
                Me.btnCancel.Visible = False
                Me.btnSend.Left = gIntButCancelOriginalLeft
            End If
            gBlnCancelButtonDisplayed = value
        End Set
    End Property

    ''' <summary>
    ''' When True, a successful send closes the parent form. The constructor starts it at True.
    ''' </summary>
    Public Property CloseOnComplete() As Boolean
        Get
            Return gBlnAutoCloseOnComplete
        End Get
        Set(ByVal value As Boolean)
            gBlnAutoCloseOnComplete = value
        End Set
    End Property
#End Region

#Region "Textboxes and other global objects"
    Public ReadOnly Property Textbox_To() As TextBox
        Get
            Return txtTo
        End Get
    End Property

    Public ReadOnly Property Textbox_CC() As TextBox
        Get
            Return txtCC
        End Get
    End Property

    Public ReadOnly Property Textbox_Subject() As TextBox
        Get
            Return txtSubject
        End Get
    End Property

    Public Property Subject() As String
        Get
            Return txtSubject.Text
        End Get
        Set(ByVal value As String)
            txtSubject.Text = value
        End Set
    End Property

    Public ReadOnly Property Textbox_Attachments() As TextBox
        Get
            Return txtAttachments
        End Get
    End Property

    Public ReadOnly Property Textbox_Body() As RichTextBox
        Get
            Return rtxBody
        End Get
    End Property

    Public ReadOnly Property Button_Send() As Button
        Get
            Return btnSend
        End Get
    End Property

    Public ReadOnly Property Button_Cancel() As Button
        Get
            Return btnCancel
        End Get
    End Property

    Public ReadOnly Property Panel_AttachmentSize() As Panel
        Get
            Return pnlAttachmentSize
        End Get
    End Property

    Public ReadOnly Property ToolStrip_BodyFormatting() As ToolStrip
        Get
            Return tsMain
        End Get
    End Property

    ''' <summary>
    ''' Setting the option starts a contact reload. For OutlookContacts the load is skipped while
    ''' the Outlook worker is busy, because oApp may not exist yet; that worker's completion handler
    ''' starts it instead. The constructor assigns the field directly, so no load runs until this
    ''' property is set or Outlook finishes with OutlookContacts selected.
    ''' </summary>
    Public Property AutoCompleteOption() As ContactAutoCompleteOptions
        Get
            Return gIntAutoCompleteOption
        End Get
        Set(ByVal value As ContactAutoCompleteOptions)
            gIntAutoCompleteOption = value
            If value = ContactAutoCompleteOptions.OutlookContacts Then
                If BackgroundWorkerOutlook.IsBusy = False Then
                    StartAutocompleteLoad()
                End If
            Else
                StartAutocompleteLoad()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting the folder reloads every toolbar image at once. File names are appended straight
    ''' onto the value, so it needs a trailing path separator, and a missing file makes the Bitmap
    ''' constructor throw out of the setter. The constructor sets only the field, so images load
    ''' only when this property is set.
    ''' </summary>
    Public Property ImagesFolder() As String
        Get
            Return gStrImagesFolder
        End Get
        Set(ByVal value As String)
            gStrImagesFolder = value
            SetToolbarImages()
        End Set
    End Property

#End Region

#Region "Contact AutoComplete"
    Private Property AutoCompleteXMLPath() As String
        Get
            Return gStrXMLFileName
        End Get
        Set(ByVal value As String)
            gStrXMLFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Also serves as the lock object for every access to the attachment list.
    ''' </summary>
    Private ReadOnly Property Attachments() As List(Of ArrayList)
        Get
            Return gLstAttachments
        End Get
    End Property

    ''' <summary>
    ''' Converts the body to HTML line by line, then character by character, by moving the box's
    ''' selection and reading its formatting; the selection is left on the last character read. The
    ''' whole box's font sets the html element's style, and each line ends with a br tag. Empty text
    ''' gives an empty string rather than an empty document.
    ''' </summary>
    Private Function RichTextToHTML(ByVal Box As RichTextBox) As String
        If Box.Text.Length = 0 Then Return ""
        Dim strHTML As String = "<html style=""font-family:" & Box.Font.Name & "; font-size:" & Box.Font.Size.ToString & "pt;"">"
        Dim intPosition As Integer = 0
        Dim strAccumulate As String
        Dim intLineLength As Integer
        For Each str As String In Box.Lines
            strAccumulate = ""
            intLineLength = str.Length
            If intLineLength > 0 Then
                ' Alignment and bullet are read from the line's first character and apply to the
                ' whole line.
                Box.Select(intPosition, 1)
                Dim sAlignment As String = Box.SelectionAlignment.ToString.ToLower
                If sAlignment = "right" Then
                    strAccumulate = "<div style=""float: " & sAlignment & ";"">"
                ElseIf sAlignment = "center" Then
                    strAccumulate = "<center>"
                End If
                Dim b As Boolean = Box.SelectionBullet
                If b = True Then
                    strAccumulate = strAccumulate & "<li>"
                End If

                Dim bBold As Boolean = Box.SelectionFont.Bold
                Dim bItalics As Boolean = Box.SelectionFont.Italic
                Dim strcolor As String = Box.SelectionColor.Name
                Dim bFontOpen As Boolean
                ' A new span opens at the first character and again whenever bold, italic or
                ' colour differs from the previous character. Example: for "ab" with only b bold,
                ' a gets a normal span, then b closes it and opens a bold one, and that span is
                ' closed after the loop.
                For i As Integer = intPosition To intPosition + intLineLength - 1
                    Box.Select(i, 1)
                    Dim pBold As Object = Box.SelectionFont.Bold
                    Dim pItalics As Object = Box.SelectionFont.Italic
                    Dim pColor As Object = Box.SelectionColor.Name
                    If pBold <> bBold Or pItalics <> bItalics Or pColor <> strcolor Or i = intPosition Then
                        If i <> intPosition Then
                            strAccumulate = strAccumulate & "</span>"
                            bFontOpen = False
                        End If
                        strAccumulate = strAccumulate & "<span style=""font-weight:" & IIf(pBold, "bold", "normal") & "; font-style:" & IIf(pItalics, "italic", "normal") & "; color:" & pColor & ";"">"
                        bFontOpen = True
                    End If
                    ' Only &, < and > are escaped. The ampersand goes first so that the entities
                    ' added after it are not escaped again.
                    strAccumulate = strAccumulate & Box.SelectedText.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                    bBold = pBold
                    bItalics = pItalics
                    strcolor = pColor
                Next i
                If bFontOpen = True Then
                    strAccumulate = strAccumulate & "</span>"
                End If
                If sAlignment = "right" Then
                    strAccumulate = strAccumulate & "</div>"
                ElseIf sAlignment = "center" Then
                    strAccumulate = strAccumulate & "</center>"
                End If
                If b = True Then
                    strAccumulate = strAccumulate & "</li>"
                End If
            End If
            strAccumulate = strAccumulate & "<br />"
            strHTML = strHTML & strAccumulate
            ' The extra 1 skips the newline between lines in the box's text, which keeps
            ' intPosition on the first character of the next line.
            intPosition += str.Length + 1
        Next str
        strHTML = strHTML & "</html>"
        Return strHTML
    End Function

    ''' <summary>
    ''' Another HTML conversion, walking the whole text one character at a time. It opens a new span
    ''' when colour, font family or size changes and toggles b and i tags as bold and italic change.
    ''' A line feed produces a br tag before the character itself is written. At the end the
    ''' selection is set to the whole text.
    ''' </summary>
    Private Function ConvertToHTML(ByVal Box As RichTextBox) As String
        If Box.Text.Length = 0 Then Return ""

        Dim lngRTBSelectionStart As Long = 0
        Dim lngRTBDataLength As Long = Box.TextLength

        Dim strOutput As String
        Dim strColor As String
        Dim blSelectionBold As Boolean
        Dim blSelectionItalic As Boolean
        Dim strSelectionFontFamily As String
        Dim intSelectionFontSize As Short


        Box.Select(0, 1)

        strOutput = "<html>"

        strColor = Box.SelectionColor.ToKnownColor().ToString()
        blSelectionBold = Box.SelectionFont.Bold
        blSelectionItalic = Box.SelectionFont.Italic
        strSelectionFontFamily = Box.SelectionFont.FontFamily.Name
        ' Stored as a Short, so a fractional size is rounded in the style; 11.5, for example,
        ' becomes 12.
        intSelectionFontSize = Box.SelectionFont.Size

        strOutput = strOutput & "<span style=""font-family: " & strSelectionFontFamily & "; font-size: " & intSelectionFontSize & "pt; color: " & strColor & """>"
        If blSelectionBold Then strOutput = strOutput & "<b>"
        If blSelectionItalic Then strOutput = strOutput & "<i>"

        strOutput = strOutput & Box.Text.Substring(0, 1)

        ' i is 1-based for Mid, while Select and Substring take i - 1. The first character was
        ' already written before the loop.
        For i As Integer = 2 To Box.Text.Length
            Box.Select(i - 1, 1)
            If Box.Text.Substring(i - 1, 1) = Convert.ToChar(10) Then
                strOutput = strOutput & "<br>"
            End If
            If Box.SelectionColor.ToKnownColor().ToString() <> strColor Or Box.SelectionFont.FontFamily.Name <> strSelectionFontFamily Or Box.SelectionFont.Size <> intSelectionFontSize Then
                strOutput = strOutput & "</span><span style=""font-family: " & Box.SelectionFont.FontFamily.Name & "; font-size: " & Box.SelectionFont.Size & "pt; color: " & Box.SelectionColor.ToKnownColor().ToString() & """>"
            End If
            If Box.SelectionFont.Bold <> blSelectionBold Then
                If Box.SelectionFont.Bold = False Then
                    strOutput = strOutput & "</b>"
                Else
                    strOutput = strOutput & "<b>"
                End If
            End If
            If Box.SelectionFont.Italic <> blSelectionItalic Then
                If Box.SelectionFont.Italic = False Then
                    strOutput = strOutput & "</i>"
                Else
                    strOutput = strOutput & "<i>"
                End If
            End If
            strOutput = strOutput & Mid(Box.Text, i, 1)
            strColor = Box.SelectionColor.ToKnownColor().ToString()
            blSelectionBold = Box.SelectionFont.Bold
            blSelectionItalic = Box.SelectionFont.Italic
            strSelectionFontFamily = Box.SelectionFont.FontFamily.Name
            intSelectionFontSize = Box.SelectionFont.Size
        Next
        If blSelectionBold Then strOutput = strOutput & ""
        If blSelectionItalic Then strOutput = strOutput & ""
        strOutput = strOutput & "</span></html>"
        Box.Select(lngRTBSelectionStart, lngRTBDataLength)

        Return strOutput
    End Function

    ''' <summary>
    ''' Runs on the autocomplete worker. Only OutlookContacts fills the collection; the other
    ''' options leave a new empty one. Any exception ends the load with a message box, and the
    ''' collection keeps the addresses added before the exception.
    ''' </summary>
    Private Sub LoadContactCollection()
        Try
            Select Case AutoCompleteOption
                Case ContactAutoCompleteOptions.SelfManagedXMLFile
                    gACColEmailAddresses = New AutoCompleteStringCollection
                Case ContactAutoCompleteOptions.OutlookContacts
                    ' oApp comes from the Outlook worker, which is why OutlookContacts loads start
                    ' only after that worker completes.
                    Dim objItems As Outlook.Items = oApp.GetNamespace("mapi").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts).Items
                    gACColEmailAddresses = New AutoCompleteStringCollection
                    For Each item As Outlook.ContactItem In objItems
                        gACColEmailAddresses.Add(ResolvePureEmailAddress(item.Email1DisplayName))
                    Next
                Case ContactAutoCompleteOptions.None
                    gACColEmailAddresses = New AutoCompleteStringCollection
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Load Contacts Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text between the first "(" and the next ")", or the value unchanged when there
    ''' is no "(". Example: "Team (box)" has "(" at index 5, Mid from 7 gives "box)", ")" is then at
    ''' index 3, and Mid(1, 3) gives "box". With a "(" but no ")", everything after the "(" is
    ''' returned.
    ''' </summary>
    Private Function ResolvePureEmailAddress(ByVal Value As String) As String
        Dim p As Integer = Value.IndexOf("(")
        If p >= 0 Then
            Value = Mid(Value, p + 2)
            p = Value.IndexOf(")")
            If p >= 0 Then Value = Mid(Value, 1, p)
        End If
        Return Value
    End Function
#End Region

#Region "Attachment Handling"
    ''' <summary>
    ''' Attaches one entry to the mail item, compressing it first when flagged, in which case the
    ''' compressed file's path is attached and listed. This can run on the Outlook worker, which is
    ''' why the text updates are marshalled.
    ''' </summary>
    Private Sub AddAttachmentToMailItem(ByRef Attachment As ArrayList)
        Dim strPath As String = Attachment(0)
        Dim strDisplayName As String = Attachment(1)
        Dim bCompress As Boolean = Attachment(2)
        Dim strNewPath As String = Attachment(4)
        If bCompress = True Then
            If String.IsNullOrEmpty(strNewPath) = False Then
                ' With no target path, CCompression.CompressFile receives an empty string, and its
                ' return value becomes the attached path.
                strNewPath = CCompression.CompressFile(strPath, strNewPath, False)
            Else
                strNewPath = CCompression.CompressFile(strPath, "", False)
            End If
        End If
        oMsg.Attachments.Add(IIf(bCompress, strNewPath, strPath), , 1, strDisplayName)
        AppendText(Me.txtAttachments, IIf(bCompress, strNewPath, strPath) & "; ")
        ' Adds the mail item's current Size to the running total.
        Me.gIntTotalAttachmentSize += oMsg.Size
        ' Assigning the Double to an Integer rounds halves to even, and 0 is raised to 1. So 300
        ' bytes gives 0.29, rounded to 0 and shown as 1kb, while 1536 gives 1.5, shown as 2kb.
        Dim intSize As Integer = Me.gIntTotalAttachmentSize / 1024
        If intSize = 0 Then intSize = 1
        SetText(Me.txtAttachmentSize, intSize.ToString & "kb")
    End Sub
#End Region

#Region "self managed xml autocomplete"
    Private Sub AddEmailAddressToXMLFile(ByVal Recipient As String)

    End Sub

    ''' <summary>
    ''' Builds the path of the XML address list inside the application's base directory, creating
    ''' that directory first if it does not exist.
    ''' </summary>
    Private Function GetXMLAddressListName() As String
        Dim oLocation As Object = New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        If oLocation.Exists = False Then
            oLocation.Create()
        End If
        Return System.IO.Path.Combine(oLocation.ToString, Me.AutoCompleteXMLPath)
    End Function
#End Region

#Region "RichTextBox Toolbar"

    Private Sub SetToolbarImages()
        tsBtnCut.Image = New System.Drawing.Bitmap(ImagesFolder & "16_cut.png")
        tsBtnCopy.Image = New System.Drawing.Bitmap(ImagesFolder & "16_copy.png")
        tsBtnPaste.Image = New System.Drawing.Bitmap(ImagesFolder & "16_paste.png")
        tsBtnUndo.Image = New System.Drawing.Bitmap(ImagesFolder & "16_undo.png")
        tsBtnRedo.Image = New System.Drawing.Bitmap(ImagesFolder & "16_redo.png")
        tsBtnBold.Image = New System.Drawing.Bitmap(ImagesFolder & "16_bold.png")
        tsBtnItalics.Image = New System.Drawing.Bitmap(ImagesFolder & "16_italics.png")
        tsBtnBullet.Image = New System.Drawing.Bitmap(ImagesFolder & "16_bullets.png")
        tsBtnLeftJustify.Image = New System.Drawing.Bitmap(ImagesFolder & "16_alignLeft.PNG")
        tsBtnCenterJustify.Image = New System.Drawing.Bitmap(ImagesFolder & "16_alignCenter.png")
        tsBtnRightJustify.Image = New System.Drawing.Bitmap(ImagesFolder & "16_alignRight.png")
        tsBtnFontColour.Image = New System.Drawing.Bitmap(ImagesFolder & "16_fontcolor.png")
    End Sub

    ''' <summary>
    ''' Fills the font names from the installed families and fills the size list, sets the body to
    ''' Calibri 11 and shows that in both combos. Bold, italic and colour start disabled until text
    ''' is selected.
    ''' </summary>
    Private Sub InitializeToolbar()
        Dim fonts As New System.Drawing.Text.InstalledFontCollection
        For Each f As FontFamily In fonts.Families
            tsComboFontNames.Items.Add(f.Name)
        Next
        FillFontSizeCombo()
        rtxBody.Font = New System.Drawing.Font("Calibri", 11, FontStyle.Regular)
        tsComboFontNames.SelectedText = rtxBody.Font.Name
        tsComboFontSizes.SelectedText = rtxBody.Font.Size
        tsBtnBold.Enabled = False
        tsBtnItalics.Enabled = False
        tsBtnFontColour.Enabled = False
    End Sub

    ''' <summary>
    ''' Produces 16 sizes: 8 to 12, the even sizes 14 to 28, then 36, 48 and 72.
    ''' </summary>
    Private Sub FillFontSizeCombo()
        tsComboFontSizes.Items.Clear()
        For count As Integer = 8 To 12
            tsComboFontSizes.Items.Add(count)
        Next
        For count As Integer = 14 To 28 Step 2
            tsComboFontSizes.Items.Add(count)
        Next
        tsComboFontSizes.Items.Add(36)
        tsComboFontSizes.Items.Add(48)
        tsComboFontSizes.Items.Add(72)
    End Sub

    ''' <summary>
    ''' Shows the clicked link text as a balloon for 1.5 seconds near the last mouse position, which
    ''' MouseMove keeps in the box's Tag. The offsets place the balloon relative to the control
    ''' rather than the box.
    ''' </summary>
    Private Sub rtxBody_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles rtxBody.LinkClicked
        Me.ToolTipLink.IsBalloon = True
        Me.ToolTipLink.UseAnimation = True
        Me.ToolTipLink.UseFading = True
        Me.ToolTipLink.Show(e.LinkText, Me, rtxBody.Tag.X - 6, rtxBody.Tag.Y + rtxBody.Top - 40, 1500)
    End Sub

    ''' <summary>
    ''' Stores the pointer position for the link tooltip.
    ''' </summary>
    Private Sub rtxBody_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtxBody.MouseMove
        Dim p As New Point(e.X, e.Y)
        rtxBody.Tag = p
        p = Nothing
    End Sub

    ''' <summary>
    ''' Bold, italic and colour act only on a selection, so their buttons follow whether one exists.
    ''' </summary>
    Private Sub rtxBody_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtxBody.SelectionChanged
        If rtxBody.SelectionLength > 0 Then
            tsBtnBold.Enabled = True
            tsBtnItalics.Enabled = True
            tsBtnFontColour.Enabled = True
        Else
            tsBtnBold.Enabled = False
            tsBtnItalics.Enabled = False
            tsBtnFontColour.Enabled = False
        End If
    End Sub

    Private Sub tsBtnCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnCut.Click
        rtxBody.Cut()
    End Sub

    Private Sub tsBtnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnCopy.Click
        rtxBody.Copy()
    End Sub

    Private Sub tsBtnPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnPaste.Click
        rtxBody.Paste()
    End Sub

    Private Sub tsBtnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnUndo.Click
        rtxBody.Undo()
    End Sub

    Private Sub tsBtnRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnRedo.Click
        rtxBody.Redo()
    End Sub

    ''' <summary>
    ''' Rebuilds the selection's font from the name and size combos, switching between bold and
    ''' regular, so any italic on the selection is dropped. Errors are swallowed: a non-numeric
    ''' size, or a selection with mixed fonts where SelectionFont is Nothing, leaves the text
    ''' unchanged.
    ''' </summary>
    Private Sub tsBtnBold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnBold.Click
        Try
            If rtxBody.SelectionLength > 0 Then
                If rtxBody.SelectionFont.Bold = True Then
                    rtxBody.SelectionFont = New System.Drawing.Font(tsComboFontNames.Text, CType(tsComboFontSizes.Text, Single), FontStyle.Regular)
                Else
                    rtxBody.SelectionFont = New System.Drawing.Font(tsComboFontNames.Text, CType(tsComboFontSizes.Text, Single), FontStyle.Bold)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works like bold but switches italic, so any bold on the selection is dropped.
    ''' </summary>
    Private Sub tsBtnItalics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnItalics.Click
        Try
            If rtxBody.SelectionLength > 0 Then
                If rtxBody.SelectionFont.Italic = True Then
                    rtxBody.SelectionFont = New System.Drawing.Font(tsComboFontNames.Text, CType(tsComboFontSizes.Text, Single), FontStyle.Regular)
                Else
                    rtxBody.SelectionFont = New System.Drawing.Font(tsComboFontNames.Text, CType(tsComboFontSizes.Text, Single), FontStyle.Italic)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the chosen name and size to the whole body as regular text, replacing any
    ''' per-selection fonts. A bad size entry is ignored.
    ''' </summary>
    Private Sub tsComboFontNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsComboFontNames.SelectedIndexChanged
        Try
            rtxBody.Font = New System.Drawing.Font(tsComboFontNames.Text, CType(tsComboFontSizes.Text, Single), FontStyle.Regular)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tsComboFontSizes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsComboFontSizes.SelectedIndexChanged
        Try
            rtxBody.Font = New System.Drawing.Font(tsComboFontNames.Text, CType(tsComboFontSizes.Text, Single), FontStyle.Regular)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tsBtnLeftJustify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnLeftJustify.Click
        rtxBody.SelectionAlignment = HorizontalAlignment.Left
    End Sub

    Private Sub tsBtnCenterJustify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnCenterJustify.Click
        rtxBody.SelectionAlignment = HorizontalAlignment.Center
    End Sub

    Private Sub tsBtnRightJustify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnRightJustify.Click
        rtxBody.SelectionAlignment = HorizontalAlignment.Right
    End Sub

    Private Sub tsBtnBullet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnBullet.Click
        rtxBody.SelectionBullet = Not rtxBody.SelectionBullet
    End Sub

    Private Sub tsBtnFontColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnFontColour.Click
        If ColorDialogMain.ShowDialog() = Windows.Forms.DialogResult.OK Then
            rtxBody.SelectionColor = ColorDialogMain.Color
        End If
    End Sub

    Private Sub ToolStripMenuItemCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCut.Click
        rtxBody.Cut()
    End Sub

    Private Sub ToolStripMenuItemCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCopy.Click
        rtxBody.Copy()
    End Sub

    Private Sub ToolStripMenuItemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPaste.Click
        rtxBody.Paste()
    End Sub

    Private Sub ToolStripMenuItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDelete.Click
        rtxBody.SelectedText = ""
    End Sub

    ''' <summary>
    ''' The context menu items reuse the toolbar handlers so both paths behave the same.
    ''' </summary>
    Private Sub ToolStripMenuItemBold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBold.Click
        tsBtnBold_Click(Me, New EventArgs)
    End Sub

    Private Sub ToolStripMenuItemItalics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemItalics.Click
        tsBtnItalics_Click(Me, New EventArgs)
    End Sub

    Private Sub ToolStripMenuItemUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemUndo.Click
        tsBtnUndo_Click(Me, New EventArgs)
    End Sub

    Private Sub ToolStripMenuItemRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRedo.Click
        tsBtnRedo_Click(Me, New EventArgs)
    End Sub

#End Region

#Region "Tidy Things Up"
    ''' <summary>
    ''' Releases a COM reference and sets the caller's variable to Nothing; a Nothing argument is
    ''' ignored.
    ''' </summary>
    Public Sub ReleaseCOMObject(ByRef objCOM As Object)
        If objCOM Is Nothing = False Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCOM)
            objCOM = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. Button positions are read right after InitializeComponent. Defaults are
    ''' set before the Outlook worker starts, so its completion handler sees the chosen option. Send
    ''' stays disabled as Loading... until that handler enables it.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        gIntButSendOriginalLeft = btnSend.Left
        gIntButCancelOriginalLeft = btnCancel.Left
        gBlnCancelButtonDisplayed = True
        gBlnAutoCloseOnComplete = True
        gIntAutoCompleteOption = ContactAutoCompleteOptions.SelfManagedXMLFile
        gStrXMLFileName = "recentAddressList.xml"
        Attachments.Clear()
        gIntTotalAttachmentSize = 0
        Me.BackgroundWorkerOutlook.RunWorkerAsync()
        gStrImagesFolder = AppDomain.CurrentDomain.BaseDirectory
        Me.InitializeToolbar()
        Me.btnSend.Enabled = False
        Me.btnSend.Text = "Loading..."
        Me.txtTo.Focus()
    End Sub
#End Region

End Class
