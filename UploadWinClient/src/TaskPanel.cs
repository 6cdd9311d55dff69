/*
 * A WinForms panel that stacks one TaskPanelItem per transfer operation vertically, keeps them in
 * List, and finds each item's control by the name "pnl" plus the GUID with hyphens removed.
 * AddOperation places each new item at NextPanelPoint and then moves that point down by one item
 * height. StartOperation, PauseOperation, EndOperation and ProgressChanged first re-invoke
 * themselves on the UI thread when needed, then update status, label and progress bar.
 * EndOperation can remove a finished item and shift the items below it up, moving NextPanelPoint
 * back to match. DrawingControl suspends drawing for the duration of each change.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using MTOM_Library;
using UploadWinClient.Drawing;

namespace UploadWinClient
{
	public class TaskPanel : System.Windows.Forms.Panel
	{
		public bool RemoveItemsWhenFinished = false;
		public bool RemoveItemsOnError = false;
		private IContainer components = null;
		private ImageList imageList1;
		public List<TaskPanelItem> List = new List<TaskPanelItem>();
		Point NextPanelPoint = new Point(0, 0);
		int TaskPanelItemHeight = 70;
		public bool AutoSizeForm = true;

		public TaskPanel()
		{
			InitializeComponent();
			// The height used for layout is read from a freshly built default TaskPanelItem, so
			// the initial value of 70 is replaced here.
			TaskPanelItemHeight = new TaskPanelItem().Height;
		}

		public int RunningTasks_Count()
		{
			int RunningTasks = 0;
			for (int i = 0; i < List.Count; i++)
				if (List[i].op.Status == TaskStatus.Running)
					RunningTasks++;
			return RunningTasks;
		}
		/// <summary>
		/// If no item has a matching GUIDFile, this returns a new empty TaskPanelItem rather than
		/// null.
		/// </summary>
		public TaskPanelItem GetTaskPanel(string GUIDFile)
		{
			for (int i = 0; i < List.Count; i++)
				if (List[i].op.Fisier.GUIDFile == GUIDFile)
					return List[i];
			return new TaskPanelItem();
		}

		#region Add/Start/End Operation Task

		public void AddOperation(TaskPanelOperation op)
		{
			DrawingControl.SuspendDrawing(this);
			lock (this)
			{
				TaskPanelItem TPI = new TaskPanelItem(op);
				op.Status = TaskStatus.Waiting;
				TPI.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
				TPI.Location = NextPanelPoint;
				TPI.Width = Width;
				Controls.Add(TPI);
				List.Add(TPI);
				// The parent grows only once there are two or more items, and its height is capped
				// at 550; with a 70-pixel item height, 3 items give 80 + 210 = 290, while 7 items
				// give 570, which is capped to 550.
				if (AutoSizeForm && List.Count > 1)
					Parent.Height = Math.Min(550, 80 + (TaskPanelItemHeight * List.Count));
				NextPanelPoint.Y += TaskPanelItemHeight;
			}
			DrawingControl.ResumeDrawing(this);
			this.PerformLayout();
			this.Refresh();
		}

		delegate void StartOperationDelegate(string Guid);
		public void StartOperation(string Guid)
		{
			if (this.InvokeRequired)
			{
				// Invoca o metoda de la thread-ul principal
				this.Invoke(new StartOperationDelegate(StartOperation), new object[] { Guid });
				return;
			}
			lock (this)
			{
				DrawingControl.SuspendDrawing(this);
				// This lookup relies on each item's control Name being "pnl" plus the GUID without
				// hyphens; if no control matches, drawing is resumed and nothing changes.
				TaskPanelItem TP = Controls["pnl" + Guid.Replace("-", "")] as TaskPanelItem;
				if (TP == null)
				{
					DrawingControl.ResumeDrawing(this);
					return;
				}
				TP.op.Status = TaskStatus.Running;
				TP.progressBar1.Visible = true;
				DrawingControl.ResumeDrawing(this);
				Parent.PerformLayout();
				Parent.Refresh();
			}
		}

		delegate void EndOperationDelegate(string Guid, Exception ex);
		public void EndOperation(string Guid, Exception ex)
		{
			if (this.InvokeRequired)
			{
				// Invoca o metoda de la thread-ul principal
				this.Invoke(new EndOperationDelegate(EndOperation), new object[] { Guid, ex });
				return;
			}
			lock (this)
			{
				DrawingControl.SuspendDrawing(this);
				TaskPanelItem TP = Controls["pnl" + Guid.Replace("-", "")] as TaskPanelItem;
				if (TP == null)
				{
					DrawingControl.ResumeDrawing(this);
					Parent.PerformLayout();
					Parent.Refresh();
					return;
				}
				// When there is no exception, a paused or failed task shows "Pause" and keeps its
				// item; a resumed, running or waiting task becomes Success.
				if (ex == null)
				{
					if (TP.op.Status == TaskStatus.Pause || TP.op.Status == TaskStatus.Failed)
					{
						TP.lblStatus.Text = "Pause";
						DrawingControl.ResumeDrawing(this);
						Parent.PerformLayout();
						Parent.Refresh();
						return;
					}
					if (TP.op.Status == TaskStatus.Resume || TP.op.Status == TaskStatus.Running || TP.op.Status == TaskStatus.Waiting)
						TP.op.Status = TaskStatus.Success;
					if (TP.op.Status == TaskStatus.Success)
						TP.lblStatus.Text = "Complete";
				}
				else
				{
					TP.op.Status = TaskStatus.Failed;
					TP.lblStatus.Text = ex.Message;
				}
				// Items stay on the panel unless RemoveItemsWhenFinished is set, and failed items
				// are removed only when RemoveItemsOnError is also set.
				if (!RemoveItemsWhenFinished)
				{
					DrawingControl.ResumeDrawing(this);
					Parent.PerformLayout();
					Parent.Refresh();
					return;
				}
				if (!RemoveItemsOnError && ex != null)
				{
					DrawingControl.ResumeDrawing(this);
					Parent.PerformLayout();
					Parent.Refresh();
					return;
				}

				TP.progressBar1.Visible = false;

				// i counts the items visited up to and including the match. After the Remove it is
				// reduced by one, so it becomes the index of the first item that followed the
				// match. For A, B, C with B removed, i goes 2 then 1, and List[1] is C. With no
				// match, i ends at List.Count and no items are shifted.
				TaskPanelItem TPitem = null;
				int i = 0;
				foreach (TaskPanelItem t in List)
				{
					i++;
					if (t.op.Fisier.GUIDFile == Guid)
					{
						TPitem = t;
						break;
					}
				}
				if (TPitem != null)
				{
					List.Remove(TPitem);
					i--;
				}

				#region Removind the item from Control list

				Control TPRemove = null;
				foreach (Control c in Controls)
				{
					if (c.Name == "pnl" + Guid.Replace("-", ""))
					{
						TPRemove = c;
						break;
					}
				}
				if (TPRemove != null)
				{
					Controls.Remove(TPRemove);
				}
				#endregion

				// Moving NextPanelPoint back up lets the next added item take the bottom slot that
				// the shift leaves free.
				NextPanelPoint.Y -= TaskPanelItemHeight;
				for (int j = i; j < List.Count; j++)
				{
					string TPName = "pnl" + List[j].op.Fisier.GUIDFile.Replace("-", "");
					if (Controls[TPName] != null)
					{
						Controls[TPName].Top -= TaskPanelItemHeight;
					}
				}
				DrawingControl.ResumeDrawing(this);
				Parent.PerformLayout();
				Parent.Refresh();
			}
		}
		#endregion

		#region Pause Task

		delegate void PauseOperationDelegate(string Guid, TaskStatus xStatus, string xMessege);
		public void PauseOperation(string Guid, TaskStatus xStatus, string xMessege)
		{
			if (this.InvokeRequired)
			{
				// Invoca o metoda de la thread-ul principal
				this.Invoke(new PauseOperationDelegate(PauseOperation), new object[] { Guid, xStatus, xMessege });
				return;
			}
			lock (this)
			{
				DrawingControl.SuspendDrawing(this);
				TaskPanelItem TP = Controls["pnl" + Guid.Replace("-", "")] as TaskPanelItem;
				if (TP == null)
				{
					DrawingControl.ResumeDrawing(this);
					return;
				}
				TP.op.Status = xStatus;
				TP.progressBar1.Visible = true;
				TP.lblStatus.Text = xMessege;
				TP.cmdStart.Enabled = true;
				TP.cmdPause.Enabled = false;
				DrawingControl.ResumeDrawing(this);
				Parent.PerformLayout();
				Parent.Refresh();
			}
		}
		#endregion

		#region Progress Change

		delegate void ProgressChangedDelegate(FileTransferBase ft, int ProgressPercentage, string Message);
		public void ProgressChanged(FileTransferBase ft, int ProgressPercentage, string Message)
		{
			// The GUID is read before the thread check, so the invoked call reads it again on the
			// UI thread.
			string _Guid = ft.Guid;
			if (this.InvokeRequired)
			{
				// Invoca o metoda de la thread-ul principal
				this.Invoke(new ProgressChangedDelegate(ProgressChanged), new object[] { ft, ProgressPercentage, Message });
				return;
			}
			string TPName = "pnl" + _Guid.Replace("-", "");
			if (Controls[TPName] == null)
				return;
			TaskPanelItem TP = Controls[TPName] as TaskPanelItem;
			TP.lblStatus.Text = Message;
			// A task that was paused, cancelled or failed from the panel has its transfer asked to
			// stop on the next progress report. Any exception from that request is shown in a
			// message box.
			if (TP.op.Status == TaskStatus.Pause | TP.op.Status == TaskStatus.Cancelled | TP.op.Status == TaskStatus.Failed)
			{
				try
				{
					ft.CancelTransfer = true;
					ft.CancelAsync();
				}
				catch (System.Exception ex)
				{
					MessageBox.Show(ex.Message);
				}
			}
			// Only values strictly between 0 and Maximum move the bar. The bar is hidden while the
			// message contains "waiting" in any letter case.
			if (ProgressPercentage > 0 && ProgressPercentage < TP.progressBar1.Maximum)
			{
				TP.progressBar1.Value = ProgressPercentage;
				TP.progressBar1.Visible = Message.ToLower().IndexOf("waiting") < 0;
			}
		}
		#endregion

		#region Component Designer generated code

		/// <summary>
		/// Disposes the designer's component container, which owns the image list, before the base
		/// panel is disposed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Loads the image list from the control's resources under three keys and sets the panel's
		/// default size to 400 by 18.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TaskPanel));
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.SuspendLayout();
			// 
			// imageList1
			// 
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList1.Images.SetKeyName(0, "right_arrow.gif");
			this.imageList1.Images.SetKeyName(1, "tick.ico");
			this.imageList1.Images.SetKeyName(2, "error.ico");
			// 
			// TaskPanel
			// 
			this.Size = new System.Drawing.Size(400, 18);
			this.ResumeLayout(false);
		}
		#endregion

	}
}
