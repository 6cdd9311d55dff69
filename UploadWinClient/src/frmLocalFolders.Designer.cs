namespace UploadWinClient
{
    partial class frmLocalFolders
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmLocalFolders));
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.tvwMain = new System.Windows.Forms.TreeView();
            this.cmdSalvare = new DevComponents.DotNetBar.ButtonX();
            this.cmdInchide = new DevComponents.DotNetBar.ButtonX();
            this.SuspendLayout();
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "GrooveIntlResource_125.ico");
            this.imageList1.Images.SetKeyName(1, "Open.ico");
            this.imageList1.Images.SetKeyName(2, "GrooveIntlResource_21.ico");
            this.imageList1.Images.SetKeyName(3, "Shutdown.ico");
            this.imageList1.Images.SetKeyName(4, "Lupa.ico");
            this.imageList1.Images.SetKeyName(5, "SETUPAPI_501.ico");
            this.imageList1.Images.SetKeyName(6, "CLNavX_116.ico");
            // 
            // tvwMain
            // 
            this.tvwMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tvwMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tvwMain.HideSelection = false;
            this.tvwMain.ImageIndex = 0;
            this.tvwMain.ImageList = this.imageList1;
            this.tvwMain.Location = new System.Drawing.Point(4, 5);
            this.tvwMain.Name = "tvwMain";
            this.tvwMain.SelectedImageIndex = 1;
            this.tvwMain.Size = new System.Drawing.Size(479, 343);
            this.tvwMain.TabIndex = 1;
            this.tvwMain.DoubleClick += new System.EventHandler(this.tvwMain_DoubleClick);
            this.tvwMain.KeyDown += new System.Windows.Forms.KeyEventHandler(this.tvwMain_KeyDown);
            // 
            // cmdSalvare
            // 
            this.cmdSalvare.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdSalvare.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdSalvare.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.cmdSalvare.Image = ((System.Drawing.Image)(resources.GetObject("cmdSalvare.Image")));
            this.cmdSalvare.Location = new System.Drawing.Point(245, 353);
            this.cmdSalvare.Name = "cmdSalvare";
            this.cmdSalvare.Size = new System.Drawing.Size(116, 28);
            this.cmdSalvare.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.cmdSalvare.TabIndex = 137;
            this.cmdSalvare.Text = "Confirm";
            this.cmdSalvare.Click += new System.EventHandler(this.cmdSalvare_Click);
            // 
            // cmdInchide
            // 
            this.cmdInchide.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdInchide.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdInchide.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.cmdInchide.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdInchide.Image = ((System.Drawing.Image)(resources.GetObject("cmdInchide.Image")));
            this.cmdInchide.Location = new System.Drawing.Point(367, 353);
            this.cmdInchide.Name = "cmdInchide";
            this.cmdInchide.Size = new System.Drawing.Size(116, 28);
            this.cmdInchide.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.cmdInchide.TabIndex = 136;
            this.cmdInchide.Text = "Close";
            this.cmdInchide.Click += new System.EventHandler(this.cmdInchide_Click);
            // 
            // frmLocalFolders
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(486, 384);
            this.Controls.Add(this.cmdSalvare);
            this.Controls.Add(this.cmdInchide);
            this.Controls.Add(this.tvwMain);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmLocalFolders";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Select workspace";
            this.Load += new System.EventHandler(this.frmLocalFolders_Load);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.TreeView tvwMain;
        public DevComponents.DotNetBar.ButtonX cmdSalvare;
        public DevComponents.DotNetBar.ButtonX cmdInchide;
    }
}
