using WS = Sage.Ssdp.Security.Client.Sdk.CheckForUpdatesWS;

namespace Sage.Ssdp.Security.Client.Sdk
{
    /// <summary>An update of the service's answer, as handed to callers.</summary>
    public class SoftwareUpdateFile : ISoftwareUpdate
    {
        public SoftwareUpdateFile(string bundleName, WS.SoftwareUpdate wsu)
        {
            BundleName = bundleName;
            UpdateId = wsu.UpdateID;
            ProductId = wsu.ProductID;
            VersionId = wsu.VersionID;
            UpdateTypeId = wsu.UpdateTypeID;
            FriendlyName = wsu.FriendlyName;
            Description = wsu.Description;
            if (wsu.UpdateFile != null)
            {
                FileName = wsu.UpdateFile.FileName;
                FileLength = wsu.UpdateFile.FileSize;
            }
        }

        public string BundleName { get; private set; }
        public string UpdateId { get; private set; }
        public string ProductId { get; private set; }
        public string VersionId { get; private set; }
        public string UpdateTypeId { get; private set; }
        public string FileName { get; private set; }
        public string FriendlyName { get; private set; }
        public long FileLength { get; private set; }
        public string Description { get; private set; }
    }

    /// <summary>Cache entry: the caller's update and the service's record behind it.</summary>
    public class SoftwareUpdateReference
    {
        public SoftwareUpdateReference(ISoftwareUpdate instance, WS.SoftwareUpdate wsInstance)
        {
            Instance = instance;
            WsInstance = wsInstance;
        }
        public ISoftwareUpdate Instance { get; private set; }
        public WS.SoftwareUpdate WsInstance { get; private set; }
    }

    /// <summary>A running download: the caller's update and its downloader.</summary>
    public class DownloadReference
    {
        public DownloadReference(ISoftwareUpdate instance, UpdateDownloader downloader)
        {
            Instance = instance;
            Downloader = downloader;
        }
        public ISoftwareUpdate Instance { get; private set; }
        public UpdateDownloader Downloader { get; private set; }
    }
}
