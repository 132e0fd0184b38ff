''' <summary>
''' Wraps an ADO recordset listing tables, views, columns or multidimensional metadata (catalogs,
''' cubes, dimensions, measures) and exposes it through PLLIB.IBrowsable. Callers set the connection
''' string, schema type, source, container type and driver settings, then call Refresh. Refresh
''' builds a CData connection, raises BeforeDatabaseConnect, and picks a fetch helper by schema type
''' and ProblematicDriver to fill rstData. Navigation, Name, ID, BOF/EOF, SSeek and the filter
''' methods all read that recordset, so they need Refresh to have run first. SchemaType should be
''' set before Source, because Source's delimiting rules look at the current schema type.
''' </summary>
Friend Class CXLentSchema
    Implements PLLIB.IBrowsable

    ''' <summary>
    ''' Connection holder rebuilt on every Refresh; its Connection is what the non-REST helpers
    ''' receive.
    ''' </summary>
    Private oData As CData
    ''' <summary>
    ''' Result set behind every browse member; it stays Nothing until Refresh runs, so reading BOF,
    ''' EOF, Name or ID before then fails.
    ''' </summary>
    Private rstData As ADODB.Recordset
    Private moParent As PLLIB.IBrowsable
    Private moChildren As PLLIB.IBrowsable
    Private strSchemaConnection As String
    Private meSchemaType As eSchemaType
    ''' <summary>
    ''' Passed on only by the catalog, cube, dimension and measure branch of Refresh.
    ''' </summary>
    Private mvntSchemaConstraints As Object
    ''' <summary>
    ''' Source text after any delimiting done in the Source setter; only the field branches of
    ''' Refresh use it.
    ''' </summary>
    Private mvntSource As Object
    ''' <summary>
    ''' Defaults to eTable and is passed to the field helpers; a negative value makes the eField
    ''' branch of Refresh raise an error.
    ''' </summary>
    Public ContainerType As CXLentContainer.eContainerTypes
    Private mblnEOF As Boolean
    Private mblnBOF As Boolean
    ''' <summary>
    ''' Chooses the quoting rule in the Source setter and is also passed to the field helpers.
    ''' </summary>
    Public SQLStandardID As Integer
    ''' <summary>
    ''' Seconds; defaults to 30, and Refresh substitutes 30 for negative values.
    ''' </summary>
    Public CommandTimeout As Integer
    ''' <summary>
    ''' Read only by the eRESTAPI branches of Refresh.
    ''' </summary>
    Public SQLPlannerObject As CSQLPlanner
    ''' <summary>
    ''' Decides which helper fills the recordset in Refresh and which column Name reads.
    ''' </summary>
    Public Enum eSchemaType
        eContainer = 1
        eField = 2
        eContainerView = 3
        eFieldStoredProc = 4
        eTableOrView = 5
        eCatalogs = 6
        eCubes = 7
        eDimensions = 8
        eMeasures = 9
        eFieldSQLQuery = 10
    End Enum

    ''' <summary>
    ''' Any value other than eNonProblematic sends eContainer and eTableOrView lookups to a
    ''' dedicated table helper; eRESTAPI also changes field lookups and skips the command timeout.
    ''' </summary>
    Public Enum enumProblematicConnectionDriver
        eNonProblematic = 0
        eSage50v13 = 1
        eSage50v14 = 2
        eSage50v15 = 3
        eRESTAPI = 4
    End Enum

    Public ProblematicDriver As enumProblematicConnectionDriver
    Private mblnUsingPastelAutoConnectionSystem As Boolean
    Private mlngConnectionTypeID As Integer
    ''' <summary>
    ''' Handed to the CData object on each Refresh.
    ''' </summary>
    Private mobjBridgedConnection As ADODB.Connection

    Public WriteOnly Property BridgedConnection As ADODB.Connection
        Set(value As ADODB.Connection)
            mobjBridgedConnection = value
        End Set
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_BOF As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            Return rstData.BOF
        End Get
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_Children As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            ' The child is created once and reused; Parent is reassigned on every read so it
            ' points back here.
            If moChildren Is Nothing Then moChildren = New CXLentSchema
            moChildren.Parent = Me
            Return moChildren
        End Get
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_Item(Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get
            '   Semantically, this should return either the current object or a child without changing any position paramters...
            '   Well, maybe...  Maybe return Nothing...
        End Get
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_EOF As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            Return rstData.EOF
        End Get
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_ID As Integer Implements PLLIB.IBrowsable.ID
        Get
            ' Expects an ID column in the current row; CInt raises an error if the value is Null.
            Return CInt(rstData.Fields("ID").Value)
        End Get
    End Property

    Private Property PLLIB_IBrowsable_Level As Integer Implements PLLIB.IBrowsable.Level
        Get
            '   950    QUERY - Unnecessary
        End Get
        Set(ByVal Value As Integer)
            '   950    QUERY - Unnecessary
        End Set
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_Name As String Implements PLLIB.IBrowsable.Name
        Get
            Dim strReturn As String
            ' The name column depends on the schema type; a type not listed here leaves strReturn
            ' as Nothing.
            If meSchemaType = eSchemaType.eContainer Or meSchemaType = eSchemaType.eContainerView Or meSchemaType = eSchemaType.eTableOrView Then
                strReturn = CStr(rstData.Fields("TABLE_NAME").Value)
            ElseIf meSchemaType = eSchemaType.eField Or meSchemaType = eSchemaType.eFieldStoredProc Or meSchemaType = eSchemaType.eFieldSQLQuery Then
                strReturn = CStr(rstData.Fields("COLUMN_NAME").Value)
            ElseIf meSchemaType = eSchemaType.eCatalogs Then
                strReturn = rstData.Fields("CATALOG_NAME").Value
            ElseIf meSchemaType = eSchemaType.eCubes Then
                strReturn = rstData.Fields("CUBE_NAME").Value
            ElseIf meSchemaType = eSchemaType.eDimensions Then
                strReturn = rstData.Fields("DIMENSION_NAME").Value
            ElseIf meSchemaType = eSchemaType.eMeasures Then
                strReturn = rstData.Fields("MEASURE_NAME").Value
            End If
            Return strReturn
        End Get
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_NoData As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            ' Both flags are true at once only when the recordset holds no rows.
            Return rstData.EOF And rstData.BOF
        End Get
    End Property

    Private Property PLLIB_IBrowsable_Parent As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            Return moParent   '755   Found while working on DC and describing bizarre problem.
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_RawData As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            Return rstData
        End Get
    End Property

    Public WriteOnly Property ConnectionString As String
        Set(ByVal Value As String)
            strSchemaConnection = Value
        End Set
    End Property

    Public WriteOnly Property SchemaType As eSchemaType
        Set(ByVal Value As eSchemaType)
            meSchemaType = Value
        End Set
    End Property

    Public WriteOnly Property SchemaConstraints As Object
        Set(ByVal Value As Object)
            mvntSchemaConstraints = Value
        End Set
    End Property

    Public WriteOnly Property Source As String
        Set(ByVal value As String)

            ' Sources beginning with "{call " in any letter case, and every source for
            ' eFieldSQLQuery, are stored unchanged.
            If LCase(Left(value, 6)) = "{call " Or meSchemaType = eSchemaType.eFieldSQLQuery Then

                '   Note this situation.

            Else
                '   920    HACK ALERT - Enclose ALL table names in delimiters - only if they contain more than one word
                Select Case SQLStandardID
                    ' Multi-word names are wrapped in delimiters only when the value has a space,
                    ' has no comma or existing delimiter, and lacks "JOIN" (cases 0 to 3) or "
                    ' WHERE" (cases 4 to 7). With SQLStandardID 0, "Order Details" becomes "[Order
                    ' Details]", while "A JOIN B" and "[Order Details]" stay as they are. Case 1
                    ' and IDs outside 0 to 7 never alter the value.
                    Case 0
                        If InStr(value, " ") > 0 And
                                   InStr(UCase(value), "JOIN") <= 0 And
                                   InStr(value, "[") <= 0 And
                                   InStr(value, ",") <= 0 Then
                            value = "[" & value & "]"
                        End If
                    Case 1

                    Case 2
                        If InStr(value, " ") > 0 And
                                   InStr(UCase(value), "JOIN") <= 0 And
                                   InStr(value, """") <= 0 And
                                   InStr(value, ",") <= 0 Then
                            value = """" & value & """"
                        End If
                    Case 3
                        If InStr(value, " ") > 0 And
                                   InStr(UCase(value), "JOIN") <= 0 And
                                   InStr(value, """") <= 0 And
                                   InStr(value, ",") <= 0 Then
                            value = value
                        End If
                    Case 4
                        ' From this case on the excluding keyword is " WHERE" with a leading
                        ' space, so "My Table WHERE x = 1" is left unwrapped.
                        If InStr(value, " ") > 0 And
                                   InStr(UCase(value), " WHERE") <= 0 And
                                   InStr(value, """") <= 0 And
                                   InStr(value, ",") <= 0 Then
                            value = """" & value & """"
                        End If
                    Case 5
                        If InStr(value, " ") > 0 And
                                   InStr(UCase(value), " WHERE") <= 0 And
                                   InStr(value, """") <= 0 And
                                   InStr(value, ",") <= 0 Then
                            value = """" & value & """"
                        End If
                    Case 6
                        If InStr(value, " ") > 0 And
                                   InStr(UCase(value), " WHERE") <= 0 And
                                   InStr(value, "[") <= 0 And
                                   InStr(value, ",") <= 0 Then
                            value = "[" & value & "]"
                        End If
                    Case 7
                        If InStr(value, " ") > 0 And
                                  InStr(UCase(value), " WHERE") <= 0 And
                                  InStr(value, """") <= 0 And
                                  InStr(value, ",") <= 0 Then
                            value = """" & value & """"
                        End If
                End Select
                '   920    HACK ALERT END
            End If

            ' Takes effect only on the next Refresh.
            mvntSource = value

        End Set
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_TypeKEY As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            Return "Schema"
        End Get
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_TypeName As String Implements PLLIB.IBrowsable.TypeName
        Get
            Return "Schema"
        End Get
    End Property

    Public Property UsingPastelAutoConnectionSystem As Boolean
        Get
            Return mblnUsingPastelAutoConnectionSystem
        End Get
        Set(ByVal Value As Boolean)
            mblnUsingPastelAutoConnectionSystem = Value
        End Set
    End Property

    Public WriteOnly Property ConnectionTypeID As Integer
        Set(value As Integer)
            mlngConnectionTypeID = value
        End Set
    End Property

    Private Sub Class_Initialize()
        '   920    HACK ALERT
        ContainerType = CXLentContainer.eContainerTypes.eTable
        ' ADO command timeouts are in seconds.
        CommandTimeout = 30
        ProblematicDriver = enumProblematicConnectionDriver.eNonProblematic
    End Sub

    Public Sub New()
        ' Runs the defaults so ContainerType, CommandTimeout and ProblematicDriver are set from
        ' construction.
        Class_Initialize()
    End Sub

    Private Sub Class_Terminate()

        '   If an Error occurs

        On Error Resume Next

        If (Not rstData Is Nothing) Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing

        mobjBridgedConnection = Nothing

    End Sub

    Private Sub PLLIB_IBrowsable_MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        ' Forwarded by method name to the recordset through ScrollData.
        ScrollData("MoveFirst")
    End Sub

    Private Sub PLLIB_IBrowsable_MoveLast() Implements PLLIB.IBrowsable.MoveLast
        ScrollData("MoveLast")
    End Sub

    Private Sub PLLIB_IBrowsable_MoveNext() Implements PLLIB.IBrowsable.MoveNext
        ScrollData("MoveNext")
    End Sub

    Private Sub PLLIB_IBrowsable_MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
    End Sub

    Private Sub PLLIB_IBrowsable_Refresh() Implements PLLIB.IBrowsable.Refresh

        Dim blnIsUsed As Boolean

        ' A fresh connection holder on each call replaces the one from the previous Refresh.
        oData = New CData

        blnIsUsed = False

        With oData

            ' The event fires before any connection property is assigned, receiving the connection
            ' type ID and the raw connection string.
            modMain.GIntegrator.EventHandling.BeforeDatabaseConnect(mlngConnectionTypeID, strSchemaConnection)

            .UsingPastelAutoConnectionSystem = mblnUsingPastelAutoConnectionSystem

            .ConnectionString = strSchemaConnection

            .BridgedConnection = mobjBridgedConnection


            ' With eRESTAPI no timeout is set. A value of -5 becomes 30, while 0 is passed through
            ' unchanged.
            If (Not ProblematicDriver = enumProblematicConnectionDriver.eRESTAPI) Then
                .Connection.CommandTimeout = CInt(IIf(CommandTimeout < 0, 30, CommandTimeout))
            End If

        End With

        ' The previous result set is closed before it is replaced by one of the branches below.
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        If meSchemaType = eSchemaType.eContainer Then

            '-------------------------------------------------
            '   We must open the Schema in its strange way...
            '
            '   Note that this may lead to unpredictable
            '   results if the containers do not reside
            '   in the database
            '
            '   Have to revisit catching the driver at this level - hacked in at the bizservice level also
            If ProblematicDriver = enumProblematicConnectionDriver.eSage50v13 Then
                rstData = GetSage50v13Tables()
            ElseIf ProblematicDriver = enumProblematicConnectionDriver.eSage50v14 Then
                rstData = GetSage50v14Tables()
            ElseIf ProblematicDriver = enumProblematicConnectionDriver.eSage50v15 Then
                rstData = GetSage50v15Tables()
            ElseIf ProblematicDriver = enumProblematicConnectionDriver.eRESTAPI Then
                rstData = GetRESTAPITables(SQLPlannerObject)
            Else
                ' Plain containers ask GetDataContainer for tables only, whereas eTableOrView
                ' below omits the container type.
                rstData = GetDataContainer(oData.Connection, CXLentContainer.eContainerTypes.eTable)
            End If

        ElseIf meSchemaType = eSchemaType.eContainerView Then

            rstData = GetDataContainer(oData.Connection, CXLentContainer.eContainerTypes.eView)

        ElseIf meSchemaType = eSchemaType.eTableOrView Then

            If ProblematicDriver = enumProblematicConnectionDriver.eSage50v13 Then
                rstData = GetSage50v13Tables()
            ElseIf ProblematicDriver = enumProblematicConnectionDriver.eSage50v14 Then
                rstData = GetSage50v14Tables()
            ElseIf ProblematicDriver = enumProblematicConnectionDriver.eSage50v15 Then
                rstData = GetSage50v15Tables()
            ElseIf ProblematicDriver = enumProblematicConnectionDriver.eRESTAPI Then
                rstData = GetRESTAPITables(SQLPlannerObject)
            Else
                ' The container type is left to GetDataContainer's default.
                rstData = GetDataContainer(oData.Connection)
            End If

        ElseIf meSchemaType = eSchemaType.eField Then
            '   920a addition - Get RESTAPI to override it...

            If ContainerType < 0 Then If ContainerType < 0 Then Err.Raise(vbObjectError, "", "Program Logic Error: Invalid Container Type supplied to Schema Enquiry")
            blnIsUsed = True

            If ProblematicDriver = enumProblematicConnectionDriver.eRESTAPI Then
                ' The REST path gets no connection and relies on the planner object instead.
                rstData = GetFieldsII(Nothing, mvntSource, ContainerType, SQLStandardID, True, SQLPlannerObject)
            Else
                ' The session setting AddExpressionMethod equal to "2" selects GetFields; a
                ' missing value maps to "" and falls through to GetFieldsII.
                If MapNull(GSesh.Item("AddExpressionMethod"), "") = "2" Then
                    rstData = GetFields(oData.Connection, mvntSource, ContainerType, SQLStandardID, True, , True)
                Else
                    rstData = GetFieldsII(oData.Connection, mvntSource, ContainerType, SQLStandardID, True, Nothing)
                End If
            End If

        ElseIf meSchemaType = eSchemaType.eFieldStoredProc Then

            ' Stored-procedure and SQL-query sources both go through GetFields with the same
            ' arguments.
            rstData = GetFields(oData.Connection, mvntSource, ContainerType, SQLStandardID, True, , True)

        ElseIf meSchemaType = eSchemaType.eFieldSQLQuery Then

            rstData = GetFields(oData.Connection, mvntSource, ContainerType, SQLStandardID, True, , True)

        ElseIf IsIn(New Object() {eSchemaType.eCatalogs, eSchemaType.eCubes, eSchemaType.eDimensions, eSchemaType.eMeasures}, meSchemaType) Then

            ' The schema type itself and the caller's constraints select which metadata
            ' GetDataContainer returns.
            rstData = GetDataContainer(oData.Connection, , meSchemaType, mvntSchemaConstraints)

        Else

            ' Also reached when SchemaType was never set, because the field then holds 0, which
            ' matches no branch.
            Err.Raise(vbObjectError, "CXLentSchema", "Invalid Schema Type specified.")

        End If

    End Sub

    Private Function PLLIB_IBrowsable_SSeek(ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek

        ' Searching restarts from the first row; when no row matches, the result is False and the
        ' cursor is left at EOF.
        rstData.MoveFirst()
        rstData.Find(" ID = " & ID)

        Return Not rstData.EOF

    End Function

    Public Sub IsInFilter(ByVal FilterField As String, ByVal AllowedValues As Object)

        Dim idx As Integer, strAdd As String

        strAdd = String.Empty

        ' Any earlier filter is cleared first, so this call replaces rather than narrows it; a
        ' non-array argument leaves the recordset unfiltered.
        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone

        If IsArray(AllowedValues) Then
            For idx = LBound(AllowedValues) To UBound(AllowedValues)
                ' Single quotes are doubled for the filter syntax. For field TABLE_NAME and values
                ' {"A", "O'B"}, the result is "TABLE_NAME = 'A' OR TABLE_NAME = 'O''B'".
                strAdd = strAdd & FilterField & " = '" & Replace(AllowedValues(idx), "'", "''") & "'"
                If UBound(AllowedValues) <> idx Then
                    strAdd = strAdd & " OR "
                End If
            Next
            rstData.Filter = strAdd
        End If

    End Sub

    Private Sub ScrollData(ByVal ScrollDir As String)

        ' ScrollDir must match a recordset method name exactly, since the call is resolved at run
        ' time.
        CallByName(rstData, ScrollDir, CallType.Method)

    End Sub

    Public Sub AddToFilter(ByVal NewFilter As String)

        ' Compared as text, adFilterNone is "0". With no filter active, the new one replaces it;
        ' otherwise it is ANDed in parentheses, so "TABLE_NAME = 'A'" plus "X = 1" gives
        ' "TABLE_NAME = 'A' AND (X = 1)".
        If CStr(rstData.Filter) = CStr(ADODB.FilterGroupEnum.adFilterNone) Then
            rstData.Filter = NewFilter
        Else
            rstData.Filter = rstData.Filter & " AND (" & NewFilter & ")"
        End If

    End Sub
End Class
