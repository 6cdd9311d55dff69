namespace UploadWinClient
{
    partial class frmSecurity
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSecurity));
            this.label2 = new DevComponents.DotNetBar.LabelX();
            this.lstDrepturi = new DevComponents.DotNetBar.Controls.ListViewEx();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.lstUserOrGrp = new DevComponents.DotNetBar.Controls.ListViewEx();
            this.cmdSalvare = new DevComponents.DotNetBar.ButtonX();
            this.cmdInchide = new DevComponents.DotNetBar.ButtonX();
            this.cmdAdd = new DevComponents.DotNetBar.ButtonX();
            this.SuspendLayout();
            // 
            // label2
            // 
            this.label2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(0, 276);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(62, 13);
            this.label2.TabIndex = 6;
            this.label2.Text = "Permissions";
            // 
            // lstDrepturi
            // 
            this.lstDrepturi.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lstDrepturi.BackColor = System.Drawing.SystemColors.Window;
            this.lstDrepturi.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lstDrepturi.CheckBoxes = true;
            this.lstDrepturi.FullRowSelect = true;
            this.lstDrepturi.Location = new System.Drawing.Point(3, 292);
            this.lstDrepturi.MultiSelect = false;
            this.lstDrepturi.Name = "lstDrepturi";
            this.lstDrepturi.Size = new System.Drawing.Size(409, 177);
            this.lstDrepturi.TabIndex = 5;
            this.lstDrepturi.UseCompatibleStateImageBehavior = false;
            this.lstDrepturi.View = System.Windows.Forms.View.Details;
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "14.ico");
            this.imageList1.Images.SetKeyName(1, "11.ico");
            this.imageList1.Images.SetKeyName(2, "GrooveIntlResource_20.ico");
            this.imageList1.Images.SetKeyName(3, "GrooveIntlResource_19.ico");
            // 
            // lstUserOrGrp
            // 
            this.lstUserOrGrp.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lstUserOrGrp.BackColor = System.Drawing.SystemColors.Window;
            this.lstUserOrGrp.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lstUserOrGrp.FullRowSelect = true;
            this.lstUserOrGrp.GridLines = true;
            this.lstUserOrGrp.HideSelection = false;
            this.lstUserOrGrp.Location = new System.Drawing.Point(3, 3);
            this.lstUserOrGrp.MultiSelect = false;
            this.lstUserOrGrp.Name = "lstUserOrGrp";
            this.lstUserOrGrp.Size = new System.Drawing.Size(409, 270);
            this.lstUserOrGrp.SmallImageList = this.imageList1;
            this.lstUserOrGrp.TabIndex = 4;
            this.lstUserOrGrp.UseCompatibleStateImageBehavior = false;
            this.lstUserOrGrp.View = System.Windows.Forms.View.Details;
            this.lstUserOrGrp.SelectedIndexChanged += new System.EventHandler(this.lstUserOrGrp_SelectedIndexChanged);
            // 
            // cmdSalvare
            // 
            this.cmdSalvare.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdSalvare.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdSalvare.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.cmdSalvare.Image = ((System.Drawing.Image)(resources.GetObject("cmdSalvare.Image")));
            this.cmdSalvare.Location = new System.Drawing.Point(174, 475);
            this.cmdSalvare.Name = "cmdSalvare";
            this.cmdSalvare.Size = new System.Drawing.Size(116, 28);
            this.cmdSalvare.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.cmdSalvare.TabIndex = 132;
            this.cmdSalvare.Text = "Save";
            this.cmdSalvare.Click += new System.EventHandler(this.cmdSalvare_Click);
            // 
            // cmdInchide
            // 
            this.cmdInchide.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdInchide.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdInchide.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.cmdInchide.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdInchide.Image = ((System.Drawing.Image)(resources.GetObject("cmdInchide.Image")));
            this.cmdInchide.Location = new System.Drawing.Point(296, 475);
            this.cmdInchide.Name = "cmdInchide";
            this.cmdInchide.Size = new System.Drawing.Size(116, 28);
            this.cmdInchide.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.cmdInchide.TabIndex = 131;
            this.cmdInchide.Text = "Close";
            this.cmdInchide.Click += new System.EventHandler(this.cmdInchide_Click);
            // 
            // cmdAdd
            // 
            this.cmdAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.cmdAdd.Image = ((System.Drawing.Image)(resources.GetObject("cmdAdd.Image")));
            this.cmdAdd.Location = new System.Drawing.Point(3, 475);
            this.cmdAdd.Name = "cmdAdd";
            this.cmdAdd.Size = new System.Drawing.Size(128, 28);
            this.cmdAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.cmdAdd.TabIndex = 133;
            this.cmdAdd.Text = "Add user/group";
            this.cmdAdd.Click += new System.EventHandler(this.cmdAdd_Click);
            // 
            // frmSecurity
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(416, 509);
            this.Controls.Add(this.cmdAdd);
            this.Controls.Add(this.cmdSalvare);
            this.Controls.Add(this.cmdInchide);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.lstDrepturi);
            this.Controls.Add(this.lstUserOrGrp);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmSecurity";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Security";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmSecurity_FormClosing);
            this.Load += new System.EventHandler(this.frmSecurity_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private DevComponents.DotNetBar.LabelX label2;
        private DevComponents.DotNetBar.Controls.ListViewEx lstDrepturi;
        private DevComponents.DotNetBar.Controls.ListViewEx lstUserOrGrp;
        public DevComponents.DotNetBar.ButtonX cmdSalvare;
        public DevComponents.DotNetBar.ButtonX cmdInchide;
        private System.Windows.Forms.ImageList imageList1;
        public DevComponents.DotNetBar.ButtonX cmdAdd;
    }
}
