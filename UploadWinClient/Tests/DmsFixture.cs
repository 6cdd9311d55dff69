using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Windows.Forms;
using MTOM_Library.MtomWebService;

namespace UploadWinClient.Tests
{
	/// <summary>
	/// Starts the DMS web service stand-in on a free local port with a fresh data folder and ends it by
	/// its PID; makes stubs/host the working folder, where the client finds the scanner stand-in.
	/// </summary>
	public class DmsFixture : IDisposable
	{
		public readonly string Url;
		public readonly string Root;
		private readonly Process server;
		private readonly string data = Path.Combine(Path.GetTempPath(), "dms-tests-" + Guid.NewGuid().ToString("N"));

		public DmsFixture()
		{
			Root = AppDomain.CurrentDomain.BaseDirectory;
			while (!File.Exists(Path.Combine(Root, "DMS.sln")))
				Root = Path.GetDirectoryName(Root.TrimEnd(Path.DirectorySeparatorChar));
			string dll = Directory.GetFiles(Path.Combine(Root, "stubs", "DmsService", "bin"), "DmsService.dll", SearchOption.AllDirectories)
				.OrderByDescending(File.GetLastWriteTimeUtc).First();
			int port = FreePort();
			server = Process.Start(new ProcessStartInfo("dotnet", "\"" + dll + "\" --port " + port + " --data \"" + data + "\"") { UseShellExecute = false, RedirectStandardOutput = true });
			server.StandardOutput.ReadLine(); // the stand-in says when it listens
			Url = "http://127.0.0.1:" + port + "/DMS.asmx";
			Environment.CurrentDirectory = Path.Combine(Root, "stubs", "host");
		}

		/// <summary>A local port that nothing listened on a moment ago.</summary>
		public static int FreePort()
		{
			TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
			probe.Start();
			int port = ((IPEndPoint)probe.LocalEndpoint).Port;
			probe.Stop();
			return port;
		}

		/// <summary>A client signed in as the given user, as frmLogin leaves it.</summary>
		public MTOM Connect(string user = "admin", string password = "admin")
		{
			MTOM ws = new MTOM();
			ws.Url = Url;
			ws.CookieContainer = new CookieContainer();
			ws.Connect(user, password);
			return ws;
		}

		public void Dispose()
		{
			server.Kill();
			server.WaitForExit();
			Directory.Delete(data, true);
		}
	}

	/// <summary>
	/// Runs a form modally while the steps act on it from a timer, one step a tick; closes and records
	/// every message box shown meanwhile; closes the form after the last step.
	/// </summary>
	public static class Ui
	{
		public static readonly System.Collections.Generic.List<string> Messages = new System.Collections.Generic.List<string>();

		public static void Run(Form form, params Action[] steps)
		{
			int step = 0;
			Timer driver = new Timer { Interval = 150 };
			driver.Tick += delegate
			{
				CloseMessageBoxes();
				if (Application.OpenForms.Cast<Form>().Any(f => f.Modal && f != form && f.Visible))
					return; // a dialog opened by a step runs its own steps
				if (step < steps.Length)
					steps[step++]();
				else
				{
					driver.Stop();
					form.Close();
				}
			};
			driver.Start();
			form.ShowDialog();
			driver.Dispose();
		}

		/// <summary>Acts once on the visible form of type T that matches, when it has been shown for a tick.</summary>
		public static void When<T>(Func<T, bool> match, Action<T> act) where T : Form
		{
			int ticks = 0;
			Timer driver = new Timer { Interval = 150 };
			driver.Tick += delegate
			{
				T form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible && match(f));
				if (form == null || ++ticks < 2)
					return;
				driver.Dispose();
				act(form);
			};
			driver.Start();
		}

		public static void When<T>(Action<T> act) where T : Form
		{
			When<T>(f => true, act);
		}

		/// <summary>Puts a file on the service in one chunk, as an upload leaves it; returns its GUIDFile.</summary>
		public static string Put(MTOM ws, string name, byte[] data)
		{
			string guid = Guid.NewGuid().ToString();
			ws.UploadChunk(guid, 1, name, 0, data);
			return guid;
		}

		public static void CloseMessageBoxes()
		{
			foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
				if (f.GetType().Name == "MessageBoxForm")
				{
					Messages.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f));
					f.Close();
				}
		}

		/// <summary>Calls a form's private event handler, as a click on its control does.</summary>
		public static void Invoke(object target, string handler)
		{
			target.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(target, new object[] { null, EventArgs.Empty });
		}

		public static T Field<T>(object target, string name)
		{
			return (T)target.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(target);
		}
	}
}
