' Browses rows of the connection_type table through the IBrowsable cursor interface. Refresh fills
' a DataView through GetLoadCommand, and the Move methods shift the integer row cursor that every
' row accessor indexes. ThisConnectionType chooses whether one row or the whole table is loaded.
' ServerSelectMethod and CatalogSelectMethod turn the current row's add_flags text into an
' eConAddFlags value. Children hands out a lazily built CCon that shares this object's connection
' string, while loading uses the shared GConfig, which the constructors create when it is still
' Nothing.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Friend Class CConType
	Inherits IPassesInConnectionString
	Implements IBrowsable

	Private daDataAdapter As OleDbDataAdapter
	Private dsDataSet As DataSet
	Private dvData As DataView
	''' <summary>
	''' Zero-based index into dvData; EOF treats Count as one past the last row, and the Move
	''' methods change it without range checks.
	''' </summary>
	Private miCurrRow As Integer

	' for browse
	Private moChildren As IBrowsable
	Private moParent As IBrowsable
	Private mstrFilter As String
	Private loadCommand As OleDbCommand
	''' <summary>
	''' Id that GetLoadCommand filters on; -1 loads every row.
	''' </summary>
	Private mlngConnectionTypeID As Long

	Public Enum eAutoConnectionSystem
		eAutoConnPastelPartner = 1
		eAutoConnGeneric = 2
	End Enum

	''' <summary>
	''' Members take the values 0 to 6, so eType is also the default value of this enum.
	''' </summary>
	Public Enum eConAddFlags
		eType
		ePath
		eFile
		eDSN
		ePVDB
		eSRV
		eOLAPDB
	End Enum

	Public ReadOnly Property AutoConnectType() As eAutoConnectionSystem
		Get

		End Get
	End Property

	''' <summary>
	''' The first colon-separated token of add_flags picks the member: for example "DSN:SRV" splits
	''' to {"DSN","SRV"} and "DSN" gives eDSN, while an unknown token gives eType. A null or empty
	''' add_flags stays a plain string, skips the Select, and the getter ends returning the default
	''' eType.
	''' </summary>
	Public ReadOnly Property ServerSelectMethod() As eConAddFlags
		Get

			Dim vFlags As Object
			Dim vFlag As Object

			If FeatureSupported(5) Then
				vFlags = MapNull(dvData.Item(miCurrRow).Item("add_flags"), "")

				If vFlags > "" Then
					vFlags = Split(vFlags, ":")
				End If

				If IsArray(vFlags) Then
					vFlag = vFlags(LBound(vFlags))

					MapNull(vFlag, "TEXT")
					Select Case vFlag
						Case "PATH"
							Return eConAddFlags.ePath
						Case "FILE"
							Return eConAddFlags.eFile
						Case "DSN"
							Return eConAddFlags.eDSN
						Case "TEXT"
							Return eConAddFlags.eType
						Case "PVDB"
							Return eConAddFlags.ePVDB
						Case "SRV"
							Return eConAddFlags.eSRV
						Case "OLAPDB"
							Return eConAddFlags.eOLAPDB
						Case Else
							Return eConAddFlags.eType
					End Select

				End If
			Else
				Return eConAddFlags.eType

			End If


		End Get
	End Property

	''' <summary>
	''' Reads the same first token as ServerSelectMethod, so both return the same member for a given
	''' row.
	''' </summary>
	Public ReadOnly Property CatalogSelectMethod() As eConAddFlags
		Get

			Dim vFlags As Object
			Dim vFlag As Object

			If FeatureSupported(5) Then
				vFlags = MapNull(dvData.Item(miCurrRow).Item("add_flags"), "")

				If vFlags > "" Then
					vFlags = Split(vFlags, ":")
				End If

				If IsArray(vFlags) Then
					vFlag = vFlags(LBound(vFlags))

					MapNull(vFlag, "TEXT")
					Select Case vFlag
						Case "PATH"
							Return eConAddFlags.ePath
						Case "FILE"
							Return eConAddFlags.eFile
						Case "DSN"
							Return eConAddFlags.eDSN
						Case "TEXT"
							Return eConAddFlags.eType
						Case "PVDB"
							Return eConAddFlags.ePVDB
						Case "SRV"
							Return eConAddFlags.eSRV
						Case "OLAPDB"
							Return eConAddFlags.eOLAPDB
						Case Else
							Return eConAddFlags.eType
					End Select

				End If
			Else
				Return eConAddFlags.eType
			End If


		End Get
	End Property

	Public Function CastMe() As Object Implements IBrowsable.CastMe

	End Function

#Region "IBrowsable"

	''' <summary>
	''' Built once and reused; Parent is reassigned to this object on every read.
	''' </summary>
	Public ReadOnly Property Children() As IBrowsable Implements IBrowsable.Children
		Get

			If moChildren Is Nothing Then
				moChildren = New CCon(ConnectionString)
			End If

			moChildren.Parent = Me
			Return moChildren

		End Get
	End Property

	''' <summary>
	''' True only when the cursor sits exactly one past the last visible row, which is where
	''' MoveNext lands after the final row.
	''' </summary>
	Public ReadOnly Property EOF() As Boolean Implements IBrowsable.EOF
		Get

			If miCurrRow = dvData.Count Then
				Return True
			Else
				Return False
			End If

		End Get
	End Property

	Public ReadOnly Property ID() As Integer Implements IBrowsable.ID
		Get
			Return dvData.Item(miCurrRow).Item("ID")
		End Get
	End Property

	Public Sub MoveFirst() Implements IBrowsable.MoveFirst
		miCurrRow = 0
	End Sub

	Public Sub MoveLast() Implements IBrowsable.MoveLast
		miCurrRow = dvData.Count - 1
	End Sub

	Public Sub MoveNext() Implements IBrowsable.MoveNext
		miCurrRow = miCurrRow + 1
	End Sub

	Public Sub MovePrevious() Implements IBrowsable.MovePrevious
		miCurrRow = miCurrRow - 1
	End Sub

	Public ReadOnly Property Name() As String Implements IBrowsable.Name
		Get
			Return dvData.Item(miCurrRow).Item("Name")
		End Get
	End Property

	Public Property Parent() As IBrowsable Implements IBrowsable.Parent
		Get
			Return moParent
		End Get
		Set(ByVal Value As IBrowsable)
			moParent = Value
		End Set
	End Property

	Public ReadOnly Property raw_data() As System.Data.DataRowView Implements IBrowsable.raw_data
		Get

			Return dvData.Item(miCurrRow)

		End Get
	End Property

	''' <summary>
	''' Reloads every row and resets the cursor to 0. If the load fails, the error is logged and dvData
	''' is left as an empty view.
	''' </summary>
	Public Sub Refresh() Implements IBrowsable.Refresh

		' A new adapter each time, because the Finally block disposes it together with its command
		' and connection.
		daDataAdapter = New OleDbDataAdapter

		If dvData Is Nothing = False Then
			dvData.Dispose()
			dvData = Nothing
		End If

		miCurrRow = 0

		With daDataAdapter

			Try
				.SelectCommand = GetLoadCommand
				dsDataSet = New DataSet

				.Fill(dsDataSet, "report")
				dvData = dsDataSet.Tables("report").DefaultView

			Catch excep As Exception
				LogEvent("ConnectionType_Refresh - " & excep.Message, "Error")
				dvData = New DataTable("report").DefaultView

			Finally

				If .SelectCommand Is Nothing = False Then

					If .SelectCommand.Connection Is Nothing = False Then
						.SelectCommand.Connection.Dispose()
					End If

					.SelectCommand.Dispose()

				End If

				.Dispose()

			End Try

		End With

		'  If the user wants to filter the data, then
		'  apply the filter.
		If mstrFilter > "" Then
			' The filter narrows the same view that EOF, NoData and MoveLast count.
			dvData.RowFilter = mstrFilter
		End If

	End Sub

	Public Function SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek

	End Function

	''' <summary>
	''' Builds a fresh command on a new connection from GConfig.SVDConnectionString, not from
	''' ConnectionString. An id of 4 yields SELECT * FROM connection_type WHERE id = 4 ORDER BY
	''' name. Only -1 omits the WHERE clause, and the field starts at 0.
	''' </summary>
	Private Function GetLoadCommand() As OleDbCommand

		Dim sSQL As String

		sSQL = "SELECT * FROM connection_type  " & vbNewLine

		If mlngConnectionTypeID <> -1 Then
			sSQL = sSQL & "WHERE id = " & mlngConnectionTypeID & vbNewLine

		End If

		sSQL = sSQL & "ORDER BY name " & vbNewLine

		loadCommand = New OleDbCommand(sSQL, New OleDbConnection(GConfig.SVDConnectionString))
		loadCommand.CommandType = CommandType.Text

		Return loadCommand

	End Function

	WriteOnly Property ThisConnectionType() As Integer
		Set(ByVal Value As Integer)
			mlngConnectionTypeID = Value
		End Set
	End Property

#End Region	' ** IBrowsable

#Region "IsPassInConnectionString"

	Public Sub New(ByVal ConnectionString As String)
		MyBase.New(ConnectionString)
		InitObjects()
	End Sub

#End Region

#Region "IBrowsable"

	Private ReadOnly Property NoData() As Boolean Implements IBrowsable.NoData
		Get
			Return IIf(dvData.Count = 0, True, False)
		End Get
	End Property

#End Region


	Public Sub New()
		MyBase.new()
		InitObjects()
	End Sub

	Private Sub InitObjects()

		' GConfig is shared: only an instance created while it is Nothing sets it up, using its
		' own connection string.
		If IsNothing(GConfig) Then
			GConfig = New CConfiguration(Me.ConnectionString)
		End If

	End Sub

End Class
