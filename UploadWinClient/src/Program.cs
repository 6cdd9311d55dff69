/*
 * Starts the client. A login dialog gets two web service URLs from the app settings and a flag
 * that is true when the registry value DMS/ConentatDinIntranet is "1" (its default is "1"). The
 * main form opens only if the login was not cancelled.
 */
using System;
using System.Configuration;
using System.Windows.Forms;
using RegistryHelperX;

namespace UploadWinClient
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            frmLogin login = new frmLogin(ConfigurationManager.AppSettings["WebServiceURL"], ConfigurationManager.AppSettings["WebServiceURL_EXT"],
                RegistryHelper.GetSetting("DMS", "ConentatDinIntranet", "1") == "1");
            login.ShowDialog();
            if (login.Cancel)
                return;

            // Set before frmMain is built, so the service is already in place when its constructor
            // creates the transfer objects.
            TaskPanelItem.WebService = login.WebService;
            Application.Run(new frmMain(login.WebService));
        }
    }
}
