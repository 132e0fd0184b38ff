' Resolves @-delimited variable tokens in text and keeps two "~~"-separated string stacks, one for
' parameters and one for row masks. SubstituteSysVars refreshes the shared GSysVars cache from
' application info and session values, then passes the text through four substitutions in a fixed
' order: internal session tokens, application variables, system variables, then working-set keys.
' ParamStackString and RowMaskStackString pop entries off the end of their module-level stack
' strings. GetRowMaskClause drains the row-mask stack into an AND-joined filter and then puts the
' stack back. The remaining functions build, filter and merge two-dimensional variable lists (one
' column per variable, name in row 1) and replace pass-through variables with values the user
' types or with automatic defaults.
Imports ADODB
Imports PLLIB
Module modParameter
    ''' <summary>
    ''' Parameter stack held as one string with entries joined by "~~". The newest entries sit at
    ''' the end, where ParamStackString pops from. A push replaces the whole string; nothing here
    ''' appends to it.
    ''' </summary>
    Private m_strParamStack As String
    ''' <summary>
    ''' Row-mask stack with the same "~~" layout. GetRowMaskClause pops from it and then restores
    ''' the saved copy, so that call leaves it unchanged.
    ''' </summary>
    Private m_strRowMaskStack As String
    ''' <summary>
    ''' Read again from the session on every pass-through substitution. When True, prompts are
    ''' skipped and defaults are used: Now for date variables and "0" for all others.
    ''' </summary>
    Private m_blnAutoChooseUserPassThroughs As Boolean
    ''' <summary>
    ''' Chooses which kind of node ExtractParamStringPart strips. eNormalParameter removes row-mask
    ''' nodes and keeps parameters; eRowMaskParameter removes parameter nodes and keeps row masks.
    ''' </summary>
    Public Enum eParameterCategory
        eNormalParameter = 1
        eRowMaskParameter = 2
    End Enum
    ''' <summary>
    ''' Work is done only when Data contains "@" or one of the list or select flags is set; plain
    ''' text comes back unchanged and GSysVars is never touched. The flags are checked in this
    ''' order: GetList, then GetListString, then UserSelect. IsDataSQLString makes the
    ''' system-variable pass use ValueForSQL instead of value.
    ''' </summary>
    Public Function SubstituteSysVars(Optional ByVal Data As String = "", Optional ByVal GetList As Boolean = False, Optional ByVal UserSelect As Boolean = False, Optional ByVal GetListString As Boolean = False, Optional ByVal ContainerVarList As Object = Nothing, Optional ByVal ForceCacheVarValue As Object = Nothing, Optional ByVal IsDataSQLString As Boolean = False) As Object
        Dim intInstr As Integer
        ' Each cache call below overwrites the stored value with the current application info or
        ' session entry. This means session changes made since the previous call are picked up
        ' every time.
        If InStr(Data, "@") > 0 Or GetList Or UserSelect Or GetListString Then
            If GSysVars Is Nothing Then GSysVars = New PLPLUGD.CSystemVariable
            GSysVars.CacheSysVar("@APPPATH@", My.Application.Info.DirectoryPath)
            ' Clearing Err after each cache call stops an error state left by one call from being
            ' carried into the following steps.
            Err().Clear()
            GSysVars.CacheSysVar("@APPEXE@", My.Application.Info.AssemblyName & ".exe")
            Err().Clear()
            GSysVars.CacheSysVar("@APPVERSION@", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
            Err().Clear()
            GSysVars.CacheSysVar("@USER_ACCESS_LEVEL_ID@", GSesh("@USER_ACCESS_LEVEL_ID@"))
            Err().Clear()
            GSysVars.CacheSysVar("@SECURITY_MODEL_ID@", GSesh("@SECURITY_MODEL_ID@"))
            Err().Clear()
            GSysVars.CacheSysVar("@CUBEPATH@", GSesh("DefaultCubeFilePath"))
            Err().Clear()
            GSysVars.CacheSysVar("@TEMPLATEPATH@", GSesh("DefaultTemplatePath"))
            Err().Clear()
            ' On every call that reaches this block, company is reset to empty and dataset index
            ' to 0, whatever was cached earlier.
            GSysVars.CacheSysVar("@CURRCOMPANY@", "")
            Err().Clear()
            GSysVars.CacheSysVar("@DATASETINDEX@", 0)
            Err().Clear()
            GSysVars.CacheSysVar("@AUTO_CONN_CATALOG@", GSesh("@AUTO_CONN_CATALOG@"))
            Err().Clear()
            GSysVars.CacheSysVar("@AUTO_CONN_SERVER@", GSesh("@AUTO_CONN_SERVER@"))
            Err().Clear()
            GSysVars.CacheSysVar("@AUTO_CONN_USER@", GSesh("@AUTO_CONN_USER@"))
            Err().Clear()
            GSysVars.CacheSysVar("@LAST_CONN_CATALOG@", GSesh("@LAST_CONN_CATALOG@"))
            Err().Clear()
            GSysVars.CacheSysVar("@LAST_CONN_SERVER@", GSesh("@LAST_CONN_SERVER@"))
            Err().Clear()
            GSysVars.CacheSysVar("@LAST_CONN_USER@", GSesh("@LAST_CONN_USER@"))
            Err().Clear()
            GSysVars.CacheSysVar("@WS_HIERARCHY@", GSesh("@WS_HIERARCHY@"))
            Err().Clear()
            GSysVars.CacheSysVar("@AUTO_CONN_DW_CATALOG@", GSesh("@AUTO_CONN_DW_CATALOG@"))
            Err().Clear()
            GSysVars.CacheSysVar("@AUTO_CONN_CUBES_FOLDER@", GSesh("@AUTO_CONN_CUBES_FOLDER@"))
            Err().Clear()
            GSysVars.CacheSysVar("@WS_AUDIT_YEAR@", GSesh("@WS_AUDIT_YEAR@"))
            Err().Clear()
            GSysVars.CacheSysVar("@REPOSPATH@", GSesh("@REPOSPATH@"))
            Err().Clear()
            GSysVars.CacheSysVar("@REPOSFILE@", GSesh("@REPOSFILE@"))
            Err().Clear()
            GSysVars.CacheSysVar("@TENANT_CODE@", GSesh("@TENANT_CODE@"))
            Err().Clear()
            GSysVars.CacheSysVar("@DBTYPEID@", GSesh("@DBTYPEID@"))
            Err().Clear()
            GSysVars.CacheSysVar("@LOGINNAME@", GSesh("@LOGINNAME@"))
            Err().Clear()
            ' The period, prior, prior-prior, WS_VAR, user and option tokens are cached only when
            ' running as the BI engine. Outside it, those tokens are left for the later passes or
            ' stay unresolved.
            If IsBIEngine() Then
                GSysVars.CacheSysVar("@WS_PER1@", GSesh("@WS_PER1@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER2@", GSesh("@WS_PER2@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER3@", GSesh("@WS_PER3@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER4@", GSesh("@WS_PER4@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER5@", GSesh("@WS_PER5@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER6@", GSesh("@WS_PER6@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER7@", GSesh("@WS_PER7@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER8@", GSesh("@WS_PER8@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER9@", GSesh("@WS_PER9@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER10@", GSesh("@WS_PER10@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER11@", GSesh("@WS_PER11@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER12@", GSesh("@WS_PER12@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PER13@", GSesh("@WS_PER13@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR1@", GSesh("@WS_PRIOR1@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR2@", GSesh("@WS_PRIOR2@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR3@", GSesh("@WS_PRIOR3@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR4@", GSesh("@WS_PRIOR4@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR5@", GSesh("@WS_PRIOR5@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR6@", GSesh("@WS_PRIOR6@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR7@", GSesh("@WS_PRIOR7@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR8@", GSesh("@WS_PRIOR8@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR9@", GSesh("@WS_PRIOR9@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR10@", GSesh("@WS_PRIOR10@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR11@", GSesh("@WS_PRIOR11@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR12@", GSesh("@WS_PRIOR12@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR13@", GSesh("@WS_PRIOR13@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR1@", GSesh("@WS_PRIOR_PRIOR1@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR2@", GSesh("@WS_PRIOR_PRIOR2@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR3@", GSesh("@WS_PRIOR_PRIOR3@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR4@", GSesh("@WS_PRIOR_PRIOR4@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR5@", GSesh("@WS_PRIOR_PRIOR5@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR6@", GSesh("@WS_PRIOR_PRIOR6@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR7@", GSesh("@WS_PRIOR_PRIOR7@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR8@", GSesh("@WS_PRIOR_PRIOR8@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR9@", GSesh("@WS_PRIOR_PRIOR9@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR10@", GSesh("@WS_PRIOR_PRIOR10@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR11@", GSesh("@WS_PRIOR_PRIOR11@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR12@", GSesh("@WS_PRIOR_PRIOR12@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR13@", GSesh("@WS_PRIOR_PRIOR13@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_PRIOR_PRIOR13@", GSesh("@WS_PRIOR_PRIOR13@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_1@", GSesh("@WS_VAR_1@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_2@", GSesh("@WS_VAR_2@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_3@", GSesh("@WS_VAR_3@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_4@", GSesh("@WS_VAR_4@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_5@", GSesh("@WS_VAR_5@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_6@", GSesh("@WS_VAR_6@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_7@", GSesh("@WS_VAR_7@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_8@", GSesh("@WS_VAR_8@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_9@", GSesh("@WS_VAR_9@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_10@", GSesh("@WS_VAR_10@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_11@", GSesh("@WS_VAR_11@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_12@", GSesh("@WS_VAR_12@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_13@", GSesh("@WS_VAR_13@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_14@", GSesh("@WS_VAR_14@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_15@", GSesh("@WS_VAR_15@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_16@", GSesh("@WS_VAR_16@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_17@", GSesh("@WS_VAR_17@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_18@", GSesh("@WS_VAR_18@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_19@", GSesh("@WS_VAR_19@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_VAR_20@", GSesh("@WS_VAR_20@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_LOAD_PRIOR_FROM_CURRENT@", GSesh("@WS_LOAD_PRIOR_FROM_CURRENT@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_LOAD_CURRENT_FROM_PRIOR@", GSesh("@WS_LOAD_CURRENT_FROM_PRIOR@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_USER_VAR_1@", GSesh("@WS_USER_VAR_1@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_USER_VAR_2@", GSesh("@WS_USER_VAR_2@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_USER_VAR_3@", GSesh("@WS_USER_VAR_3@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_USER_VAR_4@", GSesh("@WS_USER_VAR_4@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_USER_VAR_5@", GSesh("@WS_USER_VAR_5@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_MAIN_ACC_CHARS@", GSesh("@WS_MAIN_ACC_CHARS@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_DERIVE_RETINC@", GSesh("@WS_DERIVE_RETINC@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_LANG_ID@", GSesh("@WS_LANG_ID@"))
                Err().Clear()
                GSysVars.CacheSysVar("@WS_NUMBERS_IN_THOUSANDS@", GSesh("@WS_NUMBERS_IN_THOUSANDS@"))
                Err().Clear()
            End If
            ' A comparison with > "" is False for an empty string, so @REQ_ID@ is refreshed only
            ' when the session holds a RequestID.
            If GSesh("RequestID") > "" Then
                GSysVars.CacheSysVar("@REQ_ID@", GSesh("RequestID"))
                Err().Clear()
            End If
            GSysVars.SysVarINIFile = GAPP.ININame
            ' Container variables on GSysVars are replaced only when a list is passed; otherwise
            ' the list from an earlier call stays in place.
            If Not IsNothing(ContainerVarList) Then
                GSysVars.ContainerVars = ContainerVarList
            End If
            ' A forced value is cached with Data itself as its key, so the caller is expected to
            ' pass the variable token as Data in this mode.
            If Not IsNothing(ForceCacheVarValue) Then
                GSysVars.CacheSysVar(Data, ForceCacheVarValue)
            End If
            If Not GSysVars Is Nothing Then
                If GetList Then
                    SubstituteSysVars = GSysVars.List
                ElseIf GetListString Then
                    SubstituteSysVars = GSysVars.List(True)
                ElseIf UserSelect Then
                    SubstituteSysVars = UserSelectsystemVariable()
                Else
                    ' Order matters: a token resolved by an earlier pass is gone before a later
                    ' pass looks for it. Internal and application tokens therefore win over a
                    ' system variable or working-set key with the same text.
                    Data = SubstituteInternalVariables(Data)
                    Data = SubstituteApplicationVariables(Data)

                    If Not IsDataSQLString Then
                        SubstituteSysVars = SubstituteWorkingSetVariables(GSysVars.value(Data))
                    Else
                        SubstituteSysVars = SubstituteWorkingSetVariables(GSysVars.ValueForSQL(Data))
                    End If
                End If
            Else
                GLOB.AXLentAdmin.Errors("EVDAVIA_LIBRARY_NOT_REGISTERED").RaiseMe(New Object() {"PLPLUGD.DLL (System Variable Library)"})
            End If
        Else
            SubstituteSysVars = Data
        End If
    End Function
    ''' <summary>
    ''' Replaces each working-set key in Data with its value from GWSVariables' collection, one key
    ''' at a time in key-array order. Replace is used without a compare argument, so matching is
    ''' binary (case-sensitive), unlike the internal and application passes. Data is returned
    ''' unchanged when GWSVariables is Nothing.
    ''' </summary>
    Private Function SubstituteWorkingSetVariables(Data As String) As String
        Dim Keys As Object
        Dim I1 As Integer
        Dim C1 As Collection

        If Not GWSVariables Is Nothing Then
            Keys = GWSVariables.GetKeyListArray
            C1 = GWSVariables.GetCollection

            ' Keys come from GetKeyListArray, and each value is looked up in the collection under
            ' that same key.
            For I1 = LBound(Keys) To UBound(Keys)
                Data = Replace(Data, Keys(I1), C1.Item(Keys(I1)))
            Next
            C1 = Nothing
        End If

        SubstituteWorkingSetVariables = Data
    End Function

    Private Function SubstituteInternalVariables(ByVal Data As String) As String
        '*******************************************************************************************************************
        '** Substitute internal variables with the values of the corresponding global session variables
        '*******************************************************************************************************************
        Data = Replace(Data, "@RequestID@", GSesh("RequestID"), , , vbTextCompare)
        ' WS_VAR_1 to WS_VAR_20 are replaced directly from the session, and only in the BI engine.
        ' This is done before GSysVars resolves anything.
        If IsBIEngine() Then
            Data = Replace(Data, "@WS_DERIVE_RETINC@", GSesh("@WS_DERIVE_RETINC@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_LANG_ID@", GSesh("@WS_LANG_ID@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_1@", GSesh("@WS_VAR_1@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_2@", GSesh("@WS_VAR_2@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_3@", GSesh("@WS_VAR_3@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_4@", GSesh("@WS_VAR_4@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_5@", GSesh("@WS_VAR_5@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_6@", GSesh("@WS_VAR_6@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_7@", GSesh("@WS_VAR_7@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_8@", GSesh("@WS_VAR_8@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_9@", GSesh("@WS_VAR_9@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_10@", GSesh("@WS_VAR_10@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_11@", GSesh("@WS_VAR_11@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_12@", GSesh("@WS_VAR_12@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_13@", GSesh("@WS_VAR_13@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_14@", GSesh("@WS_VAR_14@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_15@", GSesh("@WS_VAR_15@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_16@", GSesh("@WS_VAR_16@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_17@", GSesh("@WS_VAR_17@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_18@", GSesh("@WS_VAR_18@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_19@", GSesh("@WS_VAR_19@"), , , vbTextCompare)
            Data = Replace(Data, "@WS_VAR_20@", GSesh("@WS_VAR_20@"), , , vbTextCompare)
        End If
        Data = Replace(Data, "@SQLSVD@", GSesh("SQLSVD"), , , vbTextCompare)
        Data = Replace(Data, "@SQLCESVD@", GSesh("SQLCESVD"), , , vbTextCompare)
        Data = Replace(Data, "@TENANT_CONSOLIDATION@", GSesh("@TENANT_CONSOLIDATION@"), , , vbTextCompare)

        SubstituteInternalVariables = Data
    End Function

    ''' <summary>
    ''' Uses the array from ApplcationVarsList, where row 1 holds each token and row 2 its value,
    ''' walking the columns along dimension 2. Matching ignores case. Without an integration session
    ''' the list is not an array and Data is returned as it was.
    ''' </summary>
    Private Function SubstituteApplicationVariables(ByVal Data As String) As String
        Dim ApplcationVars As Object
        Dim I2 As Integer
        ApplcationVars = ApplcationVarsList
        If IsArray(ApplcationVars) Then
            '*************************************************************************************************************************
            '** Substitute Application Variables stored in collection GIntegrationSesh in the ApplcationVars appended to the Params
            '*************************************************************************************************************************
            For I2 = LBound(ApplcationVars, 2) To UBound(ApplcationVars, 2)
                Data = Replace(Data, ApplcationVars(1, I2), ApplcationVars(2, I2), , , vbTextCompare)
            Next
        End If

        SubstituteApplicationVariables = Data
    End Function

    ''' <summary>
    ''' Pops the last ParamCount entries and returns them joined by "~~" in their original order.
    ''' Example with stack "A~~B~~C": a count of 1 returns "C" and leaves "A~~B"; a count of 2
    ''' returns "B~~C" and leaves "A". A count of 0 returns "" and pops nothing.
    ''' </summary>
    Public Function ParamStackString(Optional ByVal ParamCount As Integer = 0, Optional ByVal PushParamString As String = "") As String
        Dim I1 As Integer
        Dim intPos As Integer
        Dim strTemp As String
        Dim strStack As String

        ' A non-empty PushParamString replaces the whole stack before the pop. An empty one cannot
        ' clear the stack.
        If PushParamString > "" Then
            m_strParamStack = PushParamString
        End If
        ' After reversing, InStr counting from the front finds separators counted from the end.
        ' "~~" reads the same reversed, and the popped text is reversed back before it is
        ' returned.
        strStack = StrReverse(m_strParamStack)
        intPos = 0
        If ParamCount > 0 Then
            For I1 = 1 To ParamCount
                intPos = InStr(intPos + 1, strStack, "~~", vbBinaryCompare)
            Next
            ' With fewer separators than ParamCount, the last InStr returns 0. Example: a count of
            ' 3 on "A~~B~~C" returns the whole stack and leaves it empty.
            If intPos = 0 Then
                intPos = Len(strStack)
            Else
                intPos = intPos - 1
            End If
            strTemp = Left(strStack, intPos)
            strTemp = StrReverse(strTemp)
            ParamStackString = strTemp
            ' Starting at intPos + 3 skips the popped text and the two-character separator,
            ' keeping only the older entries.
            m_strParamStack = Mid(strStack, intPos + 3)
            m_strParamStack = StrReverse(m_strParamStack)
        Else
            ParamStackString = ""
        End If
    End Function

    ''' <summary>
    ''' Builds a filter from every row-mask entry whose table name appears in strFrom, joined with "
    ''' AND ". Each condition is followed by a space and a newline. Example: entry
    ''' "{ROWMASK:EMP.Dept}{Dept = 5}" with strFrom "SELECT * FROM EMP" gives "(Dept = 5) " plus a
    ''' newline. An empty stack gives an empty clause.
    ''' </summary>
    Public Function GetRowMaskClause(ByVal strFrom As String) As String
        Dim intRM As Integer
        Dim I1 As Integer
        Dim strRowMaskClause As String
        Dim strRM As String
        Dim strTemp As String
        Dim intRMCount As Integer
        Dim strOldRowMask As String
        ' Snapshot of the whole stack, restored at the end. This lets the loop pop every entry
        ' without consuming the caller's row masks.
        strOldRowMask = RowMaskStackString 'SAVE OLD ROWMASK STACK

        intRM = 1


        intRMCount = 1
        strRM = Trim(RowMaskStackString(intRM))
        ' The table-name swap is applied only to the first entry, which is popped before the loop.
        ' Later entries are used as stored.
        If IsVIPBIProduct() Then
            'NOTE: This is done to enable the CObject to modify the "EMP_INFO_FIXED" with "BIM_ALLDATA"
            If InStr(strFrom, "BIM_ALLDATA") > 0 And InStr(strRM, "EMP_INFO_FIXED") > 0 Then
                strRM = Replace(strRM, "EMP_INFO_FIXED", "BIM_ALLDATA")
            ElseIf InStr(strFrom, "EMP_INFO_FIXED") > 0 And InStr(strRM, "BIM_ALLDATA") > 0 Then
                strRM = Replace(strRM, "BIM_ALLDATA", "EMP_INFO_FIXED")
            End If
        End If
        ' Each entry is taken to have the form {ROWMASK:table.field} followed by the condition.
        ' Everything after the first "}" becomes the condition once braces are removed.
        Do While strRM > ""

            ' The table name is the text after "{ROWMASK:" up to the first "."; "EMP" in the
            ' example.
            strTemp = Mid(strRM, InStr(strRM, "{ROWMASK:") + Len("{ROWMASK:"))
            strTemp = Left(strTemp, InStr(strTemp, ".") - 1)
            strRM = Mid(strRM, InStr(strRM, "}") + 1)
            strRM = Replace(strRM, "}", "")
            strRM = Replace(strRM, "{", "")
            strRM = Trim(strRM)

            ' Non-empty conditions are wrapped in parentheses so that OR inside one mask does not
            ' bind across the AND joins.
            If Len(strRM) > 0 Then
                strRM = "(" & strRM & ")"
            End If


            ' The match is a substring test, tried first as written and then with double quotes
            ' removed from both strings. A quoted "EMP" in strFrom therefore matches EMP.
            If InStr(strFrom, strTemp) > 0 Or InStr(Replace(strFrom, Chr(34), ""), Replace(strTemp, Chr(34), "")) > 0 Then
                strRowMaskClause = strRowMaskClause & IIf(intRMCount > 1, " AND ", "") & strRM & " " & vbNewLine

                intRMCount = intRMCount + 1
            End If
            ' intRM counts the passes, and each pass pops exactly one more entry from the stack.
            intRM = intRM + 1
            strRM = Trim(RowMaskStackString(1))
        Loop
        If strRM > "" Then
            strRM = "(" & strRM & ")"
        End If
        ' Puts the saved stack back, undoing the pops made above.
        RowMaskStackString(, strOldRowMask)

        GetRowMaskClause = strRowMaskClause

    End Function

    ''' <summary>
    ''' Works like ParamStackString, but trims the popped text. With a count of 0 it returns the
    ''' whole stack without popping, so RowMaskStackString() is a peek. RowMaskStackString(, s) sets
    ''' the stack to s and returns s.
    ''' </summary>
    Public Function RowMaskStackString(Optional ByVal RowMaskCount As Integer = 0, Optional ByVal PushRowMaskString As String = "") As String
        Dim I1 As Integer
        Dim intPos As Integer
        Dim strTemp As String
        Dim strStack As String
        Dim strRowMask As String

        If PushRowMaskString > "" Then
            m_strRowMaskStack = PushRowMaskString
        End If
        strStack = StrReverse(m_strRowMaskStack)
        intPos = 0
        If RowMaskCount > 0 Then
            For I1 = 1 To RowMaskCount
                intPos = InStr(intPos + 1, strStack, "~~", vbBinaryCompare)
            Next
            ' A missing separator pops the entire stack, as in ParamStackString.
            If intPos = 0 Then
                intPos = Len(strStack)
            Else
                intPos = intPos - 1
            End If
            strTemp = Left(strStack, intPos)
            strTemp = StrReverse(strTemp)
            strTemp = Trim(strTemp)
            strRowMask = strTemp
            RowMaskStackString = strRowMask


            m_strRowMaskStack = Mid(strStack, intPos + 3)

            m_strRowMaskStack = StrReverse(m_strRowMaskStack)
        Else
            RowMaskStackString = m_strRowMaskStack
        End If
    End Function

    ''' <summary>
    ''' Removes every node of the other category from a combined string and returns what is left.
    ''' Example in normal mode: "{PARAM:A}x~~{ROWMASK:T.F}{c}" gives "{PARAM:A}x", because the node
    ''' "~~{ROWMASK:T.F}{c}" is removed along with its separator. Any category value other than the
    ''' two enum members returns "".
    ''' </summary>
    Public Function ExtractParamStringPart(ByVal strParamString As String, Optional ByVal enumParameterCategory As eParameterCategory = eParameterCategory.eNormalParameter) As String
        Dim l, r, e As Integer
        Dim strNodeStart, strNode As String
        Dim strMarker, strEndMarker As String
        If enumParameterCategory = eParameterCategory.eNormalParameter Then
            strEndMarker = "~~{ROWMASK:"
            strMarker = "{ROWMASK:"
        ElseIf enumParameterCategory = eParameterCategory.eRowMaskParameter Then
            strEndMarker = "~~{PARAM:"
            strMarker = "{PARAM:"
        Else
            Return ""
        End If
        ' The loop ends when no marker remains. The guard further down ends it early when a node's
        ' end cannot be found.
        Do While InStr(strParamString, strMarker) > 0
            strNodeStart = strEndMarker
            ' The marker with its leading "~~" is preferred so the separator goes with the node.
            ' The bare marker is the fallback for a node at the very start.
            l = InStr(strParamString, strNodeStart)
            If l > 0 Then
            Else
                strNodeStart = strMarker
                l = InStr(strParamString, strNodeStart)
            End If
            r = l + Len(strNodeStart)
            ' The search for the name's closing brace starts one character past the name, so a
            ' name needs at least one character.
            e = InStr(r + 1, strParamString, "}")
            strNode = Mid(strParamString, r, e - r)
            ' A row-mask node ends after the second "}", covering both brace groups. A parameter
            ' node ends after the second later occurrence of its name text.
            If enumParameterCategory = eParameterCategory.eNormalParameter Then
                r = InStr(e, strParamString, "}") + Len("}")
                r = InStr(r, strParamString, "}") + Len("}")
            Else
                r = InStr(e, strParamString, strNode) + Len(strNode)
                r = InStr(r, strParamString, strNode) + Len(strNode)
            End If
            ' If the end search fails, r comes out at or before l and the string is returned as it
            ' is, which stops the loop.
            If r > l Then
                strNodeStart = Mid(strParamString, l, r - l)
            Else
                strNodeStart = ""
                Return strParamString
            End If


            ' Replace removes every copy of this node text, not only the first.
            strParamString = Replace(strParamString, strNodeStart, "")
            ' Removing a node can leave doubled separators or a leading "~~"; these steps tidy
            ' them so the result starts with an entry.
            strParamString = Replace(strParamString, "~~~~", "~~")
            strParamString = Trim(strParamString)
            If Left(strParamString, 2) = "~~" Then
                strParamString = Mid(strParamString, 3)
            End If
        Loop

        Return strParamString

    End Function
    ''' <summary>
    ''' Replaces pass-through variables in strSource with typed or default values, one variable at a
    ''' time. If vntContainerSysVarsExpressions is given, only variables listed in it are replaced
    ''' and the rest are left in the text. A value type is looked up only when ContainerID is not
    ''' -1; otherwise intType stays 0.
    ''' </summary>
    Public Function SubstituteUserSelectPassThroughVars(ByVal strSource As String, Optional ByVal ContainerID As Integer = -1, Optional ByVal vntContainerSysVarsExpressions As Object = Nothing) As String
        Dim icount, I1, I2 As Integer
        Dim vntVars As Object
        Dim strVar As String
        Dim vntResult As Object
        Dim intType As Integer
        Dim blnPassThrough As Boolean

        vntVars = GetPassThroughVariableList(strSource, icount, True)
        If icount > 0 Then
            'We need to substituted the pass throughs with UserSelects
            If TypeOf GSesh("AutoChooseUserPassThroughs") Is String Then
                If GSesh("AutoChooseUserPassThroughs") = "" Then
                    GSesh("AutoChooseUserPassThroughs") = (GLOB.AXLentAdmin.AskYesNoQuestion("AUTO_CHOOSE_PASS_THROUGH_VARS") = vbYes)
                End If
            End If
            ' MapBlank turns a blank session value into False, meaning prompts are shown.
            m_blnAutoChooseUserPassThroughs = MapBlank(GSesh("AutoChooseUserPassThroughs"), False)
            For I1 = LBound(vntVars) To UBound(vntVars)
                strVar = vntVars(I1)
                If IsNothing(vntContainerSysVarsExpressions) Then
                    blnPassThrough = True
                Else
                    blnPassThrough = IsIn(vntContainerSysVarsExpressions, strVar)
                End If
                If ContainerID <> -1 Then
                    intType = GetPassThroughVarType(strVar, ContainerID)
                End If
                'Don't substitute system variables for other passthroughs
                If blnPassThrough Then
                    ' Date-typed variables default to Now and are prompted with picker type 7. All
                    ' others default to "0" with picker type 3.
                    If IsIn(TreatAsDates(), intType) Then
                        If m_blnAutoChooseUserPassThroughs Then
                            vntResult = New Object() {Now}
                        Else
                            vntResult = UserSelectMultiple(Nothing, False, 7, "Enter a value for Variable " & strVar, , ,,, "", , "[Null]")
                            ' DoEvents lets pending window messages be processed after the prompt
                            ' closes and before substitution goes on.
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Else
                        If m_blnAutoChooseUserPassThroughs Then
                            vntResult = New Object() {"0"}
                        Else
                            vntResult = UserSelectMultiple(Nothing, False, 3, GLOB.AXLentAdmin.GetLabel("PROMPT_FOR_VARIABLE", {strVar}),,,, 0, "0", , "[Null]")
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End If

                    If IsArray(vntResult) Then
                        ' Only the first selected value is used.
                        vntResult = vntResult(LBound(vntResult))
                        If IsIn(TreatAsDates(), intType) Then
                            ' Dates are turned into the escape form given by the pattern "{d
                            ' 'YYYY-MM-DD'}". The text is then replaced as 'var', then #var#, then
                            ' bare var, so any quotes or hashes around the variable are consumed
                            ' instead of left around the date escape.
                            vntResult = IsCorrectType(vntResult, intType, True, "{d 'YYYY-MM-DD'}")
                            strSource = Replace(strSource, "'" & strVar & "'", CStr(vntResult), 1, -1, vbBinaryCompare)
                            strSource = Replace(strSource, "#" & strVar & "#", CStr(vntResult), 1, -1, vbBinaryCompare)
                            strSource = Replace(strSource, strVar, CStr(vntResult), 1, -1, vbBinaryCompare)
                        Else
                            ' Binary compare, so the variable must match in case.
                            strSource = Replace(strSource, strVar, CStr(vntResult), 1, -1, vbBinaryCompare)
                        End If
                    ElseIf vntResult = False Then
                        GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                    End If
                End If
            Next
        End If
        SubstituteUserSelectPassThroughVars = strSource
    End Function
    ''' <summary>
    ''' True only in BI Core with an integration session whose public scoped list is an array;
    ''' otherwise the function returns its default, False.
    ''' </summary>
    Public Function ApplcationVarsSupported() As Boolean
        Dim ApplcationVars
        If IsBICore() Then
            If Not GIntegrationSesh Is Nothing Then
                ApplcationVars = GIntegrationSesh.GetPublicScopedList
                If IsArray(ApplcationVars) Then ApplcationVarsSupported = True
            End If
        End If

    End Function
    ''' <summary>
    ''' Builds a 5-row array with one column per integration variable. Row 0 holds a running id from
    ''' StartID, row 1 the name, row 2 the current value, row 3 the type code and row 4 the source
    ''' "Integrated". Example: StartID 10 with two names gives ids 10 and 11. With no session, or a
    ''' list that is not an array, Nothing is returned.
    ''' </summary>
    Public Function ApplcationVarsList(Optional ByVal StartID As Integer = 0) As Object
        Dim ApplcationVars() As String
        Dim ApplcationVarsSysVar
        Dim I1 As Integer
        If Not GIntegrationSesh Is Nothing AndAlso IsArray(GIntegrationSesh.GetPublicScopedList) Then
            '*************************************************************************************************************************
            '** Substitute Application Variables stored in collection GIntegrationSesh in the ApplcationVarsSysVar appended to the Params
            '*************************************************************************************************************************
            If Not GIntegrationSesh Is Nothing Then
                ApplcationVars = GIntegrationSesh.GetPublicScopedList
                If IsArray(ApplcationVars) Then
                    ' Columns are sized to the list's upper bound and filled at the list's own
                    ' indexes. Ids are counted from the list's lower bound.
                    ReDim ApplcationVarsSysVar(4, UBound(ApplcationVars))
                    For I1 = LBound(ApplcationVars) To UBound(ApplcationVars)
                        ApplcationVarsSysVar(0, I1) = StartID + (I1 - LBound(ApplcationVars))
                        ApplcationVarsSysVar(1, I1) = ApplcationVars(I1)
                        ' Each value is read from the integration session when the list is built,
                        ' so the array is a snapshot.
                        ApplcationVarsSysVar(2, I1) = GIntegrationSesh(ApplcationVars(I1))
                        ApplcationVarsSysVar(3, I1) = "3"         'Text
                        ApplcationVarsSysVar(4, I1) = "Integrated"
                    Next
                End If
                ApplcationVarsList = ApplcationVarsSysVar
            End If
        End If

    End Function

    ' Bug 5438 - Added the ability to select system variables
    Private Function UserSelectsystemVariable() As String
        ' Shows the consolidated system and application variables in a picker with Id, Name and
        ' Current Value columns. It returns the chosen variable's name (row 1), not its value, and
        ' returns Nothing when the picker gives back no array.
        Dim vntVariableList As Object
        Dim tblVariableList As IBrowsable
        Dim vntResult As Object
        Dim vntVariables As Object
        Dim lngRow As Integer
        Dim lngPos As Integer

        vntVariables = GetSysVarAndIntegratedVarConsolidatedList
        tblVariableList = ArrayToIBrowsable(vntVariables, {"Id", "Name", "Current Value"})
        vntResult = UserSelectMultiple(tblVariableList, True, 4, GLOB.AXLentAdmin.GetLabel("PROMPT_FOR_SYSVAR"), {"Current Value"}, , , , , {4800, 3500, 1800, 2200}, "[Null]")
        If IsArray(vntResult) Then
            'This is assuming that there is only one column, otherwise not sure hot to refer to the returned "result" array.
            lngRow = vntResult(LBound(vntResult))
            'Cater for when the user did sort the returned selection.
            lngPos = FindFirstIn2dArray(vntVariables, lngRow)
            ' The picked id is matched through FindFirstIn2dArray, so any sorting the user applied
            ' in the picker does not shift which column is read.
            vntResult = vntVariables(1, lngPos)

            UserSelectsystemVariable = CStr(vntResult)
        End If

    End Function


    ' Bug 5438 - Added the ability to select system variables
    ' Gets a 2d array of the list of system variables plus the application
    ' variables.
    Public Function GetSysVarAndIntegratedVarConsolidatedList() As Object
        ' Returns system variables, minus workspace ones outside the BI engine, followed by
        ' application variables. The application ids continue after the last system id, so all ids
        ' differ.
        Dim vntAppVars As Object
        Dim vntSysVars As Object
        Dim vntAllVars As Object

        If GSysVars Is Nothing Then GSysVars = New PLPLUGD.CSystemVariable

        If IsSimplyAccounting() Then
            vntSysVars = GSysVars.List
        Else
            ' The list is taken through SubstituteSysVars so the cache is refreshed from the
            ' session first. Simply Accounting reads GSysVars.List directly with no refresh.
            vntSysVars = SubstituteSysVars("", True, , , , , )
        End If

        vntSysVars = RemoveBuildIrrelevantSysVars(vntSysVars)

        ' Used to add to the ersultant array lowerbound is usually 0,
        ' so upperbound is actually the columncount -1.
        Dim LBcount As Integer = vntSysVars(0, UBound(vntSysVars, 2))
        ' The first application id is the last system column's id plus one. Example: a last system
        ' id of 41 numbers application variables from 42.
        LBcount += 1

        ' Add App variables.
        vntAppVars = ApplcationVarsList(LBcount)

        ' Without application variables, the system list is returned alone.
        If IsArray(vntAppVars) Then
            vntAllVars = Union2DArrays(vntSysVars, vntAppVars)
        Else
            vntAllVars = vntSysVars
        End If

        Return vntAllVars

    End Function

    Public Function RemoveBuildIrrelevantSysVars(ByVal SysVarArray As Object) As Object
        Dim I As Integer
        Dim I2 As Integer
        Dim ArrRightID As Object
        Dim Count As Integer
        If IsBIEngine() Then Return SysVarArray

        Count = 0

        For I = LBound(SysVarArray, 2) To UBound(SysVarArray, 2)
            'Remove Build specific items.
            If Not SysVarArray(1, I) Like "@WS_*" Then
                ' Count is the number of columns kept so far. Column Count - 1 of the new array
                ' receives the current column.
                Count = Count + 1
                If Count = 1 Then
                    ' Columns are kept in the second dimension because ReDim Preserve can grow
                    ' only the last dimension.
                    ReDim ArrRightID(UBound(SysVarArray, 1), Count - 1)
                Else
                    ReDim Preserve ArrRightID(UBound(SysVarArray, 1), Count - 1)
                End If
                For I2 = LBound(ArrRightID, 1) To UBound(ArrRightID, 1)
                    ArrRightID(I2, Count - 1) = SysVarArray(I2, I)
                Next

            End If

        Next
        Return ArrRightID

    End Function

    Public Function RemoveRequestedAutoConnectSysvars(ByVal SysVarArray As Object) As Object
        Dim i As Integer
        Dim I2 As Integer
        Dim ArrRightID As Object
        Dim Count As Integer
        Dim SwitchOff As Boolean

        Count = 0
        For i = LBound(SysVarArray, 2) To UBound(SysVarArray, 2)
            ' Each line adds one hide rule. "Show" flags hide a variable when False, and "Hide"
            ' flags hide it when True. HideReportRepositoryPath covers @REPOSPATH@, @CUBEPATH@ and
            ' @WORKSTATION@.
            SwitchOff = (SysVarArray(1, i) = "@AUTO_CONN_SERVER@" And GSesh("ShowAutoConnectServer") = False)
            SwitchOff = SwitchOff Or (SysVarArray(1, i) = "@LAST_CONN_SERVER@" And GSesh("ShowAutoConnectServer") = False)
            SwitchOff = SwitchOff Or (SysVarArray(1, i) = "@AUTO_CONN_CATALOG@" And GSesh("ShowAutoConnectCatalog") = False)
            SwitchOff = SwitchOff Or (SysVarArray(1, i) = "@LAST_CONN_CATALOG@" And GSesh("ShowAutoConnectCatalog") = False)
            SwitchOff = SwitchOff Or (SysVarArray(1, i) = "@AUTO_CONN_USER@" And GSesh("ShowAutoConnectUser") = False)
            SwitchOff = SwitchOff Or (SysVarArray(1, i) = "@LAST_CONN_USER@" And GSesh("ShowAutoConnectUser") = False)
            SwitchOff = SwitchOff Or (SysVarArray(1, i) = "@REPOSPATH@" And GSesh("HideReportRepositoryPath") = True)
            SwitchOff = SwitchOff Or (SysVarArray(1, i) = "@CUBEPATH@" And GSesh("HideReportRepositoryPath") = True)
            SwitchOff = SwitchOff Or (SysVarArray(1, i) = "@WORKSTATION@" And GSesh("HideReportRepositoryPath") = True)
            SwitchOff = SwitchOff Or (SysVarArray(1, i) = "@TEMPLATEPATH@" And GSesh("HideTemplateStorageLocation") = True)

            ' Kept columns are appended in the same way as in RemoveBuildIrrelevantSysVars,
            ' growing the last dimension one column at a time.
            If Not SwitchOff Then
                Count = Count + 1
                If Count = 1 Then
                    ReDim ArrRightID(UBound(SysVarArray, 1), Count - 1)
                Else
                    ReDim Preserve ArrRightID(UBound(SysVarArray, 1), Count - 1)
                End If
                For I2 = LBound(ArrRightID, 1) To UBound(ArrRightID, 1)
                    ArrRightID(I2, Count - 1) = SysVarArray(I2, i)
                Next

            End If

        Next
        Return ArrRightID

    End Function

End Module
