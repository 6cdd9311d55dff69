/*
 * Shows a dialog that gets a metadata DataSet from the MTOM web service for the given GUIDFile
 * string and loads it into the metadata control, where the user builds search parameters. The
 * caller passes the service to a constructor, shows the form, then checks Cancel. Find clears
 * Cancel and hides the form, and GetXMLParameters and GetFiltreCautare then read the control's
 * current state. Load makes the service call, so the static WebService must be set before the form
 * is shown, which both constructors do.
 */
using System;
using DevComponents.DotNetBar;
using System.Windows.Forms;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using MTOM_Library.MtomWebService;

namespace UploadWinClient
{
    public class frmFindFiles : DevComponents.DotNetBar.Office2007Form
    {
        #region Cod generat

        private System.ComponentModel.IContainer components;
        private eldaTo.lorsadexMetadata lorsadexMetadata1;
        public DevComponents.DotNetBar.ButtonX cmdFind;
        public DevComponents.DotNetBar.ButtonX cmdInchide;

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmFindFiles));
            this.lorsadexMetadata1 = new eldaTo.lorsadexMetadata();
            this.cmdFind = new DevComponents.DotNetBar.ButtonX();
            this.cmdInchide = new DevComponents.DotNetBar.ButtonX();
            this.SuspendLayout();
            // 
            // lorsadexMetadata1
            // 
            this.lorsadexMetadata1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lorsadexMetadata1.DictionarCapitolParametri = "RU_DictionarCapitolParametri";
            this.lorsadexMetadata1.DictionarParametri = "RU_DictionarParametri";
            this.lorsadexMetadata1.IdCapitol = 0;
            this.lorsadexMetadata1.Location = new System.Drawing.Point(4, 4);
            this.lorsadexMetadata1.Name = "lorsadexMetadata1";
            this.lorsadexMetadata1.NomParametri = "RU_NomParametri";
            this.lorsadexMetadata1.Size = new System.Drawing.Size(404, 518);
            this.lorsadexMetadata1.TabIndex = 131;
            // 
            // cmdFind
            // 
            this.cmdFind.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdFind.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdFind.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange;
            this.cmdFind.Image = ((System.Drawing.Image)(resources.GetObject("cmdFind.Image")));
            this.cmdFind.Location = new System.Drawing.Point(170, 528);
            this.cmdFind.Name = "cmdFind";
            this.cmdFind.Size = new System.Drawing.Size(116, 28);
            this.cmdFind.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
            this.cmdFind.TabIndex = 133;
            this.cmdFind.Text = "Find";
            this.cmdFind.Click += new System.EventHandler(this.cmdFind_Click);
            // 
            // cmdInchide
            // 
            this.cmdInchide.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdInchide.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdInchide.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange;
            this.cmdInchide.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdInchide.Image = ((System.Drawing.Image)(resources.GetObject("cmdInchide.Image")));
            this.cmdInchide.Location = new System.Drawing.Point(292, 528);
            this.cmdInchide.Name = "cmdInchide";
            this.cmdInchide.Size = new System.Drawing.Size(116, 28);
            this.cmdInchide.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
            this.cmdInchide.TabIndex = 132;
            this.cmdInchide.Text = "Close";
            // 
            // frmFindFiles
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(411, 559);
            this.Controls.Add(this.lorsadexMetadata1);
            this.Controls.Add(this.cmdFind);
            this.Controls.Add(this.cmdInchide);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmFindFiles";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Find files";
            this.Load += new System.EventHandler(this.frmFindFiles_Load);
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
        /// Static, so every instance shares one service; constructing another form replaces it for
        /// any form already open.
        /// </summary>
        private static MTOM WebService;
        /// <summary>
        /// Key passed to GetDMSMetadate in Load; the one-argument constructor leaves it as an empty
        /// string.
        /// </summary>
        string mvarGUIDFile;
        public bool Cancel;
        public frmFindFiles(MTOM WS)
        {
            // Cancel stays true unless Find is pressed, so any other way of leaving the form reads
            // as cancelled.
            Cancel = true;
            mvarGUIDFile = "";
            // WebService can be assigned after InitializeComponent because Load, its only reader
            // here, runs only when the form is first shown.
            this.InitializeComponent();
            WebService = WS;
        }

        public frmFindFiles(MTOM WS, string GUIDFile)
        {
            Cancel = true;
            mvarGUIDFile = GUIDFile;
            this.InitializeComponent();
            WebService = WS;
        }

        private void cmdInchide_Click(System.Object sender, System.EventArgs e)
        {
            this.Close();
        }

        private void frmFindFiles_Load(System.Object sender, System.EventArgs e)
        {
            // If fetching or loading metadata throws, the error is shown and the form still opens.
            try
            {
                DataSet x = WebService.GetDMSMetadate(mvarGUIDFile);
                lorsadexMetadata1.InitMe(x);
            }
            catch(Exception ex)
            { 
                MessageBox.Show(ex.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Neither reader keeps a copy; each call asks the control for its state at the time of the
        /// call.
        /// </summary>
        public System.Xml.XmlDocument GetXMLParameters()
        {
            return lorsadexMetadata1.GetXMLParameters();
        }
        public string GetFiltreCautare()
        {
            return lorsadexMetadata1.GetFilters();
        }

        private void cmdFind_Click(object sender, EventArgs e)
        {
            Cancel = false;
            // Cancel is set before hiding, so it is already false when the form is hidden. Hiding
            // leaves the form alive, so GetXMLParameters and GetFiltreCautare can still be read.
            this.Visible = false;
        }
    }
}
