using System;
using System.Runtime.InteropServices;

namespace Sage.Ssdp.Security.Client
{
    /// <summary>One update as the client hands it to its callers.</summary>
    public interface ISoftwareUpdate
    {
        string BundleName { get; }
        string UpdateId { get; }
        string ProductId { get; }
        string VersionId { get; }
        string UpdateTypeId { get; }
        string FileName { get; }
        string FriendlyName { get; }
        long FileLength { get; }
        string Description { get; }
    }

    /// <summary>Key/value pair sent with a check or returned as a feed.</summary>
    [Serializable]
    public class Attribute : Sdk.IAttribute
    {
        public string Key { get; set; }
        public string Value { get; set; }
    }

    /// <summary>User name and password kept with proxy and mail settings.</summary>
    [Serializable]
    public class Credentials
    {
        public string User { get; set; } = string.Empty;
        public string Password { get; set; } = string.Empty;
    }

    /// <summary>
    /// Result of a check for updates. A failed check carries the error and no updates.
    /// </summary>
    public class CheckForUpdatesResponse : Sdk.ICheckForUpdateResponse
    {
        public CheckForUpdatesResponse() { }
        public CheckForUpdatesResponse(Exception error) { Error = error.Message; }

        public ISoftwareUpdate[] Updates { get; set; }
        public Sdk.IAttribute[] Feeds { get; set; }
        public string Error { get; private set; }
        public bool Success { get { return Error == null; } }
    }
}

namespace Sage.Ssdp.Security.Client.Sdk
{
    public interface IAttribute
    {
        string Key { get; set; }
        string Value { get; set; }
    }

    public interface IApplicationInstall
    {
        string ProductId { get; set; }
        string VersionId { get; set; }
        string ClientId { get; set; }
        string OS { get; set; }
        string DetailedOS { get; set; }
        string Locale { get; set; }
        string SerialNumber { get; set; }
        string SdkVersion { get; set; }
        IAttribute[] Attributes { get; set; }
    }

    public class AppInstall : IApplicationInstall
    {
        public string ProductId { get; set; }
        public string VersionId { get; set; }
        public string ClientId { get; set; }
        public string OS { get; set; }
        public string DetailedOS { get; set; }
        public string Locale { get; set; }
        public string SerialNumber { get; set; }
        public string SdkVersion { get; set; }
        public IAttribute[] Attributes { get; set; }
    }

    public interface ICheckForUpdateResponse
    {
        ISoftwareUpdate[] Updates { get; }
        IAttribute[] Feeds { get; }
        string Error { get; }
        bool Success { get; }
    }

    /// <summary>The control's COM interface.</summary>
    [ComVisible(true)]
    [Guid("4C1B7A0E-6D2F-4C9B-9E57-1A3F2B8D6C01")]
    public interface IAutoUpdateService
    {
        bool UseProxy { get; set; }
        bool UseDefaultProxy { get; set; }
        bool UseDefaultProxyCredentials { get; set; }
        string ProxyAddress { get; set; }
        string ProxyCredentialUsername { get; set; }
        string ProxyCredentialDomain { get; set; }
        string UpdateServiceUri { get; set; }
        int CheckTimeout { get; set; }
        int ConnectTimeout { get; set; }
        int DownloadActivityTimeout { get; set; }
        string DownloadDir { get; set; }
        ISoftwareUpdate[] CheckForUpdates(string productId, string versionId);
        ISoftwareUpdate[] CheckForUpdatesEx(IApplicationInstall applicationInstall);
        ICheckForUpdateResponse CheckForUpdatesWithFeeds(string productId, string versionId, DateTime date);
        ICheckForUpdateResponse CheckForUpdatesExWithFeeds(IApplicationInstall applicationInstall, DateTime date);
        int DownloadUpdate(ISoftwareUpdate update);
        int DownloadUpdateAsync(ISoftwareUpdate update);
        string DownloadFileURI(ISoftwareUpdate update);
        string VerifyAndUnpack(ISoftwareUpdate update, string fileName);
        void CancelDownload(int requestId);
    }

    /// <summary>Events as COM clients receive them.</summary>
    [ComVisible(true)]
    [Guid("7E2D5C3A-1B4F-4A8E-8C6D-2F9A0B1C3D02")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface CallBackEventInterface
    {
        [DispId(1)] void ProgressUpdated(int requestId, ISoftwareUpdate update, int progress, int bytesReceived, ref bool cancel);
        [DispId(2)] void DownloadCompleted(int requestId, ISoftwareUpdate update, bool success, string message);
        [DispId(3)] void LogMessage(string message);
    }

    public static class AutoUpdateEvents
    {
        public delegate void ProgressUpdatedEventTarget(int requestId, ISoftwareUpdate update, int progress, int bytesReceived, ref bool cancel);
        public delegate void DownloadCompletedEventTarget(int requestId, ISoftwareUpdate update, bool success, string message);
        public delegate void LogMessageEventTarget(string message);

        public delegate void InternalLogMessageEventTarget(EventArgs<DlMessage> args);
        public delegate void InternalProgressUpdatedEventTarget(EventArgs<DlProgressUpdated> args);
        public delegate void InternalDownloadCompletedEventTarget(EventArgs<DlDownloadCompleted> args);
    }

    public class EventArgs<T> : EventArgs
    {
        public EventArgs(T data) { EventData = data; }
        public T EventData { get; private set; }
    }

    public class DlMessage
    {
        public int RequestId;
        public string LogMessage;
    }

    public class DlProgressUpdated
    {
        public int RequestId;
        public int Progress;
        public int BytesReceived;
    }

    public class DlDownloadCompleted
    {
        public int RequestId;
        public bool Success;
        public string Message;
    }
}
