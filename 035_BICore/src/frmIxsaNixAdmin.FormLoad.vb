' Builds the admin window for whichever mode it is opened in. It switches on double buffering for
' the list views, builds the ribbon unless in property view, adds section column headers and fills
' the explorer list from the root node's cursor. It then sets the title, Close item and visible
' panes for each mode, selects the first explorer item, restores the saved pane split, and applies
' tooltips, localisation and menu-bar adjustments. Once cosmetic setup is done, failures jump to
' LoadErr, which sets ErrorsLoading and passes the error details to PushError. ImageToIcon turns a
' snap-in image into the window icon.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Imaging
Imports PLLIB.CReportDefinerToken
Imports PLLIB.CReportDefiner

Imports PLSERIAL.CSerialNumber

Partial Friend Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form
	
    Private Sub frmIxsaNixAdmin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Until error routing changes further down, any failing step (a missing style DLL, a
        ' reflection lookup, a theme call) is skipped and the next statement runs, so cosmetic
        ' setup never stops the form from loading.
        On Error Resume Next

        ' Set before anything else, so the flag is on even if later steps fail.
        mblnFormLoadHit = True

        OpenLoadingCover()

        ' DoubleBuffered is a protected member of Control, so it is reached through reflection
        ' with Instance and NonPublic flags; if the lookup finds nothing, oPI is Nothing and the
        ' step is skipped.
        Dim oPI As System.Reflection.PropertyInfo = lstExplore.GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

        If Not oPI Is Nothing Then oPI.SetValue(lstExplore, True, Nothing)


        ' Tried on the lstDisplay array object itself as well as on each element below; the same
        ' Nothing check covers a type without the property.
        oPI = lstDisplay.GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

        If Not oPI Is Nothing Then oPI.SetValue(lstDisplay, True, Nothing)

        Dim i As Integer


        ' UBound is the highest index of the control array, so the loop covers every element from
        ' 0 to UBound inclusive.
        For i = 0 To lstDisplay.UBound
            oPI = lstDisplay(i).GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

            If Not oPI Is Nothing Then oPI.SetValue(lstDisplay(i), True, Nothing)
        Next

        mnuAggregate.Text = GLL("APPLY_AGGREGATE")

        ' Property view is a passive mode with no ribbon; every other mode clears the command bars
        ' and rebuilds the actions and resource images from empty.
        If Mode <> enumModes.ePropertyView Then
            CommandBars.VisualTheme = XtremeCommandBars.XTPVisualTheme.xtpThemeRibbon

            CommandBars.Item(1).ShowExpandButton = False

            Call CommandBars.DeleteAll()

            Call CreateActions()

            ' The style library is looked for beside the executable; under the current error mode
            ' a missing file does not stop the load.
            Dim sPath As String = My.Application.Info.DirectoryPath & "\Styles\Office2010.dll"

            Const sINI = "Office2010Silver.ini"

            Call SetResourceImages(sPath, sINI)


            CommandBars.Actions.Action(2897).Enabled = True

        End If

        ' For non-Zoomable solutions imgCustomItems Images have to be sent back to avoid covering of controls - but after the buttons are defined

        If IsRibbonAsOpposedToOldToolbarInUse() Then

            ' With the ribbon the explorer panel goes behind other controls; with the old toolbar
            ' it is docked left, aligned with the list's top and brought to the front instead.
            picExplore.SendToBack()

        Else

            picExplore.Dock = DockStyle.Left

            lstExplore.Top = 0

            picExplore.Top = lstExplore.Top

            picExplore.BringToFront()


        End If
        ' UCase makes the language check case-insensitive, so a code of "en" or "EN" skips the
        ' resize and any other code triggers it.
        If IsBICore() Then
            SetAppIconBICore(mdiMain)

            PreparePropertyViewActionButtons()

            If UCase(GSesh("@LANGCODE@")) <> "EN" Then ResizeControlsForLangauge()

        Else
            SetAppIcon(moIxsaNixRootNode)
        End If


        ' From here on, errors are no longer ignored but routed to the LoadErr block at the end.
        On Error GoTo LoadErr


        ' after update of mdiMain
        mblnStillLoading = True

        mblnNonMDI = True

        ' Caption height is the outer height minus the client height, converted to twips; for
        ' example a 400-pixel form with a 370-pixel client area gives 30 pixels, which is 450
        ' twips at 96 DPI.
        FORM_CAPTION_HEIGHT = VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(Me.ClientRectangle.Height)

        ' The first cmdAdd button acts as the size template that BUTTON_HEIGHT and BUTTON_WIDTH
        ' hold for later layout code.
        BUTTON_HEIGHT = cmdAdd(0).Height
        BUTTON_WIDTH = cmdAdd(0).Width


        ' vista view?

        Call modGUIAPIExtensions.InitComctl32(1)
        Call SendMessage(lstExplore.Handle, 4150, New UIntPtr(32UL), New IntPtr(-1L))

        ' 4250 twips is about 283 pixels at 96 DPI (15 twips per pixel).
        chkField(0).Left = VB6.TwipsToPixelsX(4250)

        ' set up labels
        lblState.Text = TranslateCaption("This Report is Locked for Editing", "REPSTATE")

        ToolTip1.SetToolTip(lstDisplay(0), GLL("LISTDISPLAY_0_TOOLTIP"))
        ToolTip1.SetToolTip(cmdToggleSort, GLL("CMDTOGGLESORT"))
        ' Each initialisation step is preceded by a splash status message so progress stays
        ' visible during a long load.
        SplashStatus(GLL("STAT_LOADING_IMAGES"))
        InitialiseImages()
        SplashStatus(GLL("STAT_LOADING_MENUS"))
        InitialiseMenuAliases()
        SplashStatus(GLL("STAT_LOADING_LABELS"))
        InitialiseResStings()
        InitialiseMenus(False)

        lstExplore.Columns.Add(GLL("OBJ_OBJECT"))

        ' setup sections
        lstDisplay(0).Columns.Add(GLL("OBJ_COLUMNS"))       ' add column
        ' Each lstDisplay index is a section with its own fixed headers: index 0 gets two columns,
        ' 1 two, 2 three, 3 three and 4 four.
        lstDisplay(0).Columns.Add(GLL("OBJ_AGGS"))       ' add column

        lstDisplay(1).Columns.Add(GLL("OBJ_SORTS"))      ' add sorts
        lstDisplay(1).Columns.Add(GLL("OBJ_AGGS"))     ' add sorts: aggregate

        lstDisplay(2).Columns.Add(GLL("OBJ_FILTS"))
        lstDisplay(2).Columns.Add(GLL("OBJ_OPS"))
        lstDisplay(2).Columns.Add(GLL("OBJ_COMPARATOR"))

        lstDisplay(3).Columns.Add(GLL("OBJ_PARAM"))
        lstDisplay(3).Columns.Add(GLL("OBJ_OPS"))
        lstDisplay(3).Columns.Add(GLL("OBJ_DEF"))

        lstDisplay(4).Columns.Add(GLL("OBJ_AGG_FILT"))
        lstDisplay(4).Columns.Add(GLL("OBJ_AGGS"))
        lstDisplay(4).Columns.Add(GLL("OBJ_OPS"))
        lstDisplay(4).Columns.Add(GLL("OBJ_COMPARATOR"))

        ' Every section from index 5 up gets a single name column; if UBound is below 5 the loop
        ' does not run.
        For i = 5 To lstDisplay.UBound

            lstDisplay(i).Columns.Add(GLL("OBJ_NAME"))

        Next



        picAdmin.Visible = CBool(Mode = enumModes.eAdministrator And 0)

        ' Snap-in mode takes its title and closability from ISnapDetails when the root node
        ' implements it; otherwise a generic title is used and Close is always removed.
        If Mode = enumModes.eSnapIn Then
            If TypeOf moIxsaNixRootNode Is PLLIB.ISnapDetails Then
                With PLLIBICast_definst.CastXSnapDetails(moIxsaNixRootNode)
                    Me.Text = .Title
                    If .CanClose = False Then Call HideControlBoxMenu(Me.Handle.ToInt32(),
                     eControlBoxItems.SC_CLOSE)
                End With
            Else
                Me.Text = GLL("OBJ_SNAPIN")
                Call HideControlBoxMenu(Me.Handle.ToInt32(), eControlBoxItems.SC_CLOSE)
            End If
        End If


        ' set it to be a checkbox list if desired
        If TypeOf moIxsaNixRootNode Is PLLIB.ISelectable Then

            ' A root node that implements ISelectable turns the explorer into a checkbox list.
            lstExplore.CheckBoxes = True

        End If

        ' actives not passive mod
        If Mode <> enumModes.ePropertyView Then
            ' populate explorer list
            moIxsaNixRootNode.Refresh()
            ' The root node works as a cursor: Refresh, then walk with EOF and MoveNext, showing
            ' each top-level object in lstExplore with -1, 0 and no parent item.
            moIxsaNixRootNode.Level = 0

            Do While Not moIxsaNixRootNode.EOF
                Call ShowObject(moIxsaNixRootNode, -1, 0, lstExplore, Nothing)
                moIxsaNixRootNode.MoveNext()
            Loop

        End If

        If TypeOf moIxsaNixRootNode Is PLLIB.ISnapDetails Then

            ' Icon conversion runs with errors ignored, so an image that cannot be cast to a
            ' Bitmap leaves the current icon in place instead of jumping to LoadErr; normal
            ' routing is restored straight after.
            On Error Resume Next

            Icon = ImageToIcon(PLLIBICast_definst.CastXSnapDetails(moIxsaNixRootNode).Icon)

            On Error GoTo LoadErr

        End If
        ' set the title
        If Mode = enumModes.eRunRepots Then
            ' Each mode sets its own title; run-reports, OLAP, ETL and administrator modes also
            ' remove Close from the control menu so the window closes only from the File menu.
            Me.Text = GIntegrator.ReportManagerAlias

            ' remove Close button from control Menu (only closes from File menu)
            Call HideControlBoxMenu(Me.Handle.ToInt32(), eControlBoxItems.SC_CLOSE)

        ElseIf Mode = enumModes.eOLAPManager Then

            Me.Text = GIntegrator.OLAPManagerAlias

            ' remove Close button from control Menu (only closes from File menu)
            Call HideControlBoxMenu(Me.Handle.ToInt32(), eControlBoxItems.SC_CLOSE)

            ' interim mod change text of global menus
            mnuRun.Text = "Generate Cube"
            ' Replace swaps the localised report word in the lock label for the cube term; if that
            ' word is not in the label, the text is left unchanged.
            lblState.Text = Replace(lblState.Text, GLL("OBJ_REPORT"), GLL("OBJ_CUBE_DEF"))

        ElseIf Mode = enumModes.eETLManager Then

            Me.Text = GLL("OBJ_ETL_MANAGER")

            ' remove Close button from control Menu (only closes from File menu)
            Call HideControlBoxMenu(Me.Handle.ToInt32(), eControlBoxItems.SC_CLOSE)

            ' interim mod change text of global menus
            mnuRun.Text = GLL("STATE_EXECUTE")
            lblState.Text = Replace(lblState.Text, GLL("OBJ_REPORT"), GLL("OBJ_ETL_UNIT"))

        ElseIf Mode = enumModes.eHistory Then

            Me.Text = "History"

        ElseIf Mode = enumModes.ePropertyView Then

            ' Property view hides the explorer, status bar and toolbar; the toolbar height is also
            ' set to 0 so it takes no space, and OK/Cancel are shown instead.
            picExplore.Visible = False

            stsMain.Visible = False

            tlbMain.Visible = False
            tlbMain.Height = 0

            Me.Icon = UpgradeHelpers.System_Drawing_Image.ToIcon(imgToolbar.Images("mnuProperties"))

            Me.Text = GLL("OBJ_PROPERTIES")

            cmdCancel.Visible = True
            cmdOK.Visible = True


        ElseIf Mode = enumModes.eAdministrator Then

            Me.Text = GIntegrator.AdministratorAlias

            ' The admin panel on mdiMain is hidden when IsAllarixBI or IsBICore is true and shown
            ' in all other cases.
            If IsAllarixBI() Or IsBICore() Then
                ' hide these controls

                mdiMain.picShowAdmin.Visible = False

            Else

                mdiMain.picShowAdmin.Visible = True

            End If


            ' remove Close button from control Menu (only closes from File menu)
            Call HideControlBoxMenu(Me.Handle.ToInt32(), eControlBoxItems.SC_CLOSE)

        End If
        fraEdit.BorderStyle = BorderStyle.None
        fraScroll.BorderStyle = BorderStyle.None
        Call ClearPropertiesView()
        ' Cleared before the first item is selected below, so lstExplore_ItemClick runs with
        ' loading already marked finished.
        mblnStillLoading = False
        If Mode <> enumModes.eModeStatusWindow Then
            ' Except in status-window mode, the first explorer item is selected and the click
            ' handler is called directly with it, as if the user had clicked it; an empty list
            ' skips both.
            If lstExplore.Items.Count > 0 Then
                lstExplore.Items(0).Selected = True
                lstExplore_ItemClick(lstExplore.Items(0))
            End If
        End If


        If UseLNKFilesForShortcuts() Then
            mnuCreatePipFile.Text = GLL("ACT_CREATE_REPORT_SHORTCUT")
        Else
            If GSesh("SolutionID") > "" Then

                ' The PR1 placeholder becomes the localised file term built from SolutionID, then
                ' a trailing " File" (5 characters) is cut, so a caption ending "XYZ File" ends
                ' "XYZ".
                mnuCreatePipFile.Text = Replace(mnuCreatePipFile.Text, "PR1", GLL("OBJ_PR_FILE", GSesh("SolutionID")))
                If VB.Right(mnuCreatePipFile.Text, 5) = " File" Then mnuCreatePipFile.Text = VB.Left(mnuCreatePipFile.Text, Len(mnuCreatePipFile.Text) - 5)
            End If

        End If

        ' see if a percentage has been set for left pane used last time by user
        LeftPanePercent = IIf(IsNothing(modIxsaNixAdmin.GetScreenSetting("LastScreenSplit")),
                              0.22,
                              modIxsaNixAdmin.GetScreenSetting("LastScreenSplit"))

        ' make controls pretty

        ToolTip1.SetToolTip(cmdUpdate, GLL("SAVE_CHANGES_TOOLTIP"))
        ' The cmdAdd, cmdUp, cmdRemove and cmdDown arrays each get tooltips for indices 0 to 16,
        ' with resource keys following the index pattern; cmdCustCmd gets one for index 0 only.
        ToolTip1.SetToolTip(cmdAdd(0), GLL("CMADD_0_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(1), GLL("CMADD_1_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(2), GLL("CMADD_2_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(3), GLL("CMADD_3_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(4), GLL("CMADD_4_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(5), GLL("CMADD_5_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(6), GLL("CMADD_6_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(7), GLL("CMADD_7_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(8), GLL("CMADD_8_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(9), GLL("CMADD_9_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(10), GLL("CMADD_10_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(11), GLL("CMADD_11_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(12), GLL("CMADD_12_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(13), GLL("CMADD_13_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(14), GLL("CMADD_14_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(15), GLL("CMADD_15_TOOLTIP"))
        ToolTip1.SetToolTip(cmdAdd(16), GLL("CMADD_16_TOOLTIP"))

        ToolTip1.SetToolTip(cmdUp(0), GLL("CMDUP_0_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(1), GLL("CMDUP_1_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(2), GLL("CMDUP_2_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(3), GLL("CMDUP_3_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(4), GLL("CMDUP_4_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(5), GLL("CMDUP_5_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(6), GLL("CMDUP_6_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(7), GLL("CMDUP_7_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(8), GLL("CMDUP_8_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(9), GLL("CMDUP_9_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(10), GLL("CMDUP_10_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(11), GLL("CMDUP_11_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(12), GLL("CMDUP_12_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(13), GLL("CMDUP_13_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(14), GLL("CMDUP_14_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(15), GLL("CMDUP_15_TOOLTIP"))
        ToolTip1.SetToolTip(cmdUp(16), GLL("CMDUP_16_TOOLTIP"))

        ToolTip1.SetToolTip(cmdRemove(0), GLL("CMDREMOVE_0_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(1), GLL("CMDREMOVE_1_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(2), GLL("CMDREMOVE_2_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(3), GLL("CMDREMOVE_3_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(4), GLL("CMDREMOVE_4_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(5), GLL("CMDREMOVE_5_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(6), GLL("CMDREMOVE_6_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(7), GLL("CMDREMOVE_7_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(8), GLL("CMDREMOVE_8_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(9), GLL("CMDREMOVE_9_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(10), GLL("CMDREMOVE_10_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(11), GLL("CMDREMOVE_11_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(12), GLL("CMDREMOVE_12_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(13), GLL("CMDREMOVE_13_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(14), GLL("CMDREMOVE_14_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(15), GLL("CMDREMOVE_15_TOOLTIP"))
        ToolTip1.SetToolTip(cmdRemove(16), GLL("CMDREMOVE_16_TOOLTIP"))

        ToolTip1.SetToolTip(cmdCustCmd(0), GLL("CMDCUSTOMCMD_TOOLTIP"))

        ToolTip1.SetToolTip(cmdDown(0), GLL("CMDDOWN_0_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(1), GLL("CMDDOWN_1_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(2), GLL("CMDDOWN_2_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(3), GLL("CMDDOWN_3_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(4), GLL("CMDDOWN_4_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(5), GLL("CMDDOWN_5_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(6), GLL("CMDDOWN_6_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(7), GLL("CMDDOWN_7_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(8), GLL("CMDDOWN_8_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(9), GLL("CMDDOWN_9_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(10), GLL("CMDDOWN_10_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(11), GLL("CMDDOWN_11_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(12), GLL("CMDDOWN_12_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(13), GLL("CMDDOWN_13_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(14), GLL("CMDDOWN_14_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(15), GLL("CMDDOWN_15_TOOLTIP"))
        ToolTip1.SetToolTip(cmdDown(16), GLL("CMDDOWN_16_TOOLTIP"))

        ' make resize re-center stuff

        frmIxsaNixAdmin_Resize(Me, New System.EventArgs())

        ' set up admin backcolour

        Me.lstExplore.BackColor = ColorTranslator.FromOle(GSesh("ExplorerColor"))


        SplashStatus(GLL("STAT_SET_LOCALE"))

        LocaliseButtonCaptions()

        ' Reached only when no error has jumped to LoadErr, which sets the flag to True instead.
        ErrorsLoading = False

        If IsRibbonAsOpposedToOldToolbarInUse() Then

            ' With the ribbon and more than one admin form in memory, the menu bar is hidden
            ' unless the title contains "Community" or "History"; InStr returns 0 when the text is
            ' absent, and CompareMethod.Text ignores case.
            If GetIxsaNixAdminFormsInMemory() > 1 Then

                Dim ColonPos1, ColonPos2 As Short

                ColonPos1 = CType(InStr(1, Me.Text, "Community", CompareMethod.Text), Short)
                ColonPos2 = CType(InStr(1, Me.Text, "History", CompareMethod.Text), Short)
                If ColonPos1 < 1 And ColonPos2 < 1 Then


                    CommandBars.ActiveMenuBar.Visible = False


                End If
            End If
        End If

        If IsRibbonAsOpposedToOldToolbarInUse() Then

            ' Runs after the hide step above, so MoveMenuUp is called only when a menu bar exists
            ' and is still visible.
            If Not CommandBars.ActiveMenuBar Is Nothing AndAlso CommandBars.ActiveMenuBar.Visible = True Then

                MoveMenuUp()

            End If

            ' FindControl searches recursively; each of the two controls is disabled only if
            ' found, so a missing one is skipped.
            If CommandBars.FindControl(Nothing, 3017S, Nothing, True) IsNot Nothing Then
                CommandBars.FindControl(Nothing, 3017S, Nothing, True).Enabled = False
            End If
            If CommandBars.FindControl(Nothing, 4037S, Nothing, True) IsNot Nothing Then
                CommandBars.FindControl(Nothing, 4037S, Nothing, True).Enabled = False
            End If
        End If
        ' Leaves before LoadErr so the error block runs only after a jump.
        Exit Sub

' The Err fields are copied into locals first, so PushError receives them even if it alters Err,
' and they are written back afterwards for inspection.
LoadErr:
        Dim mlngErrorNumber As Integer
        Dim mstrErrorSource As String
        Dim mstrErrorDescription As String
        Dim mstrErrorHelpFile As String
        Dim mstrErrorHelpFileContext As String

        ErrorsLoading = True

        With Err

            ' set locals
            mlngErrorNumber = .Number
            mstrErrorSource = .Source
            mstrErrorDescription = .Description
            mstrErrorHelpFile = .HelpFile
            ' HelpContext is numeric but is stored in a String local, which Option Strict Off
            ' allows through implicit conversion.
            mstrErrorHelpFileContext = Err.HelpContext

            ' push error for those who can catch it
            Call PushError(mlngErrorNumber, mstrErrorSource, mstrErrorDescription, mstrErrorHelpFile, mstrErrorHelpFileContext)

            ' restore for debug
            Err.HelpFile = mstrErrorHelpFile
            Err.Description = mstrErrorDescription
            Err.Source = mstrErrorSource
            Err.Number = mlngErrorNumber

        End With

    End Sub

    ''' <summary>
    ''' The image is cast to Bitmap, so any other Image type throws an InvalidCastException;
    ''' GetHicon creates an unmanaged handle that Icon.FromHandle wraps without owning. The clone is
    ''' returned to the caller, the temporary wrapper is disposed, and the handle is destroyed in
    ''' Finally even when cloning throws.
    ''' </summary>
    Private Function ImageToIcon(ByVal image As Image) As Icon

        Dim bmp As Bitmap = CType(image, Bitmap)
        Dim iconHandle As System.IntPtr = bmp.GetHicon()
        Try
            Using tmpIcon As Icon = System.Drawing.Icon.FromHandle(iconHandle)
                Return CType(tmpIcon.Clone(), Icon)
            End Using
        Finally
            ' The handle is a Windows icon handle only on Windows.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(iconHandle)
        End Try

    End Function

    ''' <summary>
    ''' Win32 call that releases the icon handle created by GetHicon.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As System.IntPtr) As Boolean

End Class
