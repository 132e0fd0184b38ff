' Lets a user place database tables as list views on a scrollable canvas and join their fields by
' dragging one field onto another; each join is drawn as a line with a button at each end. Joins
' live in maJoins as CJoin objects that refer to tables by control-array index. Every change runs
' through AddJoin, RemoveJoin, ChangeJoinType or ToggleJoins, then DrawJoins repositions the
' shapes and ShowSQL refreshes the SQL box. PersistJoinString writes the joins and table layout to
' a delimited string, DePersist rebuilds them from one, and DrawJoins hands that string to
' ParentObject unless it is initialising. Callers set a connection, SQLStyle and the colours from
' LoadColours before drawing.
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmJoin
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Spacing in twips between the bottom-row controls and from the form edge, used by
    ''' frmJoin_Resize.
    ''' </summary>
    Private Const CONTROL_GAP As Integer = 50
    ''' <summary>
    ''' Owner of the form; help, error handling, status, progress, SQL translation and change
    ''' signals all go through it, and it is set to Nothing when the form closes.
    ''' </summary>
    Public ParentObject As CJoinTool
    ''' <summary>
    ''' Connection string given by Initiate and copied into every schema browser this form creates.
    ''' </summary>
    Private mstrDBConnString As String
    ''' <summary>
    ''' Optional shared ADO connection from InitiateWithIntegratedDBConnection; passed to schema
    ''' browsers as their bridged connection.
    ''' </summary>
    Private mobjIntegratedDBConnection As ADODB.Connection

    ''' <summary>
    ''' Win32 scroll-bar imports. The SCROLLINFO structure below is passed by reference, so its
    ''' field order and sizes must match the native layout.
    ''' </summary>
    Private Declare Function GetScrollInfo Lib "user32" (ByVal hwnd As IntPtr, ByVal n As Integer, ByRef lpScrollInfo As SCROLLINFO) As Integer
    Private Declare Function SetScrollInfo Lib "user32" (ByVal hwnd As Integer, ByVal n As Integer, ByRef lpcScrollInfo As SCROLLINFO, ByVal fRedraw As Integer) As Integer
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Object) As Integer


    ''' <summary>
    ''' Vertical scroll message; WindowProc redraws joins when a table's list view receives it.
    ''' </summary>
    Private Const WM_VSCROLL = 277
    Private Const SB_VERT As Short = 1
    Private Const SIF_RANGE = &H1
    Private Const SIF_PAGE = &H2
    Private Const SIF_POS = &H4
    Private Const SIF_DISABLENOSCROLL = &H8
    Private Const SIF_TRACKPOS = &H10
    ''' <summary>
    ''' Requests range, page, position and track position together; GetScrollPosition also adds
    ''' SIF_DISABLENOSCROLL.
    ''' </summary>
    Private Const SIF_ALL As Integer = (SIF_RANGE Or SIF_PAGE Or SIF_POS Or SIF_TRACKPOS)
    Private Const SB_LINEUP As Short = 0
    Private Const SB_LINEDOWN As Short = 1
    Private Const SB_PAGEUP As Short = 2
    Private Const SB_PAGEDOWN As Short = 3
    Private Const SB_THUMBPOSITION As Short = 4
    Private Const SB_THUMBTRACK As Short = 5
    Private Const SB_TOP As Short = 6
    Private Const SB_BOTTOM As Short = 7
    Private Const SB_ENDSCROLL As Short = 8
    ''' <summary>
    ''' Window handles of the list views added by AddTable, checked by WindowProc. Slot 0 is never
    ''' written: the first table makes the array (0 To 1) and stores its handle in slot 1, the
    ''' second grows it to 2 and uses slot 2, and so on.
    ''' </summary>
    Private mlgCurrListViewHWND() As Integer
    ''' <summary>
    ''' Stays equal to the array's upper bound after each table is added, so zero means no handle
    ''' has been stored yet.
    ''' </summary>
    Private mlngHookCount As Integer
    ''' <summary>
    ''' Seven 32-bit fields; cbSize must be set to Len of the structure before it is passed to
    ''' GetScrollInfo.
    ''' </summary>
    Private Structure SCROLLINFO
        Dim cbSize As Integer
        Dim fMask As Integer
        Dim nMin As Integer
        Dim nMax As Integer
        Dim nPage As Integer
        Dim nPos As Integer
        Dim nTrackPos As Integer
    End Structure
    ''' <summary>
    ''' List item where a field-link drag started; lvwTable_DragEnter accepts a link only while this
    ''' is set.
    ''' </summary>
    Private mitmDrag As ListViewItem
    ''' <summary>
    ''' Pointer position recorded in lvwTable_MouseDown after a table-move drag ends; the ByRef
    ''' picERs_DragDrop overload subtracts it from the drop point.
    ''' </summary>
    Private DragX As Integer
    Private DragY As Integer
    ''' <summary>
    ''' Control-array index of the table that mitmDrag came from; becomes the left side of the join
    ''' made on drop.
    ''' </summary>
    Private mlngDragTable As Integer

    ''' <summary>
    ''' Join at position n owns the control-array elements n of lnJoin, shpJoinLeft, shpJoinRight,
    ''' cmdJoinLeft and cmdJoinRight, so a button's index doubles as the join index in the menu
    ''' handlers.
    ''' </summary>
    Private maJoins() As CJoin
    'Number of joins in the array...counted manually as dynamic arrays cannot retrieve the upper bound if the lower bound if not set at 0
    Private mlngJoinCount As Integer
    ''' <summary>
    ''' OLE colour values indexed by join position; DrawJoins reads from it when it first sees a
    ''' pair of tables.
    ''' </summary>
    Private marrColor As Object
    ''' <summary>
    ''' Syntax object chosen by the SQLStyle setter.
    ''' </summary>
    Private moJoinSyn As _IJoinSyntax
    ''' <summary>
    ''' Style code; also passed to schema browsers as their SQLStandardID.
    ''' </summary>
    Private mlngSQLStyle As Integer

    ''' <summary>
    ''' Set by the right-click handlers on join buttons just before the join menu opens; the join
    ''' menu handlers read the index.
    ''' </summary>
    Private mcmdCurrJoinButton As Button
    Private mcmdCurrJoinButtonIndex As Integer
    ''' <summary>
    ''' Set by a right-click on a table just before the table menu opens; read by the Bring To Front
    ''' and Delete Table handlers.
    ''' </summary>
    Private mlvwCurrTable As ListView
    Private mlvwCurrTableIndex As Integer
    ''' <summary>
    ''' Passed unchanged to each schema browser.
    ''' </summary>
    Public ProblematicDriver As Integer
    'Real time table resizing
    Private mlstCurrStretchTable As ListView
    ''' <summary>
    ''' True while the left button is held after pressing inside a table's bottom stretch band.
    ''' </summary>
    Private mblnStretching As Boolean
    ''' <summary>
    ''' True while the pointer hovers in that band, shown by the SizeNS cursor.
    ''' </summary>
    Private mblnReadyToStretch As Boolean
    'Form closure
    Private mblnFormClosed As Boolean

    ''' <summary>
    ''' Adds bit &amp;H80 to the extended window style that the base form would create.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or &H80
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Set True in frmJoin_FormClosed and False in frmJoin_Load, so an owner holding a reference
    ''' can tell the window has gone.
    ''' </summary>
    Public Property IsClosed() As Boolean
        Get
            IsClosed = mblnFormClosed
        End Get
        Set(ByVal Value As Boolean)
            mblnFormClosed = Value
        End Set
    End Property

    ''' <summary>
    ''' Applies the checkbox state to every loaded list view, template index 0 included, and
    ''' AddTable copies the same state into each new table.
    ''' </summary>
    Private Sub chkShowGridlines_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles chkShowGridlines.CheckStateChanged
        Dim i As Integer
        For Each o As ListView In lvwTable
            i = lvwTable.GetIndex(o)
            lvwTable(i).GridLines = (chkShowGridlines.CheckState = System.Windows.Forms.CheckState.Checked)
        Next o
    End Sub

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdHelp.Click
        OpenHelp()
    End Sub

    ''' <summary>
    ''' F1 opens help. Any error is offered to the parent's handler, and Retry runs the failing
    ''' statement again through Resume; with no parent the error is dropped.
    ''' </summary>
    Private Sub frmJoin_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        On Error GoTo EventExceptionHandler
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            OpenHelp()
        End If
        Exit Sub

EventExceptionHandler:
        If Not (ParentObject Is Nothing) Then
            If Not (ParentObject.ParentForm Is Nothing) Then
                If ParentObject.ParentForm.EvdaviaErrorHandler(Err.Number, "GALVALIO", Err.Description, "", "", False) = MsgBoxResult.Retry Then
                    Resume
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assumes ParentObject and its ParentForm are set; reached only while the form is open.
    ''' </summary>
    Private Sub OpenHelp()
        ParentObject.ParentForm.OpenHelpTopic("Joining Tables.htm")
    End Sub

    ''' <summary>
    ''' Also reached after Apply, which has already called SignalApply(False); this then calls
    ''' SignalApply(True) and unhooks. Clearing ParentObject makes later handlers that check it skip
    ''' their parent calls.
    ''' </summary>
    Private Sub frmJoin_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        mblnFormClosed = True
        If Not (ParentObject Is Nothing) Then
            'The form should be cancelled
            ParentObject.SignalApply(True)
            ParentObject.UnHook()
            ParentObject = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps a style code to one of four syntax classes, with several codes sharing a class. A code
    ''' outside 0 to 8 raises an error after mlngSQLStyle has already been set to it, and moJoinSyn
    ''' keeps its previous object.
    ''' </summary>
    Public Property SQLStyle() As Integer
        Get
            SQLStyle = mlngSQLStyle
        End Get
        Set(ByVal Value As Integer)
            mlngSQLStyle = Value
            Select Case mlngSQLStyle
                Case 0
                    '"Native Access 2000"
                    moJoinSyn = New CJoinStyle1
                Case 1
                    '"SQL 92"
                    moJoinSyn = New CJoinStyle2
                Case 2
                    '"Oracle 8"
                    moJoinSyn = New CJoinStyle1
                Case 3
                    '"Sybase SQL Anywhere"
                    moJoinSyn = New CJoinStyle1
                Case 4
                    '"Teradata SQL"
                    moJoinSyn = New CJoinStyle3
                Case 5
                    '"Sybase Adaptive Server Anywhere"
                    moJoinSyn = New CJoinStyle2
                Case 6
                    '"IBM DB2"
                    moJoinSyn = New CJoinStyle2
                Case 7
                    '"MicroSoft SQL Server 2000"
                    moJoinSyn = New CJoinStyle2
                Case 8
                    moJoinSyn = New CJoinStyleEscape
                Case Else
                    Err.Raise(vbObjectError, "", "Unsupported SQL Style requested.")
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Resizes before filling the text so the holder frame gives up or takes back the space of the
    ''' SQL box. ShowSQL only writes text while the box is checked.
    ''' </summary>
    Private Sub chkShowSQL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles chkShowSQL.CheckStateChanged
        txtSQL.Visible = (chkShowSQL.CheckState = System.Windows.Forms.CheckState.Checked)
        frmJoin_Resize(Me, New System.EventArgs())
        ShowSQL()
    End Sub

    ''' <summary>
    ''' Lists tables and views through a schema browser, lets the user pick several, then adds each
    ''' one. Progress runs from LBound to count plus one: for three picks at 0 to 2 the maximum is
    ''' 4, and the bar reaches 1, 2 and 3 after each add before -1 clears it.
    ''' </summary>
    Public Sub cmdAddTable_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdAddTable.Click

        Dim varTables As Object
        Dim i As Integer

        On Error GoTo EventExceptionHandler

        status("Retrieving Table List")

        Dim oTables As CXLentSchema = GetShemaBrowser()
        status("User Selection")
        varTables = modPLGUI.UserSelectMultiple(oTables, False, modPLGUI.enumSelectMode.eSelectMultipleExtra, GRES.GetValue("FORM_HEADER_TEXT_FRMPICKER", "Choose Tables"), New Object() {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_TYPE"}, Nothing, Me, 0, "", New Object() {6000, 5000, 2000, 1200, 1200, 1200}, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

        If IsArray(varTables) Then
            Progress(LBound(varTables), (UBound(varTables) - LBound(varTables)) + 2, (LBound(varTables)), "")
            For i = LBound(varTables) To UBound(varTables)
                status("Adding Table " & varTables(i))
                AddTable(varTables(i))
                Progress(i + 1, (UBound(varTables) - LBound(varTables)) + 2, (LBound(varTables)), "")
            Next i
            Progress(-1, -1, -1, "")
        End If

        status()
        Exit Sub

' Err is copied first because status and Progress run before the parent's handler and could reset
' it.
EventExceptionHandler:
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        status()
        Progress(-1, -1, -1, "")

        If Not (ParentObject Is Nothing) Then
            If ParentObject.ParentForm.EvdaviaErrorHandler(lngErrNum, "GALVALIO", strErrDesc, "", "", False) = MsgBoxResult.Retry Then
                Resume
            End If
        End If
    End Sub

    ''' <summary>
    ''' Warns about tables that take part in no join and then signals apply. A comma in the list
    ''' picks the plural wording, so a single table whose name contains a comma also gets the plural
    ''' message.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdApply.Click
        Dim strTableList As String

        strTableList = GetOrphanedTableList()

        ' A string compares greater than vbNullString whenever it is non-empty.
        If strTableList > vbNullString Then
            Dim strMsg As String

            If InStr(strTableList, ",") > 0 Then
                strMsg = "The tables (" & strTableList & ") are not partiicipating in any joins. These tables will be discarded from the join."
            Else
                strMsg = "The table " & strTableList & " is not partiicipating in any joins. It will be discarded from the join."
            End If
            MsgBox(strMsg, MsgBoxStyle.Information, "Unused Joins")
        End If

        ParentObject.SignalApply(False)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Right-click only. The button's index is the join index, so the menu is checked for that
    ''' join's type and titled "left field JOIN right field" before it opens.
    ''' </summary>
    Private Sub cmdJoinLeft_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdJoinLeft.MouseUp
        Dim Index As Short = cmdJoinLeft.GetIndex(CType(eventSender, Button))

        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            mcmdCurrJoinButton = cmdJoinLeft.Item(Index)
            mcmdCurrJoinButtonIndex = Index
            SetJoin(maJoins(Index).JoinType, maJoins(Index).LeftField & " JOIN " & maJoins(Index).RightField)
            PopupMenu(mnuJoin)
        End If
    End Sub

    ''' <summary>
    ''' Same as the left button, except the title puts the right field first.
    ''' </summary>
    Private Sub cmdJoinRight_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdJoinRight.MouseUp
        Dim Index As Short = cmdJoinRight.GetIndex(CType(eventSender, Button))

        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            mcmdCurrJoinButton = cmdJoinRight.Item(Index)
            mcmdCurrJoinButtonIndex = Index
            SetJoin(maJoins(Index).JoinType, maJoins(Index).RightField & " JOIN " & maJoins(Index).LeftField)
            PopupMenu(mnuJoin)
        End If
    End Sub

    ''' <summary>
    ''' Moves the dropdown's items into a temporary ContextMenuStrip, because a ToolStripItem can
    ''' belong to only one owner. Each Add takes an item out of the dropdown, so the loop ends when
    ''' the dropdown is empty. Tag keeps the source menu so popupMenu_Closed can move the items
    ''' back.
    ''' </summary>
    Private Sub PopupMenu(ByVal menu As ToolStripMenuItem)
        Dim cms As New ContextMenuStrip

        While menu.DropDownItems.Count > 0
            cms.Items.Add(menu.DropDownItems(0))
        End While
        cms.Show(Control.MousePosition.X, Control.MousePosition.Y)
        cms.Tag = menu

        AddHandler cms.Closed, AddressOf popupMenu_Closed
    End Sub

    ''' <summary>
    ''' Returns every item to the original menu so the next popup finds it full again. Disposal is
    ''' posted with BeginInvoke so the strip is not disposed while it is still raising Closed.
    ''' </summary>
    Private Sub popupMenu_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        While eventSender.Items.Count > 0
            eventSender.Tag.DropDownItems.Add(eventSender.Items(0))
        End While
        Dim cms As ContextMenuStrip = DirectCast(eventSender, ContextMenuStrip)
        Me.BeginInvoke(New MethodInvoker(AddressOf cms.Dispose))
    End Sub

    ''' <summary>
    ''' Recursively copies the available menu items and separators into another collection. Copies
    ''' keep Text, Tag and Checked only, so they carry no click handlers, and items of any other
    ''' type are left out.
    ''' </summary>
    Private Sub BuildContextMenu(ByRef itemCollection As ToolStripItemCollection, ByRef menuItems As ToolStripItemCollection)
        For Each tsi As ToolStripItem In menuItems
            If tsi.Available Then
                If TypeOf tsi Is ToolStripDropDownItem And TypeOf tsi Is ToolStripMenuItem Then
                    Dim tsmiCopy As New ToolStripMenuItem(tsi.Text)
                    tsmiCopy.Tag = tsi.Tag
                    tsmiCopy.Checked = DirectCast(tsi, ToolStripMenuItem).Checked
                    If DirectCast(tsi, ToolStripDropDownItem).DropDownItems.Count > 0 Then
                        Me.BuildContextMenu(tsmiCopy.DropDownItems, DirectCast(tsi, ToolStripDropDownItem).DropDownItems)
                    End If
                    itemCollection.Add(tsmiCopy)
                Else
                    If TypeOf tsi Is ToolStripSeparator Then
                        itemCollection.Add(New System.Windows.Forms.ToolStripSeparator)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lays out the form from the current client size, working in twips and converting back to
    ''' pixels. With On Error Resume Next, any step that fails is skipped and the rest still run.
    ''' </summary>
    Private Sub frmJoin_Resize(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Me.Resize
        Dim lvw As ListView
        Dim fra As Panel

        On Error Resume Next

        fra = fraERsHolder
        fra.Top = 0
        fra.Width = Me.ClientRectangle.Width
        ' The holder frame fills the height above the button row less 100 twips, then loses the
        ' SQL box height when it is shown and the horizontal scroll bar height.
        fra.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(cmdAddTable.Height) - 100)

        If chkShowSQL.CheckState = System.Windows.Forms.CheckState.Checked Then
            fra.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fra.Height) - VB6.PixelsToTwipsY(txtSQL.Height))
        End If

        fra.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fra.Height) - VB6.PixelsToTwipsY(hsbERs.Height))
        hsbERs.Width = Me.ClientRectangle.Width
        hsbERs.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fra.Top) + VB6.PixelsToTwipsY(fra.Height))
        ' The vertical scroll bar takes its width from the frame's right side and runs down to the
        ' horizontal bar.
        fra.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fra.Width) - VB6.PixelsToTwipsX(vsbERs.Width))
        vsbERs.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fra.Left) + VB6.PixelsToTwipsX(fra.Width))
        vsbERs.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(hsbERs.Top) - VB6.PixelsToTwipsY(vsbERs.Top))
        txtSQL.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fra.Top) + VB6.PixelsToTwipsY(fra.Height) + VB6.PixelsToTwipsY(hsbERs.Height))
        txtSQL.Width = Me.ClientRectangle.Width

        ' With at most the template table loaded, the canvas is stretched to the frame height.
        If lvwTable.Count() <= 1 And VB6.PixelsToTwipsY(picERs.Height) < VB6.PixelsToTwipsY(fra.Height) Then
            picERs.Height = fra.Height
        End If

        ' The enumerator yields tables in turn, so this ends on the last one enumerated; the next
        ' loop covers every table anyway.
        Dim lvwNewMaxPointBelow As ListView
        For Each o As ListView In lvwTable 'lvwTable is a ListView ControlArrayEnumerator
            lvwNewMaxPointBelow = o
        Next o
        If (VB6.PixelsToTwipsY(lvwNewMaxPointBelow.Top) + VB6.PixelsToTwipsY(lvwNewMaxPointBelow.Height)) > VB6.PixelsToTwipsY(picERs.Height) Then
            picERs.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lvwNewMaxPointBelow.Top) + VB6.PixelsToTwipsY(lvwNewMaxPointBelow.Height))
        End If

        ' The canvas grows so the bottom of every table lies inside it; the next loop does the
        ' same for the right edge.
        For Each lvw In lvwTable
            If (VB6.PixelsToTwipsY(lvw.Top) + VB6.PixelsToTwipsY(lvw.Height)) > VB6.PixelsToTwipsY(picERs.Height) Then
                picERs.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lvw.Top) + VB6.PixelsToTwipsY(lvw.Height))
            End If
        Next lvw

        For Each lvw In lvwTable
            If (VB6.PixelsToTwipsX(lvw.Left) + VB6.PixelsToTwipsX(lvw.Width)) > VB6.PixelsToTwipsX(picERs.Width) Then
                picERs.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lvw.Left) + VB6.PixelsToTwipsX(lvw.Width))
            End If
        Next lvw


        ' The canvas is never smaller than the frame, so it always fills the visible area.
        If VB6.PixelsToTwipsX(picERs.Width) < VB6.PixelsToTwipsX(fra.Width) Then
            picERs.Width = fra.Width
        End If

        If VB6.PixelsToTwipsY(picERs.Height) < VB6.PixelsToTwipsY(fra.Height) Then
            picERs.Height = fra.Height
        End If

        ' Called directly so the scroll bars are recomputed even when the canvas size did not
        ' change and its Resize event did not fire.
        picERs_Resize(picERs, New System.EventArgs())

        fra = Nothing

        ' Bottom-right buttons are placed right to left: Exit at the corner, then Apply, Add Table
        ' and Help, each CONTROL_GAP apart. The two checkboxes are placed from the left edge.
        With cmdExit
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - CONTROL_GAP)
            .Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - VB6.PixelsToTwipsX(.Width) - CONTROL_GAP)
        End With
        With cmdApply
            .Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdExit.Left) - VB6.PixelsToTwipsX(cmdApply.Width) - CONTROL_GAP)
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - CONTROL_GAP)
        End With
        With cmdAddTable
            .Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdApply.Left) - VB6.PixelsToTwipsX(cmdAddTable.Width) - CONTROL_GAP)
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - CONTROL_GAP)
        End With
        With chkShowSQL
            .Left = 0
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - CONTROL_GAP)
        End With
        With chkShowGridlines
            .Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(chkShowSQL.Left) + VB6.PixelsToTwipsX(chkShowSQL.Width) + CONTROL_GAP)
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - CONTROL_GAP)
        End With
        With cmdHelp
            .Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdAddTable.Left) - VB6.PixelsToTwipsX(cmdHelp.Width) - CONTROL_GAP)
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - CONTROL_GAP)
        End With
    End Sub

    Private Sub lvwTable_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvwTable.ColumnClick
        Dim Index As Short = lvwTable.GetIndex(CType(eventSender, ListView))

        Dim x As ColumnHeader
        x = lvwTable(Index).Columns(eventArgs.Column)

    End Sub

    ''' <summary>
    ''' Entering a table clears the selection on its focused item, so no field stays highlighted.
    ''' </summary>
    Private Sub lvwTable_Enter(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles lvwTable.Enter
        Dim Index As Short = lvwTable.GetIndex(CType(eventSender, ListView))

        If Not lvwTable.Item(Index).FocusedItem Is Nothing Then
            lvwTable.Item(Index).FocusedItem.Selected = False
        End If
    End Sub

    ''' <summary>
    ''' A left press has three outcomes. If the pointer is in a stretch band, stretching starts. On
    ''' empty table space the table itself is dragged to a new place. On a field a link drag starts
    ''' carrying that item. Any stretch in progress is ended first.
    ''' </summary>
    Private Sub lvwTable_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvwTable.MouseDown
        Dim X As Integer = eventArgs.X
        Dim Y As Integer = eventArgs.Y
        Dim Index As Short = lvwTable.GetIndex(CType(eventSender, ListView))
        'We are stretching the table so end any resizing operation...
        If mblnStretching Then
            EndResize()
        End If
        'reset table stretch flag to ensure all tables are actually sized correctly
        mblnStretching = False

        If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
            If mblnReadyToStretch Then
                'The below flag is used to check that we are allowed to stretch the table as its scroll bar is clicked
                mblnStretching = True
            Else
                ' Table move: the grab offset inside the table is kept so DragOver and DragDrop
                ' can position the table relative to the pointer. DoDragDrop blocks until the drop
                ' or cancel.
                If lvwTable.Item(Index).GetItemAt(X, Y) Is Nothing Then
                    mlvwTableDragItem = lvwTable.Item(Index)
                    mlvwTableDragItemOffset = New Point(eventArgs.X, eventArgs.Y)
                    ' Join lines are hidden while a table moves. picERs_DragDrop redraws them and
                    ' shows them again, or the lines after DoDragDrop do when it was not dropped.
                    ToggleJoinVisibility(False)
                    ' The source refuses drops on itself; lvwTable_QueryContinueDrag turns
                    ' AllowDrop back on when the drag ends.
                    lvwTable.Item(Index).AllowDrop = False
                    'DO the drag thing!!
                    lvwTable.Item(Index).DoDragDrop(lvwTable.Item(Index), System.Windows.Forms.DragDropEffects.Move)
                    ' A drag item still set here means picERs_DragDrop did not handle the drop, so
                    ' the joins are redrawn and shown again.
                    If Not mlvwTableDragItem Is Nothing Then
                        mlvwTableDragItem = Nothing
                        DrawJoins()
                        ToggleJoinVisibility(True)
                    End If
                    DragX = X
                    DragY = Y
                Else
                    ' Field link: the item and its table index are kept for lvwTable_DragDrop,
                    ' which makes the join when the item is dropped on a field of a table.
                    mitmDrag = lvwTable.Item(Index).GetItemAt(X, Y)
                    'DO the drag thing!!
                    mlngDragTable = Index
                    lvwTable.Item(Index).AllowDrop = False
                    lvwTable.Item(Index).DoDragDrop(lvwTable.Item(Index).GetItemAt(X, Y), System.Windows.Forms.DragDropEffects.Link)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides every join line and button, but not the rectangle shapes, which DrawJoins
    ''' keeps hidden. Does nothing when there are no joins.
    ''' </summary>
    Private Sub ToggleJoinVisibility(ByVal visible As Boolean)
        Dim i As Integer

        If maJoins Is Nothing OrElse maJoins.Length = 0 Then
            Exit Sub
        End If
        For i = 0 To lnJoin.UBound
            lnJoin.Item(i).Visible = visible
        Next i
        For i = 0 To cmdJoinLeft.UBound
            cmdJoinLeft.Item(i).Visible = visible
        Next i
        For i = 0 To cmdJoinRight.UBound
            cmdJoinRight.Item(i).Visible = visible
        Next i
    End Sub

    ''' <summary>
    ''' l is the pointer's distance above the table's bottom edge in pixels. A distance of 3 to 7
    ''' arms stretching: for a height of 200, Y 195 gives 5 and arms it, while Y 190 gives 10 and
    ''' does not.
    ''' </summary>
    Private Sub lvwTable_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvwTable.MouseMove
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim Index As Short = lvwTable.GetIndex(CType(eventSender, ListView))
        Dim l As Integer
        l = lvwTable(Index).Height - Y
        ' Joins are redrawn on every move while stretching, so they follow the changing table.
        If mblnStretching And eventArgs.Button <> 0 Then
            EndResize()
        End If
        'We are stretching the table so stretch it after each message
        If mblnStretching And eventArgs.Button <> 0 Then
            'Need to keep track of which table the above is called for
            If Not mlstCurrStretchTable Is Nothing Then
                ' Y is relative to the list view, so it becomes the new height directly; heights
                ' of 20 pixels or less are ignored.
                If Y > 20 Then
                    mlstCurrStretchTable.Height = CInt(Y)
                End If
            End If
        Else                                 'Now try to see if we are in a the correct mode to start
            'resizing/stretching the table
            mblnStretching = False
            mblnReadyToStretch = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
            ' Outside the band the stretch state is cleared and the table under the pointer takes
            ' focus, so its scroll wheel and keys act on it.
            If l > 2 And l < 8 Then
                'and prepare to start stretching the table
                mblnReadyToStretch = True
                Me.Cursor = System.Windows.Forms.Cursors.SizeNS
                mlstCurrStretchTable = lvwTable.Item(Index)
            Else
                If Not mblnStretching Then
                    mlstCurrStretchTable = Nothing
                    mblnStretching = False
                    If Not Me.ActiveControl Is lvwTable.Item(Index) Then
                        lvwTable.Item(Index).Focus()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Integer division by &amp;H100000 turns MouseButtons into 1 for Left and 2 for Right, so only
    ''' a right release opens the table menu, after the table and its index are recorded for the
    ''' menu handlers.
    ''' </summary>
    Private Sub lvwTable_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvwTable.MouseUp
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = lvwTable.GetIndex(CType(eventSender, ListView))

        If Button = 2 Then
            mlvwCurrTable = lvwTable(Index)
            mlvwCurrTableIndex = Index
            PopupMenu(mnuTable)
        End If
    End Sub

    ''' <summary>
    ''' A table accepts a drop only while a field-link drag is in progress.
    ''' </summary>
    Private Sub lvwTable_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwTable.DragEnter
        If mitmDrag Is Nothing Then
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Link
        End If
    End Sub

    ''' <summary>
    ''' The drop point comes in screen coordinates and is converted to the target table's client
    ''' space. A join is made only when the point lands on a field; dropping on empty table space
    ''' does nothing.
    ''' </summary>
    Private Sub lvwTable_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwTable.DragDrop
        Dim Index As Short = lvwTable.GetIndex(CType(sender, ListView))
        Dim pt As Point
        pt = Me.lvwTable(Index).PointToClient(New Point(e.X, e.Y))
        If Not (mitmDrag Is Nothing) Then
            If Not (Me.lvwTable(Index).GetItemAt(pt.X, pt.Y) Is Nothing) Then
                'ADD THE JOIN HERE
                AddJoin(mlngDragTable, mitmDrag, Index, Me.lvwTable(Index).GetItemAt(pt.X, pt.Y), CJoin.eJoinType.eInner)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores AllowDrop on the source table once the drag is dropped or cancelled, so it can
    ''' receive links again.
    ''' </summary>
    Private Sub lvwTable_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles lvwTable.QueryContinueDrag
        Dim Index As Short = lvwTable.GetIndex(CType(sender, ListView))
        If e.Action = DragAction.Drop Or e.Action = DragAction.Cancel Then
            Me.lvwTable(Index).AllowDrop = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the table recorded by the last right-click.
    ''' </summary>
    Public Sub mnuBringToFront_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles mnuBringToFront.Click
        BringTableToFront(mlvwCurrTableIndex)
    End Sub

    ''' <summary>
    ''' Uses the join index recorded by the last right-click on a join button. RemoveJoin unloads
    ''' the join controls, so they must be redrawn.
    ''' </summary>
    Public Sub mnuDeleteJoin_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles mnuDeleteJoin.Click
        'OK, Get index of table in the array of joins !!!!
        RemoveJoin(mcmdCurrJoinButtonIndex)
        DrawJoins()
        ShowSQL()
    End Sub

    ''' <summary>
    ''' Joins are removed by table name first, while the table still exists, and then its
    ''' control-array element is unloaded. AddTable puts the table name in both Tag and the column
    ''' header, which FindTableID reads.
    ''' </summary>
    Public Sub mnuDeleteTable_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles mnuDeleteTable.Click
        RemoveTablesJoins(CStr(mlvwCurrTable.Tag))
        'Find index of the table in the lvwTable array and then call the ubnload method
        Dim IsInArray As Object

        IsInArray = FindTableID(CStr(mlvwCurrTable.Tag))
        lvwTable.Unload(CShort(IsInArray))
        DrawJoins()
        ShowSQL()
    End Sub

    ''' <summary>
    ''' Adds a table named TableName unless one with that Tag already exists. Its field names come
    ''' from a schema browser in field mode, and it is loaded as a new control-array element one
    ''' above the highest index in use.
    ''' </summary>
    Public Sub AddTable(ByVal TableName As String)

        ' Handles:
        ' 1. Restoring a joined table from the database
        ' 2. Adding tables selected in the lookup window

        On Error GoTo EventExceptionHandler
        If FindTable(TableName) Is Nothing Then
            Dim objCRS As CXLentSchema = New CXLentSchema()
            Dim objIBrowsable As PLLIB.IBrowsable
            Dim moRS As Object

            objIBrowsable = objCRS
            ' Initialise the data accessor with appropriate values.
            With objCRS
                .SQLStandardID = mlngSQLStyle
                .SchemaType = CXLentSchema.eSchemaType.eField
                .Source = TableName
                .ConnectionString = mstrDBConnString
                .ProblematicDriver = ProblematicDriver
                If Not mobjIntegratedDBConnection Is Nothing Then .BridgedConnection = mobjIntegratedDBConnection
            End With
            ' Fetch the data.
            With objIBrowsable
                .Refresh()
                .MoveFirst()
                ' GetRows with -1 reads every remaining row, from the current one, of the
                ' COLUMN_NAME field only.
                moRS = CType(.RawData, ADOR._Recordset).GetRows(-1, System.Reflection.Missing.Value, "COLUMN_NAME")
            End With
            ' GetRows returns a fields-by-rows array; the loop below reads the result with one
            ' subscript.
            moRS = Array2DTo1D(moRS, -1)

            objIBrowsable = Nothing
            objCRS = Nothing
            Dim o As ListView
            Dim itm As ListViewItem
            Dim lngIndex As Object
            Dim lngFreeIndex As Object
            lngFreeIndex = -1

            ' The new index is one above the highest loaded index, so indexes freed by deleted
            ' tables are not reused.
            For Each o In lvwTable
                lngIndex = lvwTable.GetIndex(o)
                lngFreeIndex = System.Math.Max(lngIndex, lngFreeIndex)
            Next o
            Dim NewIndex As Integer
            NewIndex = CInt(lngFreeIndex + 1)

            Dim lngCurrTableIndex As Integer
            Dim lngActualTop As Integer
            Dim lngActualLeft As Integer

            lvwTable.Load(CShort(NewIndex))
            With lvwTable.Item(CShort(NewIndex))
                .Tag = TableName
                .Visible = True
                .GridLines = (chkShowGridlines.CheckState = System.Windows.Forms.CheckState.Checked)
                ' Placement in twips uses the template's size. Left starts at (width + 500) × (n −
                ' 1) and wraps by the form width, with each wrap adding one template height to
                ' Top; then 250 × (n − 1) is added. With width 2000, form 9000 and n = 5: left
                ' 10000 wraps to 1000, and Top becomes one height plus 1000.
                lngActualLeft = CInt((VB6.PixelsToTwipsX(lvwTable.Item(0).Width) + 500) * (NewIndex - 1))
                Do While lngActualLeft > VB6.PixelsToTwipsX(Me.Width)
                    lngActualTop = CInt(lngActualTop + VB6.PixelsToTwipsY(lvwTable.Item(0).Height))
                    lngActualLeft = CInt(lngActualLeft - VB6.PixelsToTwipsX(Me.Width))
                Loop
                lngActualTop = lngActualTop + (250 * (NewIndex - 1))
                .Left = VB6.TwipsToPixelsX((lngActualLeft))
                .Top = VB6.TwipsToPixelsY((lngActualTop))
                With .Columns.Add(TableName)
                    ' The single column takes the template width less 380 twips.
                    .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lvwTable(0).Width) - 380)
                End With
                For lngCurrTableIndex = 0 To UBound(moRS)
                    itm = CType(.Items.Add(moRS(lngCurrTableIndex)), ListViewItem)
                    With itm
                        .ToolTipText = CStr(moRS(lngCurrTableIndex))
                        .Selected = False
                    End With
                Next lngCurrTableIndex
            End With

            ' Grows the canvas to cover the new table, sized by the template's width and height.
            If VB6.PixelsToTwipsX(lvwTable(NewIndex).Left) + VB6.PixelsToTwipsX(lvwTable(0).Width) > VB6.PixelsToTwipsX(picERs.Width) Then
                picERs.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lvwTable(NewIndex).Left) + VB6.PixelsToTwipsX(lvwTable(0).Width))
            End If
            If VB6.PixelsToTwipsY(lvwTable(NewIndex).Top) + VB6.PixelsToTwipsY(lvwTable(0).Height) > VB6.PixelsToTwipsY(picERs.Height) Then
                picERs.Height = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(lvwTable(NewIndex).Top) + VB6.PixelsToTwipsY(lvwTable(0).Height)))
            End If
            '****This is for hooking so as to stop tables and the moveGridlines from flickering****
            If mlngHookCount = 0 Then
                ReDim mlgCurrListViewHWND(1)
            Else
                ReDim Preserve mlgCurrListViewHWND(UBound(mlgCurrListViewHWND) + 1)
            End If
            mlngHookCount = (UBound(mlgCurrListViewHWND) - 1) + 1
            mlgCurrListViewHWND(UBound(mlgCurrListViewHWND)) = lvwTable(NewIndex).Handle.ToInt32()

            lvwTable.Item(NewIndex).BringToFront()
            ' A scroll inside the list view moves its field rows, so the listener redraws the
            ' joins that point at them.
            Dim csl As ControlScrollListener = New ControlScrollListener(lvwTable(NewIndex))
            AddHandler csl.ControlScrolled, AddressOf lvwTable_ControlScrolled
        Else
            MsgBox("There is already a table [" & TableName & "] in the join.", MsgBoxStyle.Exclamation, "Duplicate table specified")
        End If

        Exit Sub

' The error is saved, the cursor is reset, and the error is raised again to the caller, whose own
' handler reports it.
EventExceptionHandler:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        status()
        PopError(CError.RaiseActions.eRaiseAndClear)
    End Sub

    ''' <summary>
    ''' Redraws all joins whenever a table's list view scrolls.
    ''' </summary>
    Private Sub lvwTable_ControlScrolled(ByVal sender As Object, ByVal e As System.EventArgs)
        DrawJoins()
    End Sub

    ''' <summary>
    ''' Returns the vertical scroll position of the control, or 0 when GetScrollInfo fails.
    ''' </summary>
    Private Function GetScrollPosition(ByRef control As Control) As Object
        Dim slong As Integer
        Dim SI As SCROLLINFO
        SI.cbSize = Len(SI)
        SI.fMask = SIF_ALL Or SIF_DISABLENOSCROLL
        slong = GetScrollInfo(control.Handle, SB_VERT, SI)
        If slong <> 0 Then
            GetScrollPosition = SI.nPos
        Else
            GetScrollPosition = 0
        End If
    End Function

    ''' <summary>
    ''' The canvas starts at the holder's origin; the scroll handlers move it to negative offsets
    ''' later.
    ''' </summary>
    Private Sub frmJoin_Load(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        mblnFormClosed = False
        With picERs
            .Top = 0
            .Left = 0
        End With
    End Sub

    ''' <summary>
    ''' Eight colours in a repeating cycle, converted to OLE values; DrawJoins picks an entry by
    ''' join position, so position 8 gets the same colour as position 0.
    ''' </summary>
    Public Sub LoadColours()
        marrColor = New Object() {System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Cyan), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Cyan), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Cyan), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Cyan), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Cyan), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Cyan), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Cyan), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Cyan), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Cyan), System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White)}
    End Sub

    ''' <summary>
    ''' Captions come from the resource store, with English defaults when a key is absent.
    ''' </summary>
    Public Sub LoadResources()
        Me.Text = GRES.GetValue("FORM_HEADER_TEXT_FRMJOIN", "Graphical Join Tool")
        chkShowSQL.Text = GRES.GetValue("CHKSHOWSQL", "Show SQL")
        chkShowGridlines.Text = GRES.GetValue("CHKSHOWGRIDLINES", "Show Gridlines")
        cmdAddTable.Text = GRES.GetValue("CMD_ADDTABLE", "Add Table")
        cmdApply.Text = GRES.GetValue("CMD_APPLY", "Apply")
        cmdExit.Text = GRES.GetValue("CMD_EXIT", "Exit")
    End Sub

    ''' <summary>
    ''' Appends a join between two field items. If the pair of tables already has joins whose
    ''' orientation differs from the new one, those earlier joins are flipped to match. Example:
    ''' join 0 is A to B and the new join 1 is B to A; related is {0, 1}, join 0's left is A, not B,
    ''' so 1 is dropped from the list and join 0 becomes B to A.
    ''' </summary>
    Public Sub AddJoin(ByVal lngTableSource As Integer, ByVal itmSource As ListViewItem, ByVal lngTableTarget As Integer, ByVal itmTarget As ListViewItem, ByVal eJT As CJoin.eJoinType)

        Dim lngJoinIndex As Integer
        Dim relatedJoins As Object 'array of joins between the same tables

        ' mlngJoinCount separates the first join, which needs a fresh ReDim, from later ones that
        ' grow the array.
        If mlngJoinCount <> 0 Then
            ReDim Preserve maJoins(UBound(maJoins) + 1)
            mlngJoinCount = mlngJoinCount + 1
        Else
            ReDim maJoins(0)
            mlngJoinCount = mlngJoinCount + 1
        End If

        lngJoinIndex = UBound(maJoins)

        maJoins(lngJoinIndex) = New CJoin
        With maJoins(lngJoinIndex)
            .JoinType = eJT
            .LeftTableID = lngTableSource
            .LeftFieldID = itmSource.Index
            .RightTableId = lngTableTarget
            .RightFieldID = itmTarget.Index
            ' Table names come from each list view's column header, which AddTable sets to the
            ' table name.
            .LeftTable = lvwTable(CShort(lngTableSource)).Columns(0).Text
            .LeftField = itmSource.Text
            .RightTable = lvwTable(CShort(lngTableTarget)).Columns(0).Text
            .RightField = itmTarget.Text
        End With
        If GetRelatedJoinCount(lngJoinIndex) > 1 Then
            relatedJoins = GetRelatedJoins(lngJoinIndex)
            'order of tables in joined needs to be switched(first is src, second is target)
            If maJoins(CInt(relatedJoins(LBound(relatedJoins)))).LeftTableID <> maJoins(lngJoinIndex).LeftTableID Then
                ' GetRelatedJoins lists indexes in ascending order, so the new join is the last
                ' entry and is removed from the list before the flip.
                Remove1DArrayRow(relatedJoins, UBound(relatedJoins))
                ToggleJoins(relatedJoins, maJoins(lngJoinIndex).RightTableId, maJoins(lngJoinIndex).LeftTableID)
            End If
        End If
        DrawJoins()
        ShowSQL()
    End Sub

    ''' <summary>
    ''' Positions a line, two hidden rectangles and two buttons for every join, growing the control
    ''' arrays on demand. Repainting is locked during the moves. Afterwards the parent gets the
    ''' persisted string unless it is initialising, so ParentObject must still be set.
    ''' </summary>
    Public Sub DrawJoins()
        ' Static, so colours stay with a pair of table IDs across calls; a pair's first join fixes
        ' its colour under both key forms.
        Static moColourHashTable As Collection
        Dim Entry As Integer
        Dim lngLeftJoin As Integer
        Dim lngRightJoin As Integer
        Dim lngLeftTableTopPos As Integer
        Dim lngRightTableTopPos As Integer
        Dim lnJoinItem As Microsoft.VisualBasic.PowerPacks.LineShape
        Dim shpRight As Microsoft.VisualBasic.PowerPacks.RectangleShape
        Dim shpLeft As Microsoft.VisualBasic.PowerPacks.RectangleShape
        Dim cmdLeft As Button
        Dim cmdRight As Button
        Dim lngFlipFlop As Integer
        Dim strLeft As String
        Dim strRight As String
        Dim lngColour As Integer
        Dim Join As CJoin.eJoinType
        Dim strJoinKey As String
        Dim strJoinKey2 As String

        LockWindow(picERs.Handle.ToInt32)

        If moColourHashTable Is Nothing Then
            moColourHashTable = New Collection
        End If
        If IsArray(maJoins) Then
            For Entry = 0 To UBound(maJoins)
                strLeft = "L" & maJoins(Entry).LeftTableID & "_R" & maJoins(Entry).RightTableId
                strRight = "R" & maJoins(Entry).RightTableId & "_L" & maJoins(Entry).LeftTableID
                If (IsInCollection(moColourHashTable, strLeft)) Or (IsInCollection(moColourHashTable, strRight)) Then
                    lngColour = CInt(moColourHashTable(strLeft))
                Else
                    moColourHashTable.Add(marrColor(Entry), strLeft)
                    moColourHashTable.Add(marrColor(Entry), strRight)
                    lngColour = CInt(moColourHashTable(strLeft))
                End If


                Join = maJoins(Entry).JoinType
                ' Work Out the start position
                With FindTable(maJoins(Entry).LeftTable)
                    lngLeftJoin = .Left
                End With
                With FindTable(maJoins(Entry).RightTable)
                    lngRightJoin = .Left
                End With
                With FindTable(maJoins(Entry).LeftTable)
                    ' The anchor height is the table top plus the field row's offset plus 4
                    ' pixels. Rows scrolled out of view are clamped into the table's vertical
                    ' extent below.
                    lngLeftTableTopPos = .Top + .Items.Item(maJoins(Entry).LeftFieldID).Position.Y + 4
                End With
                With FindTable(maJoins(Entry).RightTable)
                    lngRightTableTopPos = .Top + .Items.Item(maJoins(Entry).RightFieldID).Position.Y + 4
                End With

                If lngLeftTableTopPos > lvwTable(maJoins(Entry).LeftTableID).Top + lvwTable(maJoins(Entry).LeftTableID).Height Then
                    lngLeftTableTopPos = (lvwTable(maJoins(Entry).LeftTableID).Top + lvwTable(maJoins(Entry).LeftTableID).Height) - shpJoinLeft.Item(0).Height
                End If

                If lngRightTableTopPos > lvwTable(maJoins(Entry).RightTableId).Top + lvwTable(maJoins(Entry).RightTableId).Height Then
                    lngRightTableTopPos = lvwTable(maJoins(Entry).RightTableId).Top + lvwTable(maJoins(Entry).RightTableId).Height - shpJoinRight.Item(0).Height
                End If
                If lngLeftTableTopPos < lvwTable(CShort(maJoins(Entry).LeftTableID)).Top Then
                    lngLeftTableTopPos = lvwTable(CShort(maJoins(Entry).LeftTableID)).Top
                End If
                If lngRightTableTopPos < lvwTable(CShort(maJoins(Entry).RightTableId)).Top Then
                    lngRightTableTopPos = lvwTable(CShort(maJoins(Entry).RightTableId)).Top
                End If
                'This checks the left and right table
                If lvwTable(CShort(maJoins(Entry).LeftTableID)).Left < lvwTable(CShort(maJoins(Entry).RightTableId)).Left Then
                    lngLeftJoin = lngLeftJoin + lvwTable(CShort(maJoins(Entry).LeftTableID)).Width
                    lngFlipFlop = -1
                Else
                    lngRightJoin = lngRightJoin + lvwTable(CShort(maJoins(Entry).RightTableId)).Width
                    lngFlipFlop = 0
                End If

                ' The control arrays only grow here, one element per join; RemoveJoin shrinks
                ' them.
                If Entry > lnJoin.UBound() Then
                    lnJoin.Load(CShort(lnJoin.UBound() + 1))
                    lnJoinItem = lnJoin.Item(lnJoin.UBound())
                Else
                    lnJoinItem = lnJoin.Item(CShort(Entry))
                End If
                If Entry > shpJoinLeft.UBound() Then
                    shpJoinLeft.Load(CShort(shpJoinLeft.UBound() + 1))
                    shpLeft = shpJoinLeft.Item(shpJoinLeft.UBound())
                Else
                    shpLeft = shpJoinLeft.Item(CShort(Entry))
                End If
                If Entry > shpJoinRight.UBound() Then
                    shpJoinRight.Load(CShort(shpJoinRight.UBound() + 1))
                    shpRight = shpJoinRight.Item(shpJoinRight.UBound())
                Else
                    shpRight = shpJoinRight.Item(CShort(Entry))
                End If
                If Entry > cmdJoinLeft.UBound() Then
                    cmdJoinLeft.Load(CShort(cmdJoinLeft.UBound() + 1))
                    cmdLeft = cmdJoinLeft.Item(cmdJoinLeft.UBound())
                Else
                    cmdLeft = cmdJoinLeft.Item(CShort(Entry))
                End If
                If Entry > cmdJoinRight.UBound() Then
                    cmdJoinRight.Load(CShort(cmdJoinRight.UBound() + 1))
                    cmdRight = cmdJoinRight.Item(cmdJoinRight.UBound())
                Else
                    cmdRight = cmdJoinRight.Item(CShort(Entry))
                End If

                With lnJoinItem
                    .BorderColor = System.Drawing.ColorTranslator.FromOle(lngColour)
                    ' Example with flip -1: left table Left 10 and Width 100, right table Left
                    ' 300, buttons 16 wide. The left button sits at 110 to 126 and the line starts
                    ' at 126; the right button sits at 284 to 300 and the line ends at 284.
                    .X1 = lngLeftJoin - (IIf(Not lngFlipFlop, shpLeft.Size.Width, -shpLeft.Size.Width))
                    .X2 = lngRightJoin - (IIf(lngFlipFlop, shpRight.Size.Width, -shpRight.Size.Width))
                    .Y1 = CInt(lngLeftTableTopPos + (shpLeft.Size.Height / 2))
                    .Y2 = CInt(lngRightTableTopPos + (shpRight.Size.Height / 2))
                    .Visible = True
                    .SendToBack()
                End With

                ' Inner and outer joins share one character code on the left button. On the right
                ' button an outer join shows an arrow by orientation; full outer shows * and cross
                ' shows +.
                strJoinKey = Switch(Join = CJoin.eJoinType.eInner, Chr(164), Join = CJoin.eJoinType.eOuter, Chr(164), Join = CJoin.eJoinType.eFullOuter, "*", Join = CJoin.eJoinType.eCross, "+")
                strJoinKey2 = Switch(Join = CJoin.eJoinType.eInner, Chr(164), Join = CJoin.eJoinType.eOuter, IIf(lngFlipFlop, ">"c, "<"c), Join = CJoin.eJoinType.eFullOuter, "*", Join = CJoin.eJoinType.eCross, "+")
                'add the left join button and setup
                With shpLeft
                    .Location = New Point(CInt(lngLeftJoin - (IIf(Not lngFlipFlop, shpLeft.Size.Width, 0))), lngLeftTableTopPos)
                    cmdLeft.Text = strJoinKey
                    cmdLeft.Left = (.Location.X)
                    cmdLeft.Top = (.Location.Y)
                    cmdLeft.Width = (.Size.Width)
                    cmdLeft.Height = (.Size.Height)
                    cmdLeft.BringToFront()
                    cmdLeft.Visible = True
                    ToolTip1.SetToolTip(cmdLeft, maJoins(Entry).LeftField & " JOIN " & maJoins(Entry).RightField)
                    ' The rectangles are kept hidden and only supply the size and position for the
                    ' buttons.
                    .Visible = False
                    .SendToBack()
                End With

                'Add right join buttons to the tables
                With shpRight
                    .Location = New Point(CInt(lngRightJoin - (IIf(lngFlipFlop, shpRight.Size.Width, 0))), lngRightTableTopPos)
                    cmdRight.Text = strJoinKey2
                    cmdRight.Left = (.Location.X)
                    cmdRight.Top = (.Location.Y)
                    cmdRight.Width = (.Size.Width)
                    cmdRight.Height = (.Size.Height)
                    cmdRight.BringToFront()
                    cmdRight.Visible = True
                    ToolTip1.SetToolTip(cmdRight, maJoins(Entry).RightField & " JOIN " & maJoins(Entry).LeftField)
                    .Visible = False
                    .SendToBack()
                End With
            Next Entry
        End If
        UnlockWindow()
        ' Keeps every redraw, scrolling included, from pushing a change while the parent is still
        ' loading.
        If Not ParentObject.Initialising Then
            SignalChange()
        End If
    End Sub

    ''' <summary>
    ''' Stores the connection string used by every schema browser this form creates.
    ''' </summary>
    Public Sub Initiate(ByVal ConnectionString As String)
        mstrDBConnString = ConnectionString
    End Sub

    Public Sub InitiateWithIntegratedDBConnection(ByRef IntegratedDBConnection As ADODB.Connection)
        mobjIntegratedDBConnection = IntegratedDBConnection
    End Sub

    ''' <summary>
    ''' One line per join, joined by CRLF, with twelve fields split by ":&lt;:&gt;:": index, left
    ''' table, left field, right table, right field, left Left and Top, join type, right Left and
    ''' Top, left height and right height. Positions are in twips. With no joins the result stays
    ''' empty.
    ''' </summary>
    Public Function PersistJoinString() As String

        Dim Entry As Integer
        Dim objJoin As CJoin
        If IsArray(maJoins) Then
            If LBound(maJoins) <= UBound(maJoins) Then
                For Entry = LBound(maJoins) To UBound(maJoins)
                    objJoin = maJoins(Entry)
                    With objJoin
                        PersistJoinString = PersistJoinString & CStr(Entry) & ":<:>:" & .LeftTable & ":<:>:" & .LeftField & ":<:>:" & .RightTable & ":<:>:" & .RightField & ":<:>:" & CStr(VB6.PixelsToTwipsX(lvwTable.Item(CShort(.LeftTableID)).Left)) & ":<:>:" & CStr(VB6.PixelsToTwipsY(lvwTable.Item(CShort(.LeftTableID)).Top)) & ":<:>:" & CStr(.JoinType) & ":<:>:" & CStr(VB6.PixelsToTwipsX(lvwTable.Item(CShort(.RightTableId)).Left)) & ":<:>:" & CStr(VB6.PixelsToTwipsY(lvwTable.Item(CShort(.RightTableId)).Top)) & ":<:>:" & CStr(VB6.PixelsToTwipsY(lvwTable.Item(CShort(.LeftTableID)).Height)) & ":<:>:" & CStr(VB6.PixelsToTwipsY(lvwTable.Item(CShort(.RightTableId)).Height))
                        If Entry <> UBound(maJoins) Then
                            PersistJoinString = PersistJoinString & vbCrLf
                        End If
                    End With
                Next Entry
            End If
        End If

    End Function

    ''' <summary>
    ''' Adds every table named in the string first, then reads each line, moves both its tables and
    ''' recreates its join by looking up table IDs and field items by name. A table named on several
    ''' lines is moved once per line, and the last line wins.
    ''' </summary>
    Public Sub DePersist(ByVal PersistString As String)

        On Error GoTo EventExceptionHandler
        Dim Arr() As String
        Dim strLeftTable As String
        Dim strRightTable As String
        Dim strLeftField As String
        Dim strRightField As String
        Dim Entry As Integer
        Dim JoinTables As Object
        Dim JoinParts() As String
        Dim lngLeftPos As Integer
        Dim lngTopPos As Integer
        Dim JoinType As CJoin.eJoinType
        Dim lngLeftTableLeft As Object
        Dim lngLeftTableTop As Object
        Dim lngLeftTableHeight As Integer
        Dim lngRightTableHeight As Integer

        JoinTables = GetJoinTables(PersistString)

        Call Progress(LBound(JoinTables), (UBound(JoinTables) - LBound(JoinTables)) + 2, (LBound(JoinTables)), "")
        For Entry = LBound(JoinTables) To UBound(JoinTables)
            status("Adding Table " & JoinTables(Entry))
            AddTable(JoinTables(Entry))
            Call Progress(Entry + 1, (UBound(JoinTables) - LBound(JoinTables)) + 2, (LBound(JoinTables)), "")
        Next Entry
        Call Progress(-1, -1, -1, "")

        ' Fields 8 and 9 hold the right table's position and are applied to the right table below.
        Arr = Split(PersistString, vbCrLf)
        For Entry = LBound(Arr) To UBound(Arr)
            ' Events are not yielded here, unlike in the table loop above.
            Call Progress(Entry, (UBound(Arr)), (LBound(Arr)), "", False)
            JoinParts = Split(Arr(Entry), ":<:>:")
            strLeftTable = JoinParts(LBound(JoinParts) + 1)
            strLeftField = JoinParts(LBound(JoinParts) + 2)
            strRightTable = JoinParts(LBound(JoinParts) + 3)
            strRightField = JoinParts(LBound(JoinParts) + 4)
            lngLeftPos = CInt(JoinParts(LBound(JoinParts) + 5))
            lngTopPos = CInt(JoinParts(LBound(JoinParts) + 6))
            JoinType = CInt(JoinParts(LBound(JoinParts) + 7))
            lngLeftTableLeft = JoinParts(LBound(JoinParts) + 8)
            lngLeftTableTop = JoinParts(LBound(JoinParts) + 9)
            lngLeftTableHeight = CInt(JoinParts(LBound(JoinParts) + 10))
            lngRightTableHeight = CInt(JoinParts(LBound(JoinParts) + 11))

            status("Adding Table " & strLeftTable)
            MoveTable(strLeftTable, lngLeftPos, lngTopPos, lngLeftTableHeight)
            MoveTable(strRightTable, CInt(lngLeftTableLeft), CInt(lngLeftTableTop), lngRightTableHeight)
            status("Joining Table " & strLeftTable & " to " & strRightTable)
            AddJoin(FindTableID(strLeftTable), FindFieldItem(strLeftTable, strLeftField), FindTableID(strRightTable), FindFieldItem(strRightTable, strRightField), JoinType)
        Next Entry

        status()
        Call Progress(-1, -1, -1, -1)

        Exit Sub


EventExceptionHandler:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        status()
        Call Progress(-1, -1, -1, "")
        PopError(CError.RaiseActions.eRaiseAndClear)
    End Sub

    ''' <summary>
    ''' Matches the column header text and skips template index 0; returns -1 when no table matches.
    ''' </summary>
    Private Function FindTableID(ByVal TableName As String) As Integer
        Dim o As ListView
        FindTableID = -1
        For Each o In lvwTable 'lvwTable is a ListView ControlArrayEnumerator
            Dim IsInArray As Object
            IsInArray = lvwTable.GetIndex(o)
            If IsInArray = 0 Then
            ElseIf o.Columns(0).Text = TableName Then
                FindTableID = lvwTable.GetIndex(o)
                Exit For
            End If
        Next o
    End Function

    ''' <summary>
    ''' Returns the first item whose text equals FieldName in the named table, or Nothing when none
    ''' matches.
    ''' </summary>
    Private Function FindFieldItem(ByRef TableName As String, ByRef FieldName As String) As ListViewItem
        Dim m_objItem As ListViewItem
        Dim lngTableIndex As Integer
        FindFieldItem = Nothing
        m_objItem = Nothing
        lngTableIndex = FindTableID(TableName)
        For Each m_objItem In lvwTable.Item(CShort(lngTableIndex)).Items
            If m_objItem.Text = FieldName Then
                FindFieldItem = m_objItem
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Takes twips, as stored by PersistJoinString, and converts them to pixels.
    ''' </summary>
    Private Sub MoveTable(ByVal TableName As String, ByVal NewLeft As Integer, ByVal NewTop As Integer, ByVal NewHeight As Integer)
        ' Set the start position
        Dim lngCurrIndex As Integer
        Dim lvwCurrTable As ListView
        lngCurrIndex = CInt(FindTableID(TableName))
        lvwCurrTable = lvwTable.Item(CShort(lngCurrIndex))

        With lvwCurrTable
            .Left = VB6.TwipsToPixelsX(CSng(NewLeft))
            .Top = VB6.TwipsToPixelsY(CSng(NewTop))
            .Height = VB6.TwipsToPixelsY(CSng(NewHeight))
        End With
    End Sub

    ''' <summary>
    ''' Removes the join and then unloads every join control above index 0 and hides index 0.
    ''' DrawJoins must run afterwards to load and position controls for the remaining joins.
    ''' </summary>
    Private Sub RemoveJoin(ByVal Index As Integer)
        Dim lngEntry As Integer
        'Redim the Joins Array to compensate for removed Join
        Remove1DArrayRow(maJoins, Index)
        mlngJoinCount = mlngJoinCount - 1

        For lngEntry = cmdJoinLeft.UBound() To cmdJoinLeft.LBound() + 1 Step -1
            cmdJoinLeft.Unload(CShort(lngEntry))
            cmdJoinRight.Unload(CShort(lngEntry))
            lnJoin.Unload(CShort(lngEntry))
            shpJoinLeft.Unload(CShort(lngEntry))
            shpJoinRight.Unload(CShort(lngEntry))
        Next lngEntry
        cmdJoinLeft.Item(0).Visible = False
        cmdJoinRight.Item(0).Visible = False
        lnJoin.Item(0).Visible = False
        shpJoinLeft.Item(0).Visible = False
        shpJoinRight.Item(0).Visible = False

    End Sub

    ''' <summary>
    ''' Walks backwards so removing a join does not shift the indexes still to be checked; when no
    ''' joins remain the array is set to Nothing for the IsArray checks elsewhere.
    ''' </summary>
    Private Sub RemoveTablesJoins(ByVal Name As String)
        Dim i As Integer
        'Just got to find the joins that have already been added
        '- determine if theyre left or right tables are being removed
        '- then call removejoin with correct index

        If IsArray(maJoins) Then
            For i = UBound(maJoins) To LBound(maJoins) Step -1
                If maJoins(i).LeftTable = Name Or maJoins(i).RightTable = Name Then
                    'That join is being removed
                    RemoveJoin(i)
                End If
            Next i
            If IsArray(maJoins) Then
                If UBound(maJoins) = -1 Then
                    maJoins = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each join-type item changes every join between the same two tables, redraws, refreshes the
    ''' SQL and moves the menu's check mark to the new type.
    ''' </summary>
    Public Sub mnuFullOuter_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles mnuFullOuter.Click
        ChangeJoinType(mcmdCurrJoinButtonIndex, CJoin.eJoinType.eFullOuter)
        DrawJoins()
        ShowSQL()
        SetJoin(CJoin.eJoinType.eFullOuter)
    End Sub

    Public Sub mnuInner_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles mnuInner.Click
        ChangeJoinType(mcmdCurrJoinButtonIndex, CJoin.eJoinType.eInner)
        DrawJoins()
        ShowSQL()
        SetJoin(CJoin.eJoinType.eInner)
    End Sub

    Public Sub mnuOuter_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles mnuOuter.Click
        ChangeJoinType(mcmdCurrJoinButtonIndex, CJoin.eJoinType.eOuter)
        DrawJoins()
        ShowSQL()
        SetJoin(CJoin.eJoinType.eOuter)
    End Sub

    ''' <summary>
    ''' Reverses the direction of every join between the clicked join's two tables.
    ''' </summary>
    Public Sub mnuToggleJoin_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles mnuToggleJoin.Click
        ToggleJoin(mcmdCurrJoinButtonIndex)
        DrawJoins()
        ShowSQL()
    End Sub

    ''' <summary>
    ''' Moves the dropped control so the grabbed point stays under the pointer, using the DragX and
    ''' DragY offset, then redraws the joins.
    ''' </summary>
    Private Sub picERs_DragDrop(ByRef Source As Control, ByRef X As Single, ByRef Y As Single)
        Source.SetBounds(VB6.TwipsToPixelsX((X - DragX)), VB6.TwipsToPixelsY((Y - DragY)), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
        DrawJoins()
    End Sub

    ''' <summary>
    ''' The canvas accepts a move only while a table is being dragged.
    ''' </summary>
    Private Sub picERs_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picERs.DragEnter
        If mlvwTableDragItem Is Nothing Then
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Converts the screen drop point to canvas coordinates and subtracts the grab offset: a table
    ''' grabbed at (30, 10) and dropped at (200, 150) lands at (170, 140). Clearing the drag item
    ''' tells lvwTable_MouseDown that the drop was handled here.
    ''' </summary>
    Private Sub picERs_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picERs.DragDrop
        If Not mlvwTableDragItem Is Nothing Then
            Dim parentOriginScreen As Point
            Dim childOriginClient As Point

            parentOriginScreen = picERs.PointToClient(New Point(e.X, e.Y))
            childOriginClient = New Point(parentOriginScreen.X - mlvwTableDragItemOffset.X, parentOriginScreen.Y - mlvwTableDragItemOffset.Y)
            mlvwTableDragItem.Location = childOriginClient

            mlvwTableDragItem = Nothing
            DrawJoins()
            ToggleJoinVisibility(True)
        End If
    End Sub
    ''' <summary>
    ''' Set on MouseDown over empty table space and cleared when the drag ends, dropped or not. While
    ''' it is Nothing, the canvas rejects drops.
    ''' </summary>
    Private mlvwTableDragItem As Control = Nothing
    ''' <summary>
    ''' Where the table was grabbed, in the table's own client pixels.
    ''' </summary>
    Private mlvwTableDragItemOffset As New Point(0, 0)
    ''' <summary>
    ''' Moves the table with the pointer during the drag, using the same arithmetic as the drop.
    ''' </summary>
    Private Sub picERs_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picERs.DragOver
        If Not mlvwTableDragItem Is Nothing Then
            Dim parentOriginScreen As Point
            Dim childOriginClient As Point

            parentOriginScreen = picERs.PointToClient(New Point(e.X, e.Y))
            childOriginClient = New Point(parentOriginScreen.X - mlvwTableDragItemOffset.X, parentOriginScreen.Y - mlvwTableDragItemOffset.Y)
            mlvwTableDragItem.Location = childOriginClient
        End If
    End Sub

    ''' <summary>
    ''' Replaces each listed join with a new CJoin whose sides are swapped, keeping the join type.
    ''' The optional IDs override the swapped table IDs, and -1 keeps the original one.
    ''' </summary>
    Private Sub ToggleJoins(ByVal RelatedJoins As Object, Optional ByVal LefTableID As Integer = -1, Optional ByVal RightTableId As Integer = -1)
        Dim lngCurrRelJoin As Integer
        Dim objNewJoin As CJoin

        For lngCurrRelJoin = LBound(RelatedJoins) To UBound(RelatedJoins)
            objNewJoin = New CJoin
            With maJoins(RelatedJoins(lngCurrRelJoin))
                objNewJoin.JoinType = .JoinType
                objNewJoin.LeftField = .RightField
                objNewJoin.LeftFieldID = .RightFieldID
                objNewJoin.LeftTable = .RightTable
                If RightTableId = -1 Then objNewJoin.LeftTableID = .RightTableId Else objNewJoin.LeftTableID = RightTableId
                objNewJoin.RightField = .LeftField
                objNewJoin.RightFieldID = .LeftFieldID
                objNewJoin.RightTable = .LeftTable
                If LefTableID = -1 Then objNewJoin.RightTableId = .LeftTableID Else objNewJoin.RightTableId = LefTableID
            End With
            maJoins(RelatedJoins(lngCurrRelJoin)) = Nothing
            maJoins(RelatedJoins(lngCurrRelJoin)) = objNewJoin
            objNewJoin = Nothing
        Next lngCurrRelJoin
    End Sub

    ''' <summary>
    ''' Returns the indexes, in ascending order, of every join linking the same two tables in either
    ''' direction, the given join included.
    ''' </summary>
    Private Function GetRelatedJoins(ByVal JoinIndex As Integer) As Object
        Dim lngLeftTableID As Integer
        Dim lngRightTableId As Integer
        Dim lngCurrJoin As Integer
        Dim varRelatedJoins As Object = Nothing

        With maJoins(JoinIndex)
            lngLeftTableID = .LeftTableID
            lngRightTableId = .RightTableId
        End With

        For lngCurrJoin = LBound(maJoins) To UBound(maJoins)
            If (lngLeftTableID = maJoins(lngCurrJoin).LeftTableID And lngRightTableId = maJoins(lngCurrJoin).RightTableId) Or (lngLeftTableID = maJoins(lngCurrJoin).RightTableId And lngRightTableId = maJoins(lngCurrJoin).LeftTableID) Then
                If IsArray(varRelatedJoins) Then
                    ReDim Preserve varRelatedJoins(UBound(varRelatedJoins) + 1)
                Else
                    ReDim varRelatedJoins(0)
                End If
                'array of indexes to relevant joins
                varRelatedJoins(UBound(varRelatedJoins)) = lngCurrJoin
            End If
        Next lngCurrJoin

        GetRelatedJoins = varRelatedJoins
    End Function

    ''' <summary>
    ''' Passing the clicked join's own IDs gives every related join the opposite orientation to the
    ''' clicked one: if it was A to B, all become B to A.
    ''' </summary>
    Private Sub ToggleJoin(ByVal Index As Integer)
        Dim relatedJoins As Object
        relatedJoins = GetRelatedJoins(Index)
        ToggleJoins(relatedJoins, maJoins(Index).LeftTableID, maJoins(Index).RightTableId)
    End Sub

    ''' <summary>
    ''' Counts joins between the same pair of tables, the join itself included.
    ''' </summary>
    Private Function GetRelatedJoinCount(ByRef Index As Integer) As Integer
        Dim relatedJoins As Object
        relatedJoins = GetRelatedJoins(Index)
        If IsArray(relatedJoins) Then
            GetRelatedJoinCount = UBound(relatedJoins) - LBound(relatedJoins) + 1
        Else
            GetRelatedJoinCount = 0
        End If
    End Function

    ''' <summary>
    ''' Checks the menu item matching the type, shows the toggle item only for outer joins, and
    ''' replaces the title only when one is given.
    ''' </summary>
    Private Sub SetJoin(ByVal JType As CJoin.eJoinType, Optional ByVal JoinTitle As String = "")
        mnuInner.Checked = (JType = CJoin.eJoinType.eInner)
        mnuFullOuter.Checked = (JType = CJoin.eJoinType.eFullOuter)
        mnuOuter.Checked = (JType = CJoin.eJoinType.eOuter)
        mnuToggleJoin.Visible = (JType = CJoin.eJoinType.eOuter)
        If JoinTitle > vbNullString Then mnuJoinTitle.Text = JoinTitle
    End Sub

    ''' <summary>
    ''' The type is applied to every join between the same two tables, so a pair never mixes join
    ''' types.
    ''' </summary>
    Private Sub ChangeJoinType(ByVal JoinIndex As Integer, ByVal JType As CJoin.eJoinType)
        Dim relatedJoins As Object
        Dim lngCurrRelJoin As Integer

        relatedJoins = GetRelatedJoins(JoinIndex)

        For lngCurrRelJoin = LBound(relatedJoins) To UBound(relatedJoins)
            maJoins(relatedJoins(lngCurrRelJoin)).JoinType = JType
        Next lngCurrRelJoin

    End Sub

    ''' <summary>
    ''' Does nothing while the SQL box is hidden; otherwise the parent translates the persisted
    ''' string in its own SQL standard.
    ''' </summary>
    Private Sub ShowSQL()
        If chkShowSQL.CheckState = System.Windows.Forms.CheckState.Checked Then
            txtSQL.Text = ParentObject.TranslateToSQL(PersistJoinString, ParentObject.SQLStandard)
        End If
    End Sub

    ''' <summary>
    ''' Matches Tag and skips template index 0. A comparison that raises is cleared rather than
    ''' taken as a match. Returns Nothing when no table matches.
    ''' </summary>
    Private Function FindTable(ByVal Name As String) As ListView
        Dim itm As ListView
        For Each itm In lvwTable
            Dim IsInArray As Object
            IsInArray = lvwTable.GetIndex(itm)
            If IsInArray = 0 Then
            Else
                On Error Resume Next
                If lvwTable.Item(CShort(IsInArray)).Tag = Name Then
                    If Err.Number = 0 Then
                        FindTable = lvwTable.Item(CShort(IsInArray))
                        Exit For
                    Else
                        Err.Clear()
                    End If
                End If
            End If
        Next itm
    End Function

    ''' <summary>
    ''' Raises the table and then the lines and buttons of its joins above it.
    ''' </summary>
    Private Sub BringTableToFront(ByVal Index As Integer)
        lvwTable.Item(CShort(Index)).BringToFront()
        BringTablesJoinsToFront(CStr(lvwTable.Item(CShort(Index)).Tag))
    End Sub

    Private Sub BringTablesJoinsToFront(ByVal TableName As String)
        Dim i As Integer
        If IsArray(maJoins) Then
            For i = UBound(maJoins) To LBound(maJoins) Step -1
                If maJoins(i).LeftTable = TableName Or maJoins(i).RightTable = TableName Then
                    lnJoin.Item(CShort(i)).BringToFront()
                    cmdJoinLeft.Item(CShort(i)).BringToFront()
                    cmdJoinRight.Item(CShort(i)).BringToFront()
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' While stretching with a button held, the table's height becomes the pointer's canvas Y minus
    ''' the table top, in twips, and only when that exceeds 500 twips. Otherwise any stretch is
    ''' finished and the stretch state is reset.
    ''' </summary>
    Private Sub picERs_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picERs.MouseMove

        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If mblnStretching And Button <> 0 Then
            If Not mlstCurrStretchTable Is Nothing Then
                If Y - VB6.PixelsToTwipsY(mlstCurrStretchTable.Top) > 500 Then
                    mlstCurrStretchTable.Height = VB6.TwipsToPixelsY((Y - VB6.PixelsToTwipsY(mlstCurrStretchTable.Top)))
                End If
            End If
        Else
            If mblnStretching Then
                EndResize()
            End If
            mlstCurrStretchTable = Nothing
            mblnStretching = False
            mblnReadyToStretch = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Releasing over the canvas finishes any stretch and resets the stretch state and cursor.
    ''' </summary>
    Private Sub picERs_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picERs.MouseUp
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If mblnStretching Then
            EndResize()
        End If

        mblnStretching = False
        mblnReadyToStretch = False
        mlstCurrStretchTable = Nothing
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns a refreshed schema browser in table-or-view mode, configured like the one in
    ''' AddTable.
    ''' </summary>
    Private Function GetShemaBrowser() As CXLentSchema
        Dim objCRS As CXLentSchema
        Dim objIBrowsable As PLLIB.IBrowsable

        objCRS = New CXLentSchema

        ' Initialise the data accessor with appropriate values.
        With objCRS
            .SchemaType = CXLentSchema.eSchemaType.eTableOrView
            .ConnectionString = mstrDBConnString
            .ProblematicDriver = ProblematicDriver
            .BridgedConnection = mobjIntegratedDBConnection
            .SQLStandardID = mlngSQLStyle
            .ProblematicDriver = ProblematicDriver
        End With

        objIBrowsable = objCRS

        ' Fetch the data.
        With objIBrowsable
            .Refresh()
        End With

        objIBrowsable = Nothing

        GetShemaBrowser = objCRS

    End Function

    ''' <summary>
    ''' A message shows the wait cursor and an empty one restores the default. Errors are ignored,
    ''' so this still works once ParentObject is Nothing.
    ''' </summary>
    Private Sub status(Optional ByVal Value As String = "")
        On Error Resume Next

        If Value = vbNullString Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        End If

        ParentObject.ParentForm.status(Value)
    End Sub


    ''' <summary>
    ''' Forwards to the parent form; callers pass -1 values to clear the bar.
    ''' </summary>
    Private Sub Progress(ByVal Value As Integer, ByVal Max As Integer, ByVal Min As Integer, ByVal Title As String, Optional ByVal YieldEvents As Boolean = True)
        ParentObject.ParentForm.Progress(Value, Max, Min, Title, YieldEvents)
    End Sub

    ''' <summary>
    ''' Hands the current persisted join string to the parent.
    ''' </summary>
    Private Sub SignalChange()
        ParentObject.SignalChange(PersistJoinString)
    End Sub

    ''' <summary>
    ''' Redraws the joins when one of the hooked table windows scrolls vertically; it returns the
    ''' default 0.
    ''' </summary>
    Friend Function WindowProc(ByRef hwnd As Integer, ByRef msg As Integer, ByRef wParam As Integer, ByRef lParam As Integer) As Integer
        Dim si As SCROLLINFO

        If IsIn(mlgCurrListViewHWND, hwnd) Then
            Select Case msg
                Case WM_VSCROLL
                    DrawJoins()
            End Select
        End If
    End Function

    Private Sub EndResize()

        DrawJoins()
    End Sub

    ''' <summary>
    ''' Lists, separated by ", ", the loaded tables other than the template that no join names. With
    ''' no joins every loaded table is listed.
    ''' </summary>
    Private Function GetOrphanedTableList() As String
        Dim aryTables As Object

        If PersistJoinString > vbNullString Then
            aryTables = GetJoinTables(PersistJoinString)
        End If

        Dim objTable As ListView
        Dim blnExist As Boolean

        For Each objTable In lvwTable
            Dim IsInArray As Object
            IsInArray = lvwTable.GetIndex(objTable)
            If IsInArray = 0 Then
            Else
                If IsControArraylElementLoaded(lvwTable.Item(CShort(IsInArray))) Then
                    If IsArray(aryTables) Then
                        If Not IsIn(aryTables, lvwTable.Item(CShort(IsInArray)).Tag) Then
                            blnExist = True
                        Else
                            blnExist = False
                        End If
                    Else
                        blnExist = True
                    End If

                    If blnExist Then
                        If GetOrphanedTableList > vbNullString Then
                            GetOrphanedTableList = GetOrphanedTableList & ", "
                        End If
                        GetOrphanedTableList = GetOrphanedTableList & lvwTable.Item(CShort(IsInArray)).Tag
                    End If
                End If
            End If
        Next objTable
    End Function

    ''' <summary>
    ''' Reading Name raises an error for an element that is not loaded, so no error means loaded.
    ''' </summary>
    Private Function IsControArraylElementLoaded(ByRef X As Object) As Boolean
        On Error Resume Next
        Dim varreference As Object
        varreference = X.Name
        IsControArraylElementLoaded = (Err.Number = 0)
    End Function

    ''' <summary>
    ''' Scroll values run from 0 to 100, and Tag holds the hidden overflow in twips. Example: canvas
    ''' 3000 twips, holder frame 1500. Tag = 1500 and step = 50, so Maximum = 149 and LargeChange = 50.
    ''' The highest reachable value is 149 - 50 + 1 = 100. When no scrolling is needed, Maximum = 99
    ''' and LargeChange = 100, which leaves only the value 0.
    ''' </summary>
    Private Sub picERs_Resize(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles picERs.Resize

        'This sub works out whether any scrolling is actually required, after the table
        'has been resized.
        Dim intStep As Short
        On Error Resume Next

        If VB6.PixelsToTwipsX(picERs.Width) > VB6.PixelsToTwipsX(fraERsHolder.Width) Then
            hsbERs.Minimum = 0
            ' Maximum is first set for the current LargeChange and then shifted by intStep −
            ' LargeChange, so it ends as 100 + intStep − 1 whatever LargeChange was before.
            hsbERs.Maximum = 100 + hsbERs.LargeChange - 1
            hsbERs.Tag = VB6.PixelsToTwipsX(picERs.Width) - VB6.PixelsToTwipsX(fraERsHolder.Width)
            hsbERs.SmallChange = 10
            intStep = CShort(VB6.PixelsToTwipsX(fraERsHolder.Width) / VB6.PixelsToTwipsX(picERs.Width) * 100)
            hsbERs.Maximum = hsbERs.Maximum + intStep - hsbERs.LargeChange
            hsbERs.LargeChange = CInt(intStep)
        Else
            hsbERs.Minimum = 0
            hsbERs.Maximum = 0 + hsbERs.LargeChange - 1
            intStep = 100
            hsbERs.Maximum = hsbERs.Maximum + intStep - hsbERs.LargeChange
            hsbERs.LargeChange = CInt(intStep)
        End If

        If VB6.PixelsToTwipsY(picERs.Height) > VB6.PixelsToTwipsY(fraERsHolder.Height) Then
            vsbERs.Minimum = 0
            vsbERs.Maximum = 100 + vsbERs.LargeChange - 1
            vsbERs.Tag = VB6.PixelsToTwipsY(picERs.Height) - VB6.PixelsToTwipsY(fraERsHolder.Height)
            vsbERs.SmallChange = 10
            intStep = CShort(VB6.PixelsToTwipsY(fraERsHolder.Height) / VB6.PixelsToTwipsY(picERs.Height) * 100)
            vsbERs.Maximum = vsbERs.Maximum + intStep - vsbERs.LargeChange
            vsbERs.LargeChange = CInt(intStep)
        Else
            vsbERs.Minimum = 0
            vsbERs.Maximum = 0 + vsbERs.LargeChange - 1
            intStep = 100
            vsbERs.Maximum = vsbERs.Maximum + intStep - vsbERs.LargeChange
            vsbERs.LargeChange = CInt(intStep)
        End If

    End Sub

    ''' <summary>
    ''' Maps a value in 0 to 100 to a negative canvas offset scaled by Tag: with a reachable maximum
    ''' of 100, Tag 1500 and value 40, Left becomes −600 twips. The guard avoids dividing by zero
    ''' when nothing can scroll.
    ''' </summary>
    Private Sub hsbERs_Change(ByVal newScrollValue As Integer)
        On Error Resume Next

        If (hsbERs.Maximum - hsbERs.LargeChange + 1) > 0 Then
            'Scrolling moves the opposite direction to the numbers.
            picERs.Left = VB6.TwipsToPixelsX(-(newScrollValue / (hsbERs.Maximum - hsbERs.LargeChange + 1) * Val(hsbERs.Tag)))
            picERs.Refresh()
        End If
    End Sub

    Private Sub vsbERs_Change(ByVal newScrollValue As Integer)
        On Error Resume Next

        If (vsbERs.Maximum - vsbERs.LargeChange + 1) > 0 Then
            'Scrolling moves the opposite direction to the numbers.
            picERs.Top = VB6.TwipsToPixelsY(-(newScrollValue / (vsbERs.Maximum - vsbERs.LargeChange + 1) * Val(vsbERs.Tag)))
            picERs.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The canvas only moves when the thumb is released or a scroll action ends, not while
    ''' dragging.
    ''' </summary>
    Private Sub hsbERs_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles hsbERs.Scroll

        Select Case eventArgs.Type
            Case ScrollEventType.EndScroll
                hsbERs_Change(eventArgs.NewValue)
        End Select

    End Sub

    Private Sub vsbERs_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles vsbERs.Scroll

        Select Case eventArgs.Type
            Case ScrollEventType.EndScroll
                Call vsbERs_Change(eventArgs.NewValue)
        End Select

    End Sub
End Class
