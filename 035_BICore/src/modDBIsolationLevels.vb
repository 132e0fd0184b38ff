' Moves an ADO connection to a requested transaction isolation level, after checking the level
' against this module's list of allowed levels and against the provider's "Isolation Levels"
' property. The ID list and the name list share one order. GetIsolationLevelName supplies the
' readable name used in the unsupported-level message.
Imports ADODB
Module modDBIsolationLevels

    ''' <summary>
    ''' Marks a request to keep whatever level the driver already uses. It is not an ADO enum value,
    ''' so ChangeConnectionIsolationLevel leaves the connection untouched when it is requested.
    ''' </summary>
    Private Const CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL As Integer = -2
    Public   Sub ChangeConnectionIsolationLevel(ByRef Conn As Connection, IsolationLevel As IsolationLevelEnum, IgnoreErrors As Boolean)
        'Set the specified transaction isolation level on the connection
        Dim intSupportedIsolationLevels As Integer
        Dim strIsolationLevel As String
        If IsolationLevel <> Conn.IsolationLevel And IsolationLevel <> CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL Then
            'Check that the specified isolation level is supported - per definition used/instantiate
            If Not IsIn(GetSupportedIsolationLevelIDs, IsolationLevel) Then
                Call GLOB.AXLentAdmin.Errors("REQUESTED_ISOLATION_LEVEL_NOT_SUPPOERTED_BY_EVDAVIA").RaiseMe(IsolationLevel)
            End If

            ' The provider reports its supported levels as a bitmask. For example, 4096 + 1048576
            ' (read committed plus serializable) ANDed with 65536 (repeatable read) gives 0, so
            ' that request counts as unsupported.
            intSupportedIsolationLevels = Conn.Properties("Isolation Levels").Value
            If (intSupportedIsolationLevels And IsolationLevel) <= 0 Then

                strIsolationLevel = GetIsolationLevelName(IsolationLevel)
                If Not IgnoreErrors Then
                    Call GLOB.AXLentAdmin.Errors("REQUESTED_ISOLATION_LEVEL_NOT_SUPPOERTED").RaiseMe(strIsolationLevel)
                End If

            End If

            ' With IgnoreErrors set, failures from assigning the level or opening the transaction
            ' are passed over, and Err is cleared afterwards.
            If IgnoreErrors Then
                On Error Resume Next 'IGNORE ERRORS due to possible variations under ODBC
            End If

            With Conn
                .IsolationLevel = IsolationLevel
                ' ADO applies a new IsolationLevel only when a transaction begins, so an empty
                ' transaction is opened and rolled back to put the level into effect.
                .BeginTrans()
                .RollbackTrans()
            End With

            If IgnoreErrors Then
                Call Err.Clear()
            End If

        End If

    End Sub
    Private   Function GetIsolationLevelName(IsolationLevel As IsolationLevelEnum) As String
        Select Case IsolationLevel
            Case CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL
                GetIsolationLevelName = "Driver Default"
            Case IsolationLevelEnum.adXactReadUncommitted
                GetIsolationLevelName = "Read Uncommitted"
            Case IsolationLevelEnum.adXactReadCommitted
                GetIsolationLevelName = "Read Committed"
            Case IsolationLevelEnum.adXactRepeatableRead
                GetIsolationLevelName = "Repeatable Read"
            Case IsolationLevelEnum.adXactSerializable
                GetIsolationLevelName = "Serializable"
            Case Else
                GetIsolationLevelName = "Unknown Isolation Level"
        End Select
    End Function
    ''' <summary>
    ''' Names are in the same order as GetSupportedIsolationLevelIDs, so index i of one list
    ''' describes index i of the other.
    ''' </summary>
    Public   Function GetSupportedIsolationLevelNames() As Object
        GetSupportedIsolationLevelNames = New Object() {"Use driver default", "Read Uncommitted", "Read Committed", "Repeatable Read", "Serializable"}
    End Function
    Public   Function GetSupportedIsolationLevelIDs() As Object
        GetSupportedIsolationLevelIDs = New Object() {CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL, _
                                         IsolationLevelEnum.adXactReadUncommitted, _
                                         IsolationLevelEnum.adXactReadCommitted, _
                                         IsolationLevelEnum.adXactRepeatableRead, _
                                         IsolationLevelEnum.adXactSerializable}
    End Function


End Module
