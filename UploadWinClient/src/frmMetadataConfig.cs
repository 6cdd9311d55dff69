using DevComponents.DotNetBar;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using MTOM_Library.MtomWebService;

namespace UploadWinClient
{
    public class frmMetadataConfig : DevComponents.DotNetBar.Office2007Form
    {
        #region Cod generat

        private System.ComponentModel.IContainer components;
        private eldaTo.lorsadexConfigMetadate lorsadexConfigMetadate1;

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMetadataConfig));
            this.lorsadexConfigMetadate1 = new eldaTo.lorsadexConfigMetadate();
            this.SuspendLayout();
            // 
            // lorsadexConfigMetadate1
            // 
            this.lorsadexConfigMetadate1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lorsadexConfigMetadate1.Location = new System.Drawing.Point(0, 0);
            this.lorsadexConfigMetadate1.Name = "lorsadexConfigMetadate1";
            this.lorsadexConfigMetadate1.Size = new System.Drawing.Size(666, 487);
            this.lorsadexConfigMetadate1.TabIndex = 0;
            this.lorsadexConfigMetadate1.CloseForm += new eldaTo.lorsadexConfigMetadate.CloseFormEventHandler(this.lorsadexConfigMetadate1_CloseForm);
            // 
            // frmMetadataConfig
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(666, 487);
            this.Controls.Add(this.lorsadexConfigMetadate1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmMetadataConfig";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Metadata config";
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

        public frmMetadataConfig(MTOM ws)
        {
            InitializeComponent();
            // This must follow InitializeComponent, which creates lorsadexConfigMetadate1; called
            // earlier, the field is still null.
            lorsadexConfigMetadate1.InitMetadate(ws);
        }

        /// <summary>
        /// The embedded control raises CloseForm when it is done, and the form closes itself in
        /// response.
        /// </summary>
        private void lorsadexConfigMetadate1_CloseForm()
        {
            this.Close();
        }
    }
}
