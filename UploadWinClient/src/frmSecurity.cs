/*
 * Edits the rights that users and groups hold on one file or folder, identified by the GUID and
 * folder id given to the constructor, through calls on the web service. Loading fills the upper
 * list with the entries that have rights there and selects the first, which loads that entry's
 * rights into the lower checkbox list; choosing another entry reloads them. Save sends the
 * selected entry's checked rights as a small XML string, Add opens a second dialog and reloads the
 * entries unless it was cancelled, and closing stores the column widths of both lists.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using MTOM_Library.MtomWebService;

namespace UploadWinClient
{
    public partial class frmSecurity : Office2007Form
    {
        //Webservice
        private static MTOM WebService;
        /// <summary>
        /// The GUID and folder id are passed unchanged on every service call and to the add dialog.
        /// </summary>
        private string mvarGUIDFile;
        private int mvarIdFolder;
        public bool Cancel;

        public frmSecurity(MTOM WS, string GUIDFile, int IdFolder)
        {
            Cancel = true;
            mvarGUIDFile = GUIDFile;
            mvarIdFolder = IdFolder;
            InitializeComponent();
            WebService = WS;
        }

        private void frmSecurity_FormClosing(object sender, FormClosingEventArgs e)
        {
            clsFactory objFactory = new clsFactory();
            // Column widths are saved under the form's Name, the same key passed when the lists
            // are filled.
            objFactory.SaveLstColWidth(lstUserOrGrp, this.Name);
            objFactory.SaveLstColWidth(lstDrepturi, this.Name);
        }

        private void lstUserOrGrp_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (lstUserOrGrp.SelectedItems.Count > 0)
                {
                    int IdUser = 0;
                    int IdGrup = 0;
                    // Image index 0 marks a group: its Tag is read into IdGrup and IdUser stays 0;
                    // any other image fills IdUser and IdGrup stays 0. A Tag that is not a number
                    // leaves the id at 0 because TryParse fails.
                    if (lstUserOrGrp.SelectedItems[0].ImageIndex == 0)
                        int.TryParse(lstUserOrGrp.SelectedItems[0].Tag.ToString(), out IdGrup);
                    else
                        int.TryParse(lstUserOrGrp.SelectedItems[0].Tag.ToString(), out IdUser);

                    //Coloane
                    bool mvarAdaugaColoane;
                    // Columns are built only on the first load of the rights list and kept for
                    // later selections.
                    if (lstDrepturi.Columns.Count > 0)
                        mvarAdaugaColoane = false;
                    else
                        mvarAdaugaColoane = true;

                    //Apelez WebService                
                    clsFactory objFactory = new clsFactory();
                    // On any failure, including a null Tag or a service error, the permission list
                    // is emptied and the error shown, so no other entry's rights stay checked.
                    DataSet dsx = WebService.GetDMS_Drepturi_For_FileFolder(mvarGUIDFile, mvarIdFolder, IdUser, IdGrup);
                    objFactory.FILL_LISTVIEW_FROM_DataSet(dsx, 0, 2, lstDrepturi, "IdDrept", "", "Selectat", mvarAdaugaColoane, this.Name, 0);
                    dsx.Dispose();
                }
            }
            catch (Exception ex)
            {
                lstDrepturi.Items.Clear();
                MessageBox.Show(ex.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void frmSecurity_Load(object sender, EventArgs e)
        {           
            RefreshUserGrp();
        }

        private void RefreshUserGrp()
        {
            //Listez
            lstUserOrGrp.Columns.Clear();
            try
            {
                //Coloane
                bool mvarAdaugaColoane;
                if (lstUserOrGrp.Columns.Count > 0)
                    mvarAdaugaColoane = false;
                else
                    mvarAdaugaColoane = true;

                //Apelez WebService                
                clsFactory objFactory = new clsFactory();
                DataSet dsx = WebService.GetDMS_UserGrp_For_FileFolder(mvarGUIDFile, mvarIdFolder);
                objFactory.FILL_LISTVIEW_FROM_DataSet(dsx, 0, 2, lstUserOrGrp, "IdUserGrup", "isUser", "", mvarAdaugaColoane, this.Name, 0);
                dsx.Dispose();

                //Selectez linia
                if (lstUserOrGrp.Items.Count > 0)
                {
                    // After selecting the first row, the handler is called directly so the rights
                    // list is loaded for that entry.
                    lstUserOrGrp.Items[0].Selected = true;
                    lstUserOrGrp.Items[0].Focused = true;
                    this.lstUserOrGrp_SelectedIndexChanged(lstUserOrGrp, new EventArgs());
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void cmdAdd_Click(object sender, EventArgs e)
        {
            // The add dialog works on the same file or folder; its Cancel flag decides whether the
            // entry list is rebuilt, which reselects the first entry.
            frmAddUserGrp ObjFrmAddUserGroup = new frmAddUserGrp(WebService, mvarGUIDFile, mvarIdFolder);
            ObjFrmAddUserGroup.ShowDialog();
            if (ObjFrmAddUserGroup.Cancel == false)
                RefreshUserGrp();
            ObjFrmAddUserGroup.Close();
            ObjFrmAddUserGroup.Dispose();
         }

        private void cmdSalvare_Click(object sender, EventArgs e)
        {
            //Ce am selectat
            int IdUser = 0;
            int IdGrup = 0;
            // With no entry selected the click does nothing and the form stays open.
            if (lstUserOrGrp.SelectedItems.Count > 0)
            {
                // The Tag id goes into IdGrup for either kind of entry, and IdUser carries 0 for a
                // group image and 1 otherwise.
                int.TryParse(lstUserOrGrp.SelectedItems[0].Tag.ToString(), out IdGrup);
                if (lstUserOrGrp.SelectedItems[0].ImageIndex == 0)
                    IdUser = 0;
                else
                    IdUser = 1;
                try
                {
                    //Citesc selectiile facute
                    string mvarDataTrimisa = "<xform>";
                    // Each checked right adds its Tag; with rights 3 and 7 checked the string is
                    // <xform><IdRight>3</IdRight><IdRight>7</IdRight></xform>, and with none
                    // checked it is <xform></xform>.
                    foreach (ListViewItem myLVI in lstDrepturi.Items)
                    {
                        if (myLVI.Checked == true)
                        {
                            //Campuri separate
                            mvarDataTrimisa = mvarDataTrimisa + "<IdRight>" + myLVI.Tag.ToString() + "</IdRight>";
                        }
                    }
                    mvarDataTrimisa = mvarDataTrimisa + "</xform>";

                    //Apelez WebService si salvez                                
                    WebService.ADD_UserGrpRights_To_FileFolder(IdGrup, IdUser, mvarGUIDFile, mvarIdFolder, mvarDataTrimisa);

                    // Close is reached only when the save call returns without an exception, so a
                    // failed save shows its error and keeps the dialog open.
                    this.Close();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        private void cmdInchide_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
