''' <summary>
''' Loads every row of the groups table, ordered by name then id, into a DataSet and exposes it as a
''' forward/backward cursor through IBrowsable. Refresh fills the data and resets the cursor to row
''' 0. MoveFirst, MoveNext and SSeek then move an integer index over the DataView, while ID, Name
''' and raw_data read the row at that index. When secure mode is on in GConfig, CSecurity reports
''' security on, and UseSecurity was set, Refresh drops rows that the login given by LoginID may not
''' use, checked through a COM authorization object, so LoginID and UseSecurity must be set before
''' Refresh. The constructors make sure the shared GConfig exists, because the load query takes its
''' connection string from it.
''' </summary>
Friend Class CGroup
	Inherits IPassesInConnectionString
	Implements IBrowsable

	Private daDataAdapter As System.Data.OleDb.OleDbDataAdapter
	Private dsDataSet As DataSet
	Private dvData As DataView
	''' <summary>
	''' Index into dvData: Count means past the end (EOF), and MovePrevious from 0 or MoveLast on an
	''' empty view leaves it at -1.
	''' </summary>
	Private miCurrRow As Integer
	Private moChildren As IBrowsable

	''' <summary>
	''' Kept in a field, but Refresh disposes the command and its connection once loading is done.
	''' </summary>
	Private loadCommand As System.Data.OleDb.OleDbCommand
	Private moParent As IBrowsable
	Private mlngLoginID As Long
	Private mblnUseSecurity As Boolean

	''' <summary>
	''' Each call builds a new adapter and DataSet and disposes the previous view, so the cursor
	''' always restarts at row 0 on freshly read data.
	''' </summary>
	Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
		daDataAdapter = New System.Data.OleDb.OleDbDataAdapter
		If Not dvData Is Nothing Then
			dvData.Dispose()
			dvData = Nothing
		End If
		miCurrRow = 0

		With daDataAdapter
			Try
				' GetLoadCommand supplies a new, closed connection; Fill opens it for the read and
				' closes it again, and the Finally block then disposes connection, command and
				' adapter while the filled DataSet survives.
				.SelectCommand = GetLoadCommand()

				dsDataSet = New DataSet
				.Fill(dsDataSet, "groups")
				With dsDataSet.Tables("groups")

                    ' AndAlso evaluates left to right, so CSecurity is only created and queried
                    ' when secure mode is on; because mblnUseSecurity is tested last,
                    ' CheckSecurityOn still runs when UseSecurity is False.
                    If GConfig.SecureMode AndAlso (New CSecurity(Me.ConnectionString)).CheckSecurityOn() AndAlso mblnUseSecurity Then
                        ' LoginID is stored as Long but passed as Integer, so a value outside the
                        ' Integer range raises an overflow here; rows are removed before the view
                        ' is taken so that they never appear in it.
                        RemoveDeniedFolders(mlngLoginID)
                    End If

					dvData = .DefaultView
				End With

			Catch ex As System.Exception

				Throw ex

			Finally
				' SelectCommand is still Nothing if GetLoadCommand threw, so each level is checked
				' before disposing.
				If Not daDataAdapter.SelectCommand Is Nothing Then
					If Not daDataAdapter.SelectCommand.Connection Is Nothing Then
						daDataAdapter.SelectCommand.Connection.Dispose()
					End If
					daDataAdapter.SelectCommand.Dispose()
				End If

				daDataAdapter.Dispose()

			End Try

		End With

	End Sub

    ''' <summary>
    ''' Members after ConnectionType count up by one, so Folder is 5, the type RemoveDeniedFolders
    ''' passes to the authorization manager.
    ''' </summary>
    Public Enum eMetaDataObjectType
        ConnectionType = 1
        Connection
        Container
        Expression
        Folder
        Report
        ReportEntity
        Root
        AdminRoot
        AdminConnection
        AdminContainer
        AdminConnType
    End Enum


    ''' <summary>
    ''' Codes are grouped in hundreds per object kind (101xx reports, 102xx folders, up to 109xx
    ''' admin connection types), and the xx01 member of each group is its All action.
    ''' </summary>
    Public Enum eSecuredActions

        ReportAll = 10101
        ReportOpen = 10102
        ReportEdit = 10103
        ReportDelete = 10104
        ReportMove = 10105
        ReportCopy = 10106
        ReportUse = 10107
        ReportHistory = 10108
        ReportExport = 10109
        ReportEditTemplate = 10110

        FolderAll = 10201
        FolderOpen = 10202
        FolderAddChildren = 10203
        FolderEdit = 10204
        FolderDelete = 10205
        FolderUse = 10206

        CntUseInReport = 10301
        CntSelectForReport = 10302

        ConnUseInReport = 10401

        RootAll = 10501
        RootOpen = 10502
        RootAddChildren = 10503
        RootToggleOutputMode = 10504

        AdminRootAll = 10601
        AdminRootOpen = 10602
        AdminRootAddChildren = 10603
        AdminRootEdit = 10604
        AdminRootLicenseMngr = 10605
        AdminRootMetaBaseUpd = 10606
        AdminRootCommunity = 10607
        AdminRootConfigRender = 10608
        AdminRootMngLogs = 10609

        AdminConnall = 10701
        AdminConnOpen = 10702
        AdminConnAddChildren = 10703
        AdminConnEdit = 10704
        AdminConnDelete = 10705
        AdminConnMove = 10706
        AdminConnCopy = 10707
        AdminConnUse = 10708
        AdminConnImportReport = 10709

        AdminCntAll = 10801
        AdminCntOpen = 10802
        AdminCntAddChildren = 10803
        AdminCntEdit = 10804
        AdminCntDelete = 10805
        AdminCntMove = 10806
        AdminCntCopy = 10807
        AdminCntUse = 10808

        AdminConnTypeAll = 10901
        AdminConnTypeOpen = 10902
        AdminConnTypeAddChildren = 10903
        AdminConnTypeEdit = 10904
        AdminConnTypeDelete = 10905
        AdminConnTypeCreateMBFile = 10905


    End Enum
	

    Public Enum enumGroupEntities
        eReport = 1
    End Enum

    Public Enum enumReportTypes
        eNormalReport = 0
        eConsolidationReport = -1
        eSubQueryReport = 2
        eUnionReport = 3
        eCubeReport = 4
        eCubeDef = 5
        eExcelLinkReport = 6
        eETLDataPump = 7
        eETLScript = 8
        eETLDBCloner = 9
        eETLUnion = 10
    End Enum
 
	''' <summary>
	''' ByRef lets the caller's variable be set to Nothing, and the Nothing check lets a Finally
	''' block call this on objects whose creation never happened.
	''' </summary>
	Public Sub ReleaseCOMObject(ByRef objCOM As Object)
		If Not objCOM Is Nothing Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
			'This line of code is required if used within Excel VBA (see help for more details)
			System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCOM)
			objCOM = Nothing
		End If
	End Sub

    ''' <summary>
    ''' Remove folders from Top level group that the user does not have View access to
    ''' </summary>
    ''' <param name="LogId"></param>
    ''' <remarks></remarks>
    Public Sub RemoveDeniedFolders(ByVal LogId As Integer)

        Dim obwrapper As Object
        Dim obauthmgr As Object
        ' An upper bound of 1 gives two elements, indexes 0 and 1, filled just below.
        Dim lsecActions(1) As eSecuredActions
        Dim drRow As DataRow
        Dim i As Integer
        'Remove restricted folders from the list
        Try

            lsecActions(0) = eSecuredActions.FolderAll
            lsecActions(1) = eSecuredActions.FolderUse



            ' Late-bound COM calls by ProgID; the wrapper hands out the authorization manager,
            ' which is initialised with the configured connection string, the login id and the
            ' Folder object type.
            obwrapper = CreateObject("ALWrapper.cGeneral")
            obauthmgr = obwrapper.GetPLSEC
            obauthmgr.Initialise(GConfig.SVDConnectionString, LogId, eMetaDataObjectType.Folder)

            ' Walks from the last row to the first so that index i still points at an unvisited
            ' row if a deletion takes a row out of the collection.
            For i = dsDataSet.Tables(0).Rows.Count - 1 To 0 Step -1

                drRow = dsDataSet.Tables(0).Rows(i)

                Try
                    'Throws an exception when the user may not use the folder.
                    obauthmgr.AssertPermittedOCE(drRow.Item("id"), lsecActions)

                Catch ex As Exception
                    ' Any exception from the check, not only a refusal, removes the row from the
                    ' view.
                    drRow.Delete()
                End Try
            Next
            drRow = Nothing

        Catch ex As Exception
            ' Failures in creating or initialising the COM objects reach the caller, after the
            ' Finally block has released whatever was created.
            Throw ex
        Finally
            ReleaseCOMObject(obauthmgr)
            ReleaseCOMObject(obwrapper)
            System.GC.Collect()
        End Try
    End Sub


	''' <summary>
	''' Linear scan starting before row 0; on a match the cursor stays on that row and True is
	''' returned. With 3 rows and no match the index steps 0, 1, 2, 3 and stops at 3, equal to
	''' Count, so EOF becomes True. The AndAlso guard keeps row Count from being read.
	''' </summary>
	Private Function IBrowsable_SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek
		Dim fOK As Boolean

		miCurrRow = -1
		fOK = False

		While (Not fOK) And (miCurrRow < dvData.Count)
			miCurrRow += 1
			If miCurrRow < dvData.Count AndAlso dvData(miCurrRow).Item("ID") = ID Then
				fOK = True
			End If
		End While
		IBrowsable_SSeek = fOK
	End Function

	''' <summary>
	''' One CReport is created lazily and reused on later calls; its Parent is reassigned to this
	''' group on every access.
	''' </summary>
	Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
		Get
			If moChildren Is Nothing Then
				moChildren = New CReport(Me.ConnectionString)
			End If

			moChildren.Parent = Me
			IBrowsable_Children = moChildren
		End Get
	End Property

	Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
		Get
			' Only exact equality with Count counts as the end, so an index of -1 after
			' MovePrevious is not reported as EOF.
			If miCurrRow = dvData.Count Then
				IBrowsable_EOF = True
			Else
				IBrowsable_EOF = False
			End If

		End Get
	End Property

	Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
		Get
			IBrowsable_Parent = moParent
		End Get
		Set(ByVal Value As IBrowsable)
			moParent = Value
		End Set
	End Property

	Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
        miCurrRow = 0
    End Sub

	Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
        miCurrRow = dvData.Count - 1
    End Sub

	''' <summary>
	''' MoveNext and MovePrevious do no bounds checks; reading ID, Name or raw_data at an index
	''' outside 0 to Count-1 fails in the DataView.
	''' </summary>
	Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
        miCurrRow = miCurrRow + 1
    End Sub

	Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
        miCurrRow = miCurrRow - 1
    End Sub

	Private ReadOnly Property IBrowsable_ID() As Integer Implements IBrowsable.ID
		Get
			IBrowsable_ID = dvData.Item(miCurrRow).Item("ID")
		End Get
	End Property

	Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
		Get
			IBrowsable_Name = dvData.Item(miCurrRow).Item("Name")
		End Get
	End Property


	Private Function IBrowsable_CastMe() As Object Implements IBrowsable.CastMe
		'This will never be called, but it must be here to fulfill the interface
	End Function

	Public Function CastBrowsable() As IBrowsable
		Dim oCast As ICast
		Dim o As IBrowsable

		oCast = New ICast
		o = Me
		CastBrowsable = oCast.CastXBrowsable(o)

	End Function

	Public Sub New(ByVal ConnectionString As String)
        MyBase.New(ConnectionString)
        'FB 10689 - if new cconfiguration object is instantiated, it will serve the cashed version
        InitObjects()
    End Sub

	Public Sub New()
        'FB 10689 - if new cconfiguration object is instantiated, it will serve the cashed version
        InitObjects()

	End Sub

    ''' <summary>
    ''' Creates the configuration only when none exists yet, so the first instance's connection
    ''' string sets up GConfig and later instances reuse it.
    ''' </summary>
    Private Sub InitObjects()

        If IsNothing(GConfig) Then
            GConfig = New CConfiguration(Me.ConnectionString)
        End If
    End Sub

	''' <summary>
	''' Fixed SQL with no parameters; the connection comes from GConfig.SVDConnectionString rather
	''' than this object's ConnectionString, and Refresh takes charge of disposing it.
	''' </summary>
	Private Function GetLoadCommand() As System.Data.OleDb.OleDbCommand

		Dim sSQL As String

		sSQL = "SELECT grp.* " & vbNewLine
		sSQL = sSQL & "FROM groups grp" & vbNewLine
		sSQL = sSQL & "ORDER BY grp.name, grp.id" & vbNewLine

		loadCommand = New System.Data.OleDb.OleDbCommand(sSQL, New System.Data.OleDb.OleDbConnection(GConfig.SVDConnectionString))
		loadCommand.CommandType = CommandType.Text
		GetLoadCommand = loadCommand

	End Function

    Private ReadOnly Property IBrowsable_raw_data() As System.Data.DataRowView Implements IBrowsable.raw_data
        Get
            IBrowsable_raw_data = dvData.Item(miCurrRow)
        End Get
    End Property

    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
        Get
            ' True when the view is empty, which also happens when RemoveDeniedFolders has deleted
            ' every row.
            IBrowsable_NoData = IIf(dvData.Count = 0, True, False)
        End Get
    End Property

    Public WriteOnly Property LoginID() As Long
        Set(ByVal Value As Long)
            'set value
            mlngLoginID = Value
        End Set
    End Property

    Public WriteOnly Property UseSecurity() As Boolean
        Set(ByVal Value As Boolean)
            'set value
            mblnUseSecurity = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until the first Refresh; unlike the view, it still holds rows deleted by the
    ''' security filter, marked Deleted.
    ''' </summary>
    Public ReadOnly Property Data() As DataSet
        Get
            Return dsDataSet
        End Get
    End Property

End Class
