/*
 * UI tests for the metadata configuration grid, the per-file metadata dialog and the Find filter,
 * run against a signed-in client from DmsFixture. Each test builds a form and drives it through
 * Ui.Run steps, one per timer tick. Results are captured into strings and asserted only after the
 * form closes, so a failing step cannot leave a dialog open. Steps that open a modal dialog first
 * register a Ui.When handler, because the dialog blocks the step until it is closed.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using MTOM_Library.MtomWebService;
using Xunit;

namespace UploadWinClient.Tests
{
	/// <summary>
	/// The three tests share one service, so files put by one test stay listed for the others. That
	/// is why the Find test asserts a subset for the full list.
	/// </summary>
	public class MetadataTests : IClassFixture<DmsFixture>
	{
		private readonly DmsFixture dms;

		public MetadataTests(DmsFixture dms)
		{
			this.dms = dms;
		}

		/// <summary>
		/// Each row is written as "name:Tag". The grid's empty new row gives ":" at the end. The
		/// asserted values show negative tags, for example -1, on rows edited but not yet saved.
		/// </summary>
		internal static string Names(DataGridView g)
		{
			return string.Join(",", g.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["txtDenumire"].Value + ":" + r.Tag));
		}

		private static string Rename(int id, int categ, int tip, string name)
		{
			// Values are concatenated into the markup as they are, so only names with no XML
			// special characters fit here.
			return "<xform><Fisier><IdTipDetaliu>" + id + "</IdTipDetaliu><IdCategorie>" + categ + "</IdCategorie><IdTipCamp>" + tip
				+ "</IdTipCamp><DenumireCamp>" + name + "</DenumireCamp><NoDecimalDigits>0</NoDecimalDigits><SQLSource></SQLSource></Fisier></xform>";
		}

		[Fact]
		public void ConfigEditsSqlStringsAddsSavesOnlyChangedRowsRefreshesAndExits()
		{
			MTOM ws = dms.Connect();
			frmMetadataConfig form = new frmMetadataConfig(ws);
			Control config = Ui.Field<Control>(form, "lorsadexConfigMetadate1");
			DataGridView g = Ui.Field<DataGridView>(config, "_grdMetadate");
			// OnCellContentClick is the path a click on a button cell takes; column 5 is the
			// cmdSQL button column.
			MethodInfo contentClick = typeof(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic | BindingFlags.Instance);
			Action<int, string, string> sql = (row, text, button) =>
			{
				// Registered before the click, since the click shows frmSQLString modally and
				// returns only after the handler presses OK or Cancel.
				Ui.When<eldaTo.frmSQLString>(d =>
				{
					Ui.Field<TextBox>(d, "_txtSQLString").Text += text;
					Ui.Field<Button>(d, button).PerformClick();
				});
				g.CurrentCell = g.Rows[row].Cells[5];
				contentClick.Invoke(g, new object[] { new DataGridViewCellEventArgs(5, row) });
			};
			string shown = null, edited = null, saved = null, refreshed = null;
			bool openAfterExit = false;
			// Message boxes from the save steps are closed and recorded in Ui.Messages, which is
			// cleared first.
			using (StartTests.MessageCloser())
				Ui.Run(form,
					() =>
					{
						DataGridViewRow r = g.Rows[1];
						// Row 1 is read as its id, then the display texts of its category and
						// type, then the SQL kept in the button cell's Tag.
						shown = Names(g) + "|" + r.Cells["numID"].Value + r.Cells["cmbCateg"].FormattedValue + r.Cells["cmbTip"].FormattedValue + r.Cells["cmdSQL"].Tag;
						g.Rows[0].Cells["txtDenumire"].Value = "Descriere scurta";
						// Changed on the service after the grid loaded. The saved result still
						// shows "Numar pagini" for id 4, so saving does not write back the
						// unedited grid row "Pagini".
						ws.DMS_UpdateNomMetadate(Rename(4, 1, 2, "Numar pagini")); // another user's change the save must keep
					},
					() => sql(1, " WHERE Id < 3", "_cmdOK"),
					() => sql(2, " WHERE 0", "_cmdCancel"),
					() =>
					{
						edited = Names(g) + "|" + g.Rows[2].Cells["cmdSQL"].Tag;
						// A new row with a category and a type but no name. The save is refused
						// with the "randul 6" message: row index 5, counted from 1.
						int n = g.Rows.Add();
						g.Rows[n].Cells["cmbCateg"].Value = 2;
						g.Rows[n].Cells["cmbTip"].Value = 1;
						Ui.Invoke(config, "cmdSave_Click");
					},
					() =>
					{
						// Naming row 5 lets the save pass. After it the grid reloads, so the new
						// field gets id 6 and the tags turn positive again.
						g.Rows[5].Cells["txtDenumire"].Value = "Autor";
						Ui.Invoke(config, "cmdSave_Click");
						saved = Names(g) + "|" + g.Rows[1].Cells["cmdSQL"].Tag;
					},
					() =>
					{
						// The refresh shows the service's change to id 5 and drops the unsaved
						// "Nesalvat" edit, so it reloads from the service instead of keeping grid
						// edits.
						ws.DMS_UpdateNomMetadate(Rename(5, 1, 4, "Data"));
						g.Rows[0].Cells["txtDenumire"].Value = "Nesalvat";
						Ui.Invoke(config, "cmdRefreshFileVerEX_Click");
						refreshed = Names(g);
					},
					() => Ui.Invoke(config, "cmdExit_Click"),
					() => openAfterExit = true);
			Assert.Equal("Descriere:1,Departament:2,Culoare:3,Pagini:4,Data document:5,:|2ClasificareListaSELECT Id, Denumire FROM Departamente", shown);
			Assert.Equal("Descriere scurta:-1,Departament:-2,Culoare:3,Pagini:4,Data document:5,:|SELECT Id, Denumire FROM Culori", edited);
			Assert.Equal(new[] { "Selectati denumirea metadatei (randul 6)!", "Salvare completa!" }, Ui.Messages);
			Assert.Equal("Descriere scurta:1,Departament:2,Culoare:3,Numar pagini:4,Data document:5,Autor:6,:|SELECT Id, Denumire FROM Departamente WHERE Id < 3", saved);
			Assert.Equal("Descriere scurta:1,Departament:2,Culoare:3,Numar pagini:4,Data:5,Autor:6,:", refreshed);
			Assert.False(openAfterExit);
		}

		private static Control Input(frmFindFiles f, string name)
		{
			// The metadata inputs are children of lorsadexMetadata1 and are looked up there by
			// control name.
			return Ui.Field<Control>(f, "lorsadexMetadata1").Controls[name];
		}

		[Fact]
		public void MetadataOfAFileIsShownByCategorySavedAndShownAgain()
		{
			MTOM ws = dms.Connect();
			Ui.Put(ws, "oferta.docx", new byte[5]);
			frmMain main = StartTests.Main(ws);
			string layout = null, offered = null, shown = null;
			Ui.Run(main,
				() =>
				{
					// Selecting the file makes cmdMetadata open frmFindFiles for it; the handler
					// is registered just before the call that shows the dialog.
					main.lstFiles.Items.Cast<ListViewItem>().First(i => i.Text == "oferta.docx").Selected = true;
					Ui.When<frmFindFiles>(f =>
					{
						Control m = Ui.Field<Control>(f, "lorsadexMetadata1");
						// Labels are dropped and the rest sorted by Top. A tool strip stands for
						// its category header as "[text]", so the layout string shows each field
						// under its category.
						layout = string.Join(",", m.Controls.Cast<Control>().Where(c => !(c is Label)).OrderBy(c => c.Top)
							.Select(c => c is ToolStrip ? "[" + ((ToolStrip)c).Items[0].Text + "]" : c.Name));
						ListView list = (ListView)Input(f, "ListView1");
						ComboBox combo = (ComboBox)Input(f, "Lorsadex_ComboBox1");
						// Each list entry is its text (the id) followed by its first subitem, as
						// in "1Contabilitate".
						offered = string.Join(",", list.Items.Cast<ListViewItem>().Select(i => i.Text + i.SubItems[1].Text))
							+ "|" + string.Join(",", combo.Items.Cast<object>().Select(combo.GetItemText));
						// The apostrophe checks that quoting survives the save and the reload.
						Input(f, "txtItem1").Text = "Oferta lui O'Brien";
						((NumericUpDown)Input(f, "numItem4")).Value = 42;
						DateTimePicker date = (DateTimePicker)Input(f, "dtpItem5");
						date.Checked = true;
						date.Value = new DateTime(2020, 5, 17);
						list.Items[1].Selected = true;
						combo.SelectedIndex = 2;
						// Pressing cmdFind ends the dialog. The second step finds every value
						// again, so this path saves them.
						StartTests.Press(f, "cmdFind");
					});
					Ui.Invoke(main, "cmdMetadata_Click");
				},
				() =>
				{
					Ui.When<frmFindFiles>(f =>
					{
						DateTimePicker date = (DateTimePicker)Input(f, "dtpItem5");
						shown = Input(f, "txtItem1").Text + "|" + ((NumericUpDown)Input(f, "numItem4")).Value + "|" + date.Checked + date.Value.ToString("yyyy-MM-dd")
							+ "|" + string.Join(",", ((ListView)Input(f, "ListView1")).SelectedItems.Cast<ListViewItem>().Select(i => i.Text)) + "|" + Input(f, "Lorsadex_ComboBox1").Text;
						// Closed with cmdInchide after reading, so nothing is saved twice.
						StartTests.Press(f, "cmdInchide");
					});
					Ui.Invoke(main, "cmdMetadata_Click");
				});
			StartTests.End(main);
			Assert.Equal("[General],txtItem1,numItem4,dtpItem5,[Clasificare],ListView1,Lorsadex_ComboBox1", layout);
			Assert.Equal("1Contabilitate,2Vanzari,3Juridic|Rosu,Verde,Albastru", offered);
			// The selected list entry reads "2", the id of the second item picked in the first
			// step.
			Assert.Equal("Oferta lui O'Brien|42|True2020-05-17|2|Albastru", shown);
		}

		[Fact]
		public void FindFiltersOnTheFilledFieldsOnly()
		{
			MTOM ws = dms.Connect();
			string a = Ui.Put(ws, "anual.txt", new byte[1]), b = Ui.Put(ws, "obrien.txt", new byte[1]);
			foreach (string guid in new[] { a, b })
			{
				// The dialog is opened directly for each file. Ui.Run closes it after the step,
				// and its values are still read from it afterwards.
				frmFindFiles f = new frmFindFiles(ws, guid);
				Ui.Run(f, () =>
				{
					// The file a gets a title, a page count and a list choice; b gets only a title
					// with an apostrophe.
					Input(f, "txtItem1").Text = guid == a ? "Raport anual" : "O'Brien";
					if (guid == a)
					{
						((NumericUpDown)Input(f, "numItem4")).Value = 12;
						((ListView)Input(f, "ListView1")).Items[1].Selected = true;
					}
				});
				ws.DMS_SaveMetadate(guid, f.GetXMLParameters().OuterXml); // as frmMain's Metadata command saves
			}
			frmMain main = StartTests.Main(ws);
			// Sorted by name, so the list's own order does not matter.
			Func<string> listed = () => string.Join(",", main.lstFiles.Items.Cast<ListViewItem>().Select(i => i.Text).OrderBy(n => n));
			string all = null;
			System.Collections.Generic.List<string> found = new System.Collections.Generic.List<string>();
			Action<string, int> find = (text, pages) =>
			{
				Ui.When<frmFindFiles>(f =>
				{
					Input(f, "txtItem1").Text = text;
					((NumericUpDown)Input(f, "numItem4")).Value = pages;
					StartTests.Press(f, "cmdFind");
				});
				// The dialog is modal, so the list is read only after the filter from that dialog
				// has been applied.
				Ui.Invoke(main, "cmdFind_Click");
				found.Add(listed());
			};
			// Title only finds anual.txt, pages only (12) finds it too, and "O'Brien" finds
			// obrien.txt. With both empty, and 0 pages counted as empty, the full list returns, so
			// only filled fields filter.
			Ui.Run(main, () => all = listed(), () => find("Raport anual", 0), () => find("", 12), () => find("O'Brien", 0), () => find("", 0));
			StartTests.End(main);
			Assert.Subset(new System.Collections.Generic.HashSet<string>(all.Split(',')), new System.Collections.Generic.HashSet<string> { "anual.txt", "obrien.txt" });
			Assert.Equal(new[] { "anual.txt", "anual.txt", "obrien.txt", all }, found);
		}
	}

	/// <summary>Deletes a seeded field, so it has a service of its own.</summary>
	public class MetadataConfigDeleteTests : IClassFixture<DmsFixture>
	{
		private readonly DmsFixture dms;

		public MetadataConfigDeleteTests(DmsFixture dms)
		{
			this.dms = dms;
		}

		[Fact]
		public void ConfigSendsTheDeletedRowsOnSave()
		{
			MTOM ws = dms.Connect();
			frmMetadataConfig form = new frmMetadataConfig(ws);
			Control config = Ui.Field<Control>(form, "lorsadexConfigMetadate1");
			DataGridView g = Ui.Field<DataGridView>(config, "_grdMetadate");
			string saved = null;
			using (StartTests.MessageCloser())
				Ui.Run(form, () =>
				{
					// The Delete key goes through OnKeyDown with row 2 current and selected, which
					// removes the Culoare row (id 3) before the save sends the deletion.
					g.CurrentCell = g.Rows[2].Cells[0];
					g.Rows[2].Selected = true;
					typeof(DataGridView).GetMethod("OnKeyDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(g, new object[] { new KeyEventArgs(Keys.Delete) });
					Ui.Invoke(config, "cmdSave_Click");
					saved = MetadataTests.Names(g);
				});
			Assert.Equal(new[] { "Salvare completa!" }, Ui.Messages);
			Assert.Equal("Descriere:1,Departament:2,Pagini:4,Data document:5,:", saved);
		}
	}
}
