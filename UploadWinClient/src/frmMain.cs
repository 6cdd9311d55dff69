/*
 * The main window lists the service's files and starts transfers and dialogs for the selected
 * file. Its constructor reads chunk, thread and workspace settings from the app config into one
 * clsLocalSettings, which it shares with the lorsadexFileTransfer that drives taskPanel1. Upload
 * and Download queue TaskPanelOperations on that panel. When a transfer ends, the file list is
 * reloaded on the UI thread. Each item's Tag carries the file GUID that Download, Security and
 * Metadata pass to the service.
 */
using System;
using System.Configuration;
using System.Data;
using System.IO;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using MTOM_Library.MtomWebService;

namespace UploadWinClient
{
    public class frmMain : Office2007Form
    {
        #region Cod generat

        private System.ComponentModel.IContainer components;
        private Bar bar1;
        private ButtonItem cmdUpload;
        private ButtonItem cmdDownload;
        private ButtonItem cmdSecurity;
        private ButtonItem cmdMetadata;
        private ButtonItem cmdFind;
        private ButtonItem cmdMetadataConfig;
        private ButtonItem cmdLocalSettings;
        public DevComponents.DotNetBar.Controls.ListViewEx lstFiles;
        public TaskPanel taskPanel1;

        private void InitializeComponent()
        {
            this.bar1 = new Bar();
            this.cmdUpload = new ButtonItem();
            this.cmdDownload = new ButtonItem();
            this.cmdSecurity = new ButtonItem();
            this.cmdMetadata = new ButtonItem();
            this.cmdFind = new ButtonItem();
            this.cmdMetadataConfig = new ButtonItem();
            this.cmdLocalSettings = new ButtonItem();
            this.lstFiles = new DevComponents.DotNetBar.Controls.ListViewEx();
            this.taskPanel1 = new TaskPanel();
            this.SuspendLayout();
            this.cmdUpload.Text = "Upload...";
            this.cmdUpload.Click += new EventHandler(this.cmdUpload_Click);
            this.cmdDownload.Text = "Download";
            this.cmdDownload.Click += new EventHandler(this.cmdDownload_Click);
            this.cmdSecurity.Text = "Security...";
            this.cmdSecurity.Click += new EventHandler(this.cmdSecurity_Click);
            this.cmdMetadata.Text = "Metadata...";
            this.cmdMetadata.Click += new EventHandler(this.cmdMetadata_Click);
            this.cmdFind.Text = "Find...";
            this.cmdFind.Click += new EventHandler(this.cmdFind_Click);
            this.cmdMetadataConfig.Text = "Metadata config...";
            this.cmdMetadataConfig.Click += new EventHandler(this.cmdMetadataConfig_Click);
            this.cmdLocalSettings.Text = "Local settings...";
            this.cmdLocalSettings.Click += new EventHandler(this.cmdLocalSettings_Click);
            this.bar1.Dock = DockStyle.Top;
            this.bar1.Items.AddRange(new BaseItem[] { this.cmdUpload, this.cmdDownload, this.cmdSecurity, this.cmdMetadata, this.cmdFind, this.cmdMetadataConfig, this.cmdLocalSettings });
            this.bar1.Name = "bar1";
            this.lstFiles.Dock = DockStyle.Fill;
            this.lstFiles.FullRowSelect = true;
            this.lstFiles.HideSelection = false;
            this.lstFiles.MultiSelect = false;
            this.lstFiles.Name = "lstFiles";
            this.lstFiles.View = View.Details;
            this.lstFiles.ColumnClick += new ColumnClickEventHandler(this.lstFiles_ColumnClick);
            this.taskPanel1.AutoScroll = true;
            this.taskPanel1.AutoSizeForm = false;
            this.taskPanel1.Dock = DockStyle.Bottom;
            this.taskPanel1.Height = 200;
            this.taskPanel1.Name = "taskPanel1";
            this.ClientSize = new System.Drawing.Size(780, 560);
            this.Controls.Add(this.lstFiles);
            this.Controls.Add(this.taskPanel1);
            this.Controls.Add(this.bar1);
            this.Name = "frmMain";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "DMS";
            this.Load += new EventHandler(this.frmMain_Load);
            this.FormClosing += new FormClosingEventHandler(this.frmMain_FormClosing);
            this.ResumeLayout(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        #endregion //Cod generat

        private MTOM WebService;
        /// <summary>
        /// Holds the column index and sort order that lstFiles_ColumnClick toggles before it
        /// re-sorts.
        /// </summary>
        private ListViewColumnSorter sorter = new ListViewColumnSorter();
        /// <summary>
        /// The same instance is handed to lorsadexFTR and to frmLocalSettings.
        /// </summary>
        public clsLocalSettings LocalSettings = new clsLocalSettings();
        public lorsadexFileTransfer lorsadexFTR;

        public frmMain(MTOM WS)
        {
            InitializeComponent();
            WebService = WS;
            LocalSettings.Workspace_Folder = ConfigurationManager.AppSettings["Workspace_Folder"];
            // A missing or non-numeric Chunk_Size or Max_Threads setting makes int.Parse throw,
            // and then the main form is never built.
            LocalSettings.Chunk_Size = int.Parse(ConfigurationManager.AppSettings["Chunk_Size"]);
            LocalSettings.Max_Threads = int.Parse(ConfigurationManager.AppSettings["Max_Threads"]);
            // CreateDirectory also creates any missing parent folders and does nothing if the
            // folder already exists.
            Directory.CreateDirectory(LocalSettings.Workspace_Folder);
            lstFiles.ListViewItemSorter = sorter;
            lorsadexFTR = new lorsadexFileTransfer(WebService, taskPanel1, LocalSettings);
            // OperationEnded is raised on the transfer's thread, so BeginInvoke moves RefreshFiles
            // onto the UI thread. It reloads with an empty filter, so any Find filter is dropped
            // after each transfer.
            lorsadexFTR.OperationEnded += delegate { this.BeginInvoke(new Action<string>(RefreshFiles), ""); };
        }

        private void frmMain_Load(object sender, EventArgs e)
        {
            RefreshFiles("");
        }

        private void frmMain_FormClosing(object sender, FormClosingEventArgs e)
        {
            new clsFactory().SaveLstColWidth(lstFiles, this.Name);
        }

        public void RefreshFiles(string filter)
        {
            DataSet dsx = WebService.GetDMSFiles(filter);
            // The flag is true only on the first fill, while the list has no columns yet. Later
            // refreshes reuse the existing columns.
            new clsFactory().FILL_LISTVIEW_FROM_DataSet(dsx, 0, 3, lstFiles, "GUIDFile", "", "", lstFiles.Columns.Count == 0, this.Name, 0);
            dsx.Dispose();
        }

        private void lstFiles_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // A second click on the same column flips Ascending to Descending, and a third click
            // goes back. A click on any other column always starts Ascending.
            if (e.Column == sorter.SortColumn && sorter.Order == SortOrder.Ascending)
                sorter.Order = SortOrder.Descending;
            else
                sorter.Order = SortOrder.Ascending;
            sorter.SortColumn = e.Column;
            lstFiles.Sort();
        }

        private string SelectedGUIDFile()
        {
            // Warns the user and returns null. Every caller returns when it gets null.
            if (lstFiles.SelectedItems.Count == 0)
            {
                MessageBox.Show("Selectati un fisier!", "DMS", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return null;
            }
            return lstFiles.SelectedItems[0].Tag.ToString();
        }

        private void cmdUpload_Click(object sender, EventArgs e)
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Multiselect = true;
            if (dlg.ShowDialog() != DialogResult.OK)
                return;
            foreach (string path in dlg.FileNames)
            {
                // The new GUID serves as both GUIDFile and GUIDFileBase, so each upload gets a
                // fresh id on the service.
                string guid = Guid.NewGuid().ToString();
                clsFisier fisier = new clsFisier(guid, guid, path, 1, 0, false, "");
                // Each chosen file becomes a separate operation on the task panel, named after its
                // file name without the folder.
                taskPanel1.AddOperation(new TaskPanelOperation(fisier, Path.GetFileName(path), ProgressBarStyle.Continuous, DirectionStatus.Upload, lorsadexFTR));
            }
        }

        private void cmdDownload_Click(object sender, EventArgs e)
        {
            string guid = SelectedGUIDFile();
            if (guid == null)
                return;
            // The item's Text, its first column, becomes the local file name after CleanFileName.
            string name = lstFiles.SelectedItems[0].Text;
            frmLocalFolders folders = new frmLocalFolders(LocalSettings.Workspace_Folder);
            folders.ShowDialog();
            if (!folders.CancelForm)
            {
                // Each transfer has its own GUIDFile, which keys its item; GUIDFileBase is the service's file.
                clsFisier fisier = new clsFisier(Guid.NewGuid().ToString(), guid, Path.Combine(folders.SelectedPath, clsFisier.CleanFileName(name)), 0, 0, false, "");
                taskPanel1.AddOperation(new TaskPanelOperation(fisier, name, ProgressBarStyle.Continuous, DirectionStatus.Download, lorsadexFTR));
            }
            // Disposed by hand because this dialog is not wrapped in a using block like the
            // others.
            folders.Dispose();
        }

        private void cmdSecurity_Click(object sender, EventArgs e)
        {
            string guid = SelectedGUIDFile();
            // Folder id 0 goes with the file GUID, so the rights shown are the file's own.
            if (guid != null)
                using (frmSecurity f = new frmSecurity(WebService, guid, 0))
                    f.ShowDialog();
        }

        private void cmdMetadata_Click(object sender, EventArgs e)
        {
            string guid = SelectedGUIDFile();
            if (guid == null)
                return;
            // Given a GUID, frmFindFiles edits that file's metadata. Unless the dialog was
            // cancelled, its XML is saved back to the service.
            using (frmFindFiles f = new frmFindFiles(WebService, guid))
            {
                f.ShowDialog();
                if (!f.Cancel)
                    WebService.DMS_SaveMetadate(guid, f.GetXMLParameters().OuterXml);
            }
        }

        private void cmdFind_Click(object sender, EventArgs e)
        {
            using (frmFindFiles f = new frmFindFiles(WebService))
            {
                f.ShowDialog();
                if (!f.Cancel)
                    RefreshFiles(f.GetFiltreCautare());
            }
        }

        private void cmdMetadataConfig_Click(object sender, EventArgs e)
        {
            using (frmMetadataConfig f = new frmMetadataConfig(WebService))
                f.ShowDialog();
        }

        private void cmdLocalSettings_Click(object sender, EventArgs e)
        {
            using (frmLocalSettings f = new frmLocalSettings(LocalSettings))
                f.ShowDialog();
        }
    }
}
