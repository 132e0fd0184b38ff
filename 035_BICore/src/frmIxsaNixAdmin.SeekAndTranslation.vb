' Compiled only when _MINIBI is not defined, this part of the explorer form does four jobs. It
' finds a dotted path of type values in the lstExplore list, switches that list between names and
' source text, sizes the left pane from a dragged split ratio, and translates ribbon and
' pane-button captions. SeekObject drives the list by calling the form's own lstExplore_ItemClick
' and lstExplore_DoubleClick handlers and uses the selected row as its cursor, so every step
' depends on the selection the step before left. The mouse handlers store LeftPanePercent, which
' SizeObjectExplorer later reads, and dy remembers the last flag given to ToggleNameAndSource.
' Ribbon captions change only when the session language code is not EN, and the common Help group
' is always translated before each mode's own controls.
#If Not _MINIBI Then
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmIxsaNixAdmin

	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' OLE colour value turned into a Color by ColorTranslator.FromOle for rows shown in source
	''' view.
	''' </summary>
	Private Const DARK_GREEN As Integer = &H8000
    Private Const FONT_DEFAULT As String = "MS Sans Serif"
    ''' <summary>
    ''' True while SeekObject runs; it is set back to False on each path out of that routine,
    ''' including the error handler.
    ''' </summary>
    Private mblnInObjectSeekMode As Boolean
	Private mstrReportNameAndDesc As String
	Private mstrReportLocked As String
	''' <summary>
	''' Share of the usable client width given to the explorer pane, kept between 0 and 1 by the
	''' mouse-move handler.
	''' </summary>
	Private LeftPanePercent As Single
	''' <summary>
	''' True between a mouse down and mouse up on the form itself; only then does mouse movement
	''' resize the pane.
	''' </summary>
	Private Dragging As Boolean
	''' <summary>
	''' The flag from the last ToggleNameAndSource call, compared on the next call to skip work when
	''' the view is unchanged.
	''' </summary>
	Private dy As String
	
	

	''' <summary>
	''' SeekString is split on periods, and each segment is compared with element 1 of a row's Tag
	''' (the row's type value), scanning down from the selected row. A match on an inner segment
	''' expands that row through the double-click handler and moves the selection to where the next
	''' segment's scan should begin. A match on the last segment fires the item-click handler and
	''' scrolls the row into view.
	''' </summary>
	Sub SeekObject(ByVal SeekString As String, Optional ByVal IgnoreErrors As Boolean = False)

		Dim lngType As Integer
		Dim objCurRecord As Object
		Dim objLast As Object
		Dim asText As Object
		Dim placeholder As Object
		Dim objNext As Object
		Dim blnSeekEqual As Boolean
		Dim lngItemCount As Integer
		Dim numcount As Integer
		Dim X As Integer
		Dim Y As Integer
		
		' Every error, including the MAX_SEEK error raised at TooDeep, lands in PROC_ERR, so
		' callers get a message box (unless IgnoreErrors) rather than an exception.
		On Error GoTo PROC_ERR
		
		mblnInObjectSeekMode = True
		
		'Split the string by period e.g. folder.report.
        '1. Find the first 'node' in the list. This could be the first node in the list but would normally be found at the current position in the list.
        '2. Start checking from here for the first element of the splt string
        '3. Once found, check the second element relative to the first ane so on until the last element is checked.
		
		asText = Split(SeekString, ".")
		' X walks the segments; a segment is skipped when no row is selected, because the scan
		' needs the selected row as its start.
		For X = LBound(asText) To UBound(asText)
' GoTo RetrySeek comes back here after an expansion to scan the same segment again without
' advancing X.
RetrySeek:
			'Loop through from the current position to the first 'industry'
			'Get the next structure industry
			'If no more then 'try again
			If lstExplore.SelectedItems.Count = 0 Then Continue For
			For Y = lstExplore.SelectedItems.Item(0).Index To lstExplore.Items.Count - 1 'Start looking at the first selected item going down the list.
				'Get the tag of the first element and compare to x
				'the first element to SeekString
				objCurRecord = lstExplore.Items.Item(Y).Tag
				' Tag is an array: element 1 is the type value compared with the segment, element
				' 0 the object whose type name is checked below.
				lngType = objCurRecord(1)
				placeholder = objCurRecord(0)
				' objLast is the previous row's object; outside report mode a change of object
				' type between two scanned rows ends the seek with no error, while report mode
				' just skips such a row.
				If Mode <> enumModes.eRunRepots Then
					If TypeName(placeholder) <> TypeName(objLast) And TypeName(objLast) <> "Nothing" Then mblnInObjectSeekMode = False : Exit Sub
				Else
					If TypeName(placeholder) <> TypeName(objLast) And TypeName(objLast) <> "Nothing" Then Continue For
				End If
				    
				' In report mode the row must also sit at depth X + 1: segment index 1 only
				' matches a row GetNodeLevel gives as level 2, so an equal value at another depth
				' is passed over.
				If Mode <> enumModes.eRunRepots Then
					blnSeekEqual = (lngType = asText(X))
				Else
                    blnSeekEqual = (lngType = asText(X) And X + 1 = GetNodeLevel(lstExplore.Items.Item(Y)))
				End If
				
				If blnSeekEqual Then
					'Select the member in the listview
					lstExplore.Items.Item(Y).Selected = True
					lstExplore.Items.Item(Y).Focused = True
					
					If X = UBound(asText) Then 'This is the last member go do action
						' The row was just selected, so SelectedItems(0) is the matched row and
						' its click handler performs the final action.
						lstExplore_ItemClick(lstExplore.SelectedItems.Item(0))
						'also make vite.
                        lstExplore.FocusedItem.EnsureVisible()
                        lstExplore.Focus()
					Else
						
						' Outside report mode an inner match is expanded straight away.
						If Mode <> enumModes.eRunRepots Then
							lstExplore_DoubleClick(lstExplore, New System.EventArgs())
						Else
							' In report mode the row is expanded and the same segment rescanned
							' when it is the last row in the list, or when the next row holds an
							' object of the same type name as the matched one.
							If Y + 1 >= lstExplore.Items.Count Then
								lstExplore_DoubleClick(lstExplore, New System.EventArgs())
								GoTo RetrySeek
							Else
								objNext = lstExplore.Items.Item(Y + 1).Tag(0)
								lngItemCount = lstExplore.Items.Count
								If TypeName(objNext) = TypeName(placeholder) Then
									'No more rows - just have to expand the node - before you do check that the next item is also a report
									lstExplore_DoubleClick(lstExplore, New System.EventArgs())
									objNext = Nothing
									GoTo RetrySeek
								End If
								objNext = Nothing
							End If
						End If
						
						'If the next member in the search string is zero
						If asText(X + 1) = 0 Then
							'Then we are looking for a report so lets put the selection on this item
							lstExplore.Items.Item(Y).Selected = True
							lstExplore.Items.Item(Y).Focused = True
						Else
							'Select the emember in the listview
							lstExplore.Items.Item(Y + 1).Selected = True
							' With a nonzero next segment, the selection moves to row Y + 1, the
							' first row below the expanded one, so the next scan starts there; a
							' zero segment keeps the cursor on row Y.
							lstExplore.Items.Item(Y + 1).Focused = True
							
						End If
						
					End If
					' Clearing objLast stops the next segment's first row from being type-checked
					' against this parent; Exit For then moves on to the next segment.
					objLast = Nothing
					Exit For 'Exit For
					
				End If
				
				objLast = placeholder
				
				' numcount counts every row examined plus every segment finished, across the whole
				' seek; once it passes 1000, for example after repeated retries over a long list,
				' the seek stops with the MAX_SEEK error.
				numcount = numcount + 1
				If numcount > 1000 Then GoTo TooDeep
			Next Y
			
			numcount = numcount + 1
			If numcount > 1000 Then GoTo TooDeep
		Next X

        mblnInObjectSeekMode = False
        Exit Sub
		
TooDeep: 
        ' Because On Error GoTo PROC_ERR is active, this raise goes to the handler below, which
        ' shows the message unless IgnoreErrors and clears the seek flag.
        Err.Raise(vbObjectError, "SeekObject", GLL("MAX_SEEK", Nothing)) 'TOO DEEP
        Exit Sub
		
PROC_ERR: 
		
		If Not IgnoreErrors Then
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, GLL("SEEK_OBJ_ERR", Nothing), "", 0)
		End If
		
        mblnInObjectSeekMode = False
        Exit Sub

    End Sub
	
	''' <summary>
	''' Passes this form's handle and WindowHandle to SetParent so the form is placed inside that
	''' window.
	''' </summary>
	Public Sub SetParentWindow(ByVal WindowHandle As Integer)

		SetParent(Me.Handle.ToInt32, WindowHandle)

	End Sub

    ''' <summary>
    ''' Flag "SRC" shows each row's source text; any other value shows each row's Name.
    ''' </summary>
    Private Sub ToggleNameAndSource(ByRef Flag As String)

        Dim oListItem As System.Windows.Forms.ListViewItem
        Dim objEditable As PLLIB.IEditable
        Dim oBrowse As PLLIB.IBrowsable

        ' Only a change of flag rebuilds captions and layout; dy is updated at the end either way.
        If Flag <> dy Then

            For Each oListItem In lstExplore.Items

                'Go get the first element in each row
                oBrowse = GetBrowseableObjectFromTag(oListItem.Tag, True)
                ' An editable row with a "Source" edit field shows, in source view, the SourceExpr
                ' of a CXLentContainer or else the "Source" field of the object's RawData
                ' recordset, with "[Null]" for a null value, in dark green with a matching
                ' tooltip.
                If TypeOf oBrowse Is PLLIB.IEditable Then
                    objEditable = CType(oBrowse, PLLIB.IEditable)
                    If IsInEditsCollection(objEditable.EditFields, "Source") Then
                        If Flag = "SRC" Then
                            If TypeOf oBrowse Is CXLentContainer Then
                                oListItem.Text = MapNull(XCast.CastXContainer(oBrowse).SourceExpr(), "[Null]")
                            Else
                                oListItem.Text = MapNull(CType(oBrowse.RawData, ADOR._Recordset).Fields("Source").Value, "[Null]")
                            End If
                            oListItem.ToolTipText = oListItem.Text
                            oListItem.ForeColor = ColorTranslator.FromOle(DARK_GREEN)
                        Else
                            oListItem.Text = MapNull(CType(oBrowse, PLLIB.IBrowsable).Name, "")
                            oListItem.ForeColor = Color.Black
                        End If
                    ElseIf TypeOf objEditable Is CXLentReport Then
                        If Flag = "SRC" Then
                            Dim oReport As CXLentReport
                            oReport = XCast.CastXReport(oBrowse)
                            oListItem.Text = MapNull(oReport.ReportCode, "[Null]")
                            oListItem.ToolTipText = oListItem.Text
                            oReport = Nothing
                        Else
                            oListItem.Text = MapNull(CType(oBrowse, PLLIB.IBrowsable).Name, "")
                            oListItem.ForeColor = Color.Black
                        End If
                    End If
                End If

            Next oListItem

            Dim NameProperty As Object

            If lstExplore.FocusedItem IsNot Nothing Then
                oBrowse = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
                If TypeOf oBrowse Is PLLIB.IEditable Then
                    objEditable = CType(oBrowse, PLLIB.IEditable)
                    If TypeOf oBrowse Is CXLentReport Then
                        NameProperty = objEditable.EditFields
                    End If
                End If
            End If

            ' Source view stretches the pane and list over the whole client area with a
            ' fixed-pitch font; whether the ribbon is in use decides if picExplore goes behind or
            ' in front of other controls.
            If Flag = "SRC" Then
                picExplore.Width = Me.ClientRectangle.Width
                lstExplore.Width = Me.ClientRectangle.Width
                lstExplore.Columns(0).Width = lstExplore.Width
                lstExplore.Font = New System.Drawing.Font("Courier New", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                If IsRibbonAsOpposedToOldToolbarInUse() Then
                    picExplore.SendToBack()
                Else
                    picExplore.BringToFront()
                End If
            Else
                ' Name view restores the default font and sets the pane width again from
                ' LeftPanePercent.
                lstExplore.Font = New System.Drawing.Font(FONT_DEFAULT, 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Me.SizeObjectExplorer()
            End If

        End If

        dy = Flag

    End Sub

    ''' <summary>
    ''' Pane width is (client width − 40) × LeftPanePercent, at least 100: with width 840 and 0.3 it
    ''' is 240, and with 0.05 it is 40, raised to 100.
    ''' </summary>
    Private Sub SizeObjectExplorer()

        ' Layout errors, such as a call before the controls exist, are skipped so resizing never
        ' stops the form.
        On Error Resume Next

        Dim pieceWidth As Integer

        pieceWidth = ((Me.ClientRectangle.Width - 40) * LeftPanePercent)

        If pieceWidth < 100 Then pieceWidth = 100

        picExplore.SetBounds(picExplore.Left, picExplore.Top, pieceWidth, Me.ClientRectangle.Height)
        lstExplore.Width = picExplore.ClientRectangle.Width
        If Me.lstExplore.Columns.Count > 0 Then lstExplore.Columns(0).Width = lstExplore.Width

    End Sub

	''' <summary>
	''' Registers FileExtension against this application's executable, built from its folder and
	''' assembly name; any error is skipped, so a failed registration is silent.
	''' </summary>
	Public Sub AssociatePR1Files(ByVal FileExtension As String)

		On Error Resume Next
		
		AssociateFiles("Evdavia", FileExtension, WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName)

	End Sub

    Public Sub TraceMsgWrite(ByVal Msg As String, Optional ByVal ActionType As String = "CALL ROUTINE")

        ' Nothing is logged unless the global tracing switch is on.
        If gblnTracing Then TraceLogMsg(Msg, ActionType)

    End Sub

    Private Sub frmIxsaNixAdmin_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ' A press on the form's own surface, not on a child control, starts a split drag.
        Dragging = True

    End Sub

    Private Sub frmIxsaNixAdmin_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If Not Dragging Then Exit Sub

        ' Both sides are in twips, so the ratio equals the pixel ratio: X at 300 of 1200 pixels
        ' gives 0.25; the value is clamped to 0..1 and the resize handler then lays the form out
        ' again.
        LeftPanePercent = X / VB6.PixelsToTwipsX(Me.ClientRectangle.Width)

        If LeftPanePercent < 0 Then LeftPanePercent = 0
        If LeftPanePercent > 1 Then LeftPanePercent = 1

        frmIxsaNixAdmin_Resize(Me, New System.EventArgs())

    End Sub

    Private Sub frmIxsaNixAdmin_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        Dragging = False

    End Sub

    ''' <summary>
    ''' The object name put into each resource string depends on the mode; modes not listed pass an
    ''' empty name.
    ''' </summary>
    Private Sub InitialiseResStings()

        Dim ObjName As String = String.Empty

        If Mode = enumModes.eRunRepots Then
            ObjName = "Report"
        ElseIf Mode = enumModes.eOLAPManager Then
            ObjName = "Cube Definition"
        ElseIf Mode = enumModes.eETLManager Then
            ObjName = "ETL Object"
        End If

        With DirectCast(GResourceManager, CStringResfactory)
            mstrResLockedReports = .GetComplexResource(CStringResfactory.eComplexResources.eUnlockOnCopyMessage, ObjName)
            mstrReportTitleAndDesc = .GetComplexResource(CStringResfactory.eComplexResources.eReportTitleAndDescription, ObjName)
            mstrReportLocked = .GetComplexResource(CStringResfactory.eComplexResources.eReportLocked, ObjName)
            ' Outside IsAllarixBI, mstrReportNameAndDesc keeps whatever value it already had.
            If IsAllarixBI() Then
                mstrReportNameAndDesc = .GetComplexResource(CStringResfactory.eComplexResources.eReportNameAndDescription, ObjName)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Each caption is translated from its current text, with "PANEBUTTON" for every member of the
    ''' four button arrays and the update button and "LABEL" for the check box.
    ''' </summary>
    Private Sub LocaliseButtonCaptions()

        Dim nCtlIdx As Integer

        'ADD Button
        For nCtlIdx = 0 To cmdAdd.Count - 1
            cmdAdd.Item(nCtlIdx).Text = TranslateCaption(cmdAdd.Item(nCtlIdx).Text, "PANEBUTTON")
        Next nCtlIdx
        'REMOVE Button
        For nCtlIdx = 0 To cmdRemove.Count - 1
            cmdRemove.Item(nCtlIdx).Text = TranslateCaption(cmdRemove.Item(nCtlIdx).Text, "PANEBUTTON")
        Next nCtlIdx
        'DN Button
        For nCtlIdx = 0 To cmdDown.Count - 1
            cmdDown.Item(nCtlIdx).Text = TranslateCaption(cmdDown.Item(nCtlIdx).Text, "PANEBUTTON")
        Next nCtlIdx
        'UP Button
        For nCtlIdx = 0 To cmdUp.Count - 1
            cmdUp.Item(nCtlIdx).Text = TranslateCaption(cmdUp.Item(nCtlIdx).Text, "PANEBUTTON")
        Next nCtlIdx

        'UPDATE Button
        cmdUpdate.Text = TranslateCaption(cmdUpdate.Text, "PANEBUTTON")

        'SHOW ADVANCED
        chkShowAdvanced.Text = TranslateCaption(chkShowAdvanced.Text, "LABEL")


    End Sub

    ''' <summary>
    ''' Looks the key up and treats any error as absent, so a failure other than a missing key also
    ''' returns False.
    ''' </summary>
    Private Function IsInButtonsCollection(ByRef ButtonColl As Object, ByVal Key As String) As Boolean

        On Error Resume Next

        Call ButtonColl.Item(Key)

        IsInButtonsCollection = (Err.Number = 0)

    End Function

    ''' <summary>
    ''' Two folders match when StrEqual accepts either their full strings or the names
    ''' GetShortFolderName returns for them.
    ''' </summary>
    Private Function IsSameFilder(ByVal FolderA As String, ByVal FolderB As String)

        If StrEqual(FolderA, FolderB) Then
            IsSameFilder = True
        ElseIf StrEqual(GetShortFolderName(FolderA), GetShortFolderName(FolderB)) Then
            IsSameFilder = True
        Else
            IsSameFilder = False
        End If

    End Function

    ''' <summary>
    ''' Expands Item by selecting and focusing it and calling the double-click handler, then selects
    ''' again the row that was focused before; that row gets its selection back but not its focus.
    ''' </summary>
    Public Sub ExpandNode(ByRef Item As System.Windows.Forms.ListViewItem)

        Dim oExpand As System.Windows.Forms.ListViewItem

        oExpand = Nothing
        If lstExplore.FocusedItem IsNot Nothing Then
            oExpand = lstExplore.FocusedItem
        End If
        Item.Selected = True
        Item.Focused = True
        lstExplore_DoubleClick(lstExplore, New System.EventArgs())
        If oExpand IsNot Nothing Then oExpand.Selected = True

    End Sub

    ''' <summary>
    ''' Doubles the height of each up and down button and puts each down button at its up button's
    ''' top plus the down button's new height plus 100 twips; the sort toggle goes 100 twips below
    ''' the last down button.
    ''' </summary>
    Private Sub ResizeControlsForLangauge()

        Dim nCtlIdx As Integer

        ' The loop uses cmdUp's bounds for cmdDown as well, so both arrays must have the same
        ' indexes.
        For nCtlIdx = cmdUp.LBound To cmdUp.UBound
            cmdUp.Item(nCtlIdx).Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdUp.Item(nCtlIdx).Height) * 2)
            cmdDown.Item(nCtlIdx).Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdDown.Item(nCtlIdx).Height) * 2)
            cmdDown.Item(nCtlIdx).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdUp.Item(nCtlIdx).Top) + VB6.PixelsToTwipsY(cmdDown.Item(nCtlIdx).Height) + 100)
        Next nCtlIdx
        cmdToggleSort.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdDown.Item(cmdDown.UBound).Top) + VB6.PixelsToTwipsY(cmdDown.Item(cmdDown.UBound).Height) + 100)

    End Sub

    ''' <summary>
    ''' Widens the add, remove, up, down and sort buttons by 12 pixels each and removes the images
    ''' from the up, down and sort buttons; all four arrays are indexed with cmdUp's bounds.
    ''' </summary>
    Private Sub PreparePropertyViewActionButtons()

        Dim nCtlIdx As Integer

        For nCtlIdx = cmdUp.LBound To cmdUp.UBound
            cmdAdd(nCtlIdx).Width = cmdAdd(nCtlIdx).Width + 12
            cmdRemove(nCtlIdx).Width = cmdRemove(nCtlIdx).Width + 12
            cmdUp(nCtlIdx).Width = cmdUp(nCtlIdx).Width + 12
            cmdUp(nCtlIdx).Image = Nothing
            cmdDown(nCtlIdx).Width = cmdDown(nCtlIdx).Width + 12
            cmdDown(nCtlIdx).Image = Nothing
        Next nCtlIdx

        cmdToggleSort.Width = cmdToggleSort.Width + 12
        cmdToggleSort.Image = Nothing

    End Sub

    ''' <summary>
    ''' An object must implement IDeletable to be deleted; if it also implements
    ''' _IDeleteableOverride, its AllowDelete value decides.
    ''' </summary>
    Private Function AllowObjectDelete(ByRef oBrowse As PLLIB.IBrowsable) As Boolean

        'Does oBrowse allow deletes
        If TypeOf oBrowse Is PLLIB.IDeletable Then
            If TypeOf oBrowse Is _IDeleteableOverride Then
                If (CType(oBrowse, _IDeleteableOverride)).AllowDelete Then
                    AllowObjectDelete = True
                Else
                    AllowObjectDelete = False
                End If
            Else
                AllowObjectDelete = True
            End If
            Return AllowObjectDelete
        End If

        Return False

    End Function

    Private Function UseLNKFilesForShortcuts() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' When the path and command line together exceed 250 characters, e.g. 120 + 140 = 260, the
    ''' command line is saved to a uniquely named text file and the marker "-LNK[file]" is returned
    ''' in its place; otherwise the command line is returned as is.
    ''' </summary>
    Private Function ChangeLNKParamsIfCharacterLimitReached(ByVal CorePath As String, ByVal CommandLine As String) As String
        If Len(CorePath) + Len(CommandLine) > 250 Then
            Dim sDataArea As String
            ' Under IsBICore the file goes into the integrator's user data area; otherwise into a
            ' fixed subfolder of the user data folder, created first if needed.
            If IsBICore() Then
                sDataArea = GIntegrator.GetUserFileDataArea
            Else
                sDataArea = WrapPath(WrapPath(GetUserDataFolder)) & "Evdavia (Pty) Ltd\LnkParams\"

            End If
            CreateFolderRecursive(sDataArea, True)
            Dim sLnkName As String = WrapPath(sDataArea) + "lnk_" + GetGUID() + ".txt"
            SaveStringAsFile(CommandLine, sLnkName, False)
            Return "-LNK[" & sLnkName & "]"
        Else
            Return CommandLine
        End If
    End Function

    ''' <summary>
    ''' A command ID not found on the bars is ignored; a caption starting with "MISSING" is set but
    ''' leaves the tooltip unchanged.
    ''' </summary>
    Private Sub SetCommandBarItemCaption(ByVal CommandID As Integer, ByVal Caption As String)

        Dim oCbtn As XtremeCommandBars.CommandBarControl

        oCbtn = CommandBars.FindControl(Nothing, CommandID, Nothing, True)
        If oCbtn Is Nothing = False Then
            oCbtn.Caption = Caption
            If VB.Left(Caption, 7) <> "MISSING" Then oCbtn.TooltipText = Caption
        End If
        oCbtn = Nothing

    End Sub

    ''' <summary>
    ''' No value is returned; for EN the designed caption stays, and for other languages it is read
    ''' from the "RIBBON" resource group with "RIBBON_" plus the descriptor as the third argument.
    ''' </summary>
    Function TranslateCommandBarItem(ByVal ControlID As Integer, ByVal ControlIDDescriptor As String)

        Select Case UCase(GSesh("@LANGCODE@"))

            Case "EN"

            Case Else
                SetCommandBarItemCaption(ControlID, GResourceManager.Item("RIBBON", ControlIDDescriptor, "RIBBON_" & ControlIDDescriptor))

        End Select


    End Function

    ''' <summary>
    ''' Returns DefaultText for EN; otherwise returns the "RIBBON" resource for the descriptor,
    ''' looked up the same way as for items.
    ''' </summary>
    Function TranslateCommandBarTab(ByVal ControlIDDescriptor As String, ByVal DefaultText As String) As String

        Select Case UCase(GSesh("@LANGCODE@"))

            Case "EN" : Return DefaultText

            Case Else
                Return GResourceManager.Item("RIBBON", ControlIDDescriptor, "RIBBON_" & ControlIDDescriptor)

        End Select

    End Function

    ''' <summary>
    ''' The Help group both modes build: translated for languages other than English.
    ''' </summary>
    Private Sub TranslateAllCommonCommandBarControls()
        ' TranslateCommandBarItem makes the same language check, so an EN session changes nothing
        ' at either level.
        Select Case UCase(GSesh("@LANGCODE@"))
            Case "EN"
            Case Else
                TranslateCommandBarItem(137, "ID_GROUP_HELP")
                TranslateCommandBarItem(3035, "ID_HELP_VIEWHELP")
                TranslateCommandBarItem(3036, "ID_HELP_WEBSITE")
                TranslateCommandBarItem(3037, "ID_HELP_ONLINEACADEMY")
                TranslateCommandBarItem(3038, "ID_HELP_KNOWLEDGEBASE")
                TranslateCommandBarItem(3039, "ID_HELP_ABOUT")
        End Select
    End Sub

    ''' <summary>
    ''' The connector mode's controls, as TranslateAllRMNGCommandBarControls does for report mode.
    ''' </summary>
    Private Sub TranslateAllADMINCommandBarControls()

        ' The Help group is done first, then the connector-mode controls, whose IDs are in the
        ' 4000 range.
        TranslateAllCommonCommandBarControls()

        Select Case UCase(GSesh("@LANGCODE@"))

            Case "EN"

            Case Else

                ' Descriptors shared with report mode map to other IDs here: ID_HOME_COPY is 4012
                ' here but 3019 in TranslateAllRMNGCommandBarControls, so each list must match the
                ' IDs of the ribbon its own mode builds.
                TranslateCommandBarItem(130, "ID_GROUP_HOMEACTIONS")
                TranslateCommandBarItem(4012, "ID_HOME_COPY")
                TranslateCommandBarItem(4013, "ID_HOME_MOVETO")
                TranslateCommandBarItem(4014, "ID_HOME_PASTE")
                TranslateCommandBarItem(4015, "ID_HOME_CHECKTEST")
                TranslateCommandBarItem(4016, "ID_HOME_SAMPLEDATA")
                TranslateCommandBarItem(4017, "ID_HOME_RENAME")
                TranslateCommandBarItem(4018, "ID_HOME_DELETE")
                TranslateCommandBarItem(4019, "ID_HOME_REFRESH")
                TranslateCommandBarItem(4020, "ID_HOME_TESTLOOKUP")
                TranslateCommandBarItem(4021, "ID_HOME_ADDEXPRESSIONS")
                TranslateCommandBarItem(4022, "ID_HOME_DEPENDENCIES")
                TranslateCommandBarItem(4023, "ID_HOME_FINDREPLACE")
                TranslateCommandBarItem(4024, "ID_HOME_CHECKTESTALLEXPRESSIONS")
                TranslateCommandBarItem(4025, "ID_HOME_ADDCONNECTION")
                TranslateCommandBarItem(4026, "ID_HOME_ADDDATACONTAINER")
                TranslateCommandBarItem(4027, "ID_HOME_DRIVERPROPERTIES")
                TranslateCommandBarItem(4033, "ID_TOOLS_IMPORTREPORT")
                TranslateCommandBarItem(4034, "ID_TOOLS_DIRECTQUERY")
                TranslateCommandBarItem(4035, "ID_TOOLS_CONFIGUREENGINE")
                TranslateCommandBarItem(4036, "ID_TOOLS_SYSTEMVARIABLES")
                TranslateCommandBarItem(4037, "ID_TOOLS_TENANTCACHE")
                TranslateCommandBarItem(4040, "ID_TOOLS_VIEWTENANTCACHE")
                TranslateCommandBarItem(4041, "ID_TOOLS_CLEARTENANTCACHE")
                TranslateCommandBarItem(4038, "ID_TOOLS_LOGFILE")
                TranslateCommandBarItem(4042, "ID_TOOLS_LOGFILEOPEN")
                TranslateCommandBarItem(4043, "ID_TOOLS_LOGFILEDELETE")
                TranslateCommandBarItem(4039, "ID_TOOLS_UPDATEMETABASE")

        End Select

    End Sub

    ''' <summary>
    ''' Translates the report-mode ribbon: the Help group first, then the home actions and report
    ''' groups and the tools, all with IDs in the 3000 range.
    ''' </summary>
    Private Sub TranslateAllRMNGCommandBarControls()

        TranslateAllCommonCommandBarControls()

        Select Case UCase(GSesh("@LANGCODE@"))

            Case "EN"

            Case Else

                'HOME REPORTS TAB
                'REPORTS GROUP
                TranslateCommandBarItem(130, "ID_GROUP_HOMEACTIONS") 'GROUP ACTIONS
                TranslateCommandBarItem(134, "ID_GROUP_HOMEREPORT") 'GROUP REPORT
                TranslateCommandBarItem(3019, "ID_HOME_COPY")
                TranslateCommandBarItem(3020, "ID_HOME_MOVETO")
                TranslateCommandBarItem(3021, "ID_HOME_PASTE")
                TranslateCommandBarItem(3022, "ID_HOME_ADDFOLDER")
                TranslateCommandBarItem(3023, "ID_HOME_ADDREPORT")
                TranslateCommandBarItem(3024, "ID_HOME_RENAME")
                TranslateCommandBarItem(3025, "ID_HOME_DELETE")
                TranslateCommandBarItem(3026, "ID_HOME_REFRESH")
                TranslateCommandBarItem(3027, "ID_HOME_RUN")
                TranslateCommandBarItem(3028, "ID_HOME_DESIGN")
                TranslateCommandBarItem(3029, "ID_HOME_SAVEEXCELTEMPLATE")
                TranslateCommandBarItem(3030, "ID_HOME_CREATESHORTCUT")
                TranslateCommandBarItem(3031, "ID_HOME_LOCKUNLOCK")
                TranslateCommandBarItem(3032, "ID_HOME_RUNSAMPLE")
                TranslateCommandBarItem(3033, "ID_HOME_CHECKTEST")
                TranslateCommandBarItem(3034, "ID_HOME_HISTORY")

                'TOOLS

                TranslateCommandBarItem(3006, "ID_TOOLS_IMPORTREPORT")
                TranslateCommandBarItem(3007, "ID_TOOLS_EXPORTREPORT")
                TranslateCommandBarItem(3008, "ID_TOOLS_OUTPUTMODE")
                TranslateCommandBarItem(3009, "ID_TOOLS_SCHEDULERCOMMAND")
                TranslateCommandBarItem(3010, "ID_TOOLS_TOGGLEHIDDENREPORTS")
                TranslateCommandBarItem(3011, "ID_TOOLS_BULKIMPORTUPDATE")
                TranslateCommandBarItem(3013, "ID_TOOLS_RUNALLREPORTS")
                TranslateCommandBarItem(3040, "ID_TOOLS_ABORTIFNODATA")
                TranslateCommandBarItem(3041, "ID_TOOLS_CONTINUEIFNODATA")
                TranslateCommandBarItem(3014, "ID_TOOLS_CLEANPIVOTFIELDS")
                TranslateCommandBarItem(3015, "ID_TOOLS_CLEARREPORTHISTORY")
                TranslateCommandBarItem(3016, "ID_TOOLS_SYSTEMVARIABLES")
                TranslateCommandBarItem(3017, "ID_TOOLS_TENANTCACHE")

                ' The tenant cache view and clear items use 3042 and 3043, outside the run of tool
                ' IDs above them, so they are listed by ID rather than in sequence.
                TranslateCommandBarItem(3042, "ID_TOOLS_VIEWTENANTCACHE")
                TranslateCommandBarItem(3043, "ID_TOOLS_CLEARTENANTCACHE")

                TranslateCommandBarItem(3018, "ID_TOOLS_UNLOCKEXCEL")

        End Select

    End Sub


End Class
#End If
