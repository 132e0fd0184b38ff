/*
 * Resolves repository paths through the integration SDK. Each method loads the licence integration
 * library, from GlobalSessionState.CorePath when it is set and from the default location
 * otherwise, copies the global session variables onto a fresh Integrator, and reads
 * Specifics.Repository.Path. GetLocation returns the database file inside that folder,
 * GetRepositoryFolderLocation returns the folder with a trailing backslash, and
 * GetTemplatesFolderLocation builds on the latter.
 */
using System;
using System.IO;
using Evdavia.NET.Interfaces;
using Evdavia.NET.Integration.Interfaces;
using Evdavia.NET.Integration.SDK;
using Evdavia.NET.Metabase;

using Evdavia.NET.Types;

namespace Evdavia.NET.InternalConnectivity
{
    internal static class RepositoryLocation
    {
        public static string GetLocation(IEvdaviaObject caller)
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
                        
            if(GlobalSessionState.SessionVariables!=null)
            {
                foreach (Integration.Interfaces.SessionVariable SeshVar in GlobalSessionState.SessionVariables.Values)
                {
                    oIntegrator.AddSessionVariable(SeshVar.Name, SeshVar.Value, SeshVar.VisibleAsSystemVariable);
                }
            }

            // The path is used as returned, with no check for an existing trailing separator; for
            // example, C:\Repo becomes C:\Repo\evdavia.svd.
            return oIntegrator.Specifics.Repository.Path + "\\evdavia.svd";
        }

        public static string GetRepositoryFolderLocation()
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

            if (GlobalSessionState.SessionVariables != null)
            {
                foreach (Integration.Interfaces.SessionVariable SeshVar in GlobalSessionState.SessionVariables.Values)
                {
                    oIntegrator.AddSessionVariable(SeshVar.Name, SeshVar.Value, SeshVar.VisibleAsSystemVariable);
                }
            }

            string path = oIntegrator.Specifics.Repository.Path;

            // For example, C:\Repo becomes C:\Repo\, while C:\Repo\ is left as it is.
            if (path.EndsWith("\\") == false)
            {
                path += "\\";
            }

            return path;
        }

        public static string GetTemplatesFolderLocation()
        {
            // Traced for a repository at C:\Repo: the folder call gives C:\Repo\, this line adds
            // another separator, the check below finds one already there, and the result is
            // C:\Repo\\Templates\.
            string path = GetRepositoryFolderLocation() + "\\";

            if (path.EndsWith("\\") == false)
            {
                path += "\\";
            }

            path += "Templates\\";

            return path;
        }
    }
}
