using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace UploadWinClient
{
	partial class frmLogin : DevComponents.DotNetBar.Office2007Form
	{
		
		//Form overrides dispose to clean up the component list.
		
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null) {
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		
		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		internal System.Windows.Forms.ImageList ImageList1;
		internal DevComponents.DotNetBar.Controls.TextBoxX txtUtilizator;
		internal DevComponents.DotNetBar.LabelX PasswordLabel;
		internal System.Windows.Forms.PictureBox PictureBox1;
		internal DevComponents.DotNetBar.Controls.TextBoxX txtParola;
		internal System.Windows.Forms.GroupBox GroupBox1;
		internal DevComponents.DotNetBar.LabelX UsernameLabel;
		public DevComponents.DotNetBar.ButtonX cmdInchide;
		public DevComponents.DotNetBar.ButtonX cmdConectare;
		internal DevComponents.DotNetBar.LabelX labelX1;
		public DevComponents.DotNetBar.Controls.CheckBoxX optInternet;
		public DevComponents.DotNetBar.Controls.CheckBoxX optIntranet;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmLogin));
			this.ImageList1 = new System.Windows.Forms.ImageList(this.components);
			this.cmdConectare = new DevComponents.DotNetBar.ButtonX();
			this.cmdInchide = new DevComponents.DotNetBar.ButtonX();
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.optInternet = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.optIntranet = new DevComponents.DotNetBar.Controls.CheckBoxX();
			this.labelX1 = new DevComponents.DotNetBar.LabelX();
			this.txtParola = new DevComponents.DotNetBar.Controls.TextBoxX();
			this.txtUtilizator = new DevComponents.DotNetBar.Controls.TextBoxX();
			this.PasswordLabel = new DevComponents.DotNetBar.LabelX();
			this.UsernameLabel = new DevComponents.DotNetBar.LabelX();
			this.PictureBox1 = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).BeginInit();
			this.GroupBox1.SuspendLayout();
			this.SuspendLayout();
			//
			//ImageList1
			//
			this.ImageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ImageList1.ImageStream")));
			this.ImageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.ImageList1.Images.SetKeyName(0, "Save.ico");
			this.ImageList1.Images.SetKeyName(1, "102.ico");
			this.ImageList1.Images.SetKeyName(2, "Shut Down 0.ico");
			this.ImageList1.Images.SetKeyName(3, "Right.ico");
			this.ImageList1.Images.SetKeyName(4, "79.ico");
			//
			//cmdConectare
			//
			this.cmdConectare.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.cmdConectare.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdConectare.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.cmdConectare.Image = (System.Drawing.Image)resources.GetObject("cmdConectare.Image");
			this.cmdConectare.Location = new System.Drawing.Point(148, 124);
			this.cmdConectare.Name = "cmdConectare";
			this.cmdConectare.Size = new System.Drawing.Size(104, 28);
			this.cmdConectare.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.cmdConectare.TabIndex = 2;
			this.cmdConectare.Text = "Conectare";
			this.cmdConectare.Click += new System.EventHandler(this.butConectare_Click);
			//
			//cmdInchide
			//
			this.cmdInchide.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.cmdInchide.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdInchide.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.cmdInchide.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdInchide.Image = (System.Drawing.Image)resources.GetObject("cmdInchide.Image");
			this.cmdInchide.Location = new System.Drawing.Point(259, 124);
			this.cmdInchide.Name = "cmdInchide";
			this.cmdInchide.Size = new System.Drawing.Size(104, 28);
			this.cmdInchide.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.cmdInchide.TabIndex = 3;
			this.cmdInchide.Text = "Close";
			this.cmdInchide.Click += new System.EventHandler(this.butInchidere_Click);
			//
			//GroupBox1
			//
			this.GroupBox1.Controls.Add(this.labelX1);
			this.GroupBox1.Controls.Add(this.optInternet);
			this.GroupBox1.Controls.Add(this.optIntranet);
			this.GroupBox1.Controls.Add(this.txtParola);
			this.GroupBox1.Controls.Add(this.txtUtilizator);
			this.GroupBox1.Controls.Add(this.PasswordLabel);
			this.GroupBox1.Controls.Add(this.UsernameLabel);
			this.GroupBox1.Location = new System.Drawing.Point(64, 12);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(299, 94);
			this.GroupBox1.TabIndex = 8;
			this.GroupBox1.TabStop = false;
			//
			//optInternet
			//
			this.optInternet.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.optInternet.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
			this.optInternet.Location = new System.Drawing.Point(167, 65);
			this.optInternet.Name = "optInternet";
			this.optInternet.Size = new System.Drawing.Size(79, 24);
			this.optInternet.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.optInternet.TabIndex = 17;
			this.optInternet.Text = "Internet";
			//
			//optIntranet
			//
			this.optIntranet.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.optIntranet.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
			this.optIntranet.Checked = true;
			this.optIntranet.CheckState = System.Windows.Forms.CheckState.Checked;
			this.optIntranet.CheckValue = "Y";
			this.optIntranet.Location = new System.Drawing.Point(95, 65);
			this.optIntranet.Name = "optIntranet";
			this.optIntranet.Size = new System.Drawing.Size(66, 24);
			this.optIntranet.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
			this.optIntranet.TabIndex = 16;
			this.optIntranet.Text = "Intranet";
			//
			//labelX1
			//
			this.labelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.labelX1.Location = new System.Drawing.Point(10, 65);
			this.labelX1.Name = "labelX1";
			this.labelX1.Size = new System.Drawing.Size(67, 20);
			this.labelX1.TabIndex = 18;
			this.labelX1.Text = "&Conectat din";
			//
			//txtParola
			//
			this.txtParola.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.txtParola.Location = new System.Drawing.Point(95, 39);
			this.txtParola.Name = "txtParola";
			this.txtParola.PasswordChar = '*';
			this.txtParola.Size = new System.Drawing.Size(197, 14);
			this.txtParola.TabIndex = 1;
			this.txtParola.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtParola_KeyDown);
			//
			//txtUtilizator
			//
			this.txtUtilizator.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.txtUtilizator.Location = new System.Drawing.Point(95, 14);
			this.txtUtilizator.Name = "txtUtilizator";
			this.txtUtilizator.Size = new System.Drawing.Size(197, 14);
			this.txtUtilizator.TabIndex = 0;
			//
			//PasswordLabel
			//
			this.PasswordLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.PasswordLabel.Location = new System.Drawing.Point(10, 39);
			this.PasswordLabel.Name = "PasswordLabel";
			this.PasswordLabel.Size = new System.Drawing.Size(106, 20);
			this.PasswordLabel.TabIndex = 13;
			this.PasswordLabel.Text = "&Parola";
			//
			//UsernameLabel
			//
			this.UsernameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.UsernameLabel.Location = new System.Drawing.Point(10, 14);
			this.UsernameLabel.Name = "UsernameLabel";
			this.UsernameLabel.Size = new System.Drawing.Size(106, 20);
			this.UsernameLabel.TabIndex = 11;
			this.UsernameLabel.Text = "&Utilizator";
			//
			//PictureBox1
			//
			this.PictureBox1.Image = (System.Drawing.Image)resources.GetObject("PictureBox1.Image");
			this.PictureBox1.Location = new System.Drawing.Point(8, 20);
			this.PictureBox1.Name = "PictureBox1";
			this.PictureBox1.Size = new System.Drawing.Size(50, 51);
			this.PictureBox1.TabIndex = 13;
			this.PictureBox1.TabStop = false;
			//
			//frmLogin
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(368, 158);
			this.ControlBox = false;
			this.Controls.Add(this.cmdConectare);
			this.Controls.Add(this.cmdInchide);
			this.Controls.Add(this.GroupBox1);
			this.Controls.Add(this.PictureBox1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmLogin";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Login [Document Management System]";
			this.Load += new System.EventHandler(this.frmLogin_Load);
			((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).EndInit();
			this.GroupBox1.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		
	}
	
}
