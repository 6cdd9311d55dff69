/*
 * Moves files between disk and the web service in chunks and starts queued operations. A Forms
 * timer polls the TaskPanel every 300 ms and starts the first Waiting item while fewer than
 * Max_Threads transfers are running. UploadFile and DownloadFile take a clsFisier as their object
 * state. Run wraps both between StartOperation and EndOperation and passes any exception on as the
 * error. The chunk size can follow the measured throughput, and HTTP 400 answers are retried until
 * a timeout.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Threading;
using MTOM_Library;
using MTOM_Library.MtomWebService;

namespace UploadWinClient
{
    /// <summary>
    /// Transfera fisierele in bucati de Chunk_Size KB prin serviciul web si porneste, cat timp sunt
    /// mai putin de Max_Threads transferuri in curs, operatiunile care asteapta in TaskPanel.
    /// </summary>
    public class lorsadexFileTransfer
    {
        public MTOM WebService;
        public TaskPanel TaskPanel;
        public clsLocalSettings LocalSettings;
        /// <summary>
        /// Raised on the transfer's thread once EndOperation has run.
        /// </summary>
        public event EventHandler<TaskPanelOperationEndedEventArgs> OperationEnded;
        /// <summary>
        /// A Forms timer ticks on the thread that created it, so StartWaitingTask reads the
        /// TaskPanel on the UI thread.
        /// </summary>
        private System.Windows.Forms.Timer scheduler = new System.Windows.Forms.Timer();

        public lorsadexFileTransfer(MTOM ws, TaskPanel taskPanel, clsLocalSettings localSettings)
        {
            WebService = ws;
            TaskPanel = taskPanel;
            LocalSettings = localSettings;
            scheduler.Interval = 300;
            scheduler.Tick += StartWaitingTask;
            // Polling starts in the constructor and runs for as long as this object lives.
            scheduler.Start();
        }

        private void StartWaitingTask(object sender, EventArgs e)
        {
            // With Max_Threads 3 and 3 running, the tick does nothing. A tick starts at most one
            // item, so going from 0 to 3 running takes three ticks, about 900 ms.
            if (TaskPanel.RunningTasks_Count() >= LocalSettings.Max_Threads)
                return;
            foreach (TaskPanelItem item in TaskPanel.List)
            {
                if (item.op.Status != TaskStatus.Waiting)
                    continue;
                // The scan of an upload pumps messages; no other job starts meanwhile.
                scheduler.Stop();
                // Leaving Waiting keeps this item from being picked again on a later tick.
                item.op.Status = TaskStatus.NotStarted;
                item.Start_Task();
                scheduler.Start();
                return;
            }
        }

        /// <summary>
        /// An upload resumes from the size the service already holds for GUIDFileBase. A download
        /// resumes from the length of the local file, or 0 if the file does not exist; a 3 MB
        /// partial file resumes at byte 3145728.
        /// </summary>
        public long GetOffset(TaskPanelOperation op)
        {
            if (op.Direction == DirectionStatus.Upload)
                return WebService.GetFileSize(op.Fisier.GUIDFileBase);
            return File.Exists(op.Fisier.FilePath) ? new FileInfo(op.Fisier.FilePath).Length : 0;
        }

        public void UploadFile(object state)
        {
            Run((clsFisier)state, Upload);
        }

        public void DownloadFile(object state)
        {
            Run((clsFisier)state, Download);
        }

        /// <summary>
        /// Catching the exception lets EndOperation run on success, cancel or failure alike.
        /// OperationEnded follows it with the same error, which is null when nothing was thrown.
        /// </summary>
        private void Run(clsFisier fisier, Action<clsFisier, FileTransferBase> transfer)
        {
            FileTransferBase ft = new FileTransferBase();
            // ft.Guid is the operation's GUIDFile, which keys its item on the TaskPanel.
            ft.Guid = fisier.GUIDFile;
            Exception error = null;
            try
            {
                TaskPanel.StartOperation(ft.Guid);
                transfer(fisier, ft);
            }
            catch (Exception ex)
            {
                error = ex;
            }
            TaskPanel.EndOperation(ft.Guid, error);
            if (OperationEnded != null)
                OperationEnded(this, new TaskPanelOperationEndedEventArgs(ft.Guid, error));
        }

        private void Upload(clsFisier fisier, FileTransferBase ft)
        {
            using (FileStream fs = new FileStream(fisier.FilePath, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                // The stream is positioned at fisier.Offset, so a resumed upload sends only the
                // rest of the file.
                long offset = fisier.Offset;
                fs.Position = offset;
                int chunk = LocalSettings.Chunk_Size * 1024;
                // At least one chunk goes, so that an empty file is sent too.
                do
                {
                    // The last chunk is shorter: a 250 KB file with 100 KB chunks goes as 100, 100
                    // and 50 KB.
                    byte[] buffer = new byte[Math.Min(chunk, fs.Length - offset)];
                    fs.Read(buffer, 0, buffer.Length);
                    Stopwatch sw = Stopwatch.StartNew();
                    // The lambda sends the same buffer and offset on every retry.
                    Retry400(() => { WebService.UploadChunk(fisier.GUIDFileBase, fisier.IdParent, Path.GetFileName(fisier.FilePath), offset, buffer); return 0; });
                    offset += buffer.Length;
                    chunk = NextChunk(chunk, buffer.Length, sw);
                    // Math.Max(1, ...) keeps an empty file from dividing by zero. Its single empty
                    // chunk reports 0%.
                    TaskPanel.ProgressChanged(ft, (int)(offset * 100 / Math.Max(1, fs.Length)), "Upload " + offset + " / " + fs.Length + " bytes");
                }
                while (!ft.CancelTransfer && offset < fs.Length);
            }
        }

        private void Download(clsFisier fisier, FileTransferBase ft)
        {
            // The service size is read once and bounds the loop below.
            long size = WebService.GetFileSize(fisier.GUIDFileBase);
            // OpenOrCreate keeps the bytes already on disk, and writing resumes after them at
            // fisier.Offset.
            using (FileStream fs = new FileStream(fisier.FilePath, FileMode.OpenOrCreate, FileAccess.Write))
            {
                long offset = fisier.Offset;
                fs.Position = offset;
                int chunk = LocalSettings.Chunk_Size * 1024;
                while (!ft.CancelTransfer && offset < size)
                {
                    Stopwatch sw = Stopwatch.StartNew();
                    byte[] buffer = Retry400(() => WebService.DownloadChunk(fisier.GUIDFileBase, offset, chunk));
                    fs.Write(buffer, 0, buffer.Length);
                    offset += buffer.Length;
                    chunk = NextChunk(chunk, buffer.Length, sw);
                    // Inside the loop size is above 0, so this division is safe.
                    TaskPanel.ProgressChanged(ft, (int)(offset * 100 / size), "Download " + offset + " / " + size + " bytes");
                }
            }
            // A cancelled download skips the check and the open steps, leaving the partial file in
            // place for a resume.
            if (ft.CancelTransfer)
                return;
            // A mismatch throws, and Run reports that exception as the operation's error.
            if (LocalSettings.Verify_File_Download && !String.Equals(MD5Hex(fisier.FilePath), WebService.GetFileHash(fisier.GUIDFileBase), StringComparison.OrdinalIgnoreCase))
                throw new Exception("Fisierul descarcat difera de cel de pe server (MD5)!");
            if (LocalSettings.After_download_file == "Open file")
                Process.Start(fisier.FilePath);
            if (LocalSettings.Show_Workspace_Folder)
                Process.Start(Path.GetDirectoryName(Path.GetFullPath(fisier.FilePath)));
        }

        /// <summary>
        /// With auto set on, the next chunk is the size moved in about one second, from 10 to 1000 KB.
        /// </summary>
        private int NextChunk(int chunk, int moved, Stopwatch sw)
        {
            if (!LocalSettings.Chunk_Size_Auto_Set)
                return chunk;
            // 300 KB moved in 600 ms gives 307200*1000/600 = 512000 bytes (500 KB). 50 KB in 2000
            // ms gives 25600, which is raised to 10240. A chunk done in under 1 ms is divided by 1
            // and capped at 1000 KB.
            return (int)Math.Max(10 * 1024, Math.Min(1000 * 1024, moved * 1000L / Math.Max(1, sw.ElapsedMilliseconds)));
        }

        /// <summary>
        /// A call answered with HTTP 400 is tried again each second until HTTP_bad_request_400_timeout seconds have passed.
        /// </summary>
        private T Retry400<T>(Func<T> call)
        {
            // The limit is fixed at the first attempt, so a 10-second timeout allows about ten
            // retries one second apart.
            DateTime limit = DateTime.Now.AddSeconds(LocalSettings.HTTP_bad_request_400_timeout);
            while (true)
            {
                try
                {
                    return call();
                }
                catch (WebException ex) when (ex.Response is HttpWebResponse && ((HttpWebResponse)ex.Response).StatusCode == HttpStatusCode.BadRequest && DateTime.Now < limit)
                {
                    Thread.Sleep(1000);
                }
            }
        }

        public static string MD5Hex(string path)
        {
            using (MD5 md5 = MD5.Create())
            using (FileStream fs = File.OpenRead(path))
                return BitConverter.ToString(md5.ComputeHash(fs)).Replace("-", "").ToLowerInvariant();
        }
    }
}
