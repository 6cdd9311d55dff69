/*
 * Shows one row in the transfer list for a single file and drives that transfer from the row's
 * buttons. The constructor fills the row from its TaskPanelOperation. Start_Task moves itself onto
 * the UI thread and checks op.Status. For an upload it first scans the file and queues the upload
 * on a thread-pool thread only if the scan passes. A download is queued straight away. Pause and
 * cancel only change op.Status, and cancel also asks the parent TaskPanel to end the operation, so
 * op.Status is the state these handlers share with the transfer code.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using MTOM_Library.MtomWebService;
using System.Threading;

namespace UploadWinClient
{
    public partial class TaskPanelItem : UserControl
    {
        public static MTOM WebService;
        public TaskPanelOperation op;

        public TaskPanelItem()
        {
            InitializeComponent();
        }
        public TaskPanelItem(TaskPanelOperation op) : this()
        {
            this.op = op;

            this.lblTitle.Text = op.Text;
            // The name is built from the file GUID without hyphens, so a GUID "1a2b-3c4d" gives
            // "pnl1a2b3c4d".
            this.Name = "pnl" + op.Fisier.GUIDFile.Replace("-", "");
            this.lblStatus.Text = "";
            this.progressBar1.Visible = true;

            // This is null when no icon can be extracted, which leaves the picture empty.
            this.picICO.Image = IconFromFilePath(op.Fisier.FilePath);
            // Downloads get a dark green bar. Uploads show the scan-result picture instead,
            // because only uploads are scanned in Start_Task.
            if (op.Direction == DirectionStatus.Download)
            {
                this.progressBar1.ForeColor = Color.DarkGreen;
            }
            else
            {
                this.picSecurityEssentials.Visible = true;
            }

            // The title takes the bar colour, so download titles are dark green and upload titles
            // keep the designer's colour.
            this.lblTitle.ForeColor = this.progressBar1.ForeColor;
        }
        private void cmdTask_Click(object sender, EventArgs e)
        {
            // Only a Yes answer cancels; No leaves the transfer as it is.
            DialogResult dlgRez = MessageBox.Show("Anulam transerul fisierului?", "File transfer", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (dlgRez == System.Windows.Forms.DialogResult.Yes)
            {
                op.Status = TaskStatus.Cancelled;
                // The cast throws InvalidCastException if this item is not placed directly inside
                // a TaskPanel.
                TaskPanel tsp = (TaskPanel)this.Parent;

                tsp.EndOperation(op.Fisier.GUIDFile, null);
            }
        }
        private void cmdPause_Click(object sender, EventArgs e)
        {
            // This takes the same lock as Start_Task, so a status change and its button swap
            // cannot interleave with a start.
            lock (this)
            {                
                op.Status = TaskStatus.Pause;

                this.cmdStart.Enabled = true;
                this.cmdPause.Enabled = false;
            }
        }
        private delegate void Start_Task_Delegate();
        public void Start_Task()
        {
            // Start_Task may be called from any thread, but it touches controls and runs a scan
            // that writes to lblStatus, so it re-invokes itself on the UI thread.
            if (this.picSecurityEssentials.InvokeRequired)
            {
                this.picSecurityEssentials.Invoke(new Start_Task_Delegate(Start_Task));
            }
            else
            {
                try
                {
                    lock (this)
                    {
                        // A transfer can start only from Pause, Failed or NotStarted. Any other
                        // status means it is already under way, so the call only syncs the buttons
                        // and returns, and no second transfer is queued.
                        if (op.Status != TaskStatus.Pause &&
                            op.Status != TaskStatus.Failed &&
                            op.Status != TaskStatus.NotStarted
                            )
                        {
                            if (this.cmdStart.Enabled)
                            {
                                this.cmdStart.Enabled = false;
                                this.cmdPause.Enabled = true;
                            }
                            return;
                        }

                        string guid = op.Fisier.GUIDFile;

                        // The resume position from GetOffset is stored on the file object that is
                        // passed to the queued worker.
                        long offset = op.lorsadexFTR.GetOffset(op);

                        clsFisier fisier = op.Fisier;
                        fisier.Offset = offset;

                        if (op.Direction == DirectionStatus.Upload)
                        {
                            if (op.Direction == DirectionStatus.Upload)
                            {
                                ixvoTra.clsSecurityEssentials sc = new ixvoTra.clsSecurityEssentials(this.lblStatus, op.Fisier.FilePath);
                                // ScanFile runs synchronously here and blocks this handler until
                                // the scanner exits. A false result leaves the status unchanged
                                // and the Start button enabled.
                                if (sc.ScanFile())
                                {
                                    // Image 0 of imageList1 marks a passed scan and image 1 a
                                    // failed one.
                                    this.picSecurityEssentials.Image = this.imageList1.Images[0];
                                    this.picSecurityEssentials.Refresh();

                                    this.cmdStart.Enabled = false;
                                    this.cmdPause.Enabled = true;

                                    // A fresh task becomes Running, while one coming from Pause or
                                    // Failed becomes Resume.
                                    if (op.Status == TaskStatus.NotStarted)
                                    {
                                        op.Status = TaskStatus.Running;
                                    }
                                    else
                                    {
                                        op.Status = TaskStatus.Resume;
                                    }

                                    ThreadPool.QueueUserWorkItem(op.lorsadexFTR.UploadFile, fisier);
                                }
                                else
                                {
                                    this.picSecurityEssentials.Image = this.imageList1.Images[1];
                                    this.picSecurityEssentials.Refresh();
                                }
                            }
                        }
                        else
                        {
                            // Downloads skip the scan and are always set to Resume, even from
                            // NotStarted.
                            this.cmdStart.Enabled = false;
                            this.cmdPause.Enabled = true;

                            op.Status = TaskStatus.Resume;
                            ThreadPool.QueueUserWorkItem(op.lorsadexFTR.DownloadFile, fisier);
                        }
                    }

                }
                catch (Exception ex)
                {
                    // Errors from GetOffset, the scan or queuing are shown as a warning. Status
                    // and buttons stay as they were when the exception was thrown.
                    MessageBox.Show(ex.Message, "Start transfer",MessageBoxButtons.OK,MessageBoxIcon.Warning);
                }
            }

        }
        private void cmdStart_Click(object sender, EventArgs e)
        {
            Start_Task();
        }        
        private Bitmap IconFromFilePath(string FilePath)
        {
            Bitmap bmp = null;
            try
            {
                // ExtractAssociatedIcon throws for a missing file. The empty catch turns that into
                // a null result.
                bmp=System.Drawing.Icon.ExtractAssociatedIcon(FilePath).ToBitmap();
            }
            catch
            {
            }
            return bmp;
        }
    }
}
