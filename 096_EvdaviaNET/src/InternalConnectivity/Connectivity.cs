/*
 * Builds and caches the repository database connection string, and drives the integration SDK that
 * prepares metadata. ConnectionString keeps its result in the shared static strConn, which
 * SVDConnectionString and GetLongScalarValue also rely on, so whichever call fills it first fixes
 * the string for later callers. Setting GlobalSessionState.RebuildConnectionStringRequired is the
 * only shown way to make ConnectionString build it again.
 */
using System;
using System.Collections.Generic;
using Evdavia.NET.Interfaces;
using FENVELIN;
using Evdavia.NET.Integration.SDK;
using Evdavia.NET.Integration.Interfaces;

namespace Evdavia.NET.InternalConnectivity
{
    internal static class Connectivity
    {
        /// <summary>
        /// Shared cache of the last built connection string; null or empty means it has not been
        /// built yet.
        /// </summary>
        static string strConn = "";

        /// <summary>
        /// Once cached, the string is returned unchanged for any Repository argument until
        /// RebuildConnectionStringRequired is set again.
        /// </summary>
        internal static string ConnectionString(string Repository)
        {
            // access the analytical database through an oledb connection
            if (GlobalSessionState.RebuildConnectionStringRequired || strConn == null || strConn == "")
            {
                strConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Repository;
                // Makes sure the string ends in a semicolon before the password property is
                // appended; for example, Data Source=C:\Repo\evdavia.svd gains one.
                if (strConn.Substring(strConn.Length - 1, 1) != ";")
                {
                    strConn += ";";
                }
                strConn += "Jet OLEDB:Database Password=@@SVD_PASSWORD@@;";
                strConn = strConn.Replace("@@SVD_PASSWORD@@", "<SVD_PASSWORD>");
                // The Jet OLE DB provider exists on Windows only; elsewhere the repository file is a SQLite database reached through the SQLite ODBC driver.
                if (Environment.OSVersion.Platform == PlatformID.Unix) strConn = "Driver=SQLite3;Database=" + Repository.Replace('\\', '/');
                // Clearing the flag lets later calls reuse the cached string.
                GlobalSessionState.RebuildConnectionStringRequired = false;
            }
            return strConn;
        }

        internal static string SVDConnectionString(IEvdaviaObject caller)
        {
            // access the analytical database through an oledb connection
            if (strConn == null || strConn == "")
            {
                // The repository location is resolved only when nothing is cached. The rebuild
                // flag is not checked here, so a cached string is returned even while a rebuild is
                // pending.
                strConn = ConnectionString(RepositoryLocation.GetLocation(caller));
            }
            return strConn;
        }

        internal static long GetLongScalarValue(string SQL, IEvdaviaObject caller)
        {
            object scalar = null;
            // The location is resolved on every call, which loads the integration library each
            // time. A null result becomes 0, so a query that finds no row returns 0.
            scalar = new CData(Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller))).ExecuteScalar(SQL);
            if (scalar != null)
            {
                return Convert.ToInt64(scalar);
            }
            return 0;
        }

        public static void EnsureMetaDataExists(Dictionary<string, Integration.Interfaces.ISessionVariable> SeshVars)
        {
            Integrator oIntegrator = new Integrator();

            if (GlobalSessionState.CorePath.Length == 0)
            {
                oIntegrator.LoadLicenseIntegrationLibrary();
            }
            else
            {
                oIntegrator.LoadLicenseIntegrationLibrary(GlobalSessionState.CorePath);
            }

            if (SeshVars != null)
            {
                // Each value must be a SessionVariable; the foreach cast throws
                // InvalidCastException for any other ISessionVariable implementation.
                foreach (Integration.Interfaces.SessionVariable SeshVar in SeshVars.Values)
                {
                    oIntegrator.AddSessionVariable(SeshVar.Name, SeshVar.Value, SeshVar.VisibleAsSystemVariable);
                }
            }

            oIntegrator.TenantCode = GlobalSessionState.TenantCode;
            oIntegrator.SystemUser.User = GlobalSessionState.SystemUser;

            oIntegrator.Launcher.EnsureMetaDataExists();
            oIntegrator = null;
        }
    }
}
