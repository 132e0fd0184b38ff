' Wraps rows of the connection_type table as a browsable, editable node so an explorer-style host
' can list connection types, show their icons and fields, and add connections beneath them.
' Refresh must run before any row-reading member, because it builds the SELECT from the fixed type
' ID, the session license level and feature flags, then opens rstData from either the
' configuration source or the main data source. Every per-row property, the add_flags parsing and
' the permission checks read whichever row rstData is on, so callers position it with MoveFirst,
' MoveNext or SSeek first. Children hands out a single CXLentCon whose Parent is this object, and
' UserAdd collects form input and passes it to CreateConnections.
Option Strict Off
Option Explicit On

Imports PLLIB

''' <summary>
''' Exposes six PLLIB interfaces from one object, so members such as Name and ID are shared by the
''' browsing, display, editing and permission code that reach it through different interfaces.
''' </summary>
Friend Class CXLentConTyp
	Implements PLLIB.IBrowsable, PLLIB.IEditable, PLLIB.IAddChildren, PLLIB.IDisplay, PLLIB.ICustomMethods, PLLIB.IPermissionCheck
	
	''' <summary>
	''' Recordset over connection_type; its current row is the current connection type for every
	''' field-reading member, so repositioning it changes what Name, ID, TypeKEY and the alias
	''' properties return.
	''' </summary>
	Private rstData As ADODB.Recordset
	Private moParent As PLLIB.IBrowsable
	''' <summary>
	''' Created by Children on first access and reused on later calls.
	''' </summary>
	Private moChildren As PLLIB.IBrowsable
	''' <summary>
	''' A value of -1 makes Refresh load all permitted types; any other value restricts the query to
	''' that single id.
	''' </summary>
	Private mlngConnectionTypeID As Integer
	''' <summary>
	''' Tree depth, recomputed by Refresh as the parent's level plus one, or 0 without a parent.
	''' </summary>
	Private mlngExplorerLevel As Integer
	''' <summary>
	''' Driver list used by DriverInstalled; stays Nothing until the first call fills it.
	''' </summary>
	Private marrDrivers As Object
	
	''' <summary>
	''' When True, Refresh reads through mobjConfigData, adds no ORDER BY and never raises the
	''' license-level error.
	''' </summary>
	Public UseConfigSVD As Boolean
	''' <summary>
	''' Created on first need inside Refresh and kept for later refreshes.
	''' </summary>
	Private mobjConfigData As CData
	
    Private Sub Class_Initialize()
        ' -1 is the marker Refresh checks for "no single type requested".
        mlngConnectionTypeID = - 1
        UseConfigSVD = false
    End Sub
	''' <summary>
	''' Runs the initialization routine so the -1 marker and the UseConfigSVD default are in place
	''' before any property is read.
	''' </summary>
	Public Sub New()
		MyBase.New()
        Class_Initialize()
	End Sub

    Private Sub Class_Terminate()
        ' Errors during cleanup are ignored so releasing the object does not raise.
        On Error Resume Next
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
        mobjConfigData = Nothing
    End Sub
	
    ''' <summary>
    ''' Guards, then shows the connection dialog repeatedly until the input passes the length check
    ''' or the user cancels; returns False on cancel, otherwise whatever CreateConnections returns
    ''' for the typed name, credentials, catalog, server and auto-connect check state.
    ''' </summary>
    Public Function UserAdd() As Object Implements PLLIB.IAddChildren.UserAdd
        Dim frmX As BICore.frmConnectionInfo

        frmX = New BICore.frmConnectionInfo

        ' The build check runs before the configuration switch, so on that build the version error
        ' is reported even if adding is also disabled by configuration.
        If Is_CICS_Build() Then
            GLOB.AXLentAdmin.Errors("CANT_PERFORM_FUNCTION_WITH_THIS_VER").RaiseMe(New Object() {"CICS"})
        ElseIf GSesh.Item("DisableAddConnections") = True Then
            GLOB.AXLentAdmin.Errors("FUNCTION_DISABLED_BY_CONFIG").RaiseMe()
        End If

        ' Both secured actions are asserted together; without an override the check uses ID and
        ' Name of the current row, so a row must be current here.
        AssertPermissionCheck(New Object() {CType(10901, eSecuredActions), CType(10903, eSecuredActions)})

        Load(frmX)

        Call frmX.Build(Me)

        CentreFormOnScreen(frmX)

' Target of the retry jump: the dialog is shown again with the user's entries still in the form
' when validation fails.
HREP1:
        frmX.ShowDialog()

        If frmX.Cancelled Then
            UserAdd = False
            GoTo WHMQCL
        End If
        With frmX
            ' For types whose name passes the prefix test, a catalog path longer than 128
            ' characters shows a warning and reopens the dialog; for example, a 130-character path
            ' loops back while a 128-character path is accepted.
            If IsMYOBODBCConnTyp Then
                If Len(.txtCat.Text) > 128 Then
                    MsgBox(GLL("ERR_PATH_CANNOT_EXCEED_CHARS", 128), MsgBoxStyle.Exclamation, "", "", 0)
                    GoTo HREP1
                End If
            End If
            UserAdd = CreateConnections(Me, .txtNAme.Text, .txtUID.Text, .txtPWD.Text, .txtCat.Text, .txtServer.Text, .chkIsPVSAutoConnect.CheckState)
        End With
' Both the cancel path and the normal path end here, so the form is closed and released once
' either way.
WHMQCL:
        frmX.Close()
        frmX = Nothing
    End Function
	
    Public ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            BOF = rstData.BOF
        End Get
    End Property
	
    ''' <summary>
    ''' The child is created once; Parent is reassigned on every access so the child points back at
    ''' this instance before it is used.
    ''' </summary>
    Public ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            If moChildren Is Nothing Then
                moChildren = New CXLentCon
            End If

            moChildren.Parent = Me

            Children = moChildren
        End Get
    End Property
	
    Public ReadOnly Property DerivedField(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get

        End Get
    End Property
	
    Public ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property
	
    Public ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ' Reads the current row; CInt needs a non-null id.
            ID = CInt(rstData.Fields("ID").Value)
        End Get
    End Property
	
	Public Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
	End Property
	
	Public ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
		Get
			Name = CStr(rstData.Fields("Name").Value)
		End Get
	End Property
	
    Public ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            ' Both flags are true together only for an empty recordset, for example a WHERE id
            ' query that matched no row.
            NoData = rstData.EOF And rstData.BOF
        End Get
    End Property
	
    Public Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property
	
    ''' <summary>
    ''' Returns the live recordset itself, so moving it from outside also moves this object's
    ''' current row.
    ''' </summary>
    Public ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property
	
	''' <summary>
	''' Maps the current provider name to the icon key used by SmallIcon: the two OLAP provider
	''' names share "ConTypOlap", the remote provider gets "ConTypRemote", and every other name
	''' falls back to "ConTyp". Comparisons are exact.
	''' </summary>
	Public ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get

            If Name = "Microsoft OLE DB Provider for OLAP Services" Then
                Return "ConTypOlap"
            ElseIf Name = "Microsoft OLE DB Provider for Local Cubes" Then
                Return "ConTypOlap"
            ElseIf Name = "Microsoft Remote Provider" Then
                Return "ConTypRemote"
            Else
                Return "ConTyp"
            End If
        End Get
	End Property
	
    Public ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            Return GLL("OBJ_CONNECTION_TYPE", Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Builds the method-name array that pairs by index with MethodDescList, so both getters test
    ''' the same conditions in the same order; starting from the empty return value, AddToArray
    ''' appends one entry per passing test. A master licence on a type whose name contains the
    ''' checked word yields two entries in each list.
    ''' </summary>
    Public ReadOnly Property MethodCallList() As Object Implements PLLIB.ICustomMethods.MethodCallList
        Get
            If GSesh.Item("LicenseLevel") = eLicenseLevel.eMaster Or RunningInIDE() Then
                MethodCallList = AddToArray(CType(MethodCallList, Object), "MakePUPFile")
            End If

            If InStr(Name, "Pervasive") > 0 Then
                MethodCallList = AddToArray(CType(MethodCallList, Object), "PVSCONNMGR")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Display texts paired by position with MethodCallList; a new method has to be added here,
    ''' there and in ExecMethod.
    ''' </summary>
    Public ReadOnly Property MethodDescList() As Object Implements PLLIB.ICustomMethods.MethodDescList
        Get
            If GSesh.Item("LicenseLevel") = eLicenseLevel.eMaster Or RunningInIDE() Then
                MethodDescList = AddToArray(CType(MethodDescList, Object), "Create Metabase File")
            End If

            If InStr(Name, "Pervasive") > 0 Then
                MethodDescList = AddToArray(CType(MethodDescList, Object), "PVS.SQL DB Manager")
            End If
        End Get
    End Property

    Public ReadOnly Property ToolbarPic(ByVal Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
        Get
            ' A failure converting the key to a picture leaves the result as Nothing instead of
            ' raising.
            On Error Resume Next
            ToolbarPic = UpgradeHelpers.System_Drawing_Icon.IconToPicture(Key)
        End Get
    End Property
	
    Public ReadOnly Property UsesToolbar() As Boolean Implements PLLIB.ICustomMethods.UsesToolbar
        Get
            Return True
        End Get
    End Property
	
    Public ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get

        End Get
    End Property

    Public ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        Get

        End Get
    End Property

    Public ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        Get
            ' The icon comes from TypeKEY, so only its three keys are ever looked up.
            Return TryGetIcon(TypeKEY)
        End Get
    End Property

    ''' <summary>
    ''' Both branches build the same fields; they differ only in the last FieldFactory argument,
    ''' "CONTYP" for BICore and an empty string otherwise.
    ''' </summary>
    Public ReadOnly Property EditFields() As Collection Implements PLLIB.IEditable.EditFields
        Get
            If IsBICore() Then
                Return RES_IEditable_EditFields
            Else
                Return NORES_IEditable_EditFields
            End If
        End Get
    End Property
	
	Private ReadOnly Property NORES_IEditable_EditFields() As Collection
		Get
            ' The collection starts empty and stays empty when the permission check fails, so a
            ' user without edit rights gets no fields rather than an error.
            NORES_IEditable_EditFields = New Collection

            ' PermissionCheck turns a failed assertion into False; the same two actions gate both
            ' field builders.
            If PermissionCheck(New Object() {CType(10901, eSecuredActions), eSecuredActions.eEditConnectionData_IxsaNix}) Then
				Dim h As Boolean
                With NORES_IEditable_EditFields
                    ' The second argument to Add is the lowercase key under which Update later
                    ' finds each field value.
                    .Add(FieldFactory("ID", "Connection Type ID", 3, 100, enumEditMethod.eReadOnly, False, Nothing, Nothing, ""), "id")
                    .Add(FieldFactory("name", "Connection Type", 200, 50, enumEditMethod.eReadOnly, False, Nothing, Nothing, ""), "name")
                    .Add(FieldFactory("sql_standard_id", "SQL Style", 3, 0, enumEditMethod.ePickList, True, SQLStyleIDs, SQLStyleDescs, ""), "sql_standard_id")
                    ' Only a master licence gets an editable connection string format; every other
                    ' level sees the same field read-only.
                    If GSesh.Item("LicenseLevel") = eLicenseLevel.eMaster Then
                        .Add(FieldFactory("format", "Connection String Format", 3, 1000, enumEditMethod.eTextBox, True, Nothing, Nothing, ""), "format")
                    Else
                        .Add(FieldFactory("format", "Connection String Format", 3, 1000, enumEditMethod.eReadOnly, True, Nothing, Nothing, ""), "format")
                    End If
                    .Add(FieldFactory("date_format", "Default Date Format (to pass to Driver)", 200, 100, enumEditMethod.eTextBox, True, Nothing, Nothing, ""), "date_format")
                    .Add(FieldFactory("datetime_delimeter", "Default Date Delimiter (to pass to Driver)", 200, 100, enumEditMethod.eTextBox, True, Nothing, Nothing, ""), "datetime_delimeter")
                    .Add(FieldFactory("supports_async_exec", "Supports Asynchronous Execution", 3, 0, enumEditMethod.eCheckBoxWithRO, True, Nothing, Nothing, ""), "supports_async_exec")

                    ' h selects each checkbox's edit method: Switch returns eCheckBoxWithRO when
                    ' the feature is supported and otherwise the numeric edit method 23, so the
                    ' three support flags below share one feature test.
                    h = FeatureSupported(eFeature.AS400SpecificCode)
                    .Add(FieldFactory("literals_support", "Supports Literal Columns", 3, 0, Switch(h = True, enumEditMethod.eCheckBoxWithRO, h = False, CType(23, enumEditMethod)), True, Nothing, Nothing, ""), "literals_support")
                    .Add(FieldFactory("distinct_support", "Supports Distinct Row Queries", 3, 0, Switch(h = True, enumEditMethod.eCheckBoxWithRO, h = False, CType(23, enumEditMethod)), True, Nothing, Nothing, ""), "distinct_support")
                    .Add(FieldFactory("subquery_support", "Supports Sub Queries", 3, 0, Switch(h = True, enumEditMethod.eCheckBoxWithRO, h = False, CType(23, enumEditMethod)), True, Nothing, Nothing, ""), "subquery_support")

                    ' h is recomputed for a different feature, so the group-by alias field follows
                    ' sub-query support rather than the earlier test.
                    h = FeatureSupported(eFeature.SubQueries)
                    .Add(FieldFactory("use_group_by_alias", "Use Field Aliases in Group By Clauses", 3, 0, Switch(h = True, enumEditMethod.eCheckBoxWithRO, h = False, CType(23, enumEditMethod)), True, Nothing, Nothing, ""), "use_group_by_alias")
                End With
            End If

        End Get
	End Property


	Private ReadOnly Property RES_IEditable_EditFields() As Collection
		Get
			' Same permission gate and empty-collection result as the other field builder.
			RES_IEditable_EditFields = New Collection
			
            If PermissionCheck(New Object() {CType(10901, eSecuredActions), eSecuredActions.eEditConnectionData_IxsaNix}) Then
				Dim h As Boolean
                With RES_IEditable_EditFields
                    ' Mirrors NORES_IEditable_EditFields field for field; a field added or changed
                    ' there needs the same change here.
                    .Add(FieldFactory("ID", "Connection Type ID", 3, 100, enumEditMethod.eReadOnly, False, Nothing, Nothing, "CONTYP"), "id")
                    .Add(FieldFactory("name", "Connection Type", 200, 50, enumEditMethod.eReadOnly, False, Nothing, Nothing, "CONTYP"), "name")
                    .Add(FieldFactory("sql_standard_id", "SQL Style", 3, 0, enumEditMethod.ePickList, True, SQLStyleIDs, SQLStyleDescs, "CONTYP"), "sql_standard_id")
                    If GSesh.Item("LicenseLevel") = eLicenseLevel.eMaster Then
                        .Add(FieldFactory("format", "Connection String Format", 3, 1000, enumEditMethod.eTextBox, True, Nothing, Nothing, "CONTYP"), "format")
                    Else
                        .Add(FieldFactory("format", "Connection String Format", 3, 1000, enumEditMethod.eReadOnly, True, Nothing, Nothing, "CONTYP"), "format")
                    End If
                    .Add(FieldFactory("date_format", "Default Date Format (to pass to Driver)", 200, 100, enumEditMethod.eTextBox, True, Nothing, Nothing, "CONTYP"), "date_format")
                    .Add(FieldFactory("datetime_delimeter", "Default Date Delimiter (to pass to Driver)", 200, 100, enumEditMethod.eTextBox, True, Nothing, Nothing, "CONTYP"), "datetime_delimeter")

                    .Add(FieldFactory("supports_async_exec", "Supports Asynchronous Execution", 3, 0, enumEditMethod.eCheckBoxWithRO, True, Nothing, Nothing, "CONTYP"), "supports_async_exec")

                    h = FeatureSupported(eFeature.AS400SpecificCode)
                    .Add(FieldFactory("literals_support", "Supports Literal Columns", 3, 0, Switch(h = True, enumEditMethod.eCheckBoxWithRO, h = False, CType(23, enumEditMethod)), True, Nothing, Nothing, "CONTYP"), "literals_support")
                    .Add(FieldFactory("distinct_support", "Supports Distinct Row Queries", 3, 0, Switch(h = True, enumEditMethod.eCheckBoxWithRO, h = False, CType(23, enumEditMethod)), True, Nothing, Nothing, "CONTYP"), "distinct_support")
                    .Add(FieldFactory("subquery_support", "Supports Sub Queries", 3, 0, Switch(h = True, enumEditMethod.eCheckBoxWithRO, h = False, CType(23, enumEditMethod)), True, Nothing, Nothing, "CONTYP"), "subquery_support")

                    h = FeatureSupported(eFeature.SubQueries)
                    .Add(FieldFactory("use_group_by_alias", "Use Field Aliases in Group By Clauses", 3, 0, Switch(h = True, enumEditMethod.eCheckBoxWithRO, h = False, CType(23, enumEditMethod)), True, Nothing, Nothing, "CONTYP"), "use_group_by_alias")
                End With
            End If

        End Get
	End Property
    
	''' <summary>
	''' Set before Refresh to load one type by id; leaving it at -1 loads the full filtered list.
	''' </summary>
	Public WriteOnly Property ThisConnection() As Integer
		Set(ByVal Value As Integer)
			mlngConnectionTypeID = Value
		End Set
	End Property
	
    Public Enum eOLAPConType
        eLocalCube = 1
        eOLAPServices = 2
    End Enum

    Public Enum eAutoConnectionSystem
        eAutoConnPastelPartner = 1
        ''' <summary>
        ''' Takes the value 2, following the explicit 1 above.
        ''' </summary>
        eAutoConnGeneric
    End Enum

    ' These specify the Add_Flags settings in metadata.
    Public Enum eConAddFlags
        ''' <summary>
        ''' Values run upward from 0 in declaration order: ePath 1, eFile 2, eDSN 3, ePVDB 4, eSRV
        ''' 5, eOLAPDB 6, ePVDBAUTOCREATEPATH 7, eODBCDriver 8, eMYOBODBCDriver 9; both
        ''' select-method properties return these.
        ''' </summary>
        eType = 0

        'metabase options
        ePath
        eFile

        'Connection String Options
        eDSN
        ePVDB
        eSRV
        eOLAPDB
        ePVDBAUTOCREATEPATH
        eODBCDriver
        eMYOBODBCDriver

    End Enum
	
	''' <summary>
	''' Reads the server part of add_flags, stored as colon-separated tokens with the server token
	''' first. For "SRV:PATH" the first token maps to eSRV; "NA", "TEXT" and any unrecognised token
	''' map to eType, the last because Switch yields Null and MapNull substitutes eType.
	''' </summary>
	Public ReadOnly Property ServerSelectMethod() As eConAddFlags
		Get
			Dim varAddFlags As Object
			
			If FeatureSupported(eFeature.AddFlags) Then
				varAddFlags = MapNull(RawData.Fields("add_flags").Value, "")
				
				' An empty or null add_flags stays a plain string, IsArray is false, and the
				' property keeps its default 0, which equals eType.
				If varAddFlags > "" Then
					varAddFlags = Split(varAddFlags, ":")
				End If
				
				If IsArray(varAddFlags) Then
					varAddFlags = varAddFlags(LBound(varAddFlags))
					ServerSelectMethod = MapNull(Switch(varAddFlags = "NA", eConAddFlags.eType, varAddFlags = "PATH", eConAddFlags.ePath, varAddFlags = "FILE", eConAddFlags.eFile, varAddFlags = "DSN", eConAddFlags.eDSN, varAddFlags = "TEXT", eConAddFlags.eType, varAddFlags = "PVDB", eConAddFlags.ePVDB, varAddFlags = "SRV", eConAddFlags.eSRV, varAddFlags = "OLAPDB", eConAddFlags.eOLAPDB, varAddFlags = "PVDBCREATEPATH", eConAddFlags.ePVDBAUTOCREATEPATH, varAddFlags = "ODBCDRIVER", eConAddFlags.eODBCDriver, varAddFlags = "MYOBODBCDRIVER", eConAddFlags.eMYOBODBCDriver), eConAddFlags.eType)
				End If
			Else
				ServerSelectMethod = eConAddFlags.eType
			End If
		End Get
	End Property
	
    ''' <summary>
    ''' Same token mapping as ServerSelectMethod but on the second token, so "SRV:PATH" gives ePath
    ''' here.
    ''' </summary>
    Public ReadOnly Property CatalogSelectMethod() As eConAddFlags
        Get
            Dim varAddFlags As Object

            If FeatureSupported(eFeature.AddFlags) Then
                varAddFlags = MapNull(RawData.Fields("add_flags").Value, "")

                If varAddFlags > "" Then
                    varAddFlags = Split(varAddFlags, ":")
                End If

                If IsArray(varAddFlags) Then
                    varAddFlags = varAddFlags(LBound(varAddFlags) + 1)
                    CatalogSelectMethod = MapNull(Switch(varAddFlags = "NA", eConAddFlags.eType, varAddFlags = "PATH", eConAddFlags.ePath, varAddFlags = "FILE", eConAddFlags.eFile, varAddFlags = "DSN", eConAddFlags.eDSN, varAddFlags = "TEXT", eConAddFlags.eType, varAddFlags = "PVDB", eConAddFlags.ePVDB, varAddFlags = "SRV", eConAddFlags.eSRV, varAddFlags = "OLAPDB", eConAddFlags.eOLAPDB, varAddFlags = "PVDBCREATEPATH", eConAddFlags.ePVDBAUTOCREATEPATH, varAddFlags = "ODBCDRIVER", eConAddFlags.eODBCDriver, varAddFlags = "MYOBODBCDRIVER", eConAddFlags.eMYOBODBCDriver), eConAddFlags.eType)
                End If
            Else
                CatalogSelectMethod = eConAddFlags.eType
            End If
        End Get
    End Property
	
	Private ReadOnly Property SQLStyleIDs() As Object
		Get
            ' Picklist values paired by position with SQLStyleDescs: value 0 shows OBJ_SQL_STYLE_1
            ' and value 8 shows OBJ_SQL_STYLE_9; both arrays hold nine entries and must stay the
            ' same length.
            SQLStyleIDs = New Object() {0, 1, 2, 3, 4, 5, 6, 7, 8}
		End Get
	End Property
	
    Private ReadOnly Property SQLStyleDescs() As Object
        Get
            SQLStyleDescs = New Object() {GLL("OBJ_SQL_STYLE_1", Nothing), GLL("OBJ_SQL_STYLE_2", Nothing), GLL("OBJ_SQL_STYLE_3", Nothing), GLL("OBJ_SQL_STYLE_4", Nothing), GLL("OBJ_SQL_STYLE_5", Nothing), GLL("OBJ_SQL_STYLE_6", Nothing), GLL("OBJ_SQL_STYLE_7", Nothing), GLL("OBJ_SQL_STYLE_8", Nothing), GLL("OBJ_SQL_STYLE_9", Nothing)}
        End Get
    End Property

    ''' <summary>
    ''' Returns the localized auto-connect label, prefixed with a fixed product word only when the
    ''' provider name matches exactly and the session solution is one of the listed ids or one of
    ''' the two product checks passes; the id list is the same one AutoConnectAvailable uses.
    ''' </summary>
    Public ReadOnly Property AutoConnectSystemAlias() As String
        Get
            If Name = "Pervasive ODBC Client Interface" And (GSesh.Item("SolutionID") = 1 Or _
               GSesh.Item("SolutionID") = 10 Or _
               GSesh.Item("SolutionID") = 18 Or _
               GSesh.Item("SolutionID") = 13 Or _
               GSesh.Item("SolutionID") = 19 Or _
               GSesh.Item("SolutionID") = 17 Or _
               GSesh.Item("SolutionID") = 4 Or _
               IsPastelV11BIProduct() Or _
               IsPastelXpressV11BIProduct()) Then

                Return "Pastel " & GLL("OBJ_AUTO_CONN_SYSTEM", Nothing)
            Else
                Return GLL("OBJ_AUTO_CONN_SYSTEM", Nothing)
            End If
        End Get
    End Property

    Public ReadOnly Property IsSQLServerConnTyp() As Boolean
        Get
            ' Only an exact name match returns True; any other name falls through to the Boolean
            ' default False, as in the neighbouring checks.
            If Name = "ODBC Driver SQL Server" Then
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property IsPervasiveConnTyp() As Boolean
        Get
            ' Like with wildcards on both sides finds the word anywhere in the name; unlike the
            ' neighbouring checks, neither side is upper-cased here.
            If Name Like "*Pervasive*" Then
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property IsVIPODBCConnTyp() As Boolean
        Get
            ' Both sides are upper-cased, making this an exact but case-insensitive comparison.
            If UCase(Name) = UCase("VIPGT ODBC DRIVER") Then
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property IsRESTAPIConnTyp() As Boolean
        Get
            If UCase(Name) = UCase("Sage REST SQL Engine") Then
                Return True
            End If
        End Get
    End Property



    ''' <summary>
    ''' Tested in order: the first branch needs both the matching auto-connect type and a listed
    ''' solution, the next two need IsSQLServerConnTyp with solution 2 or 26, and the session flag
    ''' is the fallback, so that flag alone makes auto-connect available for any connection type.
    ''' </summary>
    Public ReadOnly Property AutoConnectAvailable() As Boolean
        Get
            If (AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner) And _
               (GSesh.Item("SolutionID") = 1 Or _
               GSesh.Item("SolutionID") = 10 Or _
               GSesh.Item("SolutionID") = 18 Or _
               GSesh.Item("SolutionID") = 13 Or _
               GSesh.Item("SolutionID") = 19 Or _
               GSesh.Item("SolutionID") = 17 Or _
               GSesh.Item("SolutionID") = 4 Or _
               IsPastelV11BIProduct() Or _
               IsPastelXpressV11BIProduct()) Then

                AutoConnectAvailable = True
            ElseIf (IsSQLServerConnTyp And GSesh.Item("SolutionID") = 2) Then
                AutoConnectAvailable = True
            ElseIf (IsSQLServerConnTyp And GSesh.Item("SolutionID") = 26) Then
                AutoConnectAvailable = True
            ElseIf GSesh.Item("AutoConnectAvailable") = True Then 'Check if auto-connect is just available
                AutoConnectAvailable = True
            Else
                AutoConnectAvailable = False
            End If
        End Get
    End Property
	
    Public ReadOnly Property AutoConnectType() As eAutoConnectionSystem
        Get
            ' Only the single provider name in the Case branch can yield the partner value; every
            ' other name, and that name under an unlisted solution, yields eAutoConnGeneric.
            Select Case Me.Name
                Case "Pervasive ODBC Client Interface"
                    If IsPastelV11BIProduct() Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    ElseIf IsPastelXpressV11BIProduct() Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    ElseIf GSesh.Item("SolutionID") = 1 Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    ElseIf GSesh.Item("SolutionID") = 10 Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    ElseIf GSesh.Item("SolutionID") = 18 Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    ElseIf GSesh.Item("SolutionID") = 13 Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    ElseIf GSesh.Item("SolutionID") = 19 Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    ElseIf GSesh.Item("SolutionID") = 17 Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    ElseIf GSesh.Item("SolutionID") = 10 Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    ElseIf GSesh.Item("SolutionID") = 4 Then
                        AutoConnectType = eAutoConnectionSystem.eAutoConnPastelPartner
                    Else
                        AutoConnectType = eAutoConnectionSystem.eAutoConnGeneric
                    End If

                Case Else
                    AutoConnectType = eAutoConnectionSystem.eAutoConnGeneric
            End Select
        End Get
    End Property

    Public ReadOnly Property ConnectionStringFormat() As String
        Get
            ' A null format becomes an empty string.
            ConnectionStringFormat = MapNull(RawData.Fields("format").Value, "")
        End Get
    End Property

    Public ReadOnly Property UsePVDBAutoCreation() As Boolean
        Get
            ' True only when the server token of add_flags is PVDBCREATEPATH; otherwise the
            ' Boolean default False is returned.
            If ServerSelectMethod = eConAddFlags.ePVDBAUTOCREATEPATH Then UsePVDBAutoCreation = True
        End Get
    End Property

    Public ReadOnly Property IsMYOBODBCConnTyp() As Boolean
        Get
            ' Case-insensitive prefix match on the provider name.
            If UCase(Name) Like UCase("MYOB*") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsProvidexConnTyp() As Boolean
        Get
            ' Case-insensitive substring match, with wildcards on both sides.
            If UCase(Name) Like UCase("*MAS 90*") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property UseFileCachingForMultipleQueries() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property ServerSupported() As Boolean
        Get
            ' A null alias becomes an empty string, which is not "N/A", so a missing alias counts
            ' as supported; "n/a" in any letter case counts as unsupported.
            ServerSupported = UCase(MapNull(RawData.Fields("svr_alias").Value, "")) <> "N/A"
        End Get
    End Property

    Public ReadOnly Property ServerAlias() As String
        Get
            ' Null falls back to the label "Server"; the catalog alias below falls back to
            ' "Database" the same way.
            ServerAlias = MapNull(RawData.Fields("svr_alias").Value, "Server")
        End Get
    End Property

    Public ReadOnly Property CatalogAlias() As String
        Get
            CatalogAlias = MapNull(RawData.Fields("cat_alias").Value, "Database")
        End Get
    End Property

    Public ReadOnly Property ConenctionCacheDBTypeID() As Integer
        Get
            ' Returns 0 when the cube feature is off, and 113 when the feature is on but the
            ' column is null.
            If FeatureSupported(eFeature.IxsaNixCubeSupport) Then
                ' The cache type field name in the database is spelled 'cahce_db_type_id' (missing 'h').
                ConenctionCacheDBTypeID = MapNull(RawData.Fields("cahce_db_type_id").Value, 113)
            End If
        End Get
    End Property

    Public ReadOnly Property LeftJoinSupportCount() As Integer
        Get
            If FeatureSupported(eFeature.IxsaNixCubeSupport) Then
                ' -1 when the column is null, 0 when the feature is off.
                LeftJoinSupportCount = MapNull(RawData.Fields("left_join_supp_cnt").Value, -1)
            End If
        End Get
    End Property

	''' <summary>
	''' The navigation members move the shared recordset directly, with no bounds checks of their
	''' own.
	''' </summary>
	Public Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
		rstData.MoveFirst()
	End Sub
	
	Public Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
		rstData.MoveLast()
	End Sub
	
	Public Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext
		rstData.MoveNext()
	End Sub
	
    Public Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious

    End Sub
	
    ''' <summary>
    ''' Rebuilds rstData from scratch: sets Level, closes any open recordset, composes the SELECT,
    ''' then opens an updateable recordset from the chosen source.
    ''' </summary>
    Public Sub Refresh() Implements PLLIB.IBrowsable.Refresh
        Dim strSQL As String

        If moParent Is Nothing Then
            Level = 0
        Else
            Level = moParent.Level + 1
        End If

        ' Closing first releases the previous query before rstData is replaced below.
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        strSQL = "SELECT * FROM connection_type  " & vbNewLine

        ' A fixed id replaces every license filter; no license check or error happens in this
        ' branch.
        If mlngConnectionTypeID <> - 1 Then
            strSQL = strSQL & "WHERE id = " & mlngConnectionTypeID & vbNewLine
            
        Else

            ' Only the two cases below that append a WHERE restrict the list; the other named
            ' levels leave it unfiltered, and any unlisted level raises UNSUPPORTED_LICENSE_LEVEL
            ' unless the configuration source or BICore is in use.
            Select Case GSesh.Item("LicenseLevel")
                Case eLicenseLevel.eMaster

                Case eLicenseLevel.eHighEnd

                Case eLicenseLevel.eLowEnd

                Case eLicenseLevel.eDeveloper

                Case eLicenseLevel.eExpressUnRegistered

                Case eLicenseLevel.eExpressRegistered

                Case eLicenseLevel.ePastelLowEnd
                    ' Keeps rows whose license_level is 1, 2 or null; any other value hides the
                    ' type.
                    strSQL = strSQL & "WHERE ((license_level = 2) OR (license_level = 1) OR (license_level IS NULL))" & vbNewLine

                Case eLicenseLevel.ePastelHighEnd
                    strSQL = strSQL & "WHERE ((license_level = 2) OR (license_level = 1) OR (license_level IS NULL))" & vbNewLine

                Case eLicenseLevel.eTrial

                Case Else
                    If UseConfigSVD = False And Not IsBICore() Then
                        GLOB.AXLentAdmin.Errors("UNSUPPORTED_LICENSE_LEVEL").RaiseMe()
                    End If

            End Select


        End If

        If UseConfigSVD = False Then
            ' With OLAP on, types are grouped by olap_type_id before name; with it off and cube
            ' support present, a list query drops every OLAP type through olap_type_id IS NULL.
            If GSesh.Item("IsOLAPOn") Then
                If IsBICore() Then
                    ' IIF gives the integration application's type the sort key 0 and every other
                    ' row 1, so that type sorts first; with IntegrationAppConnectionTypeID 5, row
                    ' id 5 leads and the rest follow by olap_type_id and name.
                    strSQL = strSQL & "ORDER BY IIF(id = " & GIntegrator.IntegrationAppConnectionTypeID & ",0,1) , olap_type_id, name " & vbNewLine
                Else
                    strSQL = strSQL & "ORDER BY olap_type_id, name " & vbNewLine
                End If
            Else
                If FeatureSupported(eFeature.CubeSupport) And mlngConnectionTypeID = - 1 Then
                    ' The joining word depends on whether a WHERE already exists: after the
                    ' license filter the query continues with AND olap_type_id IS NULL, otherwise
                    ' it starts a new WHERE.
                    strSQL = strSQL & IIf(InStr(strSQL, "WHERE ") > 0, " AND ", " WHERE ")
                    strSQL = strSQL & " olap_type_id IS NULL " & vbNewLine
                End If

                If IsBICore() Then
                    strSQL = strSQL & "ORDER BY IIF(id = " & GIntegrator.IntegrationAppConnectionTypeID & ",0,1) ,name " & vbNewLine
                Else
                    strSQL = strSQL & "ORDER BY name " & vbNewLine
                End If

            End If
        End If

        ' The configuration-source query carries no ORDER BY, so rows arrive in whatever order
        ' that source returns.
        If UseConfigSVD = True Then
            If mobjConfigData Is Nothing Then
                mobjConfigData = ConfigData()
            End If
            rstData = mobjConfigData.GetUpdateableRecordset(strSQL, "")
        Else
            rstData = GData.GetUpdateableRecordset(strSQL, "")
        End If

	End Sub
	''' <summary>
	''' Moves to the first row, then searches forward for the id; when the SQLCESVD session flag is
	''' set the search is a row-by-row loop instead of Find. Returns True when positioned on the
	''' matching row, False when the search ran past the end and left the recordset at EOF.
	''' </summary>
	Public Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        rstData.MoveFirst()

        If Not GSesh.Item("SQLCESVD") Then
            rstData.Find(" ID = " & CStr(ID), 0, ADODB.SearchDirectionEnum.adSearchForward)
        Else
            Do Until rstData.EOF
                If rstData.Fields("ID").Value = ID Then Exit Do
                rstData.MoveNext()
            Loop
        End If
		
		SSeek = Not rstData.EOF
	End Function

	Public Sub ExecMethod(ByVal Name As Object) Implements PLLIB.ICustomMethods.ExecMethod

        ' Dispatches the names offered by MethodCallList; any other name raises an error that
        ' includes the name.
        Select Case Name
            Case "MakePUPFile"
                Call MakePUPFile()
            Case "PVSCONNMGR"
                Call LaunchPVSConnMngr("")
            Case Else
                Err.Raise(Microsoft.VisualBasic.vbObjectError, "", "Unsupported method " & Name & " was called.")
        End Select
        
	End Sub

	Public Sub Update(ByVal Fields As Collection) Implements PLLIB.IEditable.Update
        ' The datetime_delimeter and date_format keys are handed to MapZeroLengthCollectionValues
        ' with a single space before the shared update routine writes the fields of this object.
        Call MapZeroLengthCollectionValues(Fields, New Object() {"datetime_delimeter", "date_format"}, " ")

        msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)
	End Sub
	
    ''' <summary>
    ''' Exports the current row as an INSERT script: asserts the export permission, builds the
    ''' statement, asks for a .pup file name defaulting to the type name, and writes the text only
    ''' when a name comes back.
    ''' </summary>
    Public Sub MakePUPFile()
        Dim strTyp As String
        Dim varFILENAME As Object

        AssertPermissionCheck(New Object() {CType(10901, eSecuredActions), eSecuredActions.eAddExportUpdateConnections_IxsaNix})

        strTyp = GetConTypSting()

        varFILENAME = GetFileName("SAVE", GLL("OBJ_METABASE_UPDATE", Nothing) & " (*.pup)|*.pup", "", GLL("PROMPT_SAVE_AS", Nothing), "pup", Name & ".pup", False)
        If IsNothing(varFILENAME) = False Then

            varFILENAME = CStr(varFILENAME)

            Call SaveStringAsFile(strTyp, CStr(varFILENAME), False)

        End If

    End Sub

	
	''' <summary>
	''' Builds one INSERT statement for the current row, listing every column except id in the same
	''' field order in both the column list and the VALUES list, so the target table assigns its own
	''' id.
	''' </summary>
	Private Function GetConTypSting() As String
		Dim objField As ADODB.Field
		Dim strRET As String
		Dim strDataTypeWrapper As String
		Dim strValue As String
		
		strRET = "INSERT INTO connection_type"
		
		strRET = strRET & "(" & vbNewLine
		
		For	Each objField In RawData.Fields
			If Not IsIn(New Object() {"id"}, objField.Name) Then
				strRET = strRET & "  " & objField.Name & "," & vbNewLine
			End If
		Next 
		
		' Reversing, replacing only the first comma, then reversing back removes the last comma in
		' the string, the one after the final column name; for example "(\n  a,\n  b,\n" becomes
		' "(\n  a,\n  b\n".
		strRET = StrReverse(Replace(StrReverse(strRET), ",", "", , 1))
		
		strRET = strRET & ")" & vbNewLine
		
		strRET = strRET & "VALUES (" & vbNewLine
		
		For	Each objField In RawData.Fields
			If Not IsIn(New Object() {"id"}, objField.Name) Then
				' Timestamp columns are written as Now() so the insert records the time it runs
				' rather than copying the stored times.
				If IsIn(New Object() {"add_dt_stamp", "mod_dt_stamp"}, objField.Name) Then
					strRET = strRET & "  Now()," & vbNewLine
				Else
					' The wrapper comes from the ADO field type, with a single quote as the
					' fallback; embedded quotes are doubled, so it's is written 'it''s' when the
					' wrapper is a quote.
					strDataTypeWrapper = GetDataTypeAttribute(objField.Type, "WRAPPER", "'")
					
					' Null values become the bare word NULL with no wrapper.
					If IsDBNull(objField.Value) Then
						strValue = "NULL"
					Else
						strValue = strDataTypeWrapper & Replace(CStr(objField.Value), "'", "''") & strDataTypeWrapper
					End If
					
					strRET = strRET & "  " & strValue & "," & vbNewLine
				End If
			End If
		Next 
		
		' The same reverse-and-replace step drops the trailing comma after the last value.
		strRET = StrReverse(Replace(StrReverse(strRET), ",", "", , 1))
		
		strRET = strRET & ")" & vbNewLine
		
		strRET = Replace(Replace(strRET, vbNewLine & "  '''',", vbNewLine & "  ""'"","), vbNewLine & "  ''''" & vbNewLine, vbNewLine & "  ""'""" & vbNewLine) ' A value that is a single apostrophe is written in double quotes.
		
		GetConTypSting = strRET
	End Function

	''' <summary>
	''' Wraps a single action into an array, runs the function-level assertion, then the
	''' object-level assertion against the current row's ID and Name, or against OverrideID with an
	''' empty name when one is given.
	''' </summary>
	Public Sub AssertPermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = - 1) Implements PLLIB.IPermissionCheck.AssertPermissionCheck
        If Not IsArray(Action) Then Action = New Object() {Action}

        If OverrideID = - 1 Then
            Call SecurityAssertionFCE(GSECURER_CTP, CObj(Action))
        Else
            Call SecurityAssertionFCE(GSECURER_CTP, CObj(Action))
        End If

        If OverrideID = - 1 Then
            Call SecurityAssertionACE(GSECURER_CTP, CInt(ID), CObj(Action), Name)
        Else
            Call SecurityAssertionACE(GSECURER_CTP, OverrideID, CObj(Action), "")
        End If
    End Sub
	
	''' <summary>
	''' Converts a failed assertion into False by reading Err after the call; any error raised
	''' inside AssertPermissionCheck counts as denied.
	''' </summary>
	Public Function PermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = - 1) As Boolean Implements PLLIB.IPermissionCheck.PermissionCheck
        On Error Resume Next
        AssertPermissionCheck(Action, OverrideID)
        PermissionCheck = (Err.Number = 0)
    End Function
	
	Public Sub AddToFilter(ByVal NewFilter As String)
		' The filter is compared as text with the numeric adFilterNone value, which an unfiltered
		' recordset reports.
		If CStr(rstData.Filter) = CStr(ADODB.FilterGroupEnum.adFilterNone) Then
			rstData.Filter = NewFilter
		Else
			' The existing filter is kept and the new one appended in parentheses; "name = 'A'"
			' plus "id > 2" gives "name = 'A' AND (id > 2)".
			rstData.Filter = rstData.Filter & " AND (" & NewFilter & ")"
		End If
	End Sub
	
	''' <summary>
	''' -1 when cube support is off or the column is null.
	''' </summary>
	Public Function OlapTypeID() As Integer
		If FeatureSupported(eFeature.CubeSupport) Then
			OlapTypeID = MapNull(RawData.Fields("olap_type_id").Value, - 1)
		Else
			OlapTypeID = - 1
		End If
	End Function
	
	''' <summary>
	''' Checks the current row's driver_name against the installed-driver list, fetched once per
	''' instance and cached in marrDrivers; without cube support every type counts as installed.
	''' </summary>
	Public Function DriverInstalled() As Boolean
		Dim strDriverName As String
		Dim i As Integer
		
		If IsNothing(marrDrivers) Then
			On Error Resume Next
            marrDrivers = GetDrivers()
			
			' A failed fetch stores a one-item placeholder array, so later calls skip the fetch
			' and the loop still has an array to scan.
			If Err.Number <> 0 Then
                marrDrivers = New Object() {"Error"}
                Err.Clear()
			End If
		End If
		
		If FeatureSupported(eFeature.CubeSupport) Then
            strDriverName = MapNull(RawData.Fields("driver_name").Value, "")
			
			' Exact string comparison; the first match sets True and stops the loop, and no match
			' leaves the default False.
			For i = 0 To UBound(marrDrivers)
				If marrDrivers(i) = strDriverName Then
					DriverInstalled = True
					Exit For
				End If
			Next 
		Else
			DriverInstalled = True
		End If
	End Function
End Class
