using System;
using System.Reflection;
using Sage.PEP.Environment.Interface;
using Sage.PEP.Logging;

namespace Sage.PEP.Client.Data
{
    /// <summary>
    /// Loads the environment collector assembly the first time its fields are asked for, so the
    /// client itself runs without it. A collector that cannot be loaded is logged once and gives
    /// null, which PEPData reads as "no environment fields".
    /// </summary>
    internal static class PEPDynamicEnvFields
    {
        private const string EnvAssemblyName = "Sage.PEP.Environment";
        private const string EnvTypeName = "Sage.PEP.Environment.PEPEnvironmentFields";

        private static readonly object s_lock = new object();
        private static bool s_loaded = false;
        private static IPEPEnvironmentFields s_interface;

        public static IPEPEnvironmentFields EnvironmentFieldInterface
        {
            get
            {
                lock (s_lock)
                {
                    if (!s_loaded)
                    {
                        s_loaded = true;
                        try
                        {
                            Assembly envAssembly = Assembly.Load(EnvAssemblyName);
                            s_interface = (IPEPEnvironmentFields)Activator.CreateInstance(envAssembly.GetType(EnvTypeName, true));
                        }
                        catch (Exception ex)
                        {
                            PEPLogger.LogError("PEPData", "Could not load environment fields: " + ex.Message);
                        }
                    }
                    return s_interface;
                }
            }
        }
    }
}
