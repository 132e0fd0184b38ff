' Browses connection_info rows joined to their connection_type format template, using a DataView
' and a row cursor that the IBrowsable members move. Refresh must run before any member that reads
' a row, because dvData stays Nothing until then. Refresh loads every row, or only the one set
' through ThisConnection, and when a parent is attached it filters to that parent's ID as the
' connection type. Members that read the current row build a connection string by filling the
' template's placeholders, and derive date masks from it. Children are CContainer objects parented
' back to this one. A shared GConfig supplies the database the rows are read from.
Option Explicit On

Imports System.Data
Imports System.Diagnostics.Debug
Imports System.Data.OleDb

Friend Class CCon
    Inherits IPassesInConnectionString
    Implements IBrowsable

    Public PickListCat As String
    Public PickListServer As String
    Public PickListUID As String

    '######################################################################################
    '########################## IBrowsable Implementation #################################
    Private daDataAdapter As OleDbDataAdapter
    Private dsDataSet As DataSet
    Private dvData As DataView
    ''' <summary>
    ''' Cursor into dvData: rows 0 to Count - 1 are valid, and EOF is reached at Count.
    ''' </summary>
    Private miCurrRow As Integer

    Private moChildren As IBrowsable
    Private moParent As IBrowsable

    ''' <summary>
    ''' Starts at 0 as an Integer field, so ThisConnection must be set, to -1 for all rows, before
    ''' Refresh.
    ''' </summary>
    Private mlngConnectionID As Integer

    Private loadCommand As OleDbCommand

    Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
        Get
            ' Created once and reused, but Parent is set again on every access. ConnectionString
            ' here is this class's property, so the container gets the string built from the
            ' current row.
            If moChildren Is Nothing Then
                moChildren = New CContainer(ConnectionString)
            End If
            moChildren.Parent = Me

            Return moChildren
        End Get
    End Property

    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
        Get
            ' Equality test: with 3 rows, three MoveNext calls from 0 make EOF true.
            If miCurrRow = dvData.Count Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            Return moParent
        End Get
        Set(ByVal objParent As IBrowsable)
            moParent = objParent
        End Set
    End Property

    Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
        miCurrRow = 0
    End Sub

    Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
        ' On an empty view this sets the cursor to -1.
        miCurrRow = dvData.Count - 1
    End Sub

    Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
        miCurrRow += 1
    End Sub

    Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
        miCurrRow -= 1
    End Sub

    Private ReadOnly Property IBrowsable_ID() As Integer Implements IBrowsable.ID
        Get
            Return dvData.Item(miCurrRow).Item("ID")
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
        Get
            Return dvData.Item(miCurrRow).Item("Name")
        End Get
    End Property


    Private Function IBrowsable_CastMe() As Object Implements IBrowsable.CastMe
        Dim Cast As New ICast
        Return Cast.CastXConnection(Me)
    End Function

    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
        ' A new adapter and dataset are built on each call, and the old view is disposed, so
        ' earlier DataRowView references from raw_data belong to the discarded data.
        daDataAdapter = New OleDbDataAdapter()
        dsDataSet = New DataSet()

        If Not dvData Is Nothing Then
            dvData.Dispose()
            dvData = Nothing
        End If

        miCurrRow = 0

        With daDataAdapter
            Try
                .SelectCommand = Me.GetLoadCommand
                .Fill(dsDataSet, "connection")
                Dim dtDataTable As DataTable = dsDataSet.Tables("connection")
                dvData = dtDataTable.DefaultView
            Finally
                ' The connection and command made by GetLoadCommand are disposed here even if Fill
                ' throws.
                If Not .SelectCommand Is Nothing Then
                    If Not .SelectCommand.Connection Is Nothing Then
                        .SelectCommand.Connection.Dispose()
                    End If
                    .SelectCommand.Dispose()
                End If
                .Dispose()
            End Try
        End With

        If Not moParent Is Nothing Then
            ' The filter is applied after loading, so with a parent ID of 3 the view keeps only
            ' rows where connection_type_id = 3, and the cursor already points at the first of
            ' them.
            dvData.RowFilter = " connection_type_id = " & moParent.ID
        End If
    End Sub

    Private Function IBrowsable_SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek
    End Function

    '############################ End of IBrowsable Implementation ########################################
    '######################################################################################################
    Public WriteOnly Property ThisConnection() As Integer
        Set(ByVal Value As Integer)
            mlngConnectionID = Value
        End Set
    End Property

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New(ConnectionString)

        InitObjects()
    End Sub

    Public Sub New()
        InitObjects()
    End Sub

    Private Sub InitObjects()

        If IsNothing(GConfig) Then
            GConfig = New CConfiguration(MyBase.ConnectionString)
        End If

    End Sub

    Private Function GetLoadCommand() As OleDbCommand
        Dim SQL As String


        SQL = "SELECT " & vbNewLine & _
        "ci.*, " & vbNewLine & _
        "REPLACE( " & vbNewLine & _
        "REPLACE( " & vbNewLine & _
        "REPLACE( " & vbNewLine & _
        "REPLACE( " & vbNewLine & _
        "format, " & vbNewLine & _
        "'%CAT%', " & vbNewLine & _
        "ci.catalog), " & vbNewLine & _
        "'%UID%', " & vbNewLine & _
        "ci.uid), " & vbNewLine & _
        "'%PWD%', " & vbNewLine & _
        "ci.pwd), " & vbNewLine & _
        "'%SERVER%', " & vbNewLine & _
        "ci.server) " & vbNewLine & _
        "AS connection_string " & vbNewLine & _
        "FROM connection_info ci " & vbNewLine & _
        "LEFT JOIN connection_type ct " & vbNewLine & _
        "ON ci.connection_type_id = ct.id " & vbNewLine

        ' The LEFT JOIN keeps connections that have no matching type, and their format column
        ' comes back null.
        SQL = "SELECT " & vbNewLine & _
        "ci.*, " & vbNewLine & _
        "ct.format " & vbNewLine & _
        "FROM connection_info ci " & vbNewLine & _
        "LEFT JOIN connection_type ct " & vbNewLine & _
        "ON ci.connection_type_id = ct.id " & vbNewLine

        ' -1 means no id filter; any other value limits the load to that single connection.
        If mlngConnectionID <> -1 Then
            SQL = SQL & "WHERE ci.id = " & mlngConnectionID & vbNewLine
        End If

        SQL = SQL & "ORDER BY ci.name " & vbNewLine

        ' Rows are read from GConfig's SVDConnectionString, not from this object's own string;
        ' Refresh disposes the command and its connection.
        loadCommand = New OleDbCommand(SQL, New OleDbConnection(GConfig.SVDConnectionString))
        loadCommand.CommandType = CommandType.Text

        Return loadCommand
    End Function

    Public ReadOnly Property ConnectionString() As String
        Get
            Dim CConnStr As String
            Dim CCat As String
            Dim CServer As String
            Dim CUID As String
            Dim CPWD As String
            Dim CPickList As String

            ' For multi-catalog picklist rows, CCat is not assigned, so %CAT% gets no catalog
            ' value from the row.
            If Not IsMultiCatPicklist Then
                CCat = dvData.Item(miCurrRow).Item("Catalog")
                PickListCat = CPickList
            End If

            CServer = CType(MapNull(dvData.Item(miCurrRow).Item("Server"), ""), String)
            PickListServer = CPickList


            CUID = CType(MapNull(dvData.Item(miCurrRow).Item("UID"), ""), String)
            PickListUID = CPickList

            CPWD = CType(MapNull(dvData.Item(miCurrRow).Item("PWD"), ""), String)

            ' Each placeholder in the type's format is replaced by the matching column, e.g.
            ' "S=%SERVER%;C=%CAT%" with Server "db1" and Catalog "gl" gives "S=db1;C=gl"; Server,
            ' UID and PWD go through MapNull with an empty default.
            CConnStr = Replace(Replace(Replace(Replace(CType(dvData.Item(miCurrRow).Item("Format"), String), "%CAT%", CCat), "%UID%", CUID), "%PWD%", CPWD), "%SERVER%", CServer)

            Return CConnStr

        End Get
    End Property

    Private ReadOnly Property IsMultiCatPicklist() As Boolean
        Get
            ' Like with a trailing * is a prefix match, so any catalog starting with PICKLISTM= or
            ' PICKLISTA= counts.
            Return (dvData.Item(miCurrRow).Item("Catalog") Like "PICKLISTM=*" Or _
                    dvData.Item(miCurrRow).Item("Catalog") Like "PICKLISTA=*")

        End Get
    End Property

    ReadOnly Property raw_data() As DataRowView Implements IBrowsable.raw_data
        Get
            Return dvData.Item(miCurrRow)
        End Get
    End Property
    Public ReadOnly Property DateFormatMask() As String
        Get


            Dim sDateFormat, sTimeFormat, sDateTimeFormat As String

            ' Each column is trimmed, and a blank one takes the SwitchStyle result for its kind;
            ' an "ANSI92" token anywhere in a value is then replaced by that same result.
            sDateFormat = Trim(MapNull(Me.raw_data.Item("date_format"), ""))
            sTimeFormat = Trim(MapNull(Me.raw_data.Item("time_format"), ""))
            sDateTimeFormat = Trim(MapNull(Me.raw_data.Item("datetime_format"), ""))

            'Set defaults missing entriex
            If sDateFormat = "" Then sDateFormat = SwitchStyle(7)
            If sTimeFormat = "" Then sTimeFormat = SwitchStyle(14)
            If sDateTimeFormat = "" Then sDateTimeFormat = SwitchStyle(19)

            sTimeFormat = Replace(sTimeFormat, _
                                  "ANSI92", _
                                  SwitchStyle(14))

            sDateFormat = Replace(sDateFormat, _
                                  "ANSI92", _
                                  SwitchStyle(7))

            sDateTimeFormat = Replace(sDateTimeFormat, _
                                      "ANSI92", _
                                      SwitchStyle(19))

            ' Only one mask is returned: the date-time mask when UseTimeWithDates is true,
            ' otherwise the date mask; the time mask is built but not returned.
            If UseTimeWithDates Then
                Return sDateTimeFormat
            Else
                Return sDateFormat
            End If
        End Get
    End Property


    Public ReadOnly Property UseTimeWithDates() As Boolean
        Get
            Dim lsDateFormatResult As Boolean

            ' The row's use_date_time_format column counts only when the
            ' F_CON_USE_DATE_TIME_FORMAT feature is supported; otherwise the result is False
            ' whatever the row holds.
            If FeatureSupported(F_CON_USE_DATE_TIME_FORMAT) Then
                lsDateFormatResult = MapNull(Me.raw_data.Item("use_date_time_format"), False)
            Else
                lsDateFormatResult = False
            End If

            Return lsDateFormatResult

        End Get
    End Property

    Public ReadOnly Property NoData() As Boolean Implements IBrowsable.NoData
        Get
            ' Also true when a parent filter excludes every loaded row.
            Return IIf(dvData.Count = 0, True, False)
        End Get
    End Property

    Public ReadOnly Property DateDelimiter() As String
        Get
            Dim sDateTimeDelimter As String

            ' The column name datetime_delimeter is used as it stands; a null or blank value gives
            ' an empty delimiter.
            sDateTimeDelimter = Trim(MapNull(Me.raw_data.Item("datetime_delimeter"), ""))

            'Set defaults missing entriex
            If sDateTimeDelimter = "" Then sDateTimeDelimter = ""

            Return sDateTimeDelimter
        End Get
    End Property
End Class
