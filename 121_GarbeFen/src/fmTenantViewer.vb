''' <summary>
''' Lets the user view and edit the tenant connection rows of one repository database in an IXTABEX
''' grid. On load it uses the path set from gStrRepositoryPath in the constructor. Failing that, it
''' asks the VALNEREX BICore repository manager for the catalogs it knows and lets the user pick
''' when there are several; without a path it warns and closes. BuildForm turns the path into a
''' connection string, binds a cTenantConnCache to the grid and lays out its columns. The Save and
''' Delete buttons then act on that grid.
''' </summary>
Public Class fmTenantViewer

    Private WithEvents UcGridMain As IXTABEX.UcDataGrid
    Private gSVDPath As String

    Public Property SVDPath() As String
        Get
            Return gSVDPath
        End Get
        Set(ByVal value As String)
            gSVDPath = value
        End Set
    End Property

    Private ReadOnly Property ConnectionString() As String
        Get
            ' A repository reached through an ODBC driver is named by its connection string; here a
            ' repository file is reached through the SQLite ODBC host.
            If SVDPath Like "Driver=*" Then Return SVDPath
            ' On Unix, backslashes become forward slashes, so C:\data\rep.db is passed as
            ' C:/data/rep.db. Other platforms open the file through the Jet OLE DB provider with a
            ' database password.
            If Environment.OSVersion.Platform = PlatformID.Unix Then Return "Driver=SQLite3;Database=" & SVDPath.Replace("\", "/")
            Return "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                        "Data Source=" & SVDPath & ";" _
                            & "Jet OLEDB:Database Password=<JET_DB_PASSWORD>;"

        End Get

    End Property

    ''' <summary>
    ''' Each call creates a new grid, but only when Refresh is False is that grid added to gbGrid.
    ''' </summary>
    Private Sub BuildForm(Optional ByVal Refresh As Boolean = False)

        Try

            Me.Text = My.Resources.FORM_HEADER_TEXT1
            btnClose.Text = My.Resources.BTNCLOSE
            btnDelete.Text = My.Resources.BTNDELETE
            btnSave.Text = My.Resources.BTNSAVE

            '-grid--------------------------------
            UcGridMain = New IXTABEX.UcDataGrid()

            If Not Refresh Then
                gbGrid.Controls.Add(UcGridMain)
            End If

            UcGridMain.Dock = DockStyle.Fill
            UcGridMain.Visible = True

            Dim lstrConnectionString As String
            ' The connection string is read once here; the bound entity and the name lookups it
            ' runs all use it.
            lstrConnectionString = ConnectionString
            'datasource
            Dim lObjTenantConnCache As cTenantConnCache
            lObjTenantConnCache = New cTenantConnCache(lstrConnectionString)
            UcGridMain.Datasource = lObjTenantConnCache
            'datagrid properties
            UcGridMain.SaveMode = 1
            UcGridMain.HighlightSelectedRow = True
            'datagrid columns
            UcGridMain.AddColumn("TenantName", My.Resources.COL_TENANTNAME, 80, "", IXTABEX.UcDataGrid.ColumnDataType.DataText, True)
            UcGridMain.AddColumn("ConnTypeName", My.Resources.COL_CONNTYPENAME, 150, "", IXTABEX.UcDataGrid.ColumnDataType.DataText, True)
            UcGridMain.AddColumn("DBServer", My.Resources.COL_DBSERVER, 150, "", IXTABEX.UcDataGrid.ColumnDataType.DataText, False)
            UcGridMain.AddColumn("DBCatalog", My.Resources.COL_DBCATALOG, 110, "", IXTABEX.UcDataGrid.ColumnDataType.DataText, False)
            UcGridMain.AddColumn("DBUId", My.Resources.COL_UID, 110, "", IXTABEX.UcDataGrid.ColumnDataType.DataText, False)
            UcGridMain.AddColumn("DBPswdNoAccess", My.Resources.COL_PSWD_NOACCESS, 100, "", IXTABEX.UcDataGrid.ColumnDataType.DataText, False)
            UcGridMain.RenderGrid()

            ' With no stored rows, the grid starts with one blank row.
            If UcGridMain.RowCount = 0 Then
                UcGridMain.AddRow()
            End If

        Catch ex As Exception
            Throw (ex)

        End Try
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SVDPath = gStrRepositoryPath

    End Sub

    Private Sub fmTenantViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim cancelled As Boolean
        Me.Icon = My.Resources.TenantViewer

        '1) if Repository path is not determined from parameter entered, check the current 
        'MAS90 Server Manager Repository List  

        If String.IsNullOrEmpty(Me.SVDPath) Then

            ' GetSVDPath reports a cancel of the chooser through its ByRef argument, and a cancel
            ' closes the form before any other check.
            Me.SVDPath = GetSVDPath(cancelled)
            If cancelled = True Then
                Me.Close()
                Exit Sub
            End If
        End If
        'If repository path is still empty, display error message. 

        If String.IsNullOrEmpty(Me.SVDPath) Then
            ' Reached when no path came from the constructor and the manager gave none, either
            ' because it found no catalogs or because its lookup failed.
            MsgBox(My.Resources.METADATA_PATH_NOT_SUPPLIED, MsgBoxStyle.Critical, My.Resources.GENERAL_MESSAGE_HEADER)
            Me.btnSave.Enabled = False
            Me.Close()
            Exit Sub
        End If

        Try
            ' BuildForm rethrows its errors, so a bad path or an unreachable database is shown
            ' here as a message and the form stays open.
            Call BuildForm()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.GENERAL_MESSAGE_HEADER)

        End Try

    End Sub

    Private Function GetSVDPath(ByRef Cancelled As Boolean) As String

        GetSVDPath = ""
        Dim lReposManager As Object
        Dim lAlprorep As Object
        Dim lstrDirList As New ArrayList()

        Cancelled = False

        'if MAS90 Server Manager was installed - attempt to extract the repository path 
        Try

            ' The repositories collection is walked from 1 to Count, and each repository's
            ' Connection.Catalog is collected as a candidate path.
            lReposManager = GetBICoreObject().Product(2).RepositoryManager
            'locate the repository information record in the repositories collection
            For i As Integer = 1 To lReposManager.RepositoriesCollection.Count
                lAlprorep = lReposManager.RepositoriesCollection.Item(i)
                lstrDirList.Add(lAlprorep.Connection.Catalog)
            Next
        Catch ex As Exception
            ' A failure partway through shows its message but keeps the catalogs gathered so far,
            ' so the choice below may run on a partial list.
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.GENERAL_MESSAGE_HEADER)
        End Try

        ' No catalogs returns an empty string and one catalog is used directly. Two or more open
        ' fmPopup, whose buttons offer only the first two.
        If lstrDirList.Count > 0 Then
            If lstrDirList.Count = 1 Then
                GetSVDPath = lstrDirList(0)
            Else
                Dim lfmPopup As New fmPopup(lstrDirList)

                lfmPopup.ShowDialog(Me)
                If lfmPopup.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    Cancelled = True
                Else
                    GetSVDPath = lfmPopup.SelectedPath
                End If
                lfmPopup = Nothing
            End If
        End If

    End Function

    Public Function GetBICoreObject() As Object
        GetBICoreObject = New VALNEREX.BICore
        GetBICoreObject.EntryPassword = "<BICORE_ENTRY_PASSWORD>"
    End Function

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            UcGridMain.SaveGrid()
            UcGridMain.RenderGrid()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.GENERAL_MESSAGE_HEADER)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            UcGridMain.DeleteSelectedRow(False, My.Resources.MSGDELETETEXT, My.Resources.MSGDELETEHEADER)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.GENERAL_MESSAGE_HEADER)
        End Try
    End Sub
End Class
