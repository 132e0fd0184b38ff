/*
 * Reports a license infringement by serial number, code, details, software and version, optionally
 * with a hardware signature and a Property list, and returns a bool.
 */
using PelvaNia.CE.SLS.Client.Models;
using System.Collections.Generic;

namespace PelvaNia.CE.SLS.Client.Interfaces
{
    public interface ISLSLicenseInfringement
    {
        bool Notify(string serialNumber, string infringementCode, string infringementDetails, string softwareID, string versionID, string hardwareSignature = null, List<Property> properties = null);
    }
}
