/*
 * Login dialog that checks credentials against the MTOM web service at either the intranet or the
 * internet URL. The constructor stores both URLs, preselects the network option and fills in the
 * remembered username. The connect handler then pings the service, connects and stores the
 * returned LoginToken along with registry preferences. Cancel stays true unless a connection
 * succeeds, so the caller should read Cancel and LoginToken after the dialog closes.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Net;

using RegistryHelperX;
using MTOM_Library.MtomWebService;

namespace UploadWinClient
{
	public partial class frmLogin : DevComponents.DotNetBar.Office2007Form
	{
		public bool Cancel;

		private void butInchidere_Click(System.Object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void butConectare_Click(System.Object sender, System.EventArgs e)
		{
			if (txtUtilizator.Text == "") {
				MessageBox.Show("Introduceti utilizatorul!", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			if (txtParola.Text == "") {
				MessageBox.Show("Introduceti parola!", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			
			try {
				if (this.optIntranet.Checked)
					this.WebService.Url = this.mvarWebServiceURL;
				else
					this.WebService.Url = this.mvarWebServiceURL_EXT;
				
				this.WebService.Ping();

				// A fresh CookieContainer before Connect lets the proxy keep any cookies the
				// service sets, for later calls made through WebService.
				this.WebService.CookieContainer = new CookieContainer();
				this.LoginToken = this.WebService.Connect(txtUtilizator.Text, txtParola.Text);

				// Reached only if Ping and Connect both return; if either throws, the message is
				// shown and the dialog stays open.
				RegistryHelper.SaveSetting("DMS", "ConentatDinIntranet", this.optIntranet.Checked ? "1": "0");
				
				Cancel = false;					
				
			} catch (Exception ex) {
				System.Windows.Forms.MessageBox.Show(ex.Message, "Login", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			// The username is remembered only after a successful login.
			RegistryHelper.SaveSetting("DMS", "Username", this.txtUtilizator.Text);
			this.Visible = false;
			this.Close();
		}

		public string LoginToken;
		public MTOM WebService = new MTOM();
		private string mvarWebServiceURL;
		private string mvarWebServiceURL_EXT;

		public frmLogin(string WebServiceURL, string WebServiceURL_EXT, bool ConentatDinIntranet)
		{
			InitializeComponent();

			mvarWebServiceURL = WebServiceURL;
			mvarWebServiceURL_EXT = WebServiceURL_EXT;
			
			if (ConentatDinIntranet)
				this.optIntranet.Checked = true;
			else
				this.optInternet.Checked = true;			

			Cancel = true;
			
			txtUtilizator.Text = RegistryHelper.GetSetting("DMS", "Username", "");
		}
		
		private void frmLogin_Load(System.Object sender, System.EventArgs e)
		{
			if (txtUtilizator.Text == "")
				txtUtilizator.Text = RegistryHelper.GetSetting("DMS", "Username", "");
			
			if (txtUtilizator.Text == "")
				txtUtilizator.Select();
			else 
				txtParola.Select();			
		}

		private void txtParola_KeyDown(System.Object sender, KeyEventArgs e)
		{
			// Pressing Enter in the password box acts like the connect button; the handler ignores
			// its arguments, so null is passed.
			if (e.KeyCode == Keys.Return)
				butConectare_Click(null, null);
		}
	}
}
