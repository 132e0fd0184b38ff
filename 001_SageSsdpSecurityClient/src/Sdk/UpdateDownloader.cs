using System;
using System.IO;
using System.Net;
using WS = Sage.Ssdp.Security.Client.Sdk.CheckForUpdatesWS;

namespace Sage.Ssdp.Security.Client.Sdk
{
    /// <summary>
    /// Downloads one update file into the download directory on the thread that runs
    /// StartDownload, reporting messages, progress and completion through its events.
    /// </summary>
    public class UpdateDownloader
    {
        private readonly IWebProxy proxy;
        private readonly WS.SoftwareUpdate update;
        private readonly string downloadDir;
        private readonly int connectTimeout;
        private readonly int requestId;
        private volatile bool cancelled;

        public event AutoUpdateEvents.InternalLogMessageEventTarget Message;
        public event AutoUpdateEvents.InternalProgressUpdatedEventTarget ProgressUpdated;
        public event AutoUpdateEvents.InternalDownloadCompletedEventTarget Complete;

        public UpdateDownloader(IWebProxy proxy, WS.SoftwareUpdate update, string downloadDir, int connectTimeout, int requestId)
        {
            this.proxy = proxy;
            this.update = update;
            this.downloadDir = downloadDir;
            this.connectTimeout = connectTimeout;
            this.requestId = requestId;
        }

        public void Cancel()
        {
            cancelled = true;
        }

        public void StartDownload()
        {
            bool success = false;
            string message;
            string target = null;
            try
            {
                string uri = update.UpdateFile.DownloadLink.URI;
                string fileName = update.UpdateFile.FileName;
                if (string.IsNullOrEmpty(fileName))
                    fileName = Path.GetFileName(new Uri(uri).LocalPath);
                target = Path.Combine(downloadDir, fileName);
                Directory.CreateDirectory(downloadDir);
                Log("Downloading " + uri);

                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(uri);
                request.Timeout = connectTimeout;
                if (proxy != null) request.Proxy = proxy;
                using (WebResponse response = request.GetResponse())
                using (Stream input = response.GetResponseStream())
                using (FileStream output = new FileStream(target, FileMode.Create, FileAccess.Write))
                {
                    long total = response.ContentLength > 0 ? response.ContentLength : update.UpdateFile.FileSize;
                    byte[] buffer = new byte[8192];
                    int received = 0, read;
                    while (!cancelled && (read = input.Read(buffer, 0, buffer.Length)) > 0)
                    {
                        output.Write(buffer, 0, read);
                        received += read;
                        int progress = total > 0 ? (int)(received * 100L / total) : 0;
                        ProgressUpdated?.Invoke(new EventArgs<DlProgressUpdated>(new DlProgressUpdated { RequestId = requestId, Progress = progress, BytesReceived = received }));
                    }
                }
                if (cancelled)
                {
                    File.Delete(target);
                    message = "Download cancelled.";
                }
                else
                {
                    success = true;
                    message = "Download complete: " + fileName;
                }
            }
            catch (Exception ex)
            {
                message = "Download failed: " + ex.Message;
                if (target != null && File.Exists(target))
                {
                    try { File.Delete(target); } catch { }
                }
            }
            Log(message);
            Complete?.Invoke(new EventArgs<DlDownloadCompleted>(new DlDownloadCompleted { RequestId = requestId, Success = success, Message = message }));
        }

        private void Log(string text)
        {
            Message?.Invoke(new EventArgs<DlMessage>(new DlMessage { RequestId = requestId, LogMessage = text }));
        }
    }
}
