/*
 * Shows a folder picker: on load it builds a tree from the given path, and each node's Tag holds
 * that folder's full path. Confirming through the button, a double-click or Enter copies the
 * selected node's Tag into SelectedPath, clears CancelForm and hides the form. The caller then
 * reads those two fields.
 */
using System;
using System.IO;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace UploadWinClient
{
    public partial class frmLocalFolders : Office2007Form
    {
        public bool CancelForm;
        //Local
        private string FolderPath;

        public string SelectedPath;

        public frmLocalFolders(string Path)
        {
            this.FolderPath = Path;
            // Stays true unless a node is confirmed, so closing the form any other way reports a
            // cancel.
            this.CancelForm = true;
            Application.DoEvents();
            InitializeComponent();
        }

        private void frmLocalFolders_Load(object sender, EventArgs e)
        {
            this.InitializeWorkspaces();
        }

        private void InitializeWorkspaces()
        {
            TreeNode nodex = tvwMain.Nodes.Add("Root");
            // The root's Tag is the starting path itself, so confirming "Root" returns FolderPath;
            // e.g. with C:\Data containing A\B, the nodes are Root (C:\Data), A (C:\Data\A) and B
            // (C:\Data\A\B).
            nodex.Tag = this.FolderPath;

            tvwMain.BeginUpdate();
            this.PopulateTree(this.FolderPath, nodex);
            tvwMain.EndUpdate();
            nodex.EnsureVisible();
        }

        /// <summary>
        /// Adds one child node per subfolder of dir, depth first; an error listing dir itself, such
        /// as a missing or unreadable starting folder, is not caught here and leaves this method.
        /// </summary>
        public void PopulateTree(string dir, TreeNode node)
        {
            DirectoryInfo RootFolder = new DirectoryInfo(dir);
            foreach (DirectoryInfo di in RootFolder.GetDirectories())
            {
                TreeNode nd = new TreeNode(di.Name);
                nd.Tag = di.FullName;
                // A subfolder the user may not read is listed without its subfolders.
                try
                {
                    this.PopulateTree(di.FullName, nd);
                }
                catch (UnauthorizedAccessException) { }
                node.Nodes.Add(nd);
            }
            // Runs at every recursion level; the BeginUpdate around the top call keeps these
            // repeated expansions from repainting.
            tvwMain.ExpandAll();
        }

        private void cmdInchide_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void cmdSalvare_Click(object sender, EventArgs e)
        {
            if (tvwMain.SelectedNode != null)
            {
                try
                {
                    // A null Tag makes this throw, which lands in the catch below and shows the
                    // same warning as having no selection.
                    this.SelectedPath = tvwMain.SelectedNode.Tag.ToString();
                    this.CancelForm = false;
                    this.Visible = false;
                    this.Refresh();
                }
                catch (Exception)
                {
                    MessageBox.Show("Select destination folder!", "Download files", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            else
                MessageBox.Show("Select destination folder!", "Download files", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        private void tvwMain_DoubleClick(object sender, EventArgs e)
        {
            cmdSalvare_Click(null, null);
        }

        private void tvwMain_KeyDown(object sender, KeyEventArgs e)
        {
            if(e.KeyCode == Keys.Return)
                cmdSalvare_Click(null, null);           
        }

    }
}
