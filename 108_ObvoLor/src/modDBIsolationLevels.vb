' Sets an ADO connection's isolation level after checking it against a fixed list of levels the
' application accepts and against the provider's "Isolation Levels" bitmask. It puts the level
' into effect with an empty begin/rollback transaction. The public name and ID lists match index
' for index, and GetIsolationLevelName turns a level into its display name for error messages.
Option Explicit On
Option Infer Off
Imports ADODB
Imports ObvoLor.modCommonExtensions
Module modDBIsolationLevels
    ''' <summary>
    ''' Sentinel meaning "keep the connection's current level"; ChangeConnectionIsolationLevel
    ''' returns on it without touching the connection.
    ''' </summary>
    Private Const CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL As Integer = -2
    'Modifies an OPEN DB connection's isolation level.
    Public Sub ChangeConnectionIsolationLevel(ByRef Conn As Connection, ByVal IsolationLevel As IsolationLevelEnum, _
                                         ByVal IgnoreErrors As Boolean)
        Dim SupportedIsolationLevels As Integer
        Dim IsolationLevelName As String
        Dim IE As Object

        ' Returning early here means no transaction is opened when nothing would change.
        If IsolationLevel = Conn.IsolationLevel Then Exit Sub
        If CInt(IsolationLevel) = CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL Then Exit Sub

        IE = GetSupportedIsolationLevelIDs
        ' This rejection is raised whatever IgnoreErrors says.
        If IsIn(IE, IsolationLevel) = False Then
            GLOB.AXLentAdmin.Errors("REQUESTED_ISOLATION_LEVEL_NOT_SUPPOERTED_BY_EVDAVIA").RaiseMe(New Object() {IsolationLevel})
        End If

        ' The provider reports its levels as a bitmask. For example, mask 4096+1048576 with
        ' Repeatable Read (65536) ANDs to 0, so that level counts as unsupported.
        SupportedIsolationLevels = CInt(Conn.Properties("Isolation Levels").Value)
        If (SupportedIsolationLevels And IsolationLevel) <= 0 Then
            IsolationLevelName = GetIsolationLevelName(IsolationLevel)
            If IgnoreErrors = False Then
                GLOB.AXLentAdmin.Errors("REQUESTED_ISOLATION_LEVEL_NOT_SUPPOERTED").RaiseMe(New Object() {IsolationLevelName})
            End If
        End If
        ' With IgnoreErrors set, the assignment is still tried, and any failure below is
        ' suppressed and cleared.
        If IgnoreErrors Then On Error Resume Next
        With Conn
            .IsolationLevel = IsolationLevel
            ' ADO applies a changed IsolationLevel when the next transaction begins. The empty
            ' transaction is rolled back at once, so nothing is committed.
            .BeginTrans()
            .RollbackTrans()
        End With
        If IgnoreErrors Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The numbers match the ADO adXact values, and any other value gives "Unknown Isolation
    ''' Level".
    ''' </summary>
    Private Function GetIsolationLevelName(ByVal IsolationLevel As IsolationLevelEnum) As String
        Select Case IsolationLevel
            Case = 256
                Return ("Read Uncommitted")
            Case = 4096
                Return ("Read Committed")
            Case = 65536
                Return ("Repeatable Read")
            Case = 1048576
                Return ("Serializable")
            Case CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL
                Return ("Driver Default")
        End Select
        Return ("Unknown Isolation Level")
    End Function

    Public Function GetSupportedIsolationLevelNames() As Object
        Return (New Object() {"Use driver default", "Read Uncommitted", "Read Committed", "Repeatable Read", "Serializable"})
    End Function
    Public Function GetSupportedIsolationLevelIDs() As Object
        Return (New Object() {CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL, _
            IsolationLevelEnum.adXactReadUncommitted, IsolationLevelEnum.adXactReadCommitted, _
            IsolationLevelEnum.adXactRepeatableRead, IsolationLevelEnum.adXactSerializable})
    End Function


End Module
