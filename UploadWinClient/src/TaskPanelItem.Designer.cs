namespace UploadWinClient
{
    partial class TaskPanelItem
    {
        /// <summary> 
        /// Variabila designer-ului necesară.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        public DevComponents.DotNetBar.Controls.ProgressBarX progressBar1;
        public DevComponents.DotNetBar.LabelX lblTitle;
        public DevComponents.DotNetBar.LabelX lblStatus;
        private DevComponents.DotNetBar.PanelEx panel1;
        public DevComponents.DotNetBar.ButtonX cmdTask;
        public DevComponents.DotNetBar.ButtonX cmdPause;
        public DevComponents.DotNetBar.ButtonX cmdStart;
        private System.Windows.Forms.PictureBox picICO;
        private System.Windows.Forms.PictureBox picSecurityEssentials;
        private System.Windows.Forms.ImageList imageList1;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TaskPanelItem));
            this.progressBar1 = new DevComponents.DotNetBar.Controls.ProgressBarX();
            this.lblTitle = new DevComponents.DotNetBar.LabelX();
            this.lblStatus = new DevComponents.DotNetBar.LabelX();
            this.panel1 = new DevComponents.DotNetBar.PanelEx();
            this.cmdTask = new DevComponents.DotNetBar.ButtonX();
            this.cmdPause = new DevComponents.DotNetBar.ButtonX();
            this.cmdStart = new DevComponents.DotNetBar.ButtonX();
            this.picICO = new System.Windows.Forms.PictureBox();
            this.picSecurityEssentials = new System.Windows.Forms.PictureBox();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.picICO)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picSecurityEssentials)).BeginInit();
            this.SuspendLayout();
            // 
            // progressBar1
            // 
            this.progressBar1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)
                        | System.Windows.Forms.AnchorStyles.Right)));
            // 
            // 
            // 
            this.progressBar1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.progressBar1.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.progressBar1.Location = new System.Drawing.Point(592, 27);
            this.progressBar1.MarqueeAnimationSpeed = 180;
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(69, 10);
            this.progressBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.progressBar1.TabIndex = 4;
            // 
            // lblTitle
            // 
            this.lblTitle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lblTitle.BackColor = System.Drawing.Color.Transparent;
            // 
            // 
            // 
            this.lblTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.lblTitle.Location = new System.Drawing.Point(44, 3);
            this.lblTitle.Name = "lblTitle";
            this.lblTitle.Size = new System.Drawing.Size(534, 14);
            this.lblTitle.TabIndex = 3;
            this.lblTitle.Text = "[Operation Title]";
            // 
            // lblStatus
            // 
            this.lblStatus.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            // 
            // 
            // 
            this.lblStatus.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.lblStatus.Location = new System.Drawing.Point(44, 21);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(417, 18);
            this.lblStatus.TabIndex = 5;
            this.lblStatus.Text = "[Operation Status]";
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.Location = new System.Drawing.Point(0, 39);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(664, 1);
            this.panel1.TabIndex = 6;
            // 
            // cmdTask
            // 
            this.cmdTask.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdTask.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdTask.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.cmdTask.Image = ((System.Drawing.Image)(resources.GetObject("cmdTask.Image")));
            this.cmdTask.Location = new System.Drawing.Point(592, 3);
            this.cmdTask.Name = "cmdTask";
            this.cmdTask.Size = new System.Drawing.Size(22, 22);
            this.cmdTask.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.cmdTask.TabIndex = 7;
            this.cmdTask.Click += new System.EventHandler(this.cmdTask_Click);
            // 
            // cmdPause
            // 
            this.cmdPause.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdPause.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdPause.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.cmdPause.Enabled = false;
            this.cmdPause.Image = ((System.Drawing.Image)(resources.GetObject("cmdPause.Image")));
            this.cmdPause.Location = new System.Drawing.Point(615, 3);
            this.cmdPause.Name = "cmdPause";
            this.cmdPause.Size = new System.Drawing.Size(22, 22);
            this.cmdPause.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.cmdPause.TabIndex = 8;
            this.cmdPause.Click += new System.EventHandler(this.cmdPause_Click);
            // 
            // cmdStart
            // 
            this.cmdStart.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.cmdStart.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdStart.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.cmdStart.Image = ((System.Drawing.Image)(resources.GetObject("cmdStart.Image")));
            this.cmdStart.Location = new System.Drawing.Point(638, 3);
            this.cmdStart.Name = "cmdStart";
            this.cmdStart.Size = new System.Drawing.Size(22, 22);
            this.cmdStart.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.cmdStart.TabIndex = 9;
            this.cmdStart.Click += new System.EventHandler(this.cmdStart_Click);
            // 
            // picICO
            // 
            this.picICO.BackColor = System.Drawing.Color.Transparent;
            this.picICO.InitialImage = ((System.Drawing.Image)(resources.GetObject("picICO.InitialImage")));
            this.picICO.Location = new System.Drawing.Point(5, 3);
            this.picICO.Name = "picICO";
            this.picICO.Size = new System.Drawing.Size(35, 35);
            this.picICO.TabIndex = 10;
            this.picICO.TabStop = false;
            // 
            // picSecurityEssentials
            // 
            this.picSecurityEssentials.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.picSecurityEssentials.BackColor = System.Drawing.Color.Transparent;
            this.picSecurityEssentials.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.picSecurityEssentials.Image = ((System.Drawing.Image)(resources.GetObject("picSecurityEssentials.Image")));
            this.picSecurityEssentials.InitialImage = ((System.Drawing.Image)(resources.GetObject("picSecurityEssentials.InitialImage")));
            this.picSecurityEssentials.Location = new System.Drawing.Point(570, 21);
            this.picSecurityEssentials.Name = "picSecurityEssentials";
            this.picSecurityEssentials.Size = new System.Drawing.Size(16, 16);
            this.picSecurityEssentials.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.picSecurityEssentials.TabIndex = 11;
            this.picSecurityEssentials.TabStop = false;
            this.picSecurityEssentials.Visible = false;
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "EppManifest_1_101.ico");
            this.imageList1.Images.SetKeyName(1, "EppManifest_1_102.ico");
            this.imageList1.Images.SetKeyName(2, "EppManifest_1_103.ico");
            // 
            // TaskPanelItem
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.picSecurityEssentials);
            this.Controls.Add(this.picICO);
            this.Controls.Add(this.cmdStart);
            this.Controls.Add(this.cmdPause);
            this.Controls.Add(this.cmdTask);
            this.Controls.Add(this.progressBar1);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.lblStatus);
            this.Controls.Add(this.lblTitle);
            this.Name = "TaskPanelItem";
            this.Size = new System.Drawing.Size(665, 40);
            ((System.ComponentModel.ISupportInitialize)(this.picICO)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picSecurityEssentials)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
