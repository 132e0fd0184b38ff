' Hosts a date-dimension builder window with three areas: a configuration control, an editable
' public-holiday grid and a read-only view of the generated date table. The constructor stores the
' table name and server mode, and Load passes them to the configuration control. Each tab's grid
' is built again whenever its tab is selected. The holiday grid first makes sure its table exists.
' The date view is only built when the date table already exists, and a progress window follows
' the view's render events. The Help and About menu items pick their targets by whether the core
' executable sits in the parent of the assembly folder.
Imports FENVELIN.ALDTATYPE
Imports GARMEFEN
Imports GARMEFEN.Constants
Imports IXTABEX
Imports System.Reflection


Public Class frmDateDimBuilder

    ''' <summary>
    ''' Holiday grid; it is Nothing until the holidays tab is first selected, and each selection
    ''' replaces it with a new instance.
    ''' </summary>
    Private UcGrid1 As UcDataGrid
    Private ucDateDim As ucDateDimensionBuilder
    ''' <summary>
    ''' Declared WithEvents so the DataRenderProgress and DataRenderComplete handlers below receive
    ''' its render events.
    ''' </summary>
    Private WithEvents ucDateDimView As IXTABEX.UcDataGrid
    Public ConnectionString As String
    ''' <summary>
    ''' Progress window created lazily by the first render-progress event and closed at 100 percent
    ''' or on render completion.
    ''' </summary>
    Private mfrmProgLoadGrid As frmProBar
    Private mstrDateDimTableName As String
    Private mblnSQLServerMode As Boolean


    ''' <summary>
    ''' The table name "ixmerix_date_dim" selects the alternate holiday table name resource; any
    ''' other date table name uses the default one.
    ''' </summary>
    Private Function PublicHolidatTableName() As String

        If mstrDateDimTableName = "ixmerix_date_dim" Then

            Return My.Resources.PublicHolidayTableNameRaltaza
        Else
            Return My.Resources.PublicHolidayTableName
        End If
    End Function

    Private Sub frmDateDimBuilder_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' The table name and server mode are copied from the fields the constructor set, so
            ' the form must be built through New(DateDimTableName, SQLServerMode) before Load
            ' runs.
            ucDateDim = New ucDateDimensionBuilder
            ucDateDim.DateDimTableName = mstrDateDimTableName
            ucDateDim.SQLServerMode = mblnSQLServerMode
            pnlConfig.Controls.Add(ucDateDim)
            ucDateDim.ConnectionString = ConnectionString
            ucDateDim.Dock = DockStyle.Fill
            ucDateDim.Visible = True
            ' The label's design-time text is used as a format string whose {0} receives the date
            ' table name; this runs once per load.
            lblGenerate.Text = String.Format(lblGenerate.Text, mstrDateDimTableName)
            Me.CenterToScreen()

        Catch ex As Exception
            ErrorHandler.AppErrorHandle(ex, "", MessageBoxIcon.Exclamation, MessageBoxButtons.OK)

        End Try
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        Try
            UcGrid1.AddRow()

        Catch ex As Exception
            ErrorHandler.AppErrorHandle(ex, "", MessageBoxIcon.Exclamation, MessageBoxButtons.OK)

        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Try
            UcGrid1.DeleteSelectedRow(False, "Delete this Item?", "Delete Row")
        Catch ex As Exception
            ErrorHandler.AppErrorHandle(ex, "", MessageBoxIcon.Exclamation, MessageBoxButtons.OK)

        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Try
            UcGrid1.SaveGrid()
        Catch ex As Exception
            ErrorHandler.AppErrorHandle(ex, "", MessageBoxIcon.Exclamation, MessageBoxButtons.OK)

        End Try
    End Sub

    ''' <summary>
    ''' Both tab handlers are wired to SelectedIndexChanged, so each runs on every tab switch and
    ''' returns early unless its own tab is now selected.
    ''' </summary>
    Private Sub tabHolidays_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        ' The holiday grid is rebuilt each time the tab is selected so it reloads from the table;
        ' the old control is disposed first so panels do not stack grids. (Focus entering the
        ' page, as when the grid starts editing a row, must not rebuild it.)
        If TabControl1.SelectedTab IsNot tabHolidays Then Exit Sub
        If UcGrid1 IsNot Nothing Then
            UcGrid1.Dispose()
            UcGrid1 = Nothing
        End If

        Try

            ' The table must exist before the data source is created; a failure here skips
            ' building the grid, and the message is shown by the catch below.
            CreateHolidayTableIfNotExist(PublicHolidatTableName)

            UcGrid1 = New UcDataGrid
            pnlHolidays.Controls.Add(UcGrid1)
            UcGrid1.Dock = DockStyle.Fill
            UcGrid1.Visible = True
            Dim savConnectString As String
            savConnectString = ConnectionString
            Dim objHoliday As New ALPublicHoliday(savConnectString, PublicHolidatTableName)
            UcGrid1.Datasource = objHoliday
            ' Both grids use the StandardClone save mode; the Save button calls SaveGrid on the
            ' holiday grid only.
            UcGrid1.SaveMode = IXTABEX.UcDataGrid.SaveModeType.StandardClone
            UcGrid1.HighlightSelectedRow = False
            UcGrid1.AddColumn("Name", "", 180, "", UcDataGrid.ColumnDataType.ValTypeString, False)
            UcGrid1.AddColumn("Month", "Month", 100, "1", UcDataGrid.ColumnDataType.ValTypeInteger, False)
            UcGrid1.AddColumn("Day", "Day", 100, "1", UcDataGrid.ColumnDataType.ValTypeInteger, False)
            ' A Years value of 0 marks a holiday that applies to every year, as the column caption
            ' states.
            UcGrid1.AddColumn("Years", "Year (0 for All Years)", 100, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
            UcGrid1.RenderGrid()
        Catch ex As Exception
            ErrorHandler.AppErrorHandle(ex, "", MessageBoxIcon.Exclamation, MessageBoxButtons.OK)

        End Try
    End Sub

    Private Sub tabViewData_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        ' The previous view grid is disposed before the table check, so a failed check leaves the
        ' tab empty rather than showing stale data.
        If TabControl1.SelectedTab IsNot tabViewData Then Exit Sub

        If ucDateDimView IsNot Nothing Then
            ucDateDimView.Dispose()
            ucDateDimView = Nothing
        End If

        Try
            Dim objChkData As New FENVELIN.CData(ConnectionString)

            If Not objChkData.TableExists(mstrDateDimTableName) Then
                ' Throwing here sends the missing-table case through the same error dialog as any
                ' other failure; the Return after it stops the grid from being built.
                Throw New Exception("The Date Dimension table has not been created yet.")
            End If

        Catch ex As Exception
            ErrorHandler.AppErrorHandle(ex, "", MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
            Return
        End Try


        Try
            ucDateDimView = New UcDataGrid
            pnlViewDateDim.Controls.Add(ucDateDimView)
            With ucDateDimView
                ' The grid is added to the panel before columns are defined, and it is docked and
                ' shown only after RenderGrid, which raises the progress events handled further
                ' down.
                Dim objDateDim As New ALDateDim(ConnectionString, mstrDateDimTableName)
                .Datasource = objDateDim
                .SaveMode = IXTABEX.UcDataGrid.SaveModeType.StandardClone
                .HighlightSelectedRow = False
                .AddColumn("Datevalue", "Date", 80, "", UcDataGrid.ColumnDataType.ValTypeDate, True)
                .AddColumn("FinYear", "Fin Year", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("FinQuarter", "Fin Quarter", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("FinQuarterTxt", "Fin Quarter Txt", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("FinMonth", "Fin Period", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("FinMonthTxt", "Fin Period Txt", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("FinWeekOfYear", "Fin Week", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("FinDayOfYear", "Fin Day", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("CalendarYear", "Cal Year", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("CalendarQuarter", "Cal Quarter", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("CalendarQuarterTxt", "Cal Quarter Txt", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("CalendarMonthOfYear", "Cal Period", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("CalendarMonthOfYearTxt", "Cal Period Txt", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("MonthName", "Month Name", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("MonthNameShort", "Month Name Short", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("CalendarWeekOfYear", "Cal Week", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("CalendarDayOfYear", "Cal Day of Yr", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("CalendarDayOfMonth", "Cal Day of Month", 80, "", UcDataGrid.ColumnDataType.ValTypeInteger, False)
                .AddColumn("DayName", "Day Name", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("DayNameShort", "Day Name Short", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("PublicHoliday", "Is Public Holiday", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("PublicHolidayName", "Holiday Name", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .AddColumn("IsWeekDay", "Is Week Day", 80, "", UcDataGrid.ColumnDataType.ValTypeString, False)
                .RenderGrid()
                .Dock = DockStyle.Fill
                .Visible = True
            End With

        Catch ex As Exception
            ErrorHandler.AppErrorHandle(ex, "", MessageBoxIcon.Exclamation, MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Issues a CREATE script only when the table is missing, so repeated tab selections do nothing
    ''' to an existing table. The resource script is formatted with the table name as {0}; SQL
    ''' Server mode uses one script and the other mode uses the alternate one. Exceptions are
    ''' rethrown to the caller.
    ''' </summary>
    Public Sub CreateHolidayTableIfNotExist(ByVal PublicHolidayTableName As String)

        Dim objData As FENVELIN.CData
        Try
            objData = New FENVELIN.CData(ConnectionString)
            If Not objData.TableExists(PublicHolidayTableName) Then
                If mblnSQLServerMode = True Then
                    objData.ExecTransaction(String.Format(My.Resources.CreatePublicHolidayTable, PublicHolidayTableName))

                Else
                    objData.ExecTransaction(String.Format(My.Resources.CreatePublicHolidayTableRaltazaPervasive, PublicHolidayTableName))

                End If
            End If
            Return
        Catch ex As Exception
            Throw ex

        Finally
            objData = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closes the progress window if it is still open, for example when rendering ends before a 100
    ''' percent progress event arrives; errors are ignored.
    ''' </summary>
    Private Sub ucDateDimView_DataRenderComplete() Handles ucDateDimView.DataRenderComplete

        Try
            If mfrmProgLoadGrid IsNot Nothing Then
                mfrmProgLoadGrid.Dispose()
                mfrmProgLoadGrid = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ucDateDimView_DataRenderProgress(ByVal Percent As Long) Handles ucDateDimView.DataRenderProgress

        Try
            ' The first progress event creates and shows a 0 to 100 progress window; later events
            ' only update it.
            If mfrmProgLoadGrid Is Nothing Then
                mfrmProgLoadGrid = New frmProBar(0, 100)
                mfrmProgLoadGrid.Text = "Loading Date Dimension to Grid"
                mfrmProgLoadGrid.ProgressMessage = "Loading Date Records"
                mfrmProgLoadGrid.Show()
            End If

            If mfrmProgLoadGrid IsNot Nothing Then
                ' Values below 100 move the bar, and 100 or more closes the window, so a later
                ' completion event finds nothing to dispose.
                If Percent < 100 Then
                    mfrmProgLoadGrid.CurVal = Percent
                Else
                    mfrmProgLoadGrid.Dispose()
                    mfrmProgLoadGrid = Nothing
                End If
            End If
        Catch ex As Exception
            If mfrmProgLoadGrid IsNot Nothing Then
                ' On error the reference is cleared without disposing, so the next progress event
                ' opens a new window.
                mfrmProgLoadGrid = Nothing
            End If

        End Try
    End Sub

    Public Sub New(ByVal DateDimTableName As String, ByVal SQLServerMode As Boolean)

        ' This call is required by the designer.
        InitializeComponent()
        ' Load reads these two fields, so they must be set here before the form is shown.
        mstrDateDimTableName = DateDimTableName
        mblnSQLServerMode = SQLServerMode
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim Dir As String
        Dim Path As String

        Dir = AppDomain.CurrentDomain.BaseDirectory

        ' In the integrated layout the help file sits beneath the parent of the assembly folder.
        If IsIntegratedBuild() Then
            Dir = StripPathFromFile(getExecutingPath())
            Path = Dir & "\BIRES\HELP\en\Evdavia.chm"
        Else
            ' BaseDirectory ends in a backslash, which is removed first so the two LastIndexOf
            ' cuts each drop one folder. Example: "C:\A\B\bin\" becomes "C:\A\B\bin", then
            ' "C:\A\B", then "C:\A", giving "C:\A\Help\BX56Aeng.chm".
            Dir = Dir.Substring(0, Len(Dir) - 1)
            Dir = Dir.Substring(0, Dir.LastIndexOf("\"))
            Dir = Dir.Substring(0, Dir.LastIndexOf("\"))
            Path = Dir & "\Help\BX56Aeng.chm"
        End If

        If System.IO.File.Exists(Path) Then
            System.Diagnostics.Process.Start(Path)
        Else
            MessageBox.Show("Help file not found", "Date Dimension Builder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim objSplash As Object = Nothing

        Try
            If IsIntegratedBuild() Then
                'Load via BICORE
                Dim p As System.Diagnostics.Process
                ' The integrated build shows About by launching the core executable with the
                ' ABOUTINTEG argument, and blocks this window until that process exits.
                p = System.Diagnostics.Process.Start(GetCoreEXEPath(), "ABOUTINTEG")
                p.WaitForExit()

            Else
                ' Otherwise a late-bound COM object shows the About screen; the Finally block
                ' releases it whether or not the call succeeded.
                objSplash = CreateObject("AllaRixBI56.Application", "")
                objSplash.ShowAboutEvdavia()
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        Finally
            If Not objSplash Is Nothing Then
                ReleaseCOMObject(objSplash)
                GC.Collect()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Combines the parent of the assembly folder with the core executable name. Example: an
    ''' assembly folder of "C:\App\bin" gives "C:\App\BICORE.exe".
    ''' </summary>
    Private Function GetCoreEXEPath() As String
        Dim Dir As String
        Dir = StripPathFromFile(getExecutingPath())
        Return Dir & "BICORE.exe"
    End Function

    ''' <summary>
    ''' The integrated-build test is only whether that executable exists on disk, and it is checked
    ''' again on every call.
    ''' </summary>
    Private Function IsIntegratedBuild() As Boolean
        Return System.IO.File.Exists(GetCoreEXEPath())
    End Function

    ''' <summary>
    ''' ReleaseComObject drops one runtime-callable-wrapper reference and FinalReleaseComObject sets
    ''' the count to zero. ByRef lets this method set the caller's variable to Nothing.
    ''' </summary>
    Public Sub ReleaseCOMObject(ByRef objCOM As Object)
        If Not objCOM Is Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
            Runtime.InteropServices.Marshal.FinalReleaseComObject(objCOM)
            objCOM = Nothing
            GC.Collect()
        End If
    End Sub

    Private Sub AppErrorHandler(ByVal Message As String)
        MessageBox.Show(Message, "Date Dim Tool", MessageBoxButtons.OK, MessageBoxIcon.Hand)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Function getExecutingPath() As String
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).Replace("file:\", "")
    End Function

    ''' <summary>
    ''' Returns everything up to and including the last backslash, or an empty string when the path
    ''' has no backslash. Example: "C:\App\bin" is reversed to "nib\ppA\:C", cut at its first
    ''' backslash to "\ppA\:C", and reversed back to "C:\App\".
    ''' </summary>
    Public Function StripPathFromFile(FullPath As String) As String
        Dim intPos As Long
        Dim strPath As String
        strPath = StrReverse(FullPath)
        intPos = InStr(strPath, "\")
        If intPos > 0 Then
            strPath = Mid(strPath, intPos)
            strPath = StrReverse(strPath)
        Else
            strPath = ""
        End If
        StripPathFromFile = strPath
    End Function

    Private Function GetIntegratorComponent() As Object
        Dim obj As Object,
            Integratorobj As Object

        obj = CreateObject("Evdavia.NET.COM.Bridge", "")
        If Not obj Is Nothing Then
            ' The bridge object builds an integrator from the folder path, which must end in a
            ' backslash. The integrator loads and validates its licence library before it is
            ' returned; if the bridge is Nothing, the function returns Nothing.
            Integratorobj = obj.Integrator(GetDotNETDLLPath())
            Integratorobj.LoadLicenseIntegrationLibrary()
            Integratorobj.Validate()
            GetIntegratorComponent = Integratorobj
        End If
        obj = Nothing
    End Function

    Private Function GetDotNETDLLPath() As String
        Dim strPath As String

        ' This is the same parent folder used for the core executable, passed through WrapPath so
        ' it ends in a backslash.
        strPath = StripPathFromFile(getExecutingPath())
        strPath = WrapPath(strPath)
        Return strPath
    End Function

    Function WrapPath(Path As String) As String
        ' Appends a backslash only when the last character is not already one, so "C:\App" and
        ' "C:\App\" both give "C:\App\".
        Return Path & IIf(Path.Substring(Len(Path) - 1) = "\", "", "\")
    End Function
End Class
