' Keeps a named store of session values in a Collection, reached through the default
' SessionVariable property and its Item and Add wrappers. Setting a string or other non-object
' value also appends its name to a key list and writes masked trace output. For some names it
' persists the value scrambled in the registry, and for @WORKINGSET@ it loads that working set's
' settings into session variables through GSesh. Object values are only stored, with none of those
' side effects. Missing names read as DefaultReturnValue; a private reader instead falls back to
' the registry and reverses the scrambling.
Option Strict Off
Option Explicit On

Imports PLLIB.ICast

Friend Class CSession

    'CHANGES HERE NEED TO BE CONSISTENT WITH THE protected function getPersistentVarNames AND CBIS.saveCSessionVariables IN bimain.js

    Private Const PSWD_ENCRYPT_KEY As String = "<PSWD_ENCRYPT_KEY>"

    ''' <summary>
    ''' Keyed by variable name and holding both object references and plain values; created in
    ''' Class_Initialize, so every member assumes it already exists.
    ''' </summary>
    Private mclnVars As Collection
    ''' <summary>
    ''' Returned by the getter for names that are not stored; Class_Initialize sets it to an empty
    ''' string, but callers may change it because it is public.
    ''' </summary>
    Public DefaultReturnValue

    Private mblnTracing As Boolean 'locally specified to tracing or TraceSession
    Private mblnTraceSession As Boolean 'static tracing TraceSession

    ''' <summary>
    ''' Set once and never cleared by the shown code, so after the save flag has been assigned even
    ''' once, a later password set with saving off blanks the stored registry value.
    ''' </summary>
    Private mblnSavePassWordSet As Boolean 'indicates whether @AUTO_CONN_SAVE_PASSWORD@ has been set
    ''' <summary>
    ''' Unallocated until the first non-object set, which is why the setter tests IsArray before
    ''' growing it; it only ever grows, by one slot per set.
    ''' </summary>
    Private marrVarKeyList() As String
    ''' <summary>
    ''' Filled only by SetPublic and exposed through GetPublicScopedList.
    ''' </summary>
    Private marrVarPublicScopeList() As String

    Public WriteOnly Property Tracing() As Boolean
        Set(ByVal Value As Boolean)
            mblnTracing = Value
        End Set
    End Property

    Public WriteOnly Property TraceSession() As Boolean
        Set(ByVal Value As Boolean)
            mblnTraceSession = Value
        End Set
    End Property

    ''' <summary>
    ''' Hands out the live Collection instance itself, so callers that add or remove items change
    ''' this session's contents directly.
    ''' </summary>
    Friend ReadOnly Property GetCollection() As Collection
        Get
            GetCollection = mclnVars
        End Get
    End Property

    ''' <summary>
    ''' Names appear in the order they were set; a name set several times appears once per set, and
    ''' object-valued names never appear.
    ''' </summary>
    Friend ReadOnly Property GetKeyListArray() As String()
        Get
            GetKeyListArray = marrVarKeyList
        End Get
    End Property

    Friend ReadOnly Property GetPublicScopedList() As String()
        Get
            GetPublicScopedList = marrVarPublicScopeList
        End Get
    End Property

    ''' <summary>
    ''' Reads check the plain collection lookup first and then the edits lookup; a name neither one
    ''' finds yields DefaultReturnValue rather than an error.
    ''' </summary>
    Default Public Property SessionVariable(ByVal Name As String) As Object
        Get
            If modCommonExtensionsII.IsInCollection(mclnVars, Name) Then
                If TypeOf mclnVars.Item(Name) Is Object Then
                    SessionVariable = mclnVars.Item(Name)
                Else
                    SessionVariable = mclnVars.Item(Name)
                End If
            ElseIf modIBrowsableExtensions.IsInEditsCollection(mclnVars, Name) Then
                SessionVariable = mclnVars.Item(Name)
            Else
                SessionVariable = DefaultReturnValue 'don't warn - return blank
            End If
            ' Clears any error left pending by the lookups, so a caller running under On Error
            ' Resume Next sees no stale error after a read.
            Err.Clear()
        End Get
        Set(ByVal Value)
            ' Strings are references in .NET but are deliberately sent down the value branch, so
            ' they get key-list tracking, registry persistence and tracing like other scalars.
            If IsReference(Value) And Not TypeOf Value Is String Then 'removed IBrowsableT
                ' Collection has no in-place replace, so an existing entry is removed and re-added
                ' under the same key; this changes its position in the collection.
                If modCommonExtensionsII.IsInCollection(mclnVars, Name) Or modIBrowsableExtensions.IsInEditsCollection(mclnVars, Name) Then
                    mclnVars.Remove((Name))
                    mclnVars.Add(Value, Name)
                Else
                    mclnVars.Add(Value, Name)
                End If
            Else
                ' The slot is added before the existence check, so re-setting an existing name
                ' still appends it to the key list again.
                If IsArray(marrVarKeyList) Then
                    ReDim Preserve marrVarKeyList(UBound(marrVarKeyList) + 1)
                Else
                    ReDim marrVarKeyList(0)
                End If
                If modCommonExtensionsII.IsInCollection(mclnVars, Name) Then
                    mclnVars.Remove((Name))
                    mclnVars.Add(Value, Name)
                    marrVarKeyList(UBound(marrVarKeyList)) = Name
                Else
                    mclnVars.Add(Value, Name)
                    marrVarKeyList(UBound(marrVarKeyList)) = Name
                End If

                ' The ETL and prior-database flags are read at this moment, so @WORKINGSET_ETL@
                ' and @WORKINGSET_USE_PRIOR_DB@ must be set before @WORKINGSET@ to take effect;
                ' IIf turns any truthy value into True.
                If Name = "@WORKINGSET@" Then
                    SetWorkingSetVariables(Value, IIf(GSesh("@WORKINGSET_ETL@"), True, False), _
                     IIf(GSesh("@WORKINGSET_USE_PRIOR_DB@"), True, False))
                End If

                If Name = "@AUTO_CONN_SAVE_PASSWORD@" Then
                    mblnSavePassWordSet = True
                End If

                ' And binds tighter than Or, so every @EVOCOMMON_ name is persisted, while
                ' @AUTO_CONN_ names are persisted only when IsBICore returns False.
                If Name Like "@EVOCOMMON_*" Or Name Like "@AUTO_CONN_*" And Not modSolutionAutoConnect.IsBICore() Then 'this is in PLYR for now, but this is not the appropriate place
                    If Name = "@AUTO_CONN_PASSWORD@" Then
                        ' With saving on, the password is written scrambled just like other
                        ' persisted values; with saving off, it is never written, and an existing
                        ' value is overwritten with an empty string only once the save flag has
                        ' been set.
                        If GSesh("@AUTO_CONN_SAVE_PASSWORD@") = True Then
                            modRegistry.SetKeyValue(-(&H7FFFFFFE), modRegistry.Get_APP_SETTING_LOC(GSesh("SolutionID"), "", ""), Scramble(Right(Name, 5) & Value, "<SCRAMBLE_KEY>", False), 1, Replace(Name, "@", ""), False)
                        Else
                            If mblnSavePassWordSet Then
                                modRegistry.SetKeyValue(-(&H7FFFFFFE), modRegistry.Get_APP_SETTING_LOC(GSesh("SolutionID"), "", ""), "", 1, Replace(Name, "@", ""), False)
                            End If
                        End If
                    Else
                        ' The stored text is the last five characters of the name followed by the
                        ' value, and the registry value name is the name without @. For example,
                        ' @AUTO_CONN_USER@ = "bob" scrambles "USER@bob" under AUTO_CONN_USER. The
                        ' reader strips those five characters again.
                        modRegistry.SetKeyValue(-(&H7FFFFFFE), modRegistry.Get_APP_SETTING_LOC(GSesh("SolutionID"), "", ""), Scramble(Right(Name, 5) & Value, "<SCRAMBLE_KEY>", False), 1, Replace(Name, "@", ""), False)
                    End If
                End If

                ' Trace output only happens for non-object values, since object sets return before
                ' reaching here.
                If mblnTracing Or mblnTraceSession Then
                    '(05/15/2014) ------ VULNERABILITY BEGIN
                    If InStr(UCase(Name), "PASSWORD") Or InStr(UCase(Name), "PSWD") Or InStr(UCase(Name), "PWD") Or UCase(Name) = "COMMANDLINE" Or InStr(UCase(Name), "USER_ACCESS_LEVEL_ID") Then
                        If mblnTracing Then modTracing.TraceLogMsg(Name & vbTab & "**********", "SET VARIABLE")
                        If mblnTraceSession Then modTracing.TraceVariables(Name, "**********")
                        '(05/15/2014) ------ VULNERABILITY END
                    ElseIf UCase(Name) = "CONN" Then
                        ' For the connection variable, only occurrences of that fixed text inside
                        ' the value are masked; the rest of the value is logged as is.
                        If mblnTracing Then modTracing.TraceLogMsg(Name & vbTab & Replace(CStr(Value), "<DB_PASSWORD>", "**********"), "SET VARIABLE")
                        If mblnTraceSession Then modTracing.TraceVariables(Name, Replace(CStr(Value), "<DB_PASSWORD>", "**********"))
                    Else
                        ' Arrays are logged as a marker string because the trace calls take a
                        ' single printable value.
                        If mblnTracing Then modTracing.TraceLogMsg(Name & vbTab & IIf(IsArray(Value), "<<ARRAY DATA>>", Value), "SET VARIABLE")
                        If mblnTraceSession Then modTracing.TraceVariables(Name, IIf(IsArray(Value), "<<ARRAY DATA>>", Value))
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The session variable by name, as the default property reads and sets it.
    ''' </summary>
    Public Property Item(ByVal Name As String) As Object
        Get
            ' Routing through the default property keeps the same lookup order and setter side
            ' effects for Item as for direct indexing.
            Return SessionVariable(Name)
        End Get
        Set(ByVal Value)
            SessionVariable(Name) = Value
        End Set
    End Property

    Public Sub Add(ByVal Name As String, ByVal Value As Object)
        ' Unlike Collection.Add, adding a name that already exists replaces its value instead of
        ' raising a duplicate-key error, because this goes through the setter's remove-and-add
        ' path.
        SessionVariable(Name) = Value
    End Sub

    '(10/06/2014) - VB6 Bug Fix for Defect #14896
    Private ReadOnly Property SessionVariableRegistryIfMissing(ByVal Name As String) As Object
        Get
            Dim vntTemp As String
            ' The first two branches mirror the public getter; only the not-found case differs,
            ' reading the registry instead of returning the default at once.
            If modCommonExtensionsII.IsInCollection(mclnVars, Name) Then
                If TypeOf mclnVars.Item(Name) Is Object Then
                    SessionVariableRegistryIfMissing = mclnVars.Item(Name)
                Else
                    SessionVariableRegistryIfMissing = mclnVars.Item(Name)
                End If
            ElseIf modIBrowsableExtensions.IsInEditsCollection(mclnVars, Name) Then
                SessionVariableRegistryIfMissing = mclnVars.Item(Name)
            Else 'don't warn - check registry
                ' These prefixed names were written scrambled by the setter under their name
                ' without @, so they are read with the @ signs removed and then unscrambled.
                If Name Like "@EVOCOMMON_*" Or Name Like "@AUTO_CONN*" Then '@AUTO_CONN* needs to be replaced with just @ to read from the registry for all variables, not only @AUTO_CONN* variables.  Not enabling at present because we are only storing @AUTO_CONN* based variables in the registry at this time
                    ' When the registry read fails, vntTemp falls back to DefaultReturnValue,
                    ' which by default is empty and therefore skips unscrambling.
                    If Not modRegistry.GetKeyValue(-(&H7FFFFFFE), modRegistry.Get_APP_SETTING_LOC(GSesh("SolutionID"), "", ""), Replace(Name, "@", ""), vntTemp, False) Then vntTemp = DefaultReturnValue
                    If CStr(vntTemp) > "" Then
                        vntTemp = Unscramble(vntTemp, "")
                        ' Mid from position 6 drops the five-character name suffix that the setter
                        ' placed before the value, leaving only the original value.
                        vntTemp = Mid(vntTemp, 6)
                    End If
                Else
                    ' Other names are looked up with their raw name, @ signs included, and
                    ' returned exactly as read, with no unscrambling.
                    If Not modRegistry.GetKeyValue(-(&H7FFFFFFE), modRegistry.Get_APP_SETTING_LOC(GSesh("SolutionID"), "", ""), Name, vntTemp, False) Then vntTemp = DefaultReturnValue
                End If
                SessionVariableRegistryIfMissing = vntTemp
            End If
            ' Clears any error raised by the lookups or registry calls so the caller does not see
            ' it.
            Err.Clear()
        End Get
    End Property

    Private Sub Class_Initialize()
        mclnVars = New Collection
        DefaultReturnValue = ""

        ' Errors from the initial sets are ignored so that construction always completes; these
        ' sets go through the setter and so also enter the key list.
        On Error Resume Next
        SessionVariable("LastActiveConnectionUsesPVSAutoConnect") = False
        SessionVariable("LastActiveConnectionID") = -1
    End Sub

    Public Sub New()
        MyBase.New()
        ' Runs the session setup at construction, so the collection and defaults exist before any
        ' property is used.
        Class_Initialize()
    End Sub
    Private Sub Class_Terminate()
        mclnVars = Nothing
    End Sub

    Private Sub SetWorkingSetVariables(ByVal WorkingSetIdentifier As String, ByVal UseETLSVD As Boolean, ByVal UsePriorDB As Boolean)
        Dim oWorkingSet As CXLentWorkingSet 'Working Set object handle
        Dim oData As CData 'Working Sets Data object

        ' Nothing is loaded unless ConnSVDConfig has a value, the GUID resolves to a working set,
        ' and that working set is not flagged NoData; otherwise all existing session values stay
        ' unchanged.
        If GSesh("ConnSVDConfig") > "" Then
            oWorkingSet = modAuditor.GetWorkingSetByGUID(WorkingSetIdentifier)
            If Not oWorkingSet Is Nothing Then
                With oWorkingSet
                    If Not UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oWorkingSet).NoData Then
                        GSesh("@WS_ID@") = UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oWorkingSet).ID
                        GSesh("@WorkingSetName@") = .Name
                        GSesh("@WS_LANG_ID@") = .LanguageID
                        ' UsePriorDB chooses between the prior and current auto-connect
                        ' credentials; passwords stored with the ENCRYPT: prefix are decrypted
                        ' before they enter the session.
                        If UsePriorDB Then
                            GSesh("@AUTO_CONN_CATALOG@") = .AutoConnCatalogPrior
                            GSesh("@AUTO_CONN_SERVER@") = .AutoConnServerPrior
                            GSesh("@AUTO_CONN_USER@") = .AutoConnUserPrior
                            GSesh("@AUTO_CONN_PASSWORD@") = DecryptIfRequired(.AutoConnPasswordPrior)
                        Else
                            GSesh("@AUTO_CONN_CATALOG@") = .AutoConnCatalog
                            GSesh("@AUTO_CONN_SERVER@") = .AutoConnServer
                            GSesh("@AUTO_CONN_USER@") = .AutoConnUser
                            GSesh("@AUTO_CONN_PASSWORD@") = DecryptIfRequired(.AutoConnPassword)
                        End If
                        GSesh("@WS_LOAD_PRIOR_FROM_CURRENT@") = .LoadPriorFromCurrent
                        GSesh("@WS_LOAD_CURRENT_FROM_PRIOR@") = .LoadCurrentFromPrior
                        GSesh("@AUTO_CONN_DW_CATALOG@") = .DWConnectionCatalog
                        GSesh("@AUTO_CONN_CUBES_FOLDER@") = .CubesPath
                        GSesh("DefaultCubeFilePath") = .CubesPath
                        GSesh("@PACKAGE_ID@") = .SoftwarePackageTypeId
                        GSesh("@PACKAGE_NAME@") = UpgradeSupport.PLLIBICast_definst.CastXBrowsable(.SystemPackage).Name
                        GSesh("@WS_HIERARCHY@") = .ReportHierarchyCode
                        GSesh("@WS_AUDIT_YEAR@") = .AuditYear
                        GSesh("@WS_LEDGER_TX_IN_WAREHOUSE@") = .TransactionsInWarehouse
                        ' The per-period, prior, prior-prior and user-selected variables are
                        ' copied only on the ETL path; otherwise their earlier session values are
                        ' left in place.
                        If UseETLSVD Then
                            GSesh("@WS_PER1@") = .Per1
                            GSesh("@WS_PER2@") = .Per2
                            GSesh("@WS_PER3@") = .Per3
                            GSesh("@WS_PER4@") = .Per4
                            GSesh("@WS_PER5@") = .Per5
                            GSesh("@WS_PER6@") = .Per6
                            GSesh("@WS_PER7@") = .Per7
                            GSesh("@WS_PER8@") = .Per8
                            GSesh("@WS_PER9@") = .Per9
                            GSesh("@WS_PER10@") = .Per10
                            GSesh("@WS_PER11@") = .Per11
                            GSesh("@WS_PER12@") = .Per12
                            GSesh("@WS_PER13@") = .Per13
                            GSesh("@WS_PRIOR1@") = .Prior1
                            GSesh("@WS_PRIOR2@") = .Prior2
                            GSesh("@WS_PRIOR3@") = .Prior3
                            GSesh("@WS_PRIOR4@") = .Prior4
                            GSesh("@WS_PRIOR5@") = .Prior5
                            GSesh("@WS_PRIOR6@") = .Prior6
                            GSesh("@WS_PRIOR7@") = .Prior7
                            GSesh("@WS_PRIOR8@") = .Prior8
                            GSesh("@WS_PRIOR9@") = .Prior9
                            GSesh("@WS_PRIOR10@") = .Prior10
                            GSesh("@WS_PRIOR11@") = .Prior11
                            GSesh("@WS_PRIOR12@") = .Prior12
                            GSesh("@WS_PRIOR13@") = .Prior13
                            GSesh("@WS_PRIOR_PRIOR1@") = .PriorPrior1
                            GSesh("@WS_PRIOR_PRIOR2@") = .PriorPrior2
                            GSesh("@WS_PRIOR_PRIOR3@") = .PriorPrior3
                            GSesh("@WS_PRIOR_PRIOR4@") = .PriorPrior4
                            GSesh("@WS_PRIOR_PRIOR5@") = .PriorPrior5
                            GSesh("@WS_PRIOR_PRIOR6@") = .PriorPrior6
                            GSesh("@WS_PRIOR_PRIOR7@") = .PriorPrior7
                            GSesh("@WS_PRIOR_PRIOR8@") = .PriorPrior8
                            GSesh("@WS_PRIOR_PRIOR9@") = .PriorPrior9
                            GSesh("@WS_PRIOR_PRIOR10@") = .PriorPrior10
                            GSesh("@WS_PRIOR_PRIOR11@") = .PriorPrior11
                            GSesh("@WS_PRIOR_PRIOR12@") = .PriorPrior12
                            GSesh("@WS_PRIOR_PRIOR13@") = .PriorPrior13
                            GSesh("@WS_VAR_1@") = .Variable1
                            GSesh("@WS_VAR_2@") = .Variable2
                            GSesh("@WS_VAR_3@") = .Variable3
                            GSesh("@WS_VAR_4@") = .Variable4
                            GSesh("@WS_VAR_5@") = .Variable5
                            GSesh("@WS_VAR_6@") = .Variable6
                            GSesh("@WS_VAR_7@") = .Variable7
                            GSesh("@WS_VAR_8@") = .Variable8
                            GSesh("@WS_VAR_9@") = .Variable9
                            GSesh("@WS_VAR_10@") = .Variable10
                            GSesh("@WS_VAR_11@") = .Variable11
                            GSesh("@WS_VAR_12@") = .Variable12
                            GSesh("@WS_VAR_13@") = .Variable13
                            GSesh("@WS_VAR_14@") = .Variable14
                            GSesh("@WS_VAR_15@") = .Variable15
                            GSesh("@WS_VAR_16@") = .Variable16
                            GSesh("@WS_VAR_17@") = .Variable17
                            GSesh("@WS_VAR_18@") = .Variable18
                            GSesh("@WS_VAR_19@") = .Variable19
                            GSesh("@WS_VAR_20@") = .Variable20
                            GSesh("@WS_USER_VAR_1@") = .UserSelectVariable1
                            GSesh("@WS_USER_VAR_2@") = .UserSelectVariable2
                            GSesh("@WS_USER_VAR_3@") = .UserSelectVariable3
                            GSesh("@WS_USER_VAR_4@") = .UserSelectVariable4
                            GSesh("@WS_USER_VAR_5@") = .UserSelectVariable5
                        End If
                        GSesh("@WS_MAIN_ACC_CHARS@") = .MainAccountCharCount
                        GSesh("@WS_DERIVE_RETINC@") = .RequiresRetainedIncomeDerivation
                        GSesh("@WS_NUMBERS_IN_THOUSANDS@") = .NumbersInThousands
                        ' Called after the fixed fields have been copied, letting the working set
                        ' cache its remaining variables.
                        .CacheAllWorkingSetVariables() '2/24/2017 - INCIDENT 000011992 - Added analytic variables to CXLentWorkingSet (BI 3.5.0.PA.0083+)
                        Dim strTemp As String
                        ' The ETL path uses the ETL metadata catalog; the report path uses the
                        ' report metadata catalog.
                        If UseETLSVD Then
                            strTemp = .ETLMetaDataConnectionCatalog
                        Else
                            strTemp = .ReportMetaDataConnectionCatalog
                        End If
                        ' Paths starting with "\" or having ":" as the second character (for
                        ' example "C:\data\m.mdb") are kept; any other path is placed under the
                        ' application directory.
                        If Not (Left(strTemp, 1) = "\" Or Mid(strTemp, 2, 1) = ":") Then strTemp = WrapPath(My.Application.Info.DirectoryPath) & strTemp

                        GSesh("Conn") = strTemp
                        ' ServerPath is the folder part of the resolved catalog path, and the
                        ' template path is built from it by appending "Templates\".
                        GSesh("ServerPath") = WrapPath(StripPathFromFile(strTemp))
                        GSesh("DefaultTemplatePath") = GSesh("ServerPath") & "Templates\"
                    End If
                End With
            End If
        End If
        oData = Nothing

    End Sub

    Private Function DecryptIfRequired(ByVal X As String) As String
        ' Only values carrying the 8-character "ENCRYPT:" marker are decrypted; anything else,
        ' including an empty string, is returned unchanged.
        If Left(X, 8) = "ENCRYPT:" Then
            DecryptIfRequired = Decrypt(X)
        Else
            DecryptIfRequired = X
        End If
    End Function

    Private Function Decrypt(ByVal EncString As String) As String
        Dim MD5 As New clsBlowfish
        ' Strips the marker again so Decrypt also works on its own; the remaining text is passed
        ' to Blowfish with the class key.
        If Left(EncString, 8) = "ENCRYPT:" Then EncString = Mid(EncString, 9)
        Decrypt = MD5.DecryptString(EncString, PSWD_ENCRYPT_KEY, False)
        MD5 = Nothing
    End Function
    Public Sub SetPublic(ByVal Key As String)
        ' Marks a key as public-scope by adding it to the list that GetPublicScopedList returns;
        ' this does not check whether the key exists in the collection.
        marrVarPublicScopeList = AddToStringArray(marrVarPublicScopeList, Key)
    End Sub

End Class
