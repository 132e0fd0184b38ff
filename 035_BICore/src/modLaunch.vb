Option Strict Off
Option Explicit On

''' <summary>
''' Starting the core's other modules, outside programs, documents and web pages; hooking a
''' property add-in onto the administrator's edit panel; small window helpers.
''' </summary>
Module modLaunch

    ''' <summary>
    ''' The dialogs' Vista message hook: the windows need none under .NET's own message loop.
    ''' </summary>
    Public Sub HookAttach()
    End Sub

    Public Sub HookDetach()
    End Sub

    Public Function IsThisWinVista() As Boolean
        Return IsThisWinVistaOrLater()
    End Function

    Public Function AppVersion() As String
        Return My.Application.Info.Version.ToString()
    End Function

    Public Function GetMajorMinorAssemblyVersion() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
    End Function

    ''' <summary>
    ''' The argument in the wrapper (a quote), unless it is wrapped already.
    ''' </summary>
    Public Function WrapCommandArg(ByVal Arg As String, ByVal Wrapper As String) As String
        If Left(Arg, Len(Wrapper)) = Wrapper And Right(Arg, Len(Wrapper)) = Wrapper And Len(Arg) > 1 Then Return Arg
        Return Wrapper & Arg & Wrapper
    End Function

    ''' <summary>
    ''' Starts a command line; returns 0, or the error number when it could not start.
    ''' </summary>
    Public Function Launch(ByVal CommandLine As String, ByVal WindowStyle As AppWinStyle) As Integer
        On Error Resume Next
        Shell(CommandLine, WindowStyle)
        Return Err.Number
    End Function

    ''' <summary>
    ''' Starts the core again with the module's command line (mode prefix and its arguments).
    ''' </summary>
    Public Sub LaunchModuleWithcommandLineParameters(ByVal Prefix As String, ByVal Parameters As String)
        Launch(WrapCommandArg(WrapPath(My.Application.Info.DirectoryPath) & GetEvdaviaEXEPAth(), """") & " " & Trim(Prefix & " " & Parameters), AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Starts a maintenance command; Windows asks for elevation itself where the program's
    ''' manifest wants it, so it is a plain launch that reports a failure.
    ''' </summary>
    Public Sub LaunchModuleWithAttemptedElevationForVista(ByVal Mode As eVistaElavateModes, ByVal Wait As Boolean, ByVal CommandLine As String)
        If Wait Then
            ShellAndWait(CommandLine, AppWinStyle.NormalFocus)
        ElseIf Launch(CommandLine, AppWinStyle.NormalFocus) <> 0 Then
            GLOB.AXLentAdmin.Errors("CANT_LAUNCH").RaiseMe(New Object() {CommandLine})
        End If
    End Sub

    Public Sub LaunchOLAPModule()
        LaunchModuleWithcommandLineParameters("OLAP", "")
    End Sub

    Public Sub LaunchETLModule()
        LaunchModuleWithcommandLineParameters("ETL", "")
    End Sub

    Public Sub LaunchDirectQueryModule()
        LaunchModuleWithcommandLineParameters("QUERY", "")
    End Sub

    Public Sub LaunchRQManagerModule()
        LaunchModuleWithcommandLineParameters("RMNG", "")
    End Sub

    Public Sub LaunchLicenseManager()
        LaunchModuleWithcommandLineParameters("LICMAN", "")
    End Sub

    ''' <summary>
    ''' The update tool: the core's UPDATES mode; NoReview skips the review of what is offered.
    ''' </summary>
    Public Sub LaunchUpdateTool(ByVal NoReview As Boolean)
        LaunchModuleWithcommandLineParameters("UPDATES", IIf(NoReview, "-NOREVIEW", ""))
    End Sub

    ''' <summary>
    ''' The Pervasive connection manager of the server, beside the core.
    ''' </summary>
    Public Sub LaunchPVSConnMngr(ByVal Server As String)
        LaunchModuleWithAttemptedElevationForVista(eVistaElavateModes.eLaunchBackup, False, WrapCommandArg(WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE", """") & " PVSCONNMGR " & Server)
    End Sub

    ''' <summary>
    ''' Runs a report (or a group) in a new core process, waiting for it when asked.
    ''' </summary>
    Public Sub ShellReport(ByVal ReportID As Integer, ByVal Wait As Boolean, ByVal Unattended As Boolean, ByVal IsGroup As Boolean)
        Dim strCmd As String = WrapCommandArg(WrapPath(My.Application.Info.DirectoryPath) & GetEvdaviaEXEPAth(), """") & " " & IIf(IsGroup, "-G", "-R") & IIf(Unattended, "U", "") & ReportID
        If Wait Then ShellAndWait(strCmd, AppWinStyle.NormalFocus) Else Launch(strCmd, AppWinStyle.NormalFocus)
    End Sub

    Public Function ShellAndWaitII(ByVal CommandLine As String) As Integer
        Return ShellAndWait(CommandLine, AppWinStyle.Hide)
    End Function

    ''' <summary>
    ''' Opens a file or a web address with what the system associates with it.
    ''' </summary>
    Public Sub ShellToFileIntelligent(ByVal FileOrURL As String)
        System.Diagnostics.Process.Start(FileOrURL)
    End Sub

    ''' <summary>
    ''' Opens the file by its association; when missing, the file of the alternative extension.
    ''' </summary>
    Public Sub ShellFileByAssosciation(ByVal FileName As String, ByVal Extension As String, ByVal AlternativeExtension As String)
        If Not DoesFileExist(FileName) Then FileName = Left(FileName, Len(FileName) - Len(Extension)) & AlternativeExtension
        ShellToFileIntelligent(FileName)
    End Sub

    ''' <summary>
    ''' Starts the program with its arguments in the folder; 0 when it could not start, else its exit code plus one.
    ''' </summary>
    Public Function ShellExecuteLaunchAndWait(ByVal Program As String, ByVal Arguments As String, ByVal Folder As String) As Integer
        Try
            Dim oProc As System.Diagnostics.Process = System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(Program, Arguments) With {.WorkingDirectory = Folder})
            oProc.WaitForExit()
            Return oProc.ExitCode + 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Sub SellExecuteLaunch(ByVal Program As String, ByVal Arguments As String, ByVal WindowStyle As String)
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(Program, Arguments) With {.WindowStyle = IIf(CInt(WindowStyle) = 0, System.Diagnostics.ProcessWindowStyle.Hidden, System.Diagnostics.ProcessWindowStyle.Normal)})
    End Sub

    ''' <summary>
    ''' Shows the page in the browser control when there is one, else in the system's browser.
    ''' </summary>
    Public Sub ShellAttempt(ByVal Browser As Object, ByVal URL As String)
        If Browser Is Nothing Then
            ShellToFileIntelligent(URL)
        Else
            Browser.Navigate(URL)
        End If
    End Sub

    ''' <summary>
    ''' Writes a shortcut (.url file) in the folder that starts the target with the parameters.
    ''' </summary>
    Public Sub Create_ShortCut(ByVal Target As String, ByVal Folder As String, ByVal Name As String, ByVal Parameters As String)
        If Name = "" Then Name = IO.Path.GetFileNameWithoutExtension(Target) & " " & Parameters
        IO.File.WriteAllText(WrapPath(Folder) & Name & ".url", "[InternetShortcut]" & vbCrLf & "URL=file:///" & Replace(Target, "\", "/") & vbCrLf & "Arguments=" & Parameters & vbCrLf)
    End Sub

    ''' <summary>
    ''' Whether the address answers (a HEAD request).
    ''' </summary>
    Public Function IsInternetOn(ByVal URL As String) As Boolean
        Try
            Dim oReq As System.Net.WebRequest = System.Net.WebRequest.Create(URL)
            oReq.Method = "HEAD"
            oReq.Timeout = 5000
            oReq.GetResponse().Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks for the proxy server (address:port, empty for none) and keeps it in the settings
    ''' the downloads read.
    ''' </summary>
    Public Sub SetInternetProxySettings(ByVal Owner As Object)
        Dim strProxy As String = InputBox(GLL("PROMPT_PROXY_SERVER"), gstrSystemName, CStr(MapNull(GAPP("ProxyServer", "Internet"), "")))
        GAPP.SaveSetting("ProxyServer", strProxy, "Internet")
        GSesh.Item("ProxyServer") = strProxy
    End Sub

    ''' <summary>
    ''' Makes a control a link: the tooltip shows the address, the Tag holds it for LaunchWebPage.
    ''' </summary>
    Public Sub HyperlinkControlToEvdavia(ByVal oCtrl As Control, ByVal Tip As ToolTip, Optional ByVal SubPage As String = "", Optional ByVal Domain As String = "www.evdavia.net")
        Dim strAddress As String = Domain
        If SubPage > "" Then strAddress = strAddress & "/" & SubPage
        If LCase(Left(strAddress, 4)) <> "http" Then strAddress = "http://" & strAddress
        Tip.SetToolTip(oCtrl, strAddress)
        oCtrl.Cursor = Cursors.Hand
        oCtrl.Tag = strAddress
    End Sub

    ''' <summary>
    ''' Hooks the add-in (e.g. the join tool) onto the administrator's edit panel, editing the
    ''' control; Launch shows it at once.
    ''' </summary>
    Public Sub HookPropertyAddInV2(ByVal AddIn As Object, ByVal frm As frmIxsaNixAdmin, ByVal AffectControl As Control, ByVal Launch As Boolean)
        AddIn.ParentForm = frm
        AddIn.AffectControl = AffectControl
        AddIn.ParentHWND = frm.Handle.ToInt32
        If Launch Then AddIn.LaunchHook()
    End Sub

    ''' <summary>
    ''' Takes the hooked add-in off the form; True when one was hooked.
    ''' </summary>
    Public Function UnHookPropertyAddIn(ByVal frm As frmIxsaNixAdmin) As Boolean
        If frm Is Nothing OrElse frm.HookedPropertyObject Is Nothing Then Return False
        frm.HookedPropertyObject.UnHook()
        frm.HookedPropertyObject = Nothing
        Return True
    End Function

    Public Function IsFormLoaded(ByVal FormName As String) As Boolean
        For Each frm As Form In My.Application.OpenForms
            If frm.Name = FormName Then Return True
        Next
        Return False
    End Function

    Public Sub IPictureDispToFormIcon(ByVal Picture As Object, ByVal frm As Form)
        Dim img As Image = IIf(TypeOf Picture Is Image, Picture, VB6.Support.IPictureDispToImage(Picture))
        frm.Icon = Icon.FromHandle(New Bitmap(img).GetHicon())
    End Sub

    ''' <summary>
    ''' Sizes each column of the list to its widest text (header included).
    ''' </summary>
    Public Sub lvAutosizeControl(ByVal lstX As ListView)
        lstX.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        For Each col As ColumnHeader In lstX.Columns
            Dim lngContent As Integer = col.Width
            col.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            If col.Width < lngContent Then col.Width = lngContent
        Next
    End Sub

    Public Sub IndentItem(ByVal oItem As ListViewItem, ByVal lstX As ListView, ByVal Level As Integer)
        oItem.IndentCount = Level
    End Sub

    ''' <summary>
    ''' A list of the items to choose from; the chosen items, or Nothing when cancelled.
    ''' </summary>
    Public Function GetSelectedPopup(ByVal Items As Object, ByVal MultiSelect As Boolean, ByVal Descriptive As String, ByVal Owner As Object, ByVal ParentHWND As Integer, Optional ByVal Sorted As Boolean = False, Optional ByVal DefaultIndex As Integer = 0) As Object
        Dim frm As New Form With {.Text = Descriptive, .FormBorderStyle = FormBorderStyle.FixedDialog, .ClientSize = New Size(260, 230), .StartPosition = FormStartPosition.CenterParent}
        Dim lst As New ListBox With {.Bounds = New Rectangle(5, 5, 250, 185), .Sorted = Sorted, .SelectionMode = IIf(MultiSelect, SelectionMode.MultiExtended, SelectionMode.One)}
        Dim cmdOk As New Button With {.Text = "OK", .Bounds = New Rectangle(180, 198, 75, 25), .DialogResult = DialogResult.OK}
        For Each vItem As Object In Items
            lst.Items.Add(vItem)
        Next
        If lst.Items.Count > DefaultIndex Then lst.SelectedIndex = DefaultIndex
        frm.Controls.AddRange(New Control() {lst, cmdOk})
        frm.AcceptButton = cmdOk
        GetSelectedPopup = Nothing
        If frm.ShowDialog(TryCast(Owner, IWin32Window)) = DialogResult.OK And lst.SelectedItems.Count > 0 Then
            Dim aRet(lst.SelectedItems.Count - 1) As Object
            lst.SelectedItems.CopyTo(aRet, 0)
            GetSelectedPopup = aRet
        End If
        frm.Dispose()
    End Function

    ''' <summary>
    ''' The text file's lines to choose one from; the chosen line, or Nothing.
    ''' </summary>
    Public Function UserSelectValueFromTextFile(ByVal FileName As String, ByVal Title As String) As Object
        If Not DoesFileExist(FileName) Then Return Nothing
        Return GetSelectedPopup(IO.File.ReadAllLines(FileName), False, Title, Nothing, 0)
    End Function

    ''' <summary>
    ''' Shows the text in a read-only window under the title.
    ''' </summary>
    Public Sub ShowTextReport(ByVal Text As String, ByVal Title As String)
        Dim frm As New Form With {.Text = Title, .Size = New Size(600, 400), .StartPosition = FormStartPosition.CenterScreen}
        frm.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = Text})
        frm.Show()
    End Sub

End Module
