/*
 * End-to-end transfer tests on a shown frmMain against the fixture's service, plus direct checks
 * of TaskPanel and lorsadexFileTransfer.GetOffset. xUnit makes a new instance per test, so the
 * constructor and Dispose give each test its own client, temp folder and workspace, while the
 * service is shared. Uploads pass through Mono's open file dialog and downloads through
 * frmLocalFolders. Progress is watched through each TaskPanelItem's status label and op.Status
 * while Wait pumps messages. The ended counter of OperationEnded events is the main signal that
 * transfers have finished.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Threading;
using System.Windows.Forms;
using MTOM_Library.MtomWebService;
using Xunit;
using Timer = System.Windows.Forms.Timer;

namespace UploadWinClient.Tests
{
	public class TransferTests : IClassFixture<DmsFixture>, IDisposable
	{
		/// <summary>
		/// Reaches Mono's private FileDialog members used by Upload.
		/// </summary>
		private const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;
		private readonly MTOM ws;
		private readonly string dir = Path.Combine(Path.GetTempPath(), "transfers-" + Guid.NewGuid().ToString("N"));
		private readonly string workspace;
		private frmMain main;
		/// <summary>
		/// Raised through Interlocked so the count stays right whichever thread raises
		/// OperationEnded.
		/// </summary>
		private int ended;
		/// <summary>
		/// Written by Download's dialog handler: the root node's Tag, then every node's full path.
		/// </summary>
		private string tree;

		public TransferTests(DmsFixture dms)
		{
			// Each test signs in anew; the shared service keeps files from the other tests.
			ws = dms.Connect();
			workspace = Directory.CreateDirectory(Path.Combine(dir, "Workspace")).FullName;
		}

		public void Dispose()
		{
			if (main != null)
			{
				Ui.Field<Timer>(main.lorsadexFTR, "scheduler").Stop();
				foreach (TaskPanelItem i in main.taskPanel1.List)
					i.op.Status = TaskStatus.Cancelled; // a test that failed mid-way stops its transfers first
				// Lets the transfers see the cancellation before the window is disposed.
				Pump(500);
				main.Dispose();
			}
			Directory.Delete(dir, true);
		}

		/// <summary>The main window, shown, its workspace a fresh folder, chunks of 10 KB.</summary>
		private frmMain Main()
		{
			main = StartTests.Main(ws); // frmMain as the program makes it
			main.LocalSettings.Workspace_Folder = workspace;
			// The unit is KB: the asserted progress steps are 10240 bytes.
			main.LocalSettings.Chunk_Size = 10;
			// Subscribed before any transfer starts, so no ending is missed.
			main.lorsadexFTR.OperationEnded += delegate { Interlocked.Increment(ref ended); };
			main.Show();
			return main;
		}

		/// <summary>Pumps messages until done holds.</summary>
		private static void Wait(Func<bool> done)
		{
			// A 60-second limit makes a stuck transfer fail the test instead of hanging it.
			DateTime limit = DateTime.Now.AddSeconds(60);
			while (!done())
			{
				Assert.True(DateTime.Now < limit, "timed out");
				// Timers and dialog handlers run only while messages are pumped, so nothing
				// advances without this.
				Application.DoEvents();
				Thread.Sleep(1);
			}
		}

		private static void Pump(int ms)
		{
			DateTime end = DateTime.Now.AddMilliseconds(ms);
			Wait(() => DateTime.Now > end);
		}

		private string NewFile(string name, int size)
		{
			byte[] data = new byte[size];
			// Seeded with the size, so a file of a given size always has the same bytes.
			new Random(size).NextBytes(data);
			string path = Path.Combine(dir, name);
			File.WriteAllBytes(path, data);
			return path;
		}

		private static string Md5(string path)
		{
			using (MD5 md5 = MD5.Create())
				return BitConverter.ToString(md5.ComputeHash(File.ReadAllBytes(path))).Replace("-", "").ToLowerInvariant();
		}

		private static List<string> Record(TaskPanelItem item)
		{
			List<string> seen = new List<string>();
			// Only status changes after this call are recorded; the list keeps filling as the
			// label changes.
			item.lblStatus.TextChanged += delegate { seen.Add(item.lblStatus.Text); };
			return seen;
		}

		/// <summary>
		/// Upload... with the file picked in Mono's open file dialog: its folder typed and opened first, since the
		/// dialog refuses a file while the folder it remembers from an earlier run no longer exists.
		/// </summary>
		private static TaskPanelItem Upload(frmMain m, string path)
		{
			Ui.When<Form>(f => f.GetType().Name == "DialogForm", dlg =>
			{
				FileDialog fd = Ui.Field<FileDialog>(dlg, "owner");
				foreach (string typed in new[] { Path.GetDirectoryName(path), path })
				{
					((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", Private).GetValue(fd)).Text = typed;
					typeof(FileDialog).GetMethod("OnClickOpenSaveButton", Private).Invoke(fd, new object[] { null, EventArgs.Empty });
				}
			});
			Ui.Invoke(m, "cmdUpload_Click");
			// The operation just added is the last item in the panel.
			return m.taskPanel1.List.Last();
		}

		private static IEnumerable<TreeNode> Nodes(TreeNodeCollection c)
		{
			// Preorder flattening: each node, then its subtree.
			return c.Cast<TreeNode>().SelectMany(n => new[] { n }.Concat(Nodes(n.Nodes)));
		}

		/// <summary>Download of the listed file into the folder confirmed in frmLocalFolders; keeps the tree shown.</summary>
		private TaskPanelItem Download(frmMain m, string guid, string folder)
		{
			// Waits for the refreshed list to show the file before selecting it.
			Wait(() => m.lstFiles.Items.Cast<ListViewItem>().Any(i => (string)i.Tag == guid));
			foreach (ListViewItem i in m.lstFiles.Items)
				i.Selected = (string)i.Tag == guid;
			Ui.When<Form>(f => f is frmLocalFolders, d =>
			{
				TreeView tv = Ui.Field<TreeView>(d, "tvwMain");
				tree = tv.Nodes[0].Tag + "|" + string.Join(",", Nodes(tv.Nodes).Select(n => n.FullPath));
				tv.SelectedNode = Nodes(tv.Nodes).First(n => n.Text == folder);
				Ui.Invoke(d, "cmdSalvare_Click");
			});
			Ui.Invoke(m, "cmdDownload_Click");
			return m.taskPanel1.List.Last();
		}

		[Fact]
		public void UploadIsScannedThenSentInChunksAndAVirusIsRefused()
		{
			frmMain m = Main();
			// 300 KB is 307200 bytes: 30 chunks of 10240.
			string file = NewFile("raport.bin", 300 * 1024), virus = Path.Combine(dir, "eicar.txt");
			File.WriteAllText(virus, @"X5O!P%@AP[4\PZX54(P^)7CC)7}$EICAR-STANDARD-ANTIVIRUS-TEST-FILE!$H+H*");
			TaskPanelItem item = Upload(m, file);
			List<string> seen = Record(item);
			Assert.Equal("raport.bin", m.taskPanel1.List.Single().lblTitle.Text);
			Wait(() => item.lblStatus.Text == "Complete");

			// The clean-scan message ends with the scan time as hh:mm:ss.fff.
			Assert.Contains(seen, s => System.Text.RegularExpressions.Regex.IsMatch(s, @"^Nu s-a gasit niciun virus! Durata scanare : \d\d:\d\d:\d\d\.\d{3}$"));
			Assert.Equal(Color.Green, item.lblStatus.ForeColor);
			// One status for each chunk: 10240, 20480, and so on up to 307200.
			Assert.Equal(Enumerable.Range(1, 30).Select(k => "Upload " + k * 10240 + " / 307200 bytes"), seen.Where(s => s.StartsWith("Upload")));
			Assert.InRange(item.progressBar1.Value, 90, 99);
			bool Listed(TaskPanelItem i, string name) => ws.GetDMSFiles("").Tables[0].Rows.Cast<DataRow>().Any(r => (string)r["GUIDFile"] == i.op.Fisier.GUIDFile && (string)r["Denumire"] == name);
			Assert.True(Listed(item, "raport.bin"));
			Assert.Equal(Md5(file), ws.GetFileHash(item.op.Fisier.GUIDFile));

			TaskPanelItem refused = Upload(m, virus);
			// The status gains "Durata" once the scan has finished.
			Wait(() => refused.lblStatus.Text.Contains("Durata"));
			Assert.StartsWith("Fisier Virusat!!!", refused.lblStatus.Text);
			Assert.Equal(Color.Red, refused.lblStatus.ForeColor);
			Pump(500);
			// After the refusal the service holds no bytes for that GUIDFile.
			Assert.Equal(0, ws.GetFileSize(refused.op.Fisier.GUIDFile));

			TaskPanelItem empty = Upload(m, NewFile("gol.txt", 0));
			Wait(() => ended == 2);
			Assert.Equal("Complete", empty.lblStatus.Text);
			Assert.True(Listed(empty, "gol.txt"), "an empty file shown Complete is not on the service");
		}

		/// <summary>Pauses the running transfer, checks it stands still, starts it again and checks it goes on from there.</summary>
		private static void PauseAndStart(TaskPanelItem item, Func<long> moved, long size)
		{
			// Waits until some bytes have moved, so the pause lands mid-transfer.
			Wait(() => moved() > 0);
			Ui.Invoke(item, "cmdPause_Click");
			Wait(() => item.lblStatus.Text == "Pause");
			long reached = moved();
			Assert.InRange(reached, 1, size - 1);
			Pump(500);
			// Nothing moves while paused: the count stays where the pause left it.
			Assert.Equal(reached, moved());
			Assert.Equal(TaskStatus.Pause, item.op.Status);

			List<string> seen = Record(item);
			Ui.Invoke(item, "cmdStart_Click");
			Wait(() => item.lblStatus.Text == "Complete");
			// The first byte status after Start is one chunk past the reached offset, so the
			// transfer resumes and does not restart. For example, reached 30720 gives "Upload
			// 40960 / 1048576 bytes".
			Assert.Equal(item.op.Direction + " " + (reached + 10240) + " / " + size + " bytes", seen.First(s => s.EndsWith(" bytes")));
		}

		[Fact]
		public void PauseStopsAnUploadOrDownloadStartGoesOnFromTheOffsetReachedCancelEndsIt()
		{
			const int size = 1024 * 1024;
			// The same bytes are put in one chunk as copie.bin, as the source for the download.
			string file = NewFile("mare.bin", size), listed = Ui.Put(ws, "copie.bin", File.ReadAllBytes(file));
			frmMain m = Main();
			TaskPanelItem up = Upload(m, file);
			string guid = up.op.Fisier.GUIDFile;
			PauseAndStart(up, () => ws.GetFileSize(guid), size);
			Assert.Equal(Md5(file), ws.GetFileHash(guid));

			TaskPanelItem down = Download(m, listed, "Root");
			string copy = Path.Combine(workspace, "copie.bin");
			// For a download, progress is the local partial file's length.
			PauseAndStart(down, () => File.Exists(copy) ? new FileInfo(copy).Length : 0, size);
			Assert.Equal(Md5(file), Md5(copy));

			TaskPanelItem cancelled = Upload(m, file);
			string cguid = cancelled.op.Fisier.GUIDFile;
			Wait(() => ws.GetFileSize(cguid) > 0);
			// Answers Yes to the confirmation that cmdTask_Click shows.
			Ui.When<Form>(f => f.GetType().Name == "MessageBoxForm", box => Ui.Invoke(box, "YesClick"));
			Ui.Invoke(cancelled, "cmdTask_Click");
			Assert.Equal(TaskStatus.Cancelled, cancelled.op.Status);
			// Five endings: each paused transfer ends once on Pause and once on completion, plus
			// the cancelled one.
			Wait(() => ended == 5);
			long sent = ws.GetFileSize(cguid);
			Pump(500);
			// The service's size stops growing after the cancel.
			Assert.Equal(sent, ws.GetFileSize(cguid));
			Assert.True(sent < size);
			Assert.Equal(TaskStatus.Cancelled, cancelled.op.Status);
		}

		[Fact]
		public void DownloadGoesToTheFolderPickedInTheWorkspaceTreeAndIsCheckedByMD5()
		{
			byte[] data = new byte[200 * 1024];
			new Random(1).NextBytes(data);
			string guid = Ui.Put(ws, "contract.pdf", data);
			Directory.CreateDirectory(Path.Combine(workspace, "Proiecte", "2024"));
			frmMain m = Main();
			// Makes the download check its copy's MD5 against the service.
			m.LocalSettings.Verify_File_Download = true;
			TaskPanelItem first = Download(m, guid, "Proiecte");
			// The tree is rooted at the workspace, shown as Root, with every subfolder.
			Assert.Equal(workspace + "|Root,Root\\Proiecte,Root\\Proiecte\\2024", tree);
			Wait(() => ended == 1);
			Assert.Equal("Complete", first.lblStatus.Text);
			Assert.Equal(data, File.ReadAllBytes(Path.Combine(workspace, "Proiecte", "contract.pdf")));

			// Again, into the root over a partial copy with other bytes (the resume appends after them): the new
			// item fails with the message, the first stays Complete.
			File.WriteAllBytes(Path.Combine(workspace, "contract.pdf"), new byte[50 * 1024]);
			TaskPanelItem again = Download(m, guid, "Root");
			Wait(() => ended == 2);
			// The copy differs because it starts with the old zero bytes, so the MD5 check fails
			// this item.
			Assert.Equal("Fisierul descarcat difera de cel de pe server (MD5)!", again.lblStatus.Text);
			Assert.Equal(TaskStatus.Failed, again.op.Status);
			Assert.Equal("Complete", first.lblStatus.Text);
		}

		private static IEnumerable<GridItem> Items(GridItem g)
		{
			// Preorder flattening of a property grid's items.
			return new[] { g }.Concat(g.GridItems.Cast<GridItem>().SelectMany(Items));
		}

		[Fact]
		public void LocalSettingsEditTheTransfersOwnSettingsAndWithOneThreadASecondUploadWaits()
		{
			frmMain m = Main();
			object edited = null;
			Ui.When<Form>(f => f is frmLocalSettings, f =>
			{
				PropertyGrid grid = Ui.Field<PropertyGrid>(f, "advPropertyGrid1");
				edited = grid.SelectedObject;
				GridItem root = grid.SelectedGridItem;
				// Climbs to the root, since the selected item may be nested in a category.
				while (root.Parent != null)
					root = root.Parent;
				GridItem threads = Items(root).First(g => g.Label == "Max_Threads");
				// Set from a string, so the grid's conversion of typed text to int is used.
				threads.GetType().GetMethod("SetValue").Invoke(threads, new object[] { "1", null }); // as typed in the grid
				f.Close();
			});
			Ui.Invoke(m, "cmdLocalSettings_Click");
			// The grid edits the very settings object the transfer engine uses, not a copy.
			Assert.Same(m.lorsadexFTR.LocalSettings, edited);
			Assert.Equal(1, m.LocalSettings.Max_Threads);

			TaskPanelItem a = Upload(m, NewFile("a.bin", 1024 * 1024)), b = Upload(m, NewFile("b.bin", 20 * 1024));
			bool queued = false;
			Wait(() =>
			{
				// While a is unfinished, b must stay Waiting: with one thread the second upload
				// queues.
				if (a.op.Status != TaskStatus.Success)
					Assert.Equal(TaskStatus.Waiting, b.op.Status);
				// Proves a was actually seen running, not only queued.
				queued |= a.op.Status == TaskStatus.Running;
				return ended == 2;
			});
			Assert.True(queued);
			Assert.Equal("Complete", b.lblStatus.Text);
		}

		private static TaskPanelItem Add(TaskPanel p)
		{
			clsFisier f = new clsFisier(Guid.NewGuid().ToString(), "", "x.txt", 1, 0, false, "");
			p.AddOperation(new TaskPanelOperation(f, "x.txt", ProgressBarStyle.Continuous, DirectionStatus.Upload, null));
			return p.List.Last();
		}

		[Fact]
		public void EndOperationKeepsPausedItemsShowsErrorsAndTheRemoveFlagsMoveLaterItemsUp()
		{
			using (Form f = new Form())
			{
				TaskPanel p = new TaskPanel();
				f.Controls.Add(p);
				f.Show();
				TaskPanelItem[] it = { Add(p), Add(p), Add(p), Add(p) };
				int h = it[1].Top;
				Func<TaskPanelItem, string> guid = i => i.op.Fisier.GUIDFile;
				p.RemoveItemsWhenFinished = true;
				it[0].op.Status = TaskStatus.Pause;
				// A paused item keeps its status and its place.
				p.EndOperation(guid(it[0]), null);
				// An error marks the item Failed and shows the exception's message.
				p.EndOperation(guid(it[1]), new Exception("Conexiune pierduta"));
				it[2].op.Status = TaskStatus.Running;
				// A clean ending removes the item when RemoveItemsWhenFinished is set; it[3] moves
				// up from 3h to 2h.
				p.EndOperation(guid(it[2]), null);
				Assert.Equal("Pause Pause|Failed Conexiune pierduta", it[0].op.Status + " " + it[0].lblStatus.Text + "|" + it[1].op.Status + " " + it[1].lblStatus.Text);
				Assert.Equal(new[] { it[0], it[1], it[3] }, p.List);
				Assert.False(p.Controls.Contains(it[2]));
				Assert.Equal(new[] { 0, h, 2 * h }, new[] { it[0].Top, it[1].Top, it[3].Top });

				p.RemoveItemsOnError = true;
				// With RemoveItemsOnError, the failed item goes too; it[3] moves to h and the next
				// item added lands at 2h.
				p.EndOperation(guid(it[1]), new Exception("Conexiune pierduta"));
				Assert.Equal(new[] { it[0], it[3] }, p.List);
				Assert.Equal(h, it[3].Top);
				Assert.Equal(2 * h, Add(p).Top);
			}
		}

		[Fact]
		public void GetOffsetIsWhatTheServiceHoldsForAnUploadAndThePartialFileForADownload()
		{
			lorsadexFileTransfer ftr = new lorsadexFileTransfer(ws, new TaskPanel(), new clsLocalSettings());
			// Stopped so the engine does not start queued operations itself.
			Ui.Field<Timer>(ftr, "scheduler").Stop();
			string guid = Guid.NewGuid().ToString(), part = Path.Combine(dir, "part.bin");
			// The same GUIDFile and local path for each direction, so only the direction changes
			// the source of the offset.
			Func<DirectionStatus, long> offset = d => ftr.GetOffset(new TaskPanelOperation(new clsFisier(guid, guid, part, 1, 0, false, ""), "part.bin", ProgressBarStyle.Continuous, d, ftr));
			// Zero both ways: nothing on the service and no local file yet.
			Assert.Equal(0, offset(DirectionStatus.Upload) + offset(DirectionStatus.Download));
			ws.UploadChunk(guid, 1, "part.bin", 0, new byte[1500]);
			File.WriteAllBytes(part, new byte[700]);
			// An upload resumes from the 1500 bytes the service holds; a download resumes from the
			// 700-byte local file.
			Assert.Equal(1500, offset(DirectionStatus.Upload));
			Assert.Equal(700, offset(DirectionStatus.Download));
		}
	}
}
