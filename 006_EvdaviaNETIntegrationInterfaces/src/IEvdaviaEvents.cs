/*
 * Callback contract that the host implements to take part in the application's life cycle. Before
 * and After hooks around initialise, startup, shutdown and each module launch, plus Before hooks
 * for query execution and database connect, return a ContinuationAction. The two error hooks
 * return ErrorHandlerContinuation instead. Four read-only flags report whether ordinary events,
 * error events and report or container SQL parsing are switched on. Every hook carries an
 * Unattended flag except AdministratorToolLaunched and ValidateConnectDetails.
 */
using System;
using Evdavia.NET.Types;

namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// Each hook returns eAbort to stop the step it precedes, or eContinue to let it go ahead;
    /// Continue and SystemDefault (the host's own course) let it go ahead too.
    /// </summary>
    public enum ContinuationAction { eContinue, eAbort, Continue = eContinue, SystemDefault = eContinue }
    /// <summary>
    /// eHandled tells the caller the host dealt with the error itself; eNotHandled leaves it to the
    /// caller, as SystemDefault does.
    /// </summary>
    public enum ErrorHandlerContinuation { eNotHandled, eHandled, SystemDefault = eNotHandled }
    //-------------------------------------------------------
    public interface IEvdaviaEvents
    //-------------------------------------------------------
    {
        /// <summary>
        /// EventsDisabled covers the ContinuationAction hooks and ErrorEventsDisabled the two error
        /// hooks, so errors can still be reported while other events are off.
        /// </summary>
        bool EventsDisabled { get; }
        bool ErrorEventsDisabled { get; }
        /// <summary>
        /// Each parsing flag pairs with the ParseReportSQL or ParseContainerSQL hook of the same
        /// name below.
        /// </summary>
        bool ReportSQLParsingEnabled { get; }
        bool ContainerSQLParsingEnabled { get; }

        /// <summary>
        /// The initialise hooks take only the unattended flag; the startup and shutdown hooks below
        /// also receive the run mode as an eCoreRunMode value.
        /// </summary>
        ContinuationAction BeforeInitialise(bool Unattended);
        ContinuationAction AfterInitialise(bool Unattended);
        ContinuationAction BeforeStartup(eCoreRunMode Mode, bool Unattended);
        ContinuationAction AfterStartup(eCoreRunMode Mode, bool Unattended);
        ContinuationAction BeforeShutDown(eCoreRunMode Mode, bool Unattended);
        ContinuationAction AfterShutDown(eCoreRunMode Mode, bool Unattended);
        /// <summary>
        /// The query and connect hooks receive the database type and the whole connection string,
        /// so an implementer can inspect the target and return eAbort to stop the step.
        /// </summary>
        ContinuationAction BeforeQueryExecute(eConnectionTypes DataBaseType, string ConnectionString, bool Unattended);
        ContinuationAction BeforeDatabaseConnect(eConnectionTypes DataBaseType, string ConnectionString, bool Unattended);

        /// <summary>
        /// Both error hooks carry the error number, source and description, and ParentHWND gives a
        /// window handle as a long; the report variant also passes the SQL state and the native
        /// driver error.
        /// </summary>
        ErrorHandlerContinuation ReportExecutionError(long Number, string Source, string Description, string SQLState, long NativeError, long ParentHWND, bool Unattended);
        ErrorHandlerContinuation ApplicationError(long Number, string Source, string Description, long ParentHWND, bool Unattended);
        /// <summary>
        /// SQL is passed by ref, so the implementer may rewrite the statement in place and the
        /// caller sees the new text; the returned action still decides whether the step goes ahead.
        /// </summary>
        ContinuationAction ParseReportSQL(ref string SQL, bool Unattended);
        ContinuationAction ParseContainerSQL(ref string SQL, bool Unattended);

        /// <summary>
        /// Each module has a Before and After launch hook with identical arguments: the unattended
        /// flag plus the repository and integrated database connection strings.
        /// </summary>
        ContinuationAction BeforeReportManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction AfterReportManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction BeforeReportViewerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction AfterReportViewerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction BeforeAdministratorToolLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction AfterAdministratorToolLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction BeforeSecurityManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction AfterSecurityManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction BeforeLicenseManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction AfterLicenseManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction BeforeOLAPManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction AfterOLAPManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction BeforeETLManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        ContinuationAction AfterETLManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString);
        
        /// <summary>
        /// Unlike the launch hooks, this one returns nothing and only receives the process id of
        /// the started administrator tool, so it cannot stop that launch.
        /// </summary>
        void AdministratorToolLaunched(int ProcessId);
        
        /// <summary>
        /// Takes the connection parts separately rather than as a connection string; ILauncher
        /// declares the same signature and return type.
        /// </summary>
        ContinuationAction ValidateConnectDetails(string Server, string Catalog, string User, string Password);
        /// <summary>
        /// ExcelWorkbook is typed as Object, so the implementer must cast it to the workbook type
        /// it expects.
        /// </summary>
        ContinuationAction PostReportRun(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString, Object ExcelWorkbook);
    }
}
