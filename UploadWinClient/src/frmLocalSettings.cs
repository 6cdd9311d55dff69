/*
 * Lets the user edit a clsLocalSettings object in a property grid that fills the dialog. The
 * constructor stores the settings object, the Load handler hands it to the grid, and GetSettings
 * reads the grid's selected object back, so the caller gets the same instance with the grid's
 * edits applied to it. Each settings property stores its value and then raises PropertyChanged
 * with its own name. The grid's editor attributes set the choices and integer ranges offered to
 * the user.
 */
using System;
using DevComponents.DotNetBar;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.IO;

namespace UploadWinClient
{
    public class frmLocalSettings : DevComponents.DotNetBar.Office2007Form
    {
        #region Cod generat

        private System.ComponentModel.IContainer components;
    private AdvPropertyGrid advPropertyGrid1;

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmLocalSettings));
            this.advPropertyGrid1 = new DevComponents.DotNetBar.AdvPropertyGrid();
            ((System.ComponentModel.ISupportInitialize)(this.advPropertyGrid1)).BeginInit();
            this.SuspendLayout();
            // 
            // advPropertyGrid1
            // 
            this.advPropertyGrid1.AutoScroll = true;
            this.advPropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.advPropertyGrid1.GridLinesColor = System.Drawing.Color.WhiteSmoke;
            this.advPropertyGrid1.HelpType = DevComponents.DotNetBar.ePropertyGridHelpType.FullDescription;
            this.advPropertyGrid1.Location = new System.Drawing.Point(0, 0);
            this.advPropertyGrid1.Name = "advPropertyGrid1";
            this.advPropertyGrid1.Size = new System.Drawing.Size(478, 373);
            this.advPropertyGrid1.TabIndex = 1;
            this.advPropertyGrid1.Text = "advPropertyGrid1";
            // 
            // frmLocalSettings
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(478, 373);
            this.Controls.Add(this.advPropertyGrid1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmLocalSettings";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Local settings";
            this.Load += new System.EventHandler(this.frmLocalSettings_Load);
            ((System.ComponentModel.ISupportInitialize)(this.advPropertyGrid1)).EndInit();
            this.ResumeLayout(false);

        }
        //Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion //Cod generat

        /// <summary>
        /// The settings object is not shown yet; the grid only receives it when the form's Load
        /// event runs.
        /// </summary>
        public frmLocalSettings(clsLocalSettings xLocalSettings)
        {
            InitializeComponent();
            mvarLocalSettings = xLocalSettings;
        }

        /// <summary>
        /// Its initializer runs before the constructor body, which then replaces this default
        /// instance with the one passed in.
        /// </summary>
        clsLocalSettings mvarLocalSettings = new clsLocalSettings();
        private void frmLocalSettings_Load(object sender, EventArgs e)
        {
            advPropertyGrid1.SelectedObject = mvarLocalSettings;
        }

        /// <summary>
        /// Meaningful only after Load has set the grid's selected object; the cast then returns the
        /// settings instance the constructor received.
        /// </summary>
        public clsLocalSettings GetSettings()
        {
            return (clsLocalSettings)advPropertyGrid1.SelectedObject;
        }
    }

    /// <summary>
    /// PropertyChanged is raised with the name of the property that changed.
    /// </summary>
    public class clsLocalSettings : INotifyPropertyChanged
    {
        private string _After_download_file;
        /// <summary>
        /// The grid offers only the two listed strings, but the value stays an ordinary string and
        /// is null until something sets it.
        /// </summary>
        [DevComponents.DotNetBar.PropertyMultiChoiceEditor("Do nothing,Open file")]
        [Description("Open file after download")]
        public string After_download_file
        {
            get { return _After_download_file; }
            set
            {
                _After_download_file = value;
                // The name passed must match the property name exactly, since listeners identify
                // the changed property by this string.
                OnPropertyChanged(new PropertyChangedEventArgs("After_download_file"));
            }
        }

        private bool _ShowWorkspaceFolder;
        [Description("Show Workspace folder after download")]
        public bool Show_Workspace_Folder
        {
            get { return _ShowWorkspaceFolder; }
            set
            {
                _ShowWorkspaceFolder = value;
                // Raises the property's name, Show_Workspace_Folder, not the backing field's name.
                OnPropertyChanged(new PropertyChangedEventArgs("Show_Workspace_Folder"));
            }
        }

        private bool _Verify_File_Download;
        [Description("Verify file download with MD5 Hash")]
        public bool Verify_File_Download
        {
            get { return _Verify_File_Download; }
            set
            {
                _Verify_File_Download = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Verify_File_Download"));
            }
        }

        private bool _ChunkSizeAutoSet;
        [Description("Chunk size auto set")]
        public bool Chunk_Size_Auto_Set
        {
            get { return _ChunkSizeAutoSet; }
            set
            {
                _ChunkSizeAutoSet = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Chunk_Size_Auto_Set"));
            }
        }

        private int _HTTP_bad_request_400_timeout;
        /// <summary>
        /// The editor limits grid input to 0..1000, but the setter itself checks nothing, so values
        /// assigned from code are stored unchanged.
        /// </summary>
        [Description("HTTP bad request 400 timeout"), PropertyIntegerEditor(0, 1000)]
        public int HTTP_bad_request_400_timeout
        {
            get { return _HTTP_bad_request_400_timeout; }
            set
            {
                _HTTP_bad_request_400_timeout = value;
                OnPropertyChanged(new PropertyChangedEventArgs("HTTP_bad_request_400_timeout"));
            }
        }

        private int _Chunk_Size;
        /// <summary>
        /// Like the other int settings, this starts at 0, below this editor's minimum of 10, until
        /// something assigns it.
        /// </summary>
        [Description("Chunk Size"), PropertyIntegerEditor(10, 1000)]
        public int Chunk_Size
        {
            get { return _Chunk_Size; }
            set
            {
                _Chunk_Size = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Chunk_Size"));
            }
        }

        private int _Max_Threads;
        /// <summary>
        /// Likewise starts at 0, under the editor's range of 1 to 10.
        /// </summary>
        [Description("Max threads"), PropertyIntegerEditor(1, 10)]
        public int Max_Threads
        {
            get { return _Max_Threads; }
            set
            {
                _Max_Threads = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Max_Threads"));
            }
        }

        /// <summary>
        /// Starts as descriptive text rather than a folder path.
        /// </summary>
        private string _Workspace_Folder = "Local workspace folder";
        [Description("Local workspace folder")]
        public string Workspace_Folder
        {
            get { return _Workspace_Folder; }
            set
            {
                _Workspace_Folder = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Workspace_Folder"));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            // Copying the delegate first means a handler removed on another thread after the null
            // check cannot make the call fail with a null reference.
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, e);
            }
        }
    }
}
