/*
 * UI test of frmSecurity for one file. Users and groups are added through frmAddUserGrp, rights
 * are checked and saved, and the form is reopened to read them back. The service is then made
 * unreachable to see how load and save failures behave. Every modal dialog is driven by a Ui.When
 * handler registered before the button that opens it.
 */
using System.Linq;
using System.Windows.Forms;
using MTOM_Library.MtomWebService;
using Xunit;

namespace UploadWinClient.Tests
{
	public class SecurityTests : IClassFixture<DmsFixture>
	{
		private readonly DmsFixture dms;

		public SecurityTests(DmsFixture dms)
		{
			this.dms = dms;
		}

		// Each entry as "image:name"; the rights as the ids of the checked ones.
		private static string Entries(ListView l)
		{
			return string.Join(",", l.Items.Cast<ListViewItem>().Select(i => i.ImageIndex + ":" + i.Text));
		}

		private static string Checked(ListView l)
		{
			return string.Join(",", l.Items.Cast<ListViewItem>().Where(i => i.Checked).Select(i => i.Tag));
		}

		/// <summary>
		/// Set by Add's handler to the full list frmAddUserGrp offered the last time it opened.
		/// </summary>
		private string offered;

		// Adds a user or group through frmAddUserGrp, as Add and a pick in its list do.
		private void Add(frmSecurity sec, string name)
		{
			Ui.When<frmAddUserGrp>(a =>
			{
				ListView all = Ui.Field<ListView>(a, "lstUserOrGrp");
				offered = Entries(all);
				all.Items.Cast<ListViewItem>().First(i => i.Text == name).Selected = true;
				StartTests.Press(a, "cmdAdd");
			});
			StartTests.Press(sec, "cmdAdd");
		}

		[Fact]
		public void RightsOfAFileAreAddedSavedAndShownAgainAndServiceErrorsAreShown()
		{
			MTOM ws = dms.Connect();
			string guid = Ui.Put(ws, "contract.pdf", new byte[10]);
			// Rights of a file, with folder id 0.
			frmSecurity sec = new frmSecurity(ws, guid, 0);
			ListView entries = Ui.Field<ListView>(sec, "lstUserOrGrp"), rights = Ui.Field<ListView>(sec, "lstDrepturi");
			string added = null, addedRights = null;
			Ui.Run(sec,
				() => Add(sec, "Contabilitate"),
				() => Add(sec, "Ion Popescu"),
				() =>
				{
					added = Entries(entries);
					entries.Items[1].Selected = true;
					// A newly added entry offers four rights, none checked.
					addedRights = rights.Items.Count + "|" + Checked(rights);
					// Items 0 and 2 are checked while Ion Popescu is selected; reopened, that
					// user's checked tags read "1,3" and the group's read empty.
					rights.Items[0].Checked = rights.Items[2].Checked = true;
					StartTests.Press(sec, "cmdSalvare");
				});
			Assert.Equal("0:Administratori,0:Contabilitate,0:Toti utilizatorii,1:Administrator,1:Ion Popescu,1:Maria Ionescu", offered);
			Assert.Equal("0:Contabilitate,1:Ion Popescu", added);
			Assert.Equal("4|", addedRights);

			sec = new frmSecurity(ws, guid, 0);
			entries = Ui.Field<ListView>(sec, "lstUserOrGrp");
			rights = Ui.Field<ListView>(sec, "lstDrepturi");
			string user = null, group = null, failed = null;
			bool openAfterFailedSave = false;
			using (StartTests.MessageCloser())
				Ui.Run(sec,
					() => { entries.Items[0].Selected = true; group = Checked(rights); },
					() => { entries.Items[1].Selected = true; user = Checked(rights); },
					() =>
					{
						// The service gone: the group's rights do not load, and the user's are no longer shown for it.
						ws.Url = "http://127.0.0.1:" + DmsFixture.FreePort() + "/DMS.asmx";
						entries.Items[0].Selected = true;
						failed = rights.Items.Count + "|" + Checked(rights);
						StartTests.Press(sec, "cmdSalvare");
						// The form stays open after the failed save.
						openAfterFailedSave = sec.Visible;
					});
			Assert.Equal("1,3", user);
			Assert.Equal("", group);
			Assert.Equal("0|", failed);
			Assert.True(openAfterFailedSave);
			// Two boxes: one from the failed load of the group's rights and one from the failed
			// save.
			Assert.Equal(2, Ui.Messages.Count);
		}
	}
}
