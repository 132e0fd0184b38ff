/*
 * Declares the dual COM interface for the client, with a fixed GUID so COM callers can bind to it
 * through either IDispatch or the vtable, and marks the assembly's type library as version 1.0.
 * Its methods cover switching the client off, setting defaults, URL and proxy, attaching tags and
 * environment or application fields, and previewing or sending an upload.
 */
#region Using directives

using System;
using System.Runtime.InteropServices;

#endregion

// Must match the interface version
#pragma warning disable 618 // The following line requires we don't warn about deprecation for the rest of the file
[assembly: System.Runtime.InteropServices.TypeLibVersion(1, 0)]
#pragma warning restore 618

namespace Sage.PEP.Client
{
    #region IPEPClient Interface

    /// <summary>
    /// Represents PEP Client interface.
    /// </summary>
    [
    Guid("7BC529B5-7172-4c07-AEB4-0D8B77EAB761"),
    InterfaceType(ComInterfaceType.InterfaceIsDual),
    ComVisible(true)
    ]
    public interface IPEPClient
    {
        bool IsPEPGloballyDisabled();

        bool IsPEPStopped();

        void GloballyDisablePEP();

        /// <summary>
        /// The upload size limit is unsigned, so it cannot be negative, while both timeouts are
        /// signed integers.
        /// </summary>
        void SetDefaults(uint maxUploadSize, int systemDataTimeout, int uploadTimeout);

        bool TestConnectivity();

        void SetApplicationID(string appID);

        void SetURL(string url);

        void SetEnvironmentCollection(bool collectMachineID, bool collectEnvironmentFields);

        void EnableProxy(bool enable, bool useDefaultProxy, bool useDefaultProxyCredentials);

        void SetProxyURL(string url);

        void SetProxyCredentials(string user, string pwd, string domain);

        void SetTag1(string tag);

        void SetTag2(string tag);

        void SetCustomEnvironmentFields(string[] keys, string[] values);

        void AddCustomEnvironmentField(string key, string valueString);

        void AddApplicationDataField(string key, string valueString);

        /// <summary>
        /// Returns the preview as a string, whereas Upload returns an UploadResponse.
        /// </summary>
        string PreviewUpload();

        UploadResponse Upload();

        void Reset();
    }

    #endregion IPEPClient Interface
}
#pragma warning restore 618
