' Reports whether the connected database has the columns or tables behind seventeen optional
' features. It probes each one with a one-row SELECT and treats any error as absence.
' FeatureSupported is the public entry point: on its first call it resets the cache, and for any
' feature whose cached state is still eUninitialised it calls GetFeatureSupportState, which runs
' the probe through GetDataValue. The answer, supported or not, is stored in that feature's
' private field, so a feature's probe does not run again after its first check. Nothing resets the
' fields after the first call, so a schema change made while the program runs is not seen.
Option Strict Off
Option Explicit On
Module modFeatureSupport

    ''' <summary>
    ''' Cache states for a feature. eUninitialised is 0, the default a module field starts with, so
    ''' a feature that was never checked can be told apart from one already probed as eSupported (1)
    ''' or eNotSupported (2).
    ''' </summary>
    Private Enum eFeatureSupportedState
        eUninitialised = 0
        eSupported = 1
        eNotSupported = 2
    End Enum

    ''' <summary>
    ''' Feature IDs accepted by FeatureSupported. Each ID maps to one e_ field below and one probe
    ''' query in GetFeatureSupportState. Adding a feature means adding a constant, a field, a branch
    ''' in FeatureSupported, a reset in InitialiseDefaultFeatureSet and a Case with its query.
    ''' </summary>
    Public Const F_REP_OUTPUT_GENERATE As Long = 1
    Public Const F_REP_CLOSE_AFTER_RUN As Long = 2
    Public Const F_REP_RUN_MACRO_POST As Long = 3
    Public Const F_REP_CONSOLIDATOR As Long = 4
    Public Const F_CON_TYP_ADD_METHOD As Long = 5
    Public Const F_REP_RUN_ADDINS As Long = 6
    Public Const F_REPENT_FILT_TYPE As Long = 7
    Public Const F_LICENSE_TYPE As Long = 8
    Public Const F_GROUPS_DESC As Long = 9
    Public Const F_LOGIN_MODE As Long = 10
    Public Const F_REP_BOOK_PSWD As Long = 11
    Public Const F_SECURITY_MODULE As Long = 12
    Public Const F_EXPR_LOOKUP_EXTRA As Long = 13
    Public Const F_CONTAINER_PROTECTION As Long = 14
    Public Const F_COMSERVER_MODULE As Long = 15
    Public Const F_CON_TYP_SUPPORT_FLAGS As Long = 16
    Public Const F_CON_USE_DATE_TIME_FORMAT As Long = 17

    ''' <summary>
    ''' Cached result for each F_ constant, one field per feature, shared by every caller of
    ''' FeatureSupported for the life of the process.
    ''' </summary>
    Private e_F_REP_OUTPUT_GENERATE As eFeatureSupportedState
    Private e_F_REP_CLOSE_AFTER_RUN As eFeatureSupportedState
    Private e_F_REP_RUN_MACRO_POST As eFeatureSupportedState
    Private e_F_REP_CONSOLIDATOR As eFeatureSupportedState
    Private e_F_CON_TYP_ADD_METHOD As eFeatureSupportedState
    Private e_F_REP_RUN_ADDINS As eFeatureSupportedState
    Private e_F_REPENT_FILT_TYPE As eFeatureSupportedState
    Private e_F_LICENSE_TYPE As eFeatureSupportedState
    Private e_F_GROUPS_DESC As eFeatureSupportedState
    Private e_F_LOGIN_MODE As eFeatureSupportedState
    Private e_F_REP_BOOK_PSWD As eFeatureSupportedState
    Private e_F_SECURITY_MODULE As eFeatureSupportedState
    Private e_F_EXPR_LOOKUP_EXTRA As eFeatureSupportedState
    Private e_F_CONTAINER_PROTECTION As eFeatureSupportedState
    Private e_F_COMSERVER_MODULE As eFeatureSupportedState
    Private e_F_CON_TYP_SUPPORT_FLAGS As eFeatureSupportedState
    Private e_F_CON_USE_DATE_TIME_FORMAT As eFeatureSupportedState

    ''' <summary>
    ''' Returns True only when the feature's cached state is eSupported. For example,
    ''' FeatureSupported(F_EXPR_LOOKUP_EXTRA) with its field still 0 probes expression.lookup,
    ''' stores eNotSupported (2) if that query throws, and returns False; later calls return False
    ''' from the field without touching the database. An ID outside 1 to 17 matches no branch, so
    ''' the function returns the Boolean default False without probing.
    ''' </summary>
    Public Function FeatureSupported(ByVal FeatureID As Long) As Boolean
        ' Runs on the first call only. Every field already starts at 0 (eUninitialised), so this
        ' reset does not change any result; it only makes sure every feature begins unprobed.
        If DefaultsInitialised = False Then
            Call InitialiseDefaultFeatureSet()
            DefaultsInitialised = True
        End If
        ' Every branch follows the same pattern: probe only while the field is eUninitialised,
        ' then compare the cached state. GetFeatureSupportState returns eSupported or
        ' eNotSupported for each known ID, so a feature's probe runs on its first request only.
        If FeatureID = F_REP_OUTPUT_GENERATE Then
            If e_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eUninitialised Then
                e_F_REP_OUTPUT_GENERATE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_CLOSE_AFTER_RUN Then
            If e_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eUninitialised Then
                e_F_REP_CLOSE_AFTER_RUN = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_RUN_MACRO_POST Then
            If e_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eUninitialised Then
                e_F_REP_RUN_MACRO_POST = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_CONSOLIDATOR Then
            If e_F_REP_CONSOLIDATOR = eFeatureSupportedState.eUninitialised Then
                e_F_REP_CONSOLIDATOR = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_CONSOLIDATOR = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CON_TYP_ADD_METHOD Then
            If e_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eUninitialised Then
                e_F_CON_TYP_ADD_METHOD = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_RUN_ADDINS Then
            If e_F_REP_RUN_ADDINS = eFeatureSupportedState.eUninitialised Then
                e_F_REP_RUN_ADDINS = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_RUN_ADDINS = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REPENT_FILT_TYPE Then
            If e_F_REPENT_FILT_TYPE = eFeatureSupportedState.eUninitialised Then
                e_F_REPENT_FILT_TYPE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REPENT_FILT_TYPE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_LICENSE_TYPE Then
            If e_F_LICENSE_TYPE = eFeatureSupportedState.eUninitialised Then
                e_F_LICENSE_TYPE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_LICENSE_TYPE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_GROUPS_DESC Then
            If e_F_GROUPS_DESC = eFeatureSupportedState.eUninitialised Then
                e_F_GROUPS_DESC = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_GROUPS_DESC = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_LOGIN_MODE Then
            If e_F_LOGIN_MODE = eFeatureSupportedState.eUninitialised Then
                e_F_LOGIN_MODE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_LOGIN_MODE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_BOOK_PSWD Then
            If e_F_REP_BOOK_PSWD = eFeatureSupportedState.eUninitialised Then
                e_F_REP_BOOK_PSWD = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_BOOK_PSWD = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_SECURITY_MODULE Then
            If e_F_SECURITY_MODULE = eFeatureSupportedState.eUninitialised Then
                e_F_SECURITY_MODULE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_SECURITY_MODULE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_EXPR_LOOKUP_EXTRA Then
            If e_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eUninitialised Then
                e_F_EXPR_LOOKUP_EXTRA = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CONTAINER_PROTECTION Then
            If e_F_CONTAINER_PROTECTION = eFeatureSupportedState.eUninitialised Then
                e_F_CONTAINER_PROTECTION = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_CONTAINER_PROTECTION = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_COMSERVER_MODULE Then
            If e_F_COMSERVER_MODULE = eFeatureSupportedState.eUninitialised Then
                e_F_COMSERVER_MODULE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_COMSERVER_MODULE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CON_TYP_SUPPORT_FLAGS Then
            If e_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eUninitialised Then
                e_F_CON_TYP_SUPPORT_FLAGS = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CON_USE_DATE_TIME_FORMAT Then
            If e_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eUninitialised Then
                e_F_CON_USE_DATE_TIME_FORMAT = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eSupported)
        End If
    End Function

    ''' <summary>
    ''' Sets every feature's cache back to eUninitialised so that its next FeatureSupported call
    ''' probes again. FeatureSupported calls this once, guarded by DefaultsInitialised.
    ''' </summary>
    Private Function InitialiseDefaultFeatureSet()
        e_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eUninitialised
        e_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eUninitialised
        e_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eUninitialised
        e_F_REP_CONSOLIDATOR = eFeatureSupportedState.eUninitialised
        e_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eUninitialised
        e_F_REP_RUN_ADDINS = eFeatureSupportedState.eUninitialised
        e_F_REPENT_FILT_TYPE = eFeatureSupportedState.eUninitialised
        e_F_LICENSE_TYPE = eFeatureSupportedState.eUninitialised
        e_F_GROUPS_DESC = eFeatureSupportedState.eUninitialised
        e_F_LOGIN_MODE = eFeatureSupportedState.eUninitialised
        e_F_REP_BOOK_PSWD = eFeatureSupportedState.eUninitialised
        e_F_SECURITY_MODULE = eFeatureSupportedState.eUninitialised
        e_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eUninitialised
        e_F_CONTAINER_PROTECTION = eFeatureSupportedState.eUninitialised
        e_F_COMSERVER_MODULE = eFeatureSupportedState.eUninitialised
        e_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eUninitialised
        e_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eUninitialised
    End Function

    ''' <summary>
    ''' False until FeatureSupported's first call has run the reset. It is declared after its first
    ''' use, which VB allows for module fields.
    ''' </summary>
    Private DefaultsInitialised As Boolean

    ''' <summary>
    ''' Maps a feature ID to a probe query and turns the outcome into a state: eSupported when the
    ''' query runs without error, eNotSupported when it raises one. A query against an empty table
    ''' still counts as supported, because ExecuteScalar then returns Nothing rather than failing.
    ''' Only a failure to run the query, such as a missing column or table or an unreachable
    ''' database, counts as absence.
    ''' </summary>
    Private Function GetFeatureSupportState(ByVal FeatureID As Long) As eFeatureSupportedState
        Select Case FeatureID
            Case F_REP_OUTPUT_GENERATE
                ' On Error Resume Next turns the exception that GetDataValue lets through into a
                ' nonzero Err.Number instead of ending the function; every Case uses the same
                ' pattern.
                On Error Resume Next
                ' The scalar returned is discarded; only whether the query succeeds matters.
                GetDataValue("SELECT TOP 1 [output_to] FROM [report];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_REP_CLOSE_AFTER_RUN
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [close_on_completion] FROM [report];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_REP_RUN_MACRO_POST
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [post_macros] FROM [report];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_REP_CONSOLIDATOR
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [consolidator] FROM [report];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_CON_TYP_ADD_METHOD
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [add_flags] FROM [connection_type];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_REP_RUN_ADDINS
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [run_addins]  FROM [report];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_REPENT_FILT_TYPE
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [filt_type] FROM [report_entity];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_LICENSE_TYPE
                On Error Resume Next
                ' This probe and the F_LOGIN_MODE probe both read the licence table but check
                ' different columns, so either feature can be present without the other.
                GetDataValue("SELECT TOP 1 [lic_type] FROM [licence];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_GROUPS_DESC
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [description] FROM [groups];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_LOGIN_MODE
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [login_mode] FROM [licence];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_REP_BOOK_PSWD
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [book_pswd] FROM [report];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_SECURITY_MODULE
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [sec_licenses] FROM [company];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_EXPR_LOOKUP_EXTRA
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [lookup] FROM [expression];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_CONTAINER_PROTECTION
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [prot_stamp] FROM [container];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_COMSERVER_MODULE
                On Error Resume Next
                ' This probe checks only that the request table exists, through its id column,
                ' rather than a column specific to the feature.
                GetDataValue("SELECT TOP 1 [id] FROM [request];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_CON_TYP_SUPPORT_FLAGS
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [literals_support] FROM [connection_type];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            Case F_CON_USE_DATE_TIME_FORMAT
                On Error Resume Next
                GetDataValue("SELECT TOP 1 [use_date_time_format] FROM [connection_info];")
                If Err.Number Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                End If
            ' Any other ID is reported as eNotSupported without running a query.
            Case Else
                GetFeatureSupportState = eFeatureSupportedState.eNotSupported
        End Select
    End Function

    ''' <summary>
    ''' Runs one SQL statement on a new OleDb connection built from GConfig.SVDConnectionString and
    ''' returns the first column of the first row, or Nothing when no row comes back. There is no
    ''' Catch, so errors from opening or querying reach the caller, while the Finally block still
    ''' disposes the connection, command and adapter.
    ''' </summary>
    Private Function GetDataValue(ByVal strSQL As String)
        Dim da As New System.Data.OleDb.OleDbDataAdapter

        ' Each call opens its own connection, so each probe is independent of any connection the
        ' rest of the program holds.
        Dim objCommand As New System.Data.OleDb.OleDbCommand(strSQL, New System.Data.OleDb.OleDbConnection(GConfig.SVDConnectionString))
        objCommand.CommandType = CommandType.Text

        Try
            With da
                .SelectCommand = objCommand
                .SelectCommand.Connection.Open()
                ' ExecuteScalar needs the connection opened on the line above; the adapter only
                ' holds the command here and never fills a DataSet.
                GetDataValue = .SelectCommand.ExecuteScalar()
                .SelectCommand.Connection.Close()
            End With
        Finally
            ' Disposing the connection here also closes it when ExecuteScalar threw and the Close
            ' above was skipped.
            objCommand.Connection.Dispose()
            objCommand.Dispose()
            da.Dispose()
        End Try

    End Function

End Module
