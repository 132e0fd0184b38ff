' Wraps the working_set table as a browsable node: Refresh loads every row into an ADO recordset,
' the IBrowsable members move through it, and every other property reads whichever row is current.
' Connection strings for the live and data-warehouse databases are built by filling a connection
' type's template with that row's server, catalog, user and password, decrypting the password when
' it carries the ENCRYPT: prefix. WorknigSetDBVariable turns a stored derivation text into a
' value, whether literal, calculated or fetched by SQL through those connections, and the numbered
' period, prior and variable properties are thin calls to it. Refresh, and a seek to the wanted
' row, must come before any property that reads rstData; CacheAllWorkingSetVariables then copies
' the warehouse's ws_variables table into the shared GWSVariables session.
Imports ADODB
Imports PLLIB

Partial Friend Class CXLentWorkingSet
    Implements IBrowsable
    'Key for storing encrypted passwords in IXSANIX db
    Private Const PSWD_ENCRYPT_KEY As String = "<PASSWORD_ENCRYPTION_KEY>"
    
    ''' <summary>
    ''' Every row of working_set, newest id first; the current row is the working set that all the
    ''' field-reading properties describe.
    ''' </summary>
    Private rstData As ADODB.Recordset
    ''' <summary>
    ''' Browsable node one level up, used by Refresh to work out this node's depth.
    ''' </summary>
    Private moParent As IBrowsable
    Private moChildren As IBrowsable
    ''' <summary>
    ''' Depth in the explorer tree, set by Refresh to the parent's level plus one, or 0 without a
    ''' parent.
    ''' </summary>
    Private mlngExplorerLevel As Integer
    ''' <summary>
    ''' Configuration database access, fetched lazily on the first Refresh and reused by later
    ''' calls.
    ''' </summary>
    Private mobjConfigData As CData

    ''' <summary>
    ''' Errors are suppressed so that teardown always reaches the release of both references, even
    ''' if Close fails.
    ''' </summary>
    Private Sub Class_Terminate()
        On Error Resume Next
        If Not rstData Is Nothing Then
            ' Close is only called on an open recordset; closing one that is already closed would
            ' raise an error.
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
        mobjConfigData = Nothing
    End Sub

    Private ReadOnly Property IBrowsable_BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            IBrowsable_BOF = rstData.BOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            ' Always Nothing, so no child node can be browsed below a working set.
            IBrowsable_Children = Nothing
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get

        End Get
    End Property

    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get

            IBrowsable_EOF = rstData.EOF

        End Get
    End Property
    Private ReadOnly Property IBrowsable_ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ' Requires a current row; at BOF or EOF, reading Fields raises an ADO error.
            IBrowsable_ID = rstData.Fields("ID").Value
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

    Private ReadOnly Property IBrowsable_Name() As String Implements PLLIB.IBrowsable.Name
        Get
            IBrowsable_Name = rstData.Fields("Name").Value
        End Get
    End Property
    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            ' ADO sets both BOF and EOF only when the recordset holds no rows, so this is True for
            ' an empty working_set table.
            IBrowsable_NoData = (rstData.EOF And rstData.BOF)
        End Get
    End Property
    Private Property IBrowsable_Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            IBrowsable_Parent = moParent
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property

    Private ReadOnly Property IBrowsable_RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            ' Hands out the live recordset itself, so moving it through this property also moves
            ' the row that every other property reads.
            IBrowsable_RawData = rstData
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            ' Fixed key identifying this node type; TypeName below is the display label for it.
            IBrowsable_TypeKEY = "WorkingSet"
        End Get
    End Property
    Private ReadOnly Property IBrowsable_TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            ' Display name comes from the label lookup, so it follows whatever text is stored
            ' under OBJ_WORKING_SET.
            IBrowsable_TypeName = GLOB.AXLentAdmin.GetLabel("OBJ_WORKING_SET", Nothing)
        End Get
    End Property

    Public ReadOnly Property SystemPackage() As CXLentSystemPackageType
        Get
            ' Static local, so it is kept for the life of this object; the package is created,
            ' loaded and positioned only on the first access.
            Static mobjSystemPackage As IBrowsable
            If mobjSystemPackage Is Nothing Then
                mobjSystemPackage = New CXLentSystemPackageType
                mobjSystemPackage.Refresh()
                ' Positions the package list on the current working set's software_package_type_id
                ' (0 when null), so SystemPackage reflects the row current at first access and is
                ' not re-sought if the working set row later changes.
                mobjSystemPackage.SSeek(MapNull(IBrowsable_RawData.Fields("software_package_type_id").Value, 0))

            End If
            SystemPackage = mobjSystemPackage
        End Get
    End Property

    Public ReadOnly Property LiveDBConnectionString() As String
        Get
            With Me
                Dim sConn As String
                ' The template comes from the system package's connection type; each %NAME%
                ' placeholder is then swapped for a working set field, with null fields becoming
                ' empty text. For example, "Server=%SERVER%;Database=%CAT%" with server S1 and
                ' catalog C1 gives "Server=S1;Database=C1".
                sConn = Me.SystemPackage.ConnectionType.ConnectionStringFormat
                sConn = Replace(sConn, "%CAT%", MapNull(Me.IBrowsable_RawData.Fields("auto_conn_catalog").Value, ""))
                sConn = Replace(sConn, "%SERVER%", MapNull(Me.IBrowsable_RawData.Fields("auto_conn_server").Value, ""))
                sConn = Replace(sConn, "%UID%", MapNull(Me.IBrowsable_RawData.Fields("auto_conn_user").Value, ""))
                ' The password may be stored with an ENCRYPT: prefix, so it goes through
                ' DecryptIfRequired before being placed in the string.
                sConn = Replace(sConn, "%PWD%", DecryptIfRequired(MapNull(Me.IBrowsable_RawData.Fields("auto_conn_password").Value, "")))
                LiveDBConnectionString = sConn
            End With
        End Get
    End Property

    Public ReadOnly Property LiveDBConnectionExec() As CData
        Get
            ' Although declared Static, the variable is cleared before the getter returns, so
            ' every call builds a new CData from the working set row current at that moment.
            Static mobjLiveDBConnectionExec As CData
            If mobjLiveDBConnectionExec Is Nothing Then
                mobjLiveDBConnectionExec = New CData
                ' Only the connection string is assigned here; opening the connection is left to
                ' CData when it runs a query.
                mobjLiveDBConnectionExec.ConnectionString = Me.LiveDBConnectionString
            End If
            LiveDBConnectionExec = mobjLiveDBConnectionExec
            mobjLiveDBConnectionExec = Nothing
        End Get
    End Property

    Public ReadOnly Property DWDBConnectionString() As String
        Get
            With Me
                Dim sConn As String
                ' Same placeholder filling as LiveDBConnectionString, but the template comes from
                ' DWConnectionType and the values come from the dw_ fields.
                sConn = Me.DWConnectionType.ConnectionStringFormat
                sConn = Replace(sConn, "%CAT%", MapNull(Me.IBrowsable_RawData.Fields("dw_connection_catalog").Value, ""))
                sConn = Replace(sConn, "%SERVER%", MapNull(Me.IBrowsable_RawData.Fields("dw_connection_server").Value, ""))
                sConn = Replace(sConn, "%UID%", MapNull(Me.IBrowsable_RawData.Fields("dw_user").Value, ""))
                sConn = Replace(sConn, "%PWD%", DecryptIfRequired(MapNull(Me.IBrowsable_RawData.Fields("dw_password").Value, "")))
                DWDBConnectionString = sConn
            End With
        End Get
    End Property

    Public ReadOnly Property DWDBConnectionExec() As CData
        Get
            ' As with LiveDBConnectionExec, the static is cleared after each call, so each access
            ' yields a fresh CData built from the current dw_ settings.
            Static mobjDWDBConnectionExec As CData
            If mobjDWDBConnectionExec Is Nothing Then
                mobjDWDBConnectionExec = New CData
                mobjDWDBConnectionExec.ConnectionString = Me.DWDBConnectionString
            End If
            DWDBConnectionExec = mobjDWDBConnectionExec
            mobjDWDBConnectionExec = Nothing
        End Get
    End Property

    Private ReadOnly Property WorknigSetVariableExtra(ByVal Name As String, ByVal MapnullValue As Object) As Object
        Get

        End Get
    End Property

    ''' <summary>
    ''' Resolves a derivation text into a value. The text is read from column Name, either of the
    ''' system package's current row (the default) or of this working set's row, then trimmed and
    ''' passed through SubstituteSysVars. Its prefix then chooses the handling: SQL: and SELECT run
    ''' against the live database, SQLDW: against the warehouse, CALC: and leading digits go to
    ''' CalcEvaluate, VAL: returns the literal, and anything else is returned as typed.
    ''' </summary>
    Public ReadOnly Property WorknigSetDBVariable(ByVal Name As String, ByVal MapnullValue As Object, Optional UseSoftwarePackageForDerivation As Boolean = True) As Object
        Get
            Dim vReturn As Object

            Dim sString As String
            Dim bIsVAL As Boolean
            Dim bIsSQL As Boolean
            Dim bIsCALC As Boolean
            Dim bIsUserVar As Boolean

            If UseSoftwarePackageForDerivation Then
                ' On the package path a null field always becomes an empty string, so MapnullValue
                ' only matters here when an SQL lookup returns null.
                sString = MapNull(UpgradeSupport.PLLIBICast_definst.CastXBrowsable((SystemPackage)).RawData.Fields(Name).Value, "")
            Else
                ' On the working set path a null field becomes MapnullValue, so a numeric default
                ' such as 0 turns into "0" and is later treated as a calculation.
                sString = MapNull(Me.IBrowsable_RawData.Fields(Name).Value, MapnullValue)
            End If


            sString = Trim(sString)
            ' System variables are substituted before the prefix tests, so a substituted value can
            ' itself supply the SQL, CALC: or VAL: text.
            sString = CStr(SubstituteSysVars(sString, False, False, False, Nothing, Nothing, False))

            ' String comparison against "" is True for any non-empty text; an empty or all-blank
            ' derivation returns "".
            If sString > "" Then
                ' The SQL:, SQLDW: and SELECT tests ignore case, whereas USERVAR||, CALC: and VAL:
                ' must be written exactly as shown.
                If UCase(Left(sString, 4)) = "SQL:" Then
                    sString = Mid(sString, 5)
                    bIsSQL = True

                    ' The first field of the query result is returned, with null replaced by
                    ' MapnullValue; for example "SQL:select max(x) from t" runs "select max(x)
                    ' from t".
                    vReturn = MapNull(Me.LiveDBConnectionExec.GetDataValue(sString), MapnullValue)
                ElseIf UCase(Left(sString, 6)) = "SQLDW:" Then
                    ' Mid from position 7 drops the six characters of SQLDW: and keeps the query.
                    sString = Mid(sString, 7)
                    bIsSQL = True

                    ' The warehouse is queried only when its catalog file is present; otherwise
                    ' vReturn is never assigned and the result is Nothing.
                    If DWFileExists Then
                        vReturn = MapNull(Me.DWDBConnectionExec.GetDataValue(sString), MapnullValue)
                    End If
                ElseIf Left(sString, 9) = "USERVAR||" Then
                    bIsUserVar = True
                    vReturn = ""
                ElseIf UCase(Left(sString, 7)) = "SELECT " Then

                    bIsSQL = True
                    ' A bare SELECT is run unchanged, with no prefix to strip, against the live
                    ' database.
                    vReturn = MapNull(Me.LiveDBConnectionExec.GetDataValue(sString), MapnullValue)
                ElseIf Left(sString, 5) = "CALC:" Then
                    sString = Mid(sString, 6)
                    bIsCALC = True
                    vReturn = CalcEvaluate(sString)
                ElseIf IsNumeric(Left(sString, 1)) Then
                    bIsCALC = True
                    vReturn = CalcEvaluate(sString)
                ElseIf Left(sString, 4) = "VAL:" Then
                    sString = Mid(sString, 5)
                    bIsVAL = True
                    vReturn = sString
                Else
                    ' Unprefixed text that does not start with a digit is returned after system
                    ' variable substitution, unchanged.
                    bIsUserVar = True
                    vReturn = sString
                End If
            Else
                ' Empty derivations short-circuit here, so no connection is created for them.
                vReturn = ""
            End If

            'Return Value
            WorknigSetDBVariable = vReturn
        End Get
    End Property

    Public ReadOnly Property Per1() As String
        Get
            ' Each period property reads its derivation column from the system package row, so the
            ' same period derivations apply to every working set using that package; the returned
            ' Object is converted to String.
            Per1 = WorknigSetDBVariable("audit_period1_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per2() As String
        Get
            Per2 = WorknigSetDBVariable("audit_period2_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per3() As String
        Get
            Per3 = WorknigSetDBVariable("audit_period3_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per4() As String
        Get
            Per4 = WorknigSetDBVariable("audit_period4_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per5() As String
        Get
            Per5 = WorknigSetDBVariable("audit_period5_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per6() As String
        Get
            Per6 = WorknigSetDBVariable("audit_period6_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per7() As String
        Get
            Per7 = WorknigSetDBVariable("audit_period7_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per8() As String
        Get
            Per8 = WorknigSetDBVariable("audit_period8_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per9() As String
        Get
            Per9 = WorknigSetDBVariable("audit_period9_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per10() As String
        Get
            Per10 = WorknigSetDBVariable("audit_period10_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per11() As String
        Get
            Per11 = WorknigSetDBVariable("audit_period11_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per12() As String
        Get
            Per12 = WorknigSetDBVariable("audit_period12_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Per13() As String
        Get
            Per13 = WorknigSetDBVariable("audit_period13_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Prior1() As String
        Get
            ' Prior periods follow the same pattern as the Per properties, using the audit_prior
            ' columns of the package row.
            Prior1 = WorknigSetDBVariable("audit_prior1_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior2() As String
        Get
            Prior2 = WorknigSetDBVariable("audit_prior2_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior3() As String
        Get
            Prior3 = WorknigSetDBVariable("audit_prior3_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior4() As String
        Get
            Prior4 = WorknigSetDBVariable("audit_prior4_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior5() As String
        Get
            Prior5 = WorknigSetDBVariable("audit_prior5_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior6() As String
        Get
            Prior6 = WorknigSetDBVariable("audit_prior6_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior7() As String
        Get
            Prior7 = WorknigSetDBVariable("audit_prior7_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior8() As String
        Get
            Prior8 = WorknigSetDBVariable("audit_prior8_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior9() As String
        Get
            Prior9 = WorknigSetDBVariable("audit_prior9_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior10() As String
        Get
            Prior10 = WorknigSetDBVariable("audit_prior10_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior11() As String
        Get
            Prior11 = WorknigSetDBVariable("audit_prior11_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior12() As String
        Get
            Prior12 = WorknigSetDBVariable("audit_prior12_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Prior13() As String
        Get
            Prior13 = WorknigSetDBVariable("audit_prior13_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior1() As String
        Get
            ' Prior-to-prior periods also come from the package row, from the audit_prior_prior
            ' columns.
            PriorPrior1 = WorknigSetDBVariable("audit_prior_prior1_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior2() As String
        Get
            PriorPrior2 = WorknigSetDBVariable("audit_prior_prior2_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior3() As String
        Get
            PriorPrior3 = WorknigSetDBVariable("audit_prior_prior3_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior4() As String
        Get
            PriorPrior4 = WorknigSetDBVariable("audit_prior_prior4_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior5() As String
        Get
            PriorPrior5 = WorknigSetDBVariable("audit_prior_prior5_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior6() As String
        Get
            PriorPrior6 = WorknigSetDBVariable("audit_prior_prior6_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior7() As String
        Get
            PriorPrior7 = WorknigSetDBVariable("audit_prior_prior7_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior8() As String
        Get
            PriorPrior8 = WorknigSetDBVariable("audit_prior_prior8_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior9() As String
        Get
            PriorPrior9 = WorknigSetDBVariable("audit_prior_prior9_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior10() As String
        Get
            PriorPrior10 = WorknigSetDBVariable("audit_prior_prior10_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior11() As String
        Get
            PriorPrior11 = WorknigSetDBVariable("audit_prior_prior11_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior12() As String
        Get
            PriorPrior12 = WorknigSetDBVariable("audit_prior_prior12_derivation", "")
        End Get
    End Property
    Public ReadOnly Property PriorPrior13() As String
        Get
            PriorPrior13 = WorknigSetDBVariable("audit_prior_prior13_derivation", "")
        End Get
    End Property


    Public ReadOnly Property Variable1() As String
        Get
            ' The twenty variables are package-level derivations resolved the same way as the
            ' periods.
            Variable1 = WorknigSetDBVariable("variable1_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable2() As String
        Get
            Variable2 = WorknigSetDBVariable("variable2_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable3() As String
        Get
            Variable3 = WorknigSetDBVariable("variable3_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable4() As String
        Get
            Variable4 = WorknigSetDBVariable("variable4_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable5() As String
        Get
            Variable5 = WorknigSetDBVariable("variable5_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Variable6() As String
        Get
            Variable6 = WorknigSetDBVariable("variable6_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Variable7() As String
        Get
            Variable7 = WorknigSetDBVariable("variable7_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Variable8() As String
        Get
            Variable8 = WorknigSetDBVariable("variable8_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Variable9() As String
        Get
            Variable9 = WorknigSetDBVariable("variable9_derivation", "")
        End Get
    End Property
    Public ReadOnly Property Variable10() As String
        Get
            Variable10 = WorknigSetDBVariable("variable10_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable11() As String
        Get
            Variable11 = WorknigSetDBVariable("variable11_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable12() As String
        Get
            Variable12 = WorknigSetDBVariable("variable12_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable13() As String
        Get
            Variable13 = WorknigSetDBVariable("variable13_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable14() As String
        Get
            Variable14 = WorknigSetDBVariable("variable14_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable15() As String
        Get
            Variable15 = WorknigSetDBVariable("variable15_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable16() As String
        Get
            Variable16 = WorknigSetDBVariable("variable16_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable17() As String
        Get
            Variable17 = WorknigSetDBVariable("variable17_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable18() As String
        Get
            Variable18 = WorknigSetDBVariable("variable18_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable19() As String
        Get
            Variable19 = WorknigSetDBVariable("variable19_derivation", "")
        End Get
    End Property

    Public ReadOnly Property Variable20() As String
        Get
            Variable20 = WorknigSetDBVariable("variable20_derivation", "")
        End Get
    End Property

    Public ReadOnly Property MainAccountCharCount() As String
        Get
            ' Read from the package row, where a null column becomes "" before resolution, so the
            ' 4 only stands in for a null SQL result.
            MainAccountCharCount = WorknigSetDBVariable("extra_int_1", 4)
        End Get
    End Property

    Public ReadOnly Property LanguageID() As Integer
        Get
            ' Read from the working set's own row; a null column becomes 0, which as text "0"
            ' starts with a digit and is evaluated by CalcEvaluate.
            LanguageID = Me.WorknigSetDBVariable("extra_int_3", 0, False)
        End Get
    End Property

    Public ReadOnly Property NumbersInThousands() As Integer
        Get
            ' Same pattern as LanguageID, using extra_int_4 of the working set row.
            NumbersInThousands = Me.WorknigSetDBVariable("extra_int_4", 0, False)
        End Get
    End Property

    Public ReadOnly Property RequiresRetainedIncomeDerivation() As Integer
        Get
            Dim oValue As Object
            ' Unlike LanguageID, this reads extra_int_3 from the system package row rather than
            ' the working set row.
            oValue = WorknigSetDBVariable("extra_int_3", 0, True)

            If IsNumeric(oValue) Then
                ' Inverts the stored flag into 0 or 1: a value of 0 gives CBool False, Not gives
                ' True, CInt(True) is -1 and Abs makes it 1; any non-zero value gives 0.
                oValue = Math.Abs(CInt(Not CBool(oValue)))
            Else
                ' Non-numeric results, including an empty derivation, count as not required.
                oValue = 0
            End If

            RequiresRetainedIncomeDerivation = oValue
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            ' Reads lowercase name with null mapped to "", unlike the IBrowsable Name, which
            ' returns the raw field.
            Name = MapNull(rstData.Fields("name").Value, "")
        End Get
    End Property

    Public ReadOnly Property AutoConnCatalog() As String
        Get
            AutoConnCatalog = MapNull(rstData.Fields("auto_conn_catalog").Value, "")
        End Get
    End Property

    Public ReadOnly Property AutoConnServer() As String
        Get
            AutoConnServer = MapNull(rstData.Fields("auto_conn_server").Value, "")
        End Get
    End Property

    Public ReadOnly Property AutoConnUser() As String
        Get
            AutoConnUser = MapNull(rstData.Fields("auto_conn_user").Value, "")
        End Get
    End Property

    Public ReadOnly Property AutoConnPassword() As String
        Get
            ' The stored password may carry the ENCRYPT: prefix; callers always receive the plain
            ' form.
            AutoConnPassword = DecryptIfRequired(MapNull(rstData.Fields("auto_conn_password").Value, ""))
        End Get
    End Property

    Public ReadOnly Property AutoConnCatalogPrior() As String
        Get
            AutoConnCatalogPrior = MapNull(rstData.Fields("auto_conn_catalog_prior").Value, "")
        End Get
    End Property

    Public ReadOnly Property AutoConnServerPrior() As String
        Get
            AutoConnServerPrior = MapNull(rstData.Fields("auto_conn_server_prior").Value, "")
        End Get
    End Property

    Public ReadOnly Property AutoConnUserPrior() As String
        Get
            AutoConnUserPrior = MapNull(rstData.Fields("auto_conn_user_prior").Value, "")
        End Get
    End Property

    Public ReadOnly Property AutoConnPasswordPrior() As String
        Get
            ' The prior-year password is decrypted the same way as the current one.
            AutoConnPasswordPrior = DecryptIfRequired(MapNull(rstData.Fields("auto_conn_password_prior").Value, ""))
        End Get
    End Property

    Public ReadOnly Property LoadCurrentFromPrior() As Boolean
        Get
            ' A null flag is treated as False.
            LoadCurrentFromPrior = MapNull(rstData.Fields("load_current_from_prior").Value, False)
        End Get
    End Property

    Public ReadOnly Property LoadPriorFromCurrent() As Boolean
        Get
            LoadPriorFromCurrent = MapNull(rstData.Fields("load_prior_from_current").Value, False)
        End Get
    End Property

    Public ReadOnly Property DWConnectionCatalog() As String
        Get
            DWConnectionCatalog = MapNull(rstData.Fields("dw_connection_catalog").Value, "")
        End Get
    End Property

    Public ReadOnly Property CubesPath() As String
        Get
            CubesPath = MapNull(rstData.Fields("cubes_path").Value, "")
        End Get
    End Property

    Public ReadOnly Property SoftwarePackageTypeId() As Integer
        Get
            SoftwarePackageTypeId = MapNull(rstData.Fields("software_package_type_id").Value, 0)
        End Get
    End Property

    Public ReadOnly Property ReportHierarchyCode() As String
        Get
            ReportHierarchyCode = MapNull(rstData.Fields("report_hierarchy_code").Value, "")
        End Get
    End Property

    Public ReadOnly Property AuditYear() As Integer
        Get
            AuditYear = MapNull(rstData.Fields("audit_year").Value, 0)
        End Get
    End Property

    Public ReadOnly Property TransactionsInWarehouse() As Boolean
        Get
            TransactionsInWarehouse = MapNull(rstData.Fields("transactions_included").Value, False)
        End Get
    End Property

    Public ReadOnly Property ETLMetaDataConnectionCatalog() As String
        Get
            ETLMetaDataConnectionCatalog = MapNull(rstData.Fields("etl_metadata_connection_catalog").Value, "")
        End Get
    End Property

    Public ReadOnly Property ReportMetaDataConnectionCatalog() As String
        Get
            ReportMetaDataConnectionCatalog = MapNull(rstData.Fields("rep_metadata_connection_catalog").Value, "")
        End Get
    End Property

    Public ReadOnly Property DWConnectionType() As CXLentConTyp
        Get
            ' Although declared Static, the variable is cleared at the end of the getter, so each
            ' call creates, loads and seeks a new connection type list.
            Static mobjDWConnectionType As IBrowsable
            If mobjDWConnectionType Is Nothing Then
                mobjDWConnectionType = New CXLentConTyp
                ' UseConfigSVD is set before Refresh, so the list is loaded with that setting
                ' already in place.
                CastXConTyp(mobjDWConnectionType).UseConfigSVD = True
                mobjDWConnectionType.Refresh()
                ' Positions on dw_connection_type_id of the current working set row, with null
                ' mapped to 0.
                mobjDWConnectionType.SSeek(MapNull(IBrowsable_RawData.Fields("dw_connection_type_id").Value, 0))
            End If

            DWConnectionType = mobjDWConnectionType
            mobjDWConnectionType = Nothing
        End Get
    End Property

    Public ReadOnly Property DWFileExists() As Boolean
        Get
            With Me
                Dim sFilename As String

                ' The warehouse catalog is treated as a file path here; surrounding blanks are
                ' trimmed before the check.
                sFilename = Trim(DWConnectionCatalog)

                ' An empty catalog leaves the result at its default, False, without touching the
                ' file system.
                If sFilename > "" Then
                    ' True only when the named file is found; a missing file leaves False, which
                    ' makes SQLDW: derivations return Nothing.
                    If DoesFileExist(sFilename, False) Then
                        DWFileExists = True
                    End If
                End If
            End With
        End Get
    End Property

    Public ReadOnly Property UserSelectVariable1() As String
        Get
            ' User-select variables come from the working set's own extra_vchar columns, so each
            ' working set can hold its own values.
            UserSelectVariable1 = Me.WorknigSetDBVariable("extra_vchar_1", "", False)
        End Get
    End Property


    Public ReadOnly Property UserSelectVariable2() As String
        Get
            UserSelectVariable2 = Me.WorknigSetDBVariable("extra_vchar_2", "", False)
        End Get
    End Property


    Public ReadOnly Property UserSelectVariable3() As String
        Get
            UserSelectVariable3 = Me.WorknigSetDBVariable("extra_vchar_3", "", False)
        End Get
    End Property


    Public ReadOnly Property UserSelectVariable4() As String
        Get
            UserSelectVariable4 = Me.WorknigSetDBVariable("extra_vchar_4", "", False)
        End Get
    End Property


    Public ReadOnly Property UserSelectVariable5() As String
        Get
            UserSelectVariable5 = Me.WorknigSetDBVariable("extra_vchar_5", "", False)
        End Get
    End Property


    Private Sub IBrowsable_MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        ' ADO raises an error on MoveFirst when the recordset holds no rows, so callers check
        ' NoData first.
        rstData.MoveFirst()

    End Sub

    Private Sub IBrowsable_MoveLast() Implements PLLIB.IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub

    Private Sub IBrowsable_MoveNext() Implements PLLIB.IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub

    Private Sub IBrowsable_MovePrevious() Implements PLLIB.IBrowsable.MovePrevious

    End Sub

    Private Sub IBrowsable_Refresh() Implements PLLIB.IBrowsable.Refresh
        Dim sSql As String

        ' Configuration access is obtained once and kept for later refreshes.
        If mobjConfigData Is Nothing Then
            mobjConfigData = ConfigData()
        End If

        ' Depth is recomputed on every refresh, so a parent assigned after construction takes
        ' effect the next time Refresh runs.
        If Not moParent Is Nothing Then
            Me.Level = moParent.Level + 1
        Else
            Me.Level = 0
        End If

        ' Any earlier recordset is closed before being replaced, so repeated refreshes do not
        ' leave it open.
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        sSql = "SELECT * " & vbCrLf & _
                "FROM working_set " & vbCrLf
        ' Descending id order puts the most recently created working set first.
        sSql = sSql & "ORDER BY id DESC" & vbCrLf
        ' An updateable recordset is requested, so rows reached through RawData can be edited by
        ' callers.
        rstData = mobjConfigData.GetUpdateableRecordset(sSql, "")


    End Sub

    '   Seek work set by ID
    Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        ' ADO Find searches forward from the current row, so the cursor is reset first to make the
        ' search cover every row; this requires at least one row.
        rstData.MoveFirst()
        ' The criteria text is built from the numeric ID, for example 42 gives " ID = 42".
        rstData.Find(" ID = " & ID)
        ' When no row matches, Find leaves the cursor at EOF, so the result is False and
        ' field-reading properties will fail until another seek succeeds.
        IBrowsable_SSeek = Not rstData.EOF
    End Function

    '   For caching working set variables
    Public Sub CacheAllWorkingSetVariables()
        ' Loads every row of the warehouse's ws_variables table into the global GWSVariables
        ' session, keyed by the code wrapped in @ signs, so "YEAR" is stored as "@YEAR@". Nothing
        ' is loaded when the warehouse is a .mdb file that is absent, or when the table does not
        ' exist.
        Dim rstWSVars As ADODB.Recordset

        'Init GWSVariables
        If GWSVariables Is Nothing Then
            ' The global session is created on first use and kept afterwards; values loaded here
            ' are added to whatever it already holds.
            GWSVariables = New CSession
        End If

        With Me
            'If DW is in MDB and file is not present return
            If DWConnectionCatalog Like "*.mdb" Then
                ' Reached only for catalogs matching *.mdb; the missing-file test returns early
                ' instead of trying to connect to a file that is not there.
                If Trim(DWConnectionCatalog) <= "" Then Exit Sub
                If DoesFileExist(DWConnectionCatalog, False) = False Then Exit Sub
            End If

            ' DWDBConnectionExec builds a new CData on each access, so it is read once here and
            ' shared by the table check and the query through With.
            With Me.DWDBConnectionExec
                ' The table check uses the same connection as the query, so an absent ws_variables
                ' table simply loads nothing.
                If DoesTableExist("ws_variables", .Connection) Then
                    rstWSVars = .GetDataRecordset("SELECT code, var_value, ttype FROM ws_variables")
                    With rstWSVars
                        Do While Not .EOF
                            ' A null var_value is stored as an empty string, so every code read
                            ' gets an entry.
                            GWSVariables("@" & .Fields("code").Value & "@") = MapNull(.Fields("var_value").Value, "")

                            .MoveNext()
                        Loop

                        ' The recordset is closed only if still open, mirroring Class_Terminate.
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            .Close()
                        End If
                    End With
                    rstWSVars = Nothing
                End If
            End With
        End With

    End Sub

    Private Function DecryptIfRequired(ByVal X As String) As String
        ' Only values starting with exactly ENCRYPT:, upper case and eight characters long, are
        ' decrypted; anything else is returned unchanged, so plain-text passwords keep working.
        If Left(X, 8) = "ENCRYPT:" Then
            X = Decrypt(X)
        End If

        DecryptIfRequired = X
    End Function

    Private Function Decrypt(ByVal EncString As String) As String
        Dim o As clsBlowfish
        ' A new cipher object is created for each call and released afterwards.
        o = New clsBlowfish

        If Left(EncString, 8) = "ENCRYPT:" Then
            ' The prefix is stripped again here so Decrypt also accepts text already known to be
            ' encrypted; Mid from position 9 skips the eight prefix characters.
            EncString = Mid(EncString, 9)
        End If

        ' The key is the class constant PSWD_ENCRYPT_KEY, so stored passwords can only be read
        ' back with that same constant.
        EncString = o.DecryptString(EncString, PSWD_ENCRYPT_KEY, False)

        o = Nothing

        Decrypt = EncString
    End Function
End Class
