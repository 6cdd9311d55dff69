using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using MTOM_Library.MtomWebService;
using RegistryHelperX;
using Xunit;

// The forms' tests share one message loop's timers and Application.OpenForms: one test at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace UploadWinClient.Tests
{
	public class StartTests : IClassFixture<DmsFixture>
	{
		private readonly DmsFixture dms;

		public StartTests(DmsFixture dms)
		{
			this.dms = dms;
		}

		/// <summary>
		/// frmMain as the program makes it. Mono gives a test's AppDomain the web configuration system, whose
		/// appSettings turn empty after the first SOAP call; the client one reads this project's App.config.
		/// </summary>
		public static frmMain Main(MTOM ws)
		{
			Type manager = Type.GetType("System.Configuration.ConfigurationManager, System.Configuration, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a");
			Type client = manager.Assembly.GetType("System.Configuration.ClientConfigurationSystem");
			manager.GetMethod("ChangeConfigurationSystem", BindingFlags.NonPublic | BindingFlags.Static)
				.Invoke(null, new[] { Activator.CreateInstance(client, true) });
			return new frmMain(ws);
		}

		/// <summary>
		/// Closes and records message boxes from its own timer: Mono does not tick a timer again while its
		/// Tick (a Ui.Run step that shows a message box) is still running.
		/// </summary>
		public static Timer MessageCloser()
		{
			Ui.Messages.Clear();
			Timer closer = new Timer { Interval = 100 };
			closer.Tick += delegate { Ui.CloseMessageBoxes(); };
			closer.Start();
			return closer;
		}

		/// <summary>Ends a main window made by Main; its transfer scheduler would tick on.</summary>
		public static void End(frmMain main)
		{
			Ui.Field<Timer>(main.lorsadexFTR, "scheduler").Stop();
			main.Dispose();
		}

		public static void Press(object form, string button)
		{
			Ui.Field<Button>(form, button).PerformClick();
		}

		[Fact]
		public void SignInChecksInputsKeepsTheDialogOnErrorsAndSavesTheChoiceForTheNextStart()
		{
			RegistryHelper.SaveSetting("DMS", "Username", "");
			RegistryHelper.SaveSetting("DMS", "ConentatDinIntranet", "1");
			frmLogin login = new frmLogin(dms.Url, dms.Url, true);
			TextBox user = Ui.Field<TextBox>(login, "txtUtilizator"), password = Ui.Field<TextBox>(login, "txtParola");
			bool openAfterError = false, openAfterSignIn = false;
			using (MessageCloser())
				Ui.Run(login,
					() => Press(login, "cmdConectare"),
					() => { user.Text = "ion"; Press(login, "cmdConectare"); },
					() => { password.Text = "gresit"; Press(login, "cmdConectare"); },
					() => { openAfterError = login.Visible && login.Cancel; login.optInternet.Checked = true; password.Text = "ion123"; Press(login, "cmdConectare"); },
					() => openAfterSignIn = true);
			Assert.Equal(new[] { "Introduceti utilizatorul!", "Introduceti parola!", "Utilizator sau parola incorecta!" }, Ui.Messages);
			Assert.True(openAfterError);
			Assert.False(openAfterSignIn);
			Assert.False(login.Cancel);
			login.WebService.GetDMSFiles(""); // signed in: the session serves calls

			// The next start offers the saved name and choice; closing the login ends the program.
			string offered = null;
			Ui.When<frmLogin>(f =>
			{
				offered = Ui.Field<TextBox>(f, "txtUtilizator").Text + "|" + f.optInternet.Checked + "|" + f.optIntranet.Checked;
				Press(f, "cmdInchide");
			});
			typeof(frmLogin).Assembly.GetType("UploadWinClient.Program").GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
			Assert.Equal("ion|True|False", offered); // and Main returned: the program ended
		}

		[Fact]
		public void FileListShowsTheFilesSortsByColumnClicksAndKeepsColumnWidths()
		{
			MTOM ws = dms.Connect();
			string b = Ui.Put(ws, "b.txt", new byte[1]);
			Ui.Put(ws, "a.txt", new byte[3]);
			Ui.Put(ws, "c.txt", new byte[2]);
			frmMain main = Main(ws);
			ListView lst = main.lstFiles;
			MethodInfo click = typeof(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic | BindingFlags.Instance);
			Func<string> names = () => string.Join(",", lst.Items.Cast<ListViewItem>().Select(i => i.Text));
			string listed = null, bySize = null, bySizeDown = null;
			Ui.Run(main,
				() => listed = names() + "|" + lst.Items[1].Tag,
				() => { click.Invoke(lst, new object[] { new ColumnClickEventArgs(1) }); bySize = names(); },
				() => { click.Invoke(lst, new object[] { new ColumnClickEventArgs(1) }); bySizeDown = names(); },
				() => lst.Columns[0].Width = 123);
			End(main);
			Assert.Equal("a.txt,b.txt,c.txt|" + b, listed);
			Assert.Equal("b.txt,c.txt,a.txt", bySize);
			Assert.Equal("a.txt,c.txt,b.txt", bySizeDown);

			frmMain next = Main(ws);
			int width = 0;
			Ui.Run(next, () => width = next.lstFiles.Columns[0].Width);
			End(next);
			Assert.Equal(123, width);
		}
	}
}
