/*
 * A dialog that fills a list from the service's user/group DataSet when it loads. On Add, or on a
 * double-click in the list, it sends a rights entry for the selected row against the file GUID or
 * folder id given to its constructor. The caller then reads Cancel to learn whether an entry was
 * added.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using MTOM_Library.MtomWebService;

namespace UploadWinClient
{
    /// <summary>
    /// Lists every user and group of the service; Add gives the chosen one an entry with no rights on
    /// the file or folder. Cancel stays true unless an entry was added.
    /// </summary>
    public class frmAddUserGrp : Office2007Form
    {
        private System.ComponentModel.IContainer components;
        private ImageList imageList1;
        private DevComponents.DotNetBar.Controls.ListViewEx lstUserOrGrp;
        private ButtonX cmdAdd;
        private ButtonX cmdInchide;

        /// <summary>
        /// A double-click in the list is wired to the same handler as the Add button, so both paths
        /// behave the same way.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAddUserGrp));
            this.imageList1 = new ImageList(this.components);
            this.lstUserOrGrp = new DevComponents.DotNetBar.Controls.ListViewEx();
            this.cmdAdd = new ButtonX();
            this.cmdInchide = new ButtonX();
            this.SuspendLayout();
            this.imageList1.ImageStream = ((ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "group.ico");
            this.imageList1.Images.SetKeyName(1, "user.ico");
            this.lstUserOrGrp.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lstUserOrGrp.FullRowSelect = true;
            this.lstUserOrGrp.GridLines = true;
            this.lstUserOrGrp.HideSelection = false;
            this.lstUserOrGrp.Location = new System.Drawing.Point(3, 3);
            this.lstUserOrGrp.MultiSelect = false;
            this.lstUserOrGrp.Name = "lstUserOrGrp";
            this.lstUserOrGrp.Size = new System.Drawing.Size(409, 270);
            this.lstUserOrGrp.SmallImageList = this.imageList1;
            this.lstUserOrGrp.View = View.Details;
            this.lstUserOrGrp.DoubleClick += new EventHandler(this.cmdAdd_Click);
            this.cmdAdd.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.cmdAdd.ColorTable = eButtonColor.Orange;
            this.cmdAdd.Image = ((System.Drawing.Image)(resources.GetObject("cmdAdd.Image")));
            this.cmdAdd.Location = new System.Drawing.Point(174, 279);
            this.cmdAdd.Name = "cmdAdd";
            this.cmdAdd.Size = new System.Drawing.Size(116, 28);
            this.cmdAdd.Text = "Add";
            this.cmdAdd.Click += new EventHandler(this.cmdAdd_Click);
            this.cmdInchide.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.cmdInchide.ColorTable = eButtonColor.Orange;
            this.cmdInchide.DialogResult = DialogResult.Cancel;
            this.cmdInchide.Image = ((System.Drawing.Image)(resources.GetObject("cmdInchide.Image")));
            this.cmdInchide.Location = new System.Drawing.Point(296, 279);
            this.cmdInchide.Name = "cmdInchide";
            this.cmdInchide.Size = new System.Drawing.Size(116, 28);
            this.cmdInchide.Text = "Close";
            this.ClientSize = new System.Drawing.Size(415, 310);
            this.Controls.Add(this.lstUserOrGrp);
            this.Controls.Add(this.cmdAdd);
            this.Controls.Add(this.cmdInchide);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmAddUserGrp";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Add user/group";
            this.Load += new EventHandler(this.frmAddUserGrp_Load);
            this.ResumeLayout(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private MTOM WebService;
        private string mvarGUIDFile;
        private int mvarIdFolder;
        public bool Cancel;

        /// <summary>
        /// Cancel is set before the form is built, so closing through the Close button
        /// (DialogResult.Cancel) leaves it true.
        /// </summary>
        public frmAddUserGrp(MTOM WS, string GUIDFile, int IdFolder)
        {
            Cancel = true;
            WebService = WS;
            mvarGUIDFile = GUIDFile;
            mvarIdFolder = IdFolder;
            InitializeComponent();
        }

        private void frmAddUserGrp_Load(object sender, EventArgs e)
        {
            DataSet dsx = WebService.GetDMS_UserGrp();
            // cmdAdd_Click parses each item's Tag as an int and reads its ImageIndex, so this fill
            // has to leave both on every row.
            new clsFactory().FILL_LISTVIEW_FROM_DataSet(dsx, 0, 2, lstUserOrGrp, "IdUserGrup", "isUser", "", true, this.Name, 0);
            // The DataSet is released right after the fill because only the list items are used
            // after this point.
            dsx.Dispose();
        }

        private void cmdAdd_Click(object sender, EventArgs e)
        {
            // With no selection, Add does nothing: the dialog stays open and Cancel stays true.
            if (lstUserOrGrp.SelectedItems.Count == 0)
                return;
            // As in frmSecurity's save: the id goes as IdGrup, IdUser only says group (0) or user (1).
            ListViewItem item = lstUserOrGrp.SelectedItems[0];
            // ImageIndex 0 is group.ico in imageList1, so a group row sends 0 and any other image
            // sends 1. The empty xform carries no rights.
            WebService.ADD_UserGrpRights_To_FileFolder(int.Parse(item.Tag.ToString()), item.ImageIndex == 0 ? 0 : 1, mvarGUIDFile, mvarIdFolder, "<xform></xform>");
            Cancel = false;
            this.Close();
        }
    }
}
