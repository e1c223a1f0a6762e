/*
 * Downloads one remote resource into memory on a background task and writes it to a destination
 * path, either as is or encrypted through FileSecretHelper. Progress, completion and failure are
 * reported through public delegates that carry BindObject. The constructor builds the WebClientEx
 * and hooks its events. StartDownload queues CreateTask, which waits Delaymillisecond and begins
 * the async request. The completion handler writes the file and releases the client, so each
 * instance serves a single download.
 */
namespace ST.Common.ToolsHelper
{
    using System;
    using System.IO;
    using System.Net;
    using System.Runtime.CompilerServices;
    using System.Threading;
    using System.Threading.Tasks;

    public class DownLoadFileHelper<T>
    {
        private const string CryptoKey = "CRYPTO_KEY_PLACEHOLDER";

        /// <summary>
        /// This is a tag set by the caller and passed back unchanged in every callback, so one
        /// handler can tell several downloads apart.
        /// </summary>
        private T m_bindObject;
        public Action<T> DownloadCompleted;
        public Action<T, string> DownloadError;
        public Action<T, int> DownloaProgressChanged;
        /// <summary>
        /// The delay before the request starts defaults to 0; a negative value other than -1 makes
        /// Thread.Sleep throw, and that is reported through DownloadError.
        /// </summary>
        public int Delaymillisecond;
        public DownLoadFileHelper(string remoteUrl, string destUrl)
        {
            this.m_remoteUrl = remoteUrl;
            this.m_destUrl = destUrl;
            this.InitClient();
        }

        private void CreateTask()
        {
            try
            {
                // This runs on the pool thread queued by StartDownload, so the delay never blocks
                // the caller.
                Thread.Sleep(this.Delaymillisecond);
                this.m_client.DownloadDataAsync(new Uri(this.m_remoteUrl));
            }
            catch (Exception exception)
            {
                this.DownloadError?.Invoke(this.BindObject, exception.Message);
                this.m_client?.Dispose();
            }
        }

        private void InitClient()
        {
            // WebClientEx takes 30 as seconds and turns it into a 30000 ms request and read/write
            // timeout.
            this.m_client = new WebClientEx(30);
            this.m_client.DownloadDataCompleted += new DownloadDataCompletedEventHandler(this.OnDownloadDataCompleted);
            this.m_client.DownloadProgressChanged += new DownloadProgressChangedEventHandler(this.OnDownloadProgressChanged);
        }

        private void OnDownloadDataCompleted(object sender, DownloadDataCompletedEventArgs e)
        {
            try
            {
                // Payloads under 10 bytes count as failures; e.Result is read only when e.Error is
                // null, because the || short-circuits.
                if ((e.Error != null) || (e.Result.Length < 10))
                {
                    this.DownloadError?.Invoke(this.BindObject, (e.Error != null) ? e.Error.Message : "Downloaded data is too small.");
                    return;
                }
                if (this.Isencrypt)
                {
                    using (MemoryStream stream = new MemoryStream(e.Result))
                    {
                        // The downloaded bytes are wrapped in a stream and written to m_destUrl by
                        // FileSecretHelper, using the class's key.
                        FileSecretHelper.EncryptFileBybt(stream, this.m_destUrl, CryptoKey);
                    }
                }
                else
                {
                    File.WriteAllBytes(this.m_destUrl, e.Result);
                }
                this.DownloadCompleted?.Invoke(this.BindObject);
            }
            catch (Exception exception)
            {
                // Failures while writing, or inside DownloadCompleted itself, land here, so a
                // completion callback that throws is reported as an error too.
                this.DownloadError?.Invoke(this.BindObject, exception.Message);
            }
            this.m_client.Dispose();
            this.m_client = null;
        }

        private void OnDownloadProgressChanged(object sender, DownloadProgressChangedEventArgs e)
        {
            // TotalBytesToReceive is -1 when the server sends no length, so progress is reported
            // only for known sizes and at most once per 50 ms; m_lastRefreshDate starts at
            // MinValue so the first event gets through.
            if ((e.TotalBytesToReceive > 0) && ((DateTime.Now - this.m_lastRefreshDate).TotalMilliseconds >= 50.0))
            {
                // For example, 512 of 2048 bytes gives 25.0, passed as 25; the cast truncates, so
                // 99.9 reports 99.
                double percent = (((double) e.BytesReceived) / ((double) e.TotalBytesToReceive)) * 100.0;
                this.DownloaProgressChanged?.Invoke(this.BindObject, (int) percent);
                this.m_lastRefreshDate = DateTime.Now;
            }
        }

        public void StartDownload()
        {
            Task.Factory.StartNew(new Action(this.CreateTask));
        }

        public T BindObject
        {
            get => 
                this.m_bindObject;
            set => 
                this.m_bindObject = value;
        }

        /// <summary>
        /// When true, the file is written encrypted instead of as raw bytes.
        /// </summary>
        public bool Isencrypt;

        private WebClientEx m_client;
        private string m_remoteUrl;
        private string m_destUrl;


        private DateTime m_lastRefreshDate = DateTime.MinValue;
    }
}
