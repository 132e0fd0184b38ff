/*
 * Runs SQL through a late-bound executor class loaded from assemblies in a folder fixed at
 * construction. Each Execute variant has the parent Bridge's GetObject create the executor from
 * the connection string and a flag chosen from WorkerDBTypeID. It then sets options through
 * late-bound property sets and calls the executor's Execute with the SQL, returning the result as
 * is. GetTableNames and ExportReportDefinition create the same class with an empty connection
 * string. Every call replaces the shared objExec field, and every method rethrows the inner
 * exception in place of its wrapper when there is one.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace BRARARIO.NET4.COM
{
    public class SQLPlannerBridge
    {
        /// <summary>
        /// Holds the executor made by the latest call. The three Execute methods leave it set after
        /// returning, while GetTableNames and ExportReportDefinition clear it only on success.
        /// </summary>
        private object objExec;
        /// <summary>
        /// Parent Bridge whose GetObject performs all assembly loading and instance creation for
        /// this class.
        /// </summary>
        private Bridge mobjParent;
        /// <summary>
        /// Joined to assembly file names with no separator, so it needs a trailing backslash. For
        /// example, C:\App\ gives C:\App\ALUNISQL.dll.
        /// </summary>
        private string mstrPath;

        /// <summary>
        /// Parent is taken by ref but only copied into the field, so reassigning the caller's
        /// variable later does not change this instance.
        /// </summary>
        public SQLPlannerBridge(ref Bridge Parent, string Path)
        {
            mobjParent = Parent;
            mstrPath = Path;
        }

        public object Execute(string ConnectionString, string SQL, bool ODBCJoinStyle, long NumberOfLeftJoinsSupported,
        bool KeepWorkerDBAlive, long WorkerDBTypeID)
        {
            try
            {
                object[] constructorArgs = default;

                // A WorkerDBTypeID of 113 sends false as the second constructor argument, and any
                // other value sends true. Both branches load the same class from ALUNISQL.dll.
                if (WorkerDBTypeID == 113L)
                {
                    constructorArgs = new object[] { ConnectionString, false };
                    objExec = mobjParent.GetObject(mstrPath + "ALUNISQL.dll", "SQL_Planner.SQL_Execution.SQLExecuter", constructorArgs);
                }
                else
                {
                    constructorArgs = new object[] { ConnectionString, true };
                    objExec = mobjParent.GetObject(mstrPath + "ALUNISQL.dll", "SQL_Planner.SQL_Execution.SQLExecuter", constructorArgs);
                }

                // These properties are all set before Execute is called. Interactive and
                // ReturnADODBRecordset are always true, and the other three come from the
                // parameters.
                NewLateBinding.LateSet(objExec, null, "Interactive", new object[] { true }, null, null);
                NewLateBinding.LateSet(objExec, null, "ReturnADODBRecordset", new object[] { true }, null, null);
                NewLateBinding.LateSet(objExec, null, "KeepWorkerDBAlive", new object[] { KeepWorkerDBAlive }, null, null);
                NewLateBinding.LateSet(objExec, null, "ODBCStyleJoin", new object[] { ODBCJoinStyle }, null, null);
                NewLateBinding.LateSet(objExec, null, "NumberOfLeftJoinsSupported", new object[] { NumberOfLeftJoinsSupported }, null, null);
                // Execute is read as a late-bound get with SQL as its single argument. Its result
                // is returned as object with no conversion.
                return NewLateBinding.LateGet(objExec, null, "Execute", new object[] { SQL }, null, null, new bool[] { true });
            }
            catch (Exception exception)
            {
                ProjectData.SetProjectError(exception);
                {
                    var ex = exception;
                    Exception ExToThrow = new Exception();
                    // Late-bound calls report a target's own failure wrapped in
                    // TargetInvocationException, so the inner exception is rethrown to surface the
                    // executor's error. Exceptions built by GetObject have no inner exception and
                    // are rethrown unchanged.
                    if (ex.InnerException != null)
                        ExToThrow = ex.InnerException;
                    else
                        ExToThrow = ex;
                    throw ExToThrow;
                }
            }
        }

        /// <summary>
        /// Same steps and flag choice as Execute, but the executor class is loaded from
        /// ALUNISQLREST.dll.
        /// </summary>
        public object ExecuteREST(string ConnectionString, string SQL, bool ODBCJoinStyle, long NumberOfLeftJoinsSupported,
        bool KeepWorkerDBAlive, long WorkerDBTypeID)
        {
            try
            {
                object[] constructorArgs = default;

                // As in Execute, 113 gives false and any other value gives true.
                if (WorkerDBTypeID == 113L)
                {
                    constructorArgs = new object[] { ConnectionString, false };
                    objExec = mobjParent.GetObject(mstrPath + "ALUNISQLREST.dll", "SQL_Planner.SQL_Execution.SQLExecuter", constructorArgs);
                }
                else
                {
                    constructorArgs = new object[] { ConnectionString, true };
                    objExec = mobjParent.GetObject(mstrPath + "ALUNISQLREST.dll", "SQL_Planner.SQL_Execution.SQLExecuter", constructorArgs);
                }

                NewLateBinding.LateSet(objExec, null, "Interactive", new object[] { true }, null, null);
                NewLateBinding.LateSet(objExec, null, "ReturnADODBRecordset", new object[] { true }, null, null);
                NewLateBinding.LateSet(objExec, null, "KeepWorkerDBAlive", new object[] { KeepWorkerDBAlive }, null, null);
                NewLateBinding.LateSet(objExec, null, "ODBCStyleJoin", new object[] { ODBCJoinStyle }, null, null);
                NewLateBinding.LateSet(objExec, null, "NumberOfLeftJoinsSupported", new object[] { NumberOfLeftJoinsSupported }, null, null);
                return NewLateBinding.LateGet(objExec, null, "Execute", new object[] { SQL }, null, null, new bool[] { true });
            }
            catch (Exception exception)
            {
                ProjectData.SetProjectError(exception);
                {
                    var ex = exception;
                    Exception ExToThrow = new Exception();
                    if (ex.InnerException != null)
                        ExToThrow = ex.InnerException;
                    else
                        ExToThrow = ex;
                    throw ExToThrow;
                }
            }
        }

        /// <summary>
        /// Same steps as Execute, using ALVIPSQL.dll, plus four extra properties taken from the
        /// parameters before the query runs.
        /// </summary>
        public object ExecuteVIP(string ConnectionString, string SQL, bool ODBCJoinStyle, long NumberOfLeftJoinsSupported,
        bool KeepWorkerDBAlive, long WorkerDBTypeID, string VIPPath, bool UseEncryption, string EncryptionKey, string CompanyNumber)
        {
            try
            {
                object[] constructorArgs = default;

                if (WorkerDBTypeID == 113L)
                {
                    constructorArgs = new object[] { ConnectionString, false };
                    objExec = mobjParent.GetObject(mstrPath + "ALVIPSQL.dll", "SQL_Planner.SQL_Execution.SQLExecuter", constructorArgs);
                }
                else
                {
                    constructorArgs = new object[] { ConnectionString, true };
                    objExec = mobjParent.GetObject(mstrPath + "ALVIPSQL.dll", "SQL_Planner.SQL_Execution.SQLExecuter", constructorArgs);
                }

                NewLateBinding.LateSet(objExec, null, "Interactive", new object[] { true }, null, null);
                NewLateBinding.LateSet(objExec, null, "ReturnADODBRecordset", new object[] { true }, null, null);

                NewLateBinding.LateSet(objExec, null, "KeepWorkerDBAlive", new object[] { KeepWorkerDBAlive }, null, null);
                NewLateBinding.LateSet(objExec, null, "ODBCStyleJoin", new object[] { ODBCJoinStyle }, null, null);
                NewLateBinding.LateSet(objExec, null, "NumberOfLeftJoinsSupported", new object[] { NumberOfLeftJoinsSupported }, null, null);
                // These four are set after the common options and before Execute, so the executor
                // already holds them when the query runs. The encryption key and company number
                // are passed through as given.
                NewLateBinding.LateSet(objExec, null, "VIPDataPath", new object[] { VIPPath }, null, null);
                NewLateBinding.LateSet(objExec, null, "UseEncryption", new object[] { UseEncryption }, null, null);
                NewLateBinding.LateSet(objExec, null, "EncryptionKey", new object[] { EncryptionKey }, null, null);
                NewLateBinding.LateSet(objExec, null, "VIPCompanyNumber", new object[] { CompanyNumber }, null, null);
                return NewLateBinding.LateGet(objExec, null, "Execute", new object[] { SQL }, null, null, new bool[] { true });
            }
            catch (Exception exception)
            {
                // Errors follow the same inner-exception unwrapping as Execute.
                ProjectData.SetProjectError(exception);
                {
                    var ex = exception;
                    Exception ExToThrow = new Exception();
                    if (ex.InnerException != null)
                        ExToThrow = ex.InnerException;
                    else
                        ExToThrow = ex;
                    throw ExToThrow;
                }

            }
        }

        public object GetTableNames(string APIDefinition)
        {
            try
            {
                // The executor is built with an empty connection string and false, so only
                // APIDefinition carries input to this call.
                object[] constructorArgs = new object[] { "", false };
                objExec = mobjParent.GetObject(mstrPath + "ALUNISQLREST.dll", "SQL_Planner.SQL_Execution.SQLExecuter", constructorArgs);
                NewLateBinding.LateSet(objExec, null, "Interactive", new object[] { true }, null, null);
                // A null result passes the cast and is returned as null. A non-string-array result
                // throws InvalidCastException, which has no inner exception and is rethrown as is.
                string[] TableNames = (string[])NewLateBinding.LateGet(objExec, null, "GetTableNames", new object[] { APIDefinition }, null, null, new bool[] { true });
                // Cleared only on success. If the call throws, objExec keeps the executor until
                // the next call replaces it.
                objExec = null;
                return TableNames;
            }
            catch (Exception exception)
            {
                ProjectData.SetProjectError(exception);
                {
                    var ex = exception;
                    Exception ExToThrow = new Exception();
                    if (ex.InnerException != null)
                        ExToThrow = ex.InnerException;
                    else
                        ExToThrow = ex;
                    throw ExToThrow;
                }
            }
        }

        /// <summary>
        /// Creates a fresh executor the same way GetTableNames does, then calls
        /// ExportReportDefinition with all five parameters. Nothing is returned to the caller.
        /// </summary>
        public void ExportReportDefinition(string filename, string name, string sql, string dataServiceDescriberUri, string excelWorkbookTemplate)
        {
            try
            {
                object[] constructorArgs = new object[] { "", false };
                objExec = mobjParent.GetObject(mstrPath + "ALUNISQLREST.dll", "SQL_Planner.SQL_Execution.SQLExecuter", constructorArgs);
                NewLateBinding.LateSet(objExec, null, "Interactive", new object[] { true }, null, null);
                object[] args = new object[] { filename, name, sql, dataServiceDescriberUri, excelWorkbookTemplate };
                bool[] copyBack = new bool[] { true, true, true, true, true };
                // The final true makes the binder ignore any return value, and the copy-back flags
                // let it write ByRef results back into args.
                NewLateBinding.LateCall(objExec, null, "ExportReportDefinition", args, null, null, copyBack, true);
                objExec = null;
            }
            catch (Exception exception)
            {
                // Unwraps and rethrows like the other methods, so the caller sees the executor's
                // own exception when there is one.
                ProjectData.SetProjectError(exception);
                {
                    var ex = exception;
                    Exception ExToThrow = new Exception();
                    if (ex.InnerException != null)
                        ExToThrow = ex.InnerException;
                    else
                        ExToThrow = ex;
                    throw ExToThrow;
                }
            }
        }
    }
}
