' Builds the object explorer list in this admin form and lays out the form's controls. ShowObject
' adds one browsable object as a row keyed by its parent row's key, its TypeKEY and its ID.
' Explode walks a browsable cursor to add child rows under a clicked row, and DeExplode removes
' those rows by key prefix; both record expansion in itemExpandedState. Closing asks the parent
' mdiMain whether the form may close, and the pre-close save and callback are each guarded by a
' flag until ResetPreCloseFlags clears it. Resize and Paint recompute positions with twip and
' pixel conversions, and in ribbon mode MoveMenuUp shifts the menu bar's rebar and the panels
' below it.
Imports ADODB
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6

Imports Newtonsoft.Json

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Once set, these flags make PerformPreCloseSave and PerformPreCloseCallback return without
    ''' doing anything, until ResetPreCloseFlags clears them.
    ''' </summary>
    Private mblnPreCloseSavePerformed As Boolean
    Private mblnPreCloseCallbackPerformed As Boolean

    ''' <summary>
    ''' Resize calls SignalResize on this object late-bound, with fraEdit's window locked around the
    ''' call; when it is Nothing that step is skipped.
    ''' </summary>
    Public HookedPropertyObject As Object

    ''' <summary>
    ''' The row key is the parent row's Name ("Root" when ParentIndex is -1), then TypeKEY and ID,
    ''' joined by dots, so an object appears only once under a given parent. The row is placed at
    ''' AfterIndex+1 and its index is returned, so callers can chain inserts. lstX is read on every
    ''' path, so callers must supply it.
    ''' </summary>
    Private Function ShowObject(ByVal O As PLLIB.IBrowsable, ByVal ParentIndex As Integer, ByVal AfterIndex As Integer, Optional ByRef lstX As ListView = Nothing, Optional ByRef lstAdditional As ListView = Nothing) As Integer

        Dim oLI As ListViewItem
        Dim oTargetParent As ListViewItem
        Dim oExpr As Object
        Dim strParentKey As String


StartProc:
        If ParentIndex = -1 Then
            strParentKey = "Root"
        Else
            strParentKey = lstX.Items(ParentIndex).Name
        End If


        ' A row with the same key is removed before the new one is added, which refreshes its
        ' name, icon and state.
        If lstX.Items.ContainsKey(strParentKey & "." & O.TypeKEY & "." & O.ID) Then
            lstX.Items.RemoveByKey(strParentKey & "." & O.TypeKEY & "." & O.ID)
        End If

        ' With 5 items and AfterIndex 4, position 5 is past the last item (4), so the row is
        ' appended; with AfterIndex 2 it is inserted at 3.
        If AfterIndex + 1 > lstX.Items.Count - 1 Then
            oLI = lstX.Items.Add(strParentKey & "." & O.TypeKEY & "." & O.ID, O.Name, "")
        Else
            oLI = lstX.Items.Insert(AfterIndex + 1, strParentKey & "." & O.TypeKEY & "." & O.ID, O.Name, "")
        End If
        With oLI
            .ToolTipText = "[ID: " & O.ID & "] - [" & modGlobalisation.GLL("REPORT_NAME_PROPERTY_LABEL", Nothing) & ": " & O.Name & "] - [" & modGlobalisation.GLL("REPORT_TYPE_PROPERTY_LABEL", Nothing) & ": " & O.TypeName & "]"
            ' Tag holds a three-element array: the object, its ID and False.
            .Tag = New Object() {O, O.ID, False}
            ' oExpr is typed Object so late-bound members such as RawData can be reached after the
            ' TypeOf checks.
            oExpr = O
            AssignIcon(oLI, O, lstX.SmallImageList)
            IndentItem(oLI, lstX, O.Level)
            If TypeOf oExpr Is CXLentExpr Then
                ' An expression whose use_display field is false is drawn ghosted.
                UpgradeHelpers.System_Windows_Forms_ListView.SetGhosted(oLI, Not oExpr.RawData.Fields("use_display").Value)
            End If
            If TypeOf O Is PLLIB.ISelectable Then
                If lstX.CheckBoxes Then
                    ' The checkbox mirrors Selected only when the list actually shows checkboxes.
                    oLI.Checked = UpgradeSupport.PLLIBICast_definst.CastXSelectable(O).Selected
                End If
            End If

            ' BICore only: the integration app's connection type is shown bold, and bridged
            ' connections are shown in navy, RGB(0,0,128).
            If IsBICore() Then
                If TypeOf oExpr Is CXLentConTyp Then
                    If oExpr.ID = GIntegrator.IntegrationAppConnectionTypeID Then
                        oLI.Font = FontChangeBold(oLI.Font, True)
                    End If
                End If
                If TypeOf oExpr Is CXLentCon Then
                    Dim oCon As CXLentCon
                    oCon = CastXCon(O)
                    If oCon.IsIntegratedBridgedConnection Then
                        oLI.ForeColor = ColorTranslator.FromOle(RGB(0, 0, 128))
                    End If
                End If
            End If

            If TypeOf oExpr Is CXLentContainer Then
                ' Containers set to run through the SQL planner are shown in red.
                If CastXContainer(O).UseSQLPlannerForExec Then
                    oLI.ForeColor = Color.Red
                End If
            End If
        End With

        ShowObject = oLI.Index

    End Function

    ''' <summary>
    ''' Repeats the ribbon-mode menu move on every paint so the menu bar keeps its position.
    ''' </summary>
    Private Sub frmIxsaNixAdmin_Paint(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If IsRibbonAsOpposedToOldToolbarInUse() Then
            If CommandBars.ActiveMenuBar IsNot Nothing Then
                If CommandBars.ActiveMenuBar.Visible Then
                    MoveMenuUp()
                End If
            End If
        End If
    End Sub

    Public Sub ResetPreCloseFlags()
        mblnPreCloseSavePerformed = False
        mblnPreCloseCallbackPerformed = False
    End Sub

    ''' <summary>
    ''' The flag is set only after SaveIfRequired returns, so if the save raises an error, a later
    ''' call tries it again.
    ''' </summary>
    Public Sub PerformPreCloseSave()

        If mblnPreCloseSavePerformed Then Exit Sub

        SaveIfRequired(True, False)

        mblnPreCloseSavePerformed = True

    End Sub

    ''' <summary>
    ''' The flag is set even when there is no ParentFormCaller, so later calls do nothing until the
    ''' flags are reset.
    ''' </summary>
    Public Sub PerformPreCloseCallback()

        If mblnPreCloseCallbackPerformed Then Exit Sub

        If ParentFormCaller IsNot Nothing Then
            ModalCallBack(ParentFormCaller, Nothing)
        End If

        mblnPreCloseCallbackPerformed = True

    End Sub

    ''' <summary>
    ''' Returns True unless the form sits inside an mdiMain (reached as Parent.Parent) whose
    ''' RunChildPreCloseChecks returns False.
    ''' </summary>
    Private Function PerformPreCloseChecks()

        PerformPreCloseChecks = True

        If Parent Is Nothing Then
            Exit Function
        Else

            Dim oParentForm As mdiMain

            oParentForm = TryCast(Parent.Parent, mdiMain)

            ' Gives True when the form has no parent or the parent's parent is not an mdiMain.
            If oParentForm IsNot Nothing Then PerformPreCloseChecks = oParentForm.RunChildPreCloseChecks

        End If

    End Function

    Private blnCloseCancelled As Boolean
    Public Property CloseCancelled As Boolean
        Get
            Return blnCloseCancelled
        End Get
        Set(ByVal value As Boolean)
            blnCloseCancelled = value
        End Set
    End Property

    Private Sub frmIxsaNixAdmin_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Captures Cancel on entry so the error path can restore the value the form had when
        ' closing began.
        Dim Cancel = eventArgs.Cancel
        Dim CloseReason = eventArgs.CloseReason

        On Error GoTo ErrLabel

        ' Cleared on every attempt so CloseCancelled reflects only the latest close.
        CloseCancelled = False

        If Not PerformPreCloseChecks() Then
            eventArgs.Cancel = True
            CloseCancelled = True
            Exit Sub
        End If

        Dim oSignalUI As PLLIB.ISignalUI = TryCast(moIxsaNixRootNode, PLLIB.ISignalUI)
        If oSignalUI IsNot Nothing AndAlso oSignalUI.UI IsNot Nothing Then
            ' Clears the root node's link back to this UI before the root references below are
            ' dropped.
            oSignalUI.UI = Nothing
        End If

        moIxsaNixRootNode = Nothing
        mvntRootNode = Nothing

        Exit Sub

ErrLabel:
        Dim lngResumeOption As Integer = AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)

        ' Option 4 retries the failing statement; any other value falls through and restores
        ' Cancel as captured at entry.
        If lngResumeOption = 4 Then
            Resume
        End If

        eventArgs.Cancel = Cancel

    End Sub

    ''' <summary>
    ''' On Error Resume Next lets any failing layout step be skipped while the rest still runs.
    ''' Nothing is laid out before the form has loaded.
    ''' </summary>
    Private Sub frmIxsaNixAdmin_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Dim i As Integer
        Dim j As Integer
        Dim cmdIndex As Integer
        Dim lngTabFrameWidth As Integer
        Dim oRTFDeFlicker As RichTextBoxDeFlickerer
        Dim oRTFDeFlicker2 As RichTextBoxDeFlickerer

        On Error Resume Next

        If Not mblnFormLoadHit Then Exit Sub

        If modCommonExtensions.IsIn(New Object() {enumModes.eAdministrator, enumModes.eUser, enumModes.eRunRepots, enumModes.eHistory, enumModes.eSnapIn, enumModes.eOLAPManager, enumModes.eETLManager}, Mode) Then

            If IsRibbonAsOpposedToOldToolbarInUse() Then
                ' In ribbon mode the explorer list is a further 1400 twips shorter to leave room
                ' for the ribbon.
                lstExplore.Height = ClientRectangle.Height - tlbMain.Height - stsMain.Height - TwipsToPixelsY(1400)
            Else
                lstExplore.Height = ClientRectangle.Height - tlbMain.Height - stsMain.Height
            End If
            Call SizeObjectExplorer()

            Dim lngWidth As Integer
            ' tabEdit fills the width to the right of picExplore, with a 40-twip gap. For example,
            ' a client 12000 twips wide with picExplore at 3000 gives lngWidth 8960 and a left of
            ' 3040 twips. The bounds are set only when at least 100 twips remain.
            lngWidth = PixelsToTwipsX(ClientRectangle.Width) - 40 - PixelsToTwipsX(picExplore.Width)
            If lngWidth >= 100 Then
                tabEdit.SetBounds(TwipsToPixelsX(PixelsToTwipsX(picExplore.Width) + 40), tabEdit.Top, TwipsToPixelsX(lngWidth), tabEdit.Height)
            End If
            If IsRibbonAsOpposedToOldToolbarInUse() Then
            Else
                lstExplore.Top = 0
                tabEdit.Top = 50
            End If

            ' tabEdit reaches from its top down to the status bar.
            tabEdit.Height = TwipsToPixelsY(PixelsToTwipsY(ClientRectangle.Height) - PixelsToTwipsY(tabEdit.Top) - PixelsToTwipsY(stsMain.Height))
        Else
            If Mode = enumModes.ePropertyView Then

                ' In property view tabEdit is inset by 50 twips. Cancel is right-aligned under it,
                ' with OK 50 twips to its left.
                tabEdit.Left = TwipsToPixelsX(50)
                tabEdit.Top = TwipsToPixelsY(VisHeight(tlbMain) + 50)
                tabEdit.Width = TwipsToPixelsX(PixelsToTwipsX(ClientRectangle.Width) - 100)
                tabEdit.Height = TwipsToPixelsY(PixelsToTwipsY(ClientRectangle.Height) - PixelsToTwipsY(cmdOK.Height) - 100 - 50)

                cmdCancel.Left = TwipsToPixelsX(PixelsToTwipsX(tabEdit.Left) + PixelsToTwipsX(tabEdit.Width) - PixelsToTwipsX(cmdCancel.Width))
                cmdOK.Left = TwipsToPixelsX(PixelsToTwipsX(cmdCancel.Left) - PixelsToTwipsX(cmdOK.Width) - 50)

                cmdCancel.Top = TwipsToPixelsY(PixelsToTwipsY(tabEdit.Top) + PixelsToTwipsY(tabEdit.Height) + 50)
                cmdOK.Top = cmdCancel.Top

            End If
        End If


        ' The edit frame, the lock frame and every display frame fill tabEdit's content area;
        ' fraEdit and frameLock are 50 twips shorter.
        fraEdit.Width = RadPageViewHelper.GetContentAreaWidth(tabEdit)
        fraEdit.Height = RadPageViewHelper.GetContentAreaHeight(tabEdit) - TwipsToPixelsY(50)
        fraEdit.Left = RadPageViewHelper.GetContentAreaLeft(tabEdit)
        fraEdit.Top = RadPageViewHelper.GetContentAreaTop(tabEdit)
        With frameLock
            .Top = tabEdit.Top
            .Left = RadPageViewHelper.GetContentAreaLeft(tabEdit)
            .Width = RadPageViewHelper.GetContentAreaWidth(tabEdit)
            .Height = RadPageViewHelper.GetContentAreaHeight(tabEdit) - TwipsToPixelsY(50)

        End With
        With rtfReportInfo
            .Width = frameLock.Width - TwipsToPixelsX(50)
            ' The height grows with the text: 20*15 = 300 twips for each line index past 4, plus a
            ' 1350 base. If the last character is on line index 6, that gives (6-4)*300+1350 =
            ' 1950 twips.
            .Height = TwipsToPixelsY(((.GetLineFromCharIndex(Len(.Text)) - 4) * 20 * 15) + 1350)
            .Left = TwipsToPixelsX(150)
            .Top = TwipsToPixelsY(400)

        End With
        With lblMore
            .Text = GLL("CLICK_MORE", Nothing)
            .Top = TwipsToPixelsY(400) + rtfReportInfo.Height
            .Left = frameLock.Width - lblMore.Width - TwipsToPixelsX(200)

        End With

        ' Both ends share one Y, so Line1 is a horizontal rule 1 pixel high. It stops before
        ' lblMore when that label is visible.
        With Line1
            Dim intX1 As Integer = TwipsToPixelsX(150)
            Dim intY1 As Integer = TwipsToPixelsY(400) + rtfReportInfo.Height + lblMore.Height / 2
            Dim intX2 As Integer = IIf(lblMore.Visible, frameLock.Width - lblMore.Width - TwipsToPixelsX(200), frameLock.Width - TwipsToPixelsX(200))
            Dim intY2 As Integer = TwipsToPixelsY(400) + rtfReportInfo.Height + lblMore.Height / 2
            .Size = New Size(intX2 - intX1 + 1, intY2 - intY1 + 1)
            .Location = New Point(intX1, intY1)
            .Visible = True
        End With

        imgState.Top = rtfReportInfo.Height + TwipsToPixelsY(800)
        imgState.Left = TwipsToPixelsX(150)
        With lblState
            ' lblState is centred vertically on imgState.
            .Top = imgState.Top + imgState.Height / 2 - lblState.Height / 2
            .Left = imgState.Left + imgState.Width + +TwipsToPixelsX(150)
        End With

        With rtfLockedInstructions
            .Width = frameLock.Width - TwipsToPixelsX(50)
            ' The two minus signs add 50 twips, so the box is the frame height minus the report
            ' info height, plus 50 twips.
            .Height = frameLock.Height - rtfReportInfo.Height + -TwipsToPixelsY(-50)
            .Left = TwipsToPixelsX(150)
            .Top = rtfReportInfo.Height + TwipsToPixelsY(950 + 600)
            .Visible = True
        End With

        For i = fraDisplay.LBound To fraDisplay.UBound
            With fraDisplay.Item(i)
                .Width = RadPageViewHelper.GetContentAreaWidth(tabEdit)
                .Height = RadPageViewHelper.GetContentAreaHeight(tabEdit)
                .Left = RadPageViewHelper.GetContentAreaLeft(tabEdit)
                .Top = RadPageViewHelper.GetContentAreaTop(tabEdit)
            End With

            ' Each display frame is sized first, then fraDisplay_Resize(i) lays out its contents.
            fraDisplay_Resize(i)

        Next i


        fraEdit_Resize()

        If txtEditBig.Visible = True Then

            ' The big edit box overlays the txtField whose index is stored in its Tag.
            cmdIndex = txtEditBig.Tag
            With txtField.Item(cmdIndex)

                txtEditBig.Left = .Left
                txtEditBig.Top = .Top
                txtEditBig.Width = .Width

            End With

        End If

        For j = cmdCustCmd.LBound To cmdCustCmd.UBound

            ' The first custom command button is hidden; every other one is moved to the origin.
            If j = cmdCustCmd.LBound Then
                cmdCustCmd.Item(j).Visible = False
            Else
                cmdCustCmd.Item(j).Top = 0
                cmdCustCmd.Item(j).Left = 0
            End If

        Next j

        If HookedPropertyObject IsNot Nothing Then
            ' Despite its name, this variable holds fraEdit's window handle, which LockWindow uses
            ' to freeze redraw while the hooked object resizes.
            lngTabFrameWidth = fraEdit.Handle.ToInt32

            modGUI.LockWindow(lngTabFrameWidth)

            HookedPropertyObject.SignalResize()

            modGUI.UnlockWindow()

        End If

        lblMore.BringToFront()
        If IsRibbonAsOpposedToOldToolbarInUse() Then
            If CommandBars.ActiveMenuBar IsNot Nothing Then
                If CommandBars.ActiveMenuBar.Visible Then
                    MoveMenuUp()
                End If
            End If
        End If

        ' After layout, both rich text boxes are wrapped in de-flickerers held only in locals.
        oRTFDeFlicker = New RichTextBoxDeFlickerer(rtfLockedInstructions)
        oRTFDeFlicker2 = New RichTextBoxDeFlickerer(rtfReportInfo)
    End Sub

    ''' <summary>
    ''' dt holds the vertical offset between the MDI window's top and this form's window top,
    ''' recorded when the form is maximised. It is kept across calls and used as the rebar's Y
    ''' position.
    ''' </summary>
    Private dt As Integer
    ''' <summary>
    ''' Moves the active menu bar's parent rebar to (0, dt) at the menu bar's height. picExplore,
    ''' frameLock and tabEdit are then placed just below it, and the content frames follow tabEdit's
    ''' content area.
    ''' </summary>
    Private Sub MoveMenuUp()
        Dim hwndRebar As Integer
        Dim objMB As Object
        Dim intX1 As Integer
        Dim intY1 As Integer
        Dim intX2 As Integer
        Dim intY2 As Integer
        Dim intMBHeight As Integer
        Dim blnProceed As Boolean
        Dim rct As modWindowAPIs.RECT
        Dim rctMDI As modWindowAPIs.RECT

        hwndRebar = CInt(GetParent(CommandBars.ActiveMenuBar.hWnd))
        objMB = CommandBars.ActiveMenuBar
        objMB.GetWindowRect(intX1, intY1, intX2, intY2)
        intMBHeight = intY2 - intY1

        'Get the toolbar's position
        GetWindowRect(Handle.ToInt32, rct)
        'Get the position of the MDI form
        GetWindowRect(mdiMain.Handle.ToInt32, rctMDI)

        ' State 3 is tested alongside Maximized. In that state dt is updated only when the
        ' measured offset changes.
        If (WindowState = FormWindowState.Maximized) Or (WindowState = CType(3, FormWindowState)) Then
            If (rctMDI.Top - rct.Top) <> dt Then    'The form has been maximised
                dt = rctMDI.Top - rct.Top
                blnProceed = True
            End If
        Else
            blnProceed = True
        End If

        MoveWindow(hwndRebar, 0, dt, CommandBars.ActiveMenuBar.Width, intMBHeight, True)
        lstExplore.Top = 0
        ' (intMBHeight + dt) is in pixels; multiplying by TwipsPerPixelY gives twips, which
        ' TwipsToPixelsY turns into a pixel top.
        picExplore.Top = TwipsToPixelsY((intMBHeight + dt) * modWindowAPIs.TwipsPerPixelY())
        frameLock.Top = TwipsToPixelsY((intMBHeight + dt) * modWindowAPIs.TwipsPerPixelY())
        tabEdit.Top = TwipsToPixelsY((intMBHeight + dt) * modWindowAPIs.TwipsPerPixelY())
        fraEdit.Top = RadPageViewHelper.GetContentAreaTop(tabEdit)

        Dim frm As Panel
        For Each frm In fraDisplay
            frm.Top = RadPageViewHelper.GetContentAreaTop(tabEdit)
        Next frm
    End Sub


    ''' <summary>
    ''' Moves the active menu bar window to (0, -20) with a height of 139 and its current width, in
    ''' both window states.
    ''' </summary>
    Private Sub MoveRibbonMenuUp()

        Dim intTopHeight As Short
        Dim intMinWidth As Short

        intTopHeight = 742
        intMinWidth = 1368

        If CommandBars.ActiveMenuBar.Visible Then
            If ((PixelsToTwipsX(Width) / modWindowAPIs.TwipsPerPixelX()) > intMinWidth) Then
                intMinWidth = PixelsToTwipsX(Width) / modWindowAPIs.TwipsPerPixelX()
            End If
            If ((PixelsToTwipsY(Height) / modWindowAPIs.TwipsPerPixelY()) > intTopHeight) Then

                intTopHeight = PixelsToTwipsY(mdiMain.Height) / modWindowAPIs.TwipsPerPixelY()
            End If

            With CommandBars.ActiveMenuBar
                If WindowState = FormWindowState.Normal Then
                    MoveWindow(CInt(.hWnd), 0, -20, .Width, 139, True)

                Else
                    MoveWindow(CInt(.hWnd), 0, -20, .Width, 139, True)
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Returns the stored expanded flag, or False for an item never recorded.
    ''' </summary>
    Private Function IsListViewItemExpanded(ByRef Item As ListViewItem)

        If itemExpandedState.ContainsKey(Item) Then
            Return itemExpandedState(Item)
        Else
            Return False
        End If

    End Function
#Disable Warning IDE1006 ' Naming Styles
#Enable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Collapses Item: marks it collapsed and removes every later row whose name starts with its
    ''' key plus ".", removing each row's own descendants first. Returns True if any row was
    ''' removed.
    ''' </summary>
    Private Function DeExplode(ByRef Item As ListViewItem) As Boolean

        Dim strKey As String

        Dim i As Integer
        Dim lstItemi As ListViewItem

        itemExpandedState(Item) = False

        strKey = Item.Name

        ' The loop bound is evaluated once, so the check below stops i from running past the
        ' shrinking list. After a removal, i is decremented so the row that shifted into slot i is
        ' examined. For example, with key "Root.T.5", a row named "Root.T.5.U.7" matches.
        For i = Item.Index + 1 To lstExplore.Items.Count - 1

            If i > lstExplore.Items.Count - 1 Then
                Exit For
            End If

            lstItemi = lstExplore.Items(i)

            If lstItemi.Name Like strKey & ".*" Then
                DeExplode(lstItemi)
                lstExplore.Items.RemoveAt(lstItemi.Index)
                i = i - 1
                DeExplode = True

            End If


        Next i

    End Function

    ''' <summary>
    ''' Marks HitItem expanded, refreshes cursor c, and adds one row for each record until EOF. Each
    ''' row goes after the previous one through ShowObject's returned index, so children appear
    ''' directly under the parent in cursor order. With TabsOnly the cursor is walked but no rows
    ''' are added. When c is Nothing, HitItem is not marked expanded.
    ''' </summary>
    Private Sub Explode(ByRef c As PLLIB.IBrowsable, ByRef HitItem As ListViewItem, Optional ByVal TabsOnly As Boolean = False)

        Dim oObject As PLLIB.IBrowsable
        Dim Index As Integer
        Dim lngI As Integer

        Index = HitItem.Index

        If c Is Nothing Then
            ' No host object...

        Else

            itemExpandedState(HitItem) = True

            c.Refresh()

            Do While Not c.EOF

                If Not TabsOnly Then
                    ' c itself is passed, since the cursor exposes the current record's TypeKEY,
                    ' ID and Name.
                    Index = ShowObject(c, HitItem.Index, Index, lstExplore)
                End If

                c.MoveNext()

            Loop

        End If

    End Sub

    Private Sub InitialiseImages()

        Dim i As Integer

        tlbMain.ImageList = imgToolbar

        ' The Broken and Missing icons join imgAll, which is shared by the explorer and every
        ' lstDisplay list.
        imgAll.Images.Add("Broken", TryGetIcon("Broken"))
        imgAll.Images.Add("Missing", TryGetIcon("Missing"))

        lstExplore.LargeImageList = imgAll
        lstExplore.SmallImageList = imgAll

        For i = lstDisplay.LBound To lstDisplay.UBound
            lstDisplay.Item(i).LargeImageList = imgAll
            lstDisplay.Item(i).SmallImageList = imgAll
        Next
    End Sub

End Class
