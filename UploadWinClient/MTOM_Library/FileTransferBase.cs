using System.ComponentModel;

namespace MTOM_Library
{
	/// <summary>
	/// One transfer job: the TaskPanel finds its item by Guid, and the transfer loop stops
	/// when CancelTransfer is set (pause or cancel).
	/// </summary>
	public class FileTransferBase : BackgroundWorker
	{
		public string Guid;
		public bool CancelTransfer;

		public FileTransferBase()
		{
			WorkerSupportsCancellation = true;
		}
	}
}
