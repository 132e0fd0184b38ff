' Relays this program's lifecycle, database, SQL-parsing, post-report and error notifications to
' an integrator object. The integrator is late-bound, which Option Strict Off permits, and is
' reached through its Specifics.AppEvents member. It is stored through
' IntegrationAssemblyComponent and must be set before any Raise or Parse call; while it is
' Nothing, every call skips the handler and leaves its default result.
' EventingSupportedByIntegrator gates most notifications,
' CustomExexErrorHandlerSupportedByIntegrator gates the error notifications, and SQL parsing has
' its own enabled properties. When a handler answers eAbort, the call passes USER_CANCELLED to
' Throw_Renamed, and every handler receives the global gblnUnattendedExec flag.
Option Strict Off

Friend Class CIntegrationAppEvents

    ''' <summary>
    ''' Late-bound integrator supplied by the write-only property. It stays Nothing until set, and
    ''' every member below treats Nothing as having no integrator.
    ''' </summary>
    Private mobjIntegrator As Object

    Friend WriteOnly Property IntegrationAssemblyComponent() As Object
        Set(ByVal Value As Object)
            mobjIntegrator = Value
        End Set
    End Property

    Public ReadOnly Property ReportSQLParsingEnabled() As Boolean
        Get

            ' There is no On Error here, so a failure inside the late-bound Specifics chain
            ' reaches the caller. When the integrator or AppEvents is missing, the unassigned
            ' result stays False.
            If Not mobjIntegrator Is Nothing Then
                If Not mobjIntegrator.Specifics.AppEvents Is Nothing Then
                    ReportSQLParsingEnabled = mobjIntegrator.Specifics.AppEvents.ReportSQLParsingEnabled
                Else
                    If gblnTracing Then TraceLogMsg("mobjIntegrator.Specifics.AppEvents Is Nothing", "CALL ROUTINE")
                End If
            Else
                If gblnTracing Then TraceLogMsg("mobjIntegrator Is Nothing", "CALL ROUTINE")
            End If

        End Get
    End Property

    Public ReadOnly Property ContainerSQLParsingEnabled() As Boolean
        Get
            ' Errors from the late-bound reads are suppressed here, so a failing read of the
            ' handler's flag leaves the False assigned just below instead of raising.
            On Error Resume Next

            ContainerSQLParsingEnabled = False

            If Not mobjIntegrator Is Nothing Then
                If Not mobjIntegrator.Specifics.AppEvents Is Nothing Then
                    ContainerSQLParsingEnabled = mobjIntegrator.Specifics.AppEvents.ContainerSQLParsingEnabled
                Else
                    If gblnTracing Then TraceLogMsg("mobjIntegrator.Specifics.AppEvents Is Nothing", "CALL ROUTINE")
                End If
            Else
                If gblnTracing Then TraceLogMsg("mobjIntegrator Is Nothing", "CALL ROUTINE")
            End If

        End Get
    End Property

    ''' <summary>
    ''' Return type of the two error relays. The handler's late-bound reply is converted into it,
    ''' and eNotHandled is also the answer whenever error events are off.
    ''' </summary>
    Public Enum ErrorHandlerContinuation
        eNotHandled = 0
        eHandled = 1
    End Enum

    Public Sub RaiseBeforeInitialise()
        If EventingSupportedByIntegrator() Then

            ' An eAbort (1) reply cancels initialisation. Any other value, including eContinue
            ' (0), lets the caller go on.
            If mobjIntegrator.Specifics.AppEvents.BeforeInitialise(gblnUnattendedExec) = ContinuationAction.eAbort Then
                Throw_Renamed("USER_CANCELLED", Nothing)
            End If
        End If
    End Sub

    Public Sub RaiseAfterInitialise()
        If EventingSupportedByIntegrator() Then

            If mobjIntegrator.Specifics.AppEvents.AfterInitialise(gblnUnattendedExec) = ContinuationAction.eAbort Then
                Throw_Renamed("USER_CANCELLED", Nothing)
            End If
        End If
    End Sub

    Public Sub RaiseBeforeStartup(ByVal Mode As modIxsaNixAdmin.eRunMode)
        If EventingSupportedByIntegrator() Then

            ' Mode is forwarded unchanged beside the unattended flag, and an eAbort reply cancels
            ' the startup.
            If mobjIntegrator.Specifics.AppEvents.BeforeStartup(Mode, gblnUnattendedExec) = ContinuationAction.eAbort Then
                Throw_Renamed("USER_CANCELLED", Nothing)
            End If
        End If
    End Sub

    Public Sub RaiseAfterStartup(ByVal Mode As modIxsaNixAdmin.eRunMode)
        If EventingSupportedByIntegrator() Then

            If mobjIntegrator.Specifics.AppEvents.AfterStartup(Mode, gblnUnattendedExec) = ContinuationAction.eAbort Then
                Throw_Renamed("USER_CANCELLED", Nothing)
            End If
        End If
    End Sub

    Public Sub RaiseAdministratorToolLaunched(ByVal ProcessID As Integer)
        If EventingSupportedByIntegrator() Then
            ' Unlike the other relays, errors raised by this handler are suppressed and its return
            ' value is never read, so it cannot cancel anything.
            On Error Resume Next

            mobjIntegrator.Specifics.AppEvents.AdministratorToolLaunched(ProcessID)

        End If
    End Sub

    Public Sub RaiseBeforeShutDown(ByVal Mode As modIxsaNixAdmin.eRunMode)
        If EventingSupportedByIntegrator() Then

            ' Shut-down follows the same rule as startup: the run mode goes to the handler, and
            ' eAbort passes USER_CANCELLED on.
            If mobjIntegrator.Specifics.AppEvents.BeforeShutDown(Mode, gblnUnattendedExec) = ContinuationAction.eAbort Then
                Throw_Renamed("USER_CANCELLED", Nothing)
            End If
        End If
    End Sub

    Public Sub RaiseAfterShutDown(ByVal Mode As modIxsaNixAdmin.eRunMode)
        If EventingSupportedByIntegrator() Then

            If mobjIntegrator.Specifics.AppEvents.AfterShutDown(Mode, gblnUnattendedExec) = ContinuationAction.eAbort Then
                Throw_Renamed("USER_CANCELLED", Nothing)
            End If
        End If
    End Sub

    Public Function RaiseExecErrorEvent(ByVal Number As Integer, ByVal Source As String, ByVal Description As String, ByVal SQLState As String, ByVal NativeError As Integer, ByVal ParentHWND As Integer) As ErrorHandlerContinuation

        ' Gated by ErrorEventsDisabled rather than EventsDisabled, so error reporting can stay on
        ' while the other events are off.
        If CustomExexErrorHandlerSupportedByIntegrator() Then

            ' Passes the database details SQLState and NativeError, with 0 in the window position.
            ' A reply of 1 comes back as eHandled.
            RaiseExecErrorEvent = mobjIntegrator.Specifics.AppEvents.ReportExecutionError(Number, Source, Description, SQLState, NativeError, 0, gblnUnattendedExec)

        Else
            RaiseExecErrorEvent = ErrorHandlerContinuation.eNotHandled
        End If

    End Function

    Public Function RaiseAppErrorEvent(ByVal Number As Integer, ByVal Source As String, ByVal Description As String, ByVal ParentHWND As Integer) As ErrorHandlerContinuation

        If CustomExexErrorHandlerSupportedByIntegrator() Then

            ' Same relay as the execution error but without database details. A reply of 0 comes
            ' back as eNotHandled.
            RaiseAppErrorEvent = mobjIntegrator.Specifics.AppEvents.ApplicationError(Number, Source, Description, 0, gblnUnattendedExec)

        Else
            RaiseAppErrorEvent = ErrorHandlerContinuation.eNotHandled
        End If

    End Function

    Public Function BeforeQueryExecute(ByVal DataBaseType As Integer, ByVal ConnectionString As String)
        ' Entry is traced whenever tracing is on, even when the event then does not fire.
        If gblnTracing Then TraceLogMsg("In Proc BeforeQueryExecute", "CALL ROUTINE")

        If EventingSupportedByIntegrator() Then
            If gblnTracing Then TraceLogMsg("mobjIntegrator.Specifics.AppEvents.BeforeQueryExecute DataBaseType, ConnectionString", "CALL ROUTINE")

            ' The handler receives the database type and connection string first, and an eAbort
            ' reply passes USER_CANCELLED to Throw_Renamed.
            If mobjIntegrator.Specifics.AppEvents.BeforeQueryExecute(DataBaseType, ConnectionString, gblnUnattendedExec) = ContinuationAction.eAbort Then
                Throw_Renamed("USER_CANCELLED", Nothing)
            End If
        Else
            If gblnTracing Then TraceLogMsg("EventingSupportedByIntegrator = false", "CALL ROUTINE")
        End If
    End Function

    Public Function BeforeDatabaseConnect(ByVal DataBaseType As Integer, ByVal ConnectionString As String)
        If gblnTracing Then TraceLogMsg("In Proc BeforeDatabaseConnect", "CALL ROUTINE")

        If EventingSupportedByIntegrator() Then
            If gblnTracing Then TraceLogMsg("mobjIntegrator.Specifics.AppEvents.BeforeDatabaseConnect DataBaseType, ConnectionString", "CALL ROUTINE")

            ' Same pattern as BeforeQueryExecute, applied to the connection step.
            If mobjIntegrator.Specifics.AppEvents.BeforeDatabaseConnect(DataBaseType, ConnectionString, gblnUnattendedExec) = ContinuationAction.eAbort Then
                Throw_Renamed("USER_CANCELLED", Nothing)
            End If
        Else
            If gblnTracing Then TraceLogMsg("EventingSupportedByIntegrator = false", "CALL ROUTINE")
        End If
    End Function

    '''EventingSupportedByIntegrator
    ''' =============================================================================
    ''' Routine	: 		EventingSupportedByIntegrator()
    ''' Inputs	: 		none
    ''' Outputs	: 		None
    ''' Returns	: 		Boolean
    ''' Purpose	: 	Returns Boolean indicating support for Eventing on the Integrator
    ''' Remarks	: 	None
    ''' =============================================================================
    '''
    Private Function EventingSupportedByIntegrator() As Boolean

        If gblnTracing Then TraceLogMsg("In proc EventingSupportedByIntegrator", "CALL ROUTINE")

        ' The result starts False and is set True only when the integrator and AppEvents both
        ' exist and EventsDisabled is False. Each failing check just traces which link was
        ' missing.
        If Not mobjIntegrator Is Nothing Then

            If Not mobjIntegrator.Specifics.AppEvents Is Nothing Then

                If Not mobjIntegrator.Specifics.AppEvents.EventsDisabled Then 'if false assign true
                    EventingSupportedByIntegrator = True
                Else
                    If gblnTracing Then TraceLogMsg("mobjIntegrator.Specifics.AppEvents.EventsDisabled = true", "CALL ROUTINE")
                End If
            Else
                If gblnTracing Then TraceLogMsg("mobjIntegrator.Specifics.AppEvents is nothing", "CALL ROUTINE")
            End If
        Else
            If gblnTracing Then TraceLogMsg("mobjIntegrator is nothing", "CALL ROUTINE")
        End If

    End Function

    ''' =============================================================================
    ''' Routine	: 		CustomExexErrorHandlerSupportedByIntegrator()
    ''' Inputs	: 		none
    ''' Outputs	: 		None
    ''' Returns	: 		Boolean
    ''' Purpose	: 	Returns Boolean indicating support for custom error handling on the Integrator
    ''' Remarks	: 	None
    ''' =============================================================================
    '''
    Public Function CustomExexErrorHandlerSupportedByIntegrator() As Boolean

        ' Same three-step check as EventingSupportedByIntegrator, but on ErrorEventsDisabled and
        ' without tracing. It is Public, unlike that one.
        If Not mobjIntegrator Is Nothing Then

            If Not mobjIntegrator.Specifics.AppEvents Is Nothing Then

                If Not mobjIntegrator.Specifics.AppEvents.ErrorEventsDisabled Then 'if false assign true
                    CustomExexErrorHandlerSupportedByIntegrator = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' SQL is taken ByRef and that variable is handed straight to the handler. Parsing is gated by
    ''' ReportSQLParsingEnabled rather than EventingSupportedByIntegrator, so EventsDisabled does
    ''' not stop it.
    ''' </summary>
    Public Sub ParseReportSQL(ByRef SQL As String)
        If Not mobjIntegrator Is Nothing Then

            If Not mobjIntegrator.Specifics.AppEvents Is Nothing Then

                If ReportSQLParsingEnabled Then
                    If gblnTracing Then TraceLogMsg("Start ParseReportSQL", "CALL ROUTINE")

                    If mobjIntegrator.Specifics.AppEvents.ParseReportSQL(SQL, gblnUnattendedExec) = ContinuationAction.eAbort Then
                        Throw_Renamed("USER_CANCELLED", Nothing)
                    End If
                Else
                    If gblnTracing Then TraceLogMsg("ParseReportSQL Disabled", "CALL ROUTINE")
                End If
            Else
                If gblnTracing Then TraceLogMsg("mobjIntegrator.Specifics.AppEvents Is Nothing", "CALL ROUTINE")
            End If
        Else
            If gblnTracing Then TraceLogMsg("mobjIntegrator Is Nothing", "CALL ROUTINE")
        End If

        ' The end trace is written on every path, including the skipped ones.
        If gblnTracing Then TraceLogMsg("End ParseReportSQL", "CALL ROUTINE")

    End Sub

    Public Sub ParseContainerSQL(ByRef SQL As String)

        If Not mobjIntegrator Is Nothing Then

            If Not mobjIntegrator.Specifics.AppEvents Is Nothing Then

                ' Uses ContainerSQLParsingEnabled, whose suppressed errors mean a failing flag
                ' read turns parsing off instead of raising.
                If ContainerSQLParsingEnabled Then
                    If gblnTracing Then TraceLogMsg("Start ParseContainerSQL", "CALL ROUTINE")

                    If mobjIntegrator.Specifics.AppEvents.ParseContainerSQL(SQL, gblnUnattendedExec) = ContinuationAction.eAbort Then
                        Throw_Renamed("USER_CANCELLED", Nothing)
                    End If
                Else
                    If gblnTracing Then TraceLogMsg("ParseContainerSQL Disabled", "CALL ROUTINE")
                End If
            Else
                If gblnTracing Then TraceLogMsg("mobjIntegrator.Specifics.AppEvents Is Nothing", "CALL ROUTINE")
            End If
        Else
            If gblnTracing Then TraceLogMsg("mobjIntegrator Is Nothing", "CALL ROUTINE")
        End If

        If gblnTracing Then TraceLogMsg("End ParseContainerSQL", "CALL ROUTINE")

    End Sub

    Public Sub PostReportRun(ByVal RepositoryConnectionString As String, ByVal IntegratedDBConnectionString As String, ByRef ExcelWorkbook As Object)
        If Not mobjIntegrator Is Nothing Then

            If Not mobjIntegrator.Specifics.AppEvents Is Nothing Then

                ' Post-report handling follows the general EventsDisabled switch, not a flag of
                ' its own.
                If EventingSupportedByIntegrator() Then
                    If gblnTracing Then TraceLogMsg("Running PostReportRun", "CALL ROUTINE")

                    ' The workbook goes ByRef together with both connection strings. An eAbort
                    ' reply, even though the report has already run, still passes USER_CANCELLED
                    ' to Throw_Renamed.
                    If mobjIntegrator.Specifics.AppEvents.PostReportRun(gblnUnattendedExec, RepositoryConnectionString, IntegratedDBConnectionString, ExcelWorkbook) = ContinuationAction.eAbort Then
                        Throw_Renamed("USER_CANCELLED", Nothing)
                    End If
                Else
                    If gblnTracing Then TraceLogMsg("Eventing Disabled", "CALL ROUTINE")
                End If
            Else
                If gblnTracing Then TraceLogMsg("mobjIntegrator.Specifics.AppEvents Is Nothing", "CALL ROUTINE")
            End If
        Else
            If gblnTracing Then TraceLogMsg("mobjIntegrator Is Nothing", "CALL ROUTINE")
        End If

        If gblnTracing Then TraceLogMsg("End PostReportRun", "CALL ROUTINE")

    End Sub

    ''' <summary>
    ''' Private reply codes compared against each late-bound handler's result. Only eAbort (1) is
    ''' acted upon.
    ''' </summary>
    Private Enum ContinuationAction
        eContinue = 0
        eAbort = 1
    End Enum

End Class
