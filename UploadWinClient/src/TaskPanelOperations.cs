using System;
using System.Windows.Forms;

namespace UploadWinClient
{
    /// <summary>
    /// Reprezinta o operatiune a carei stare este detailata in TaskPanelForm.
    /// </summary>
    public class TaskPanelOperation
    {
        /// <summary>
        /// The constructor never assigns Status, so it holds the enum's zero value until a caller
        /// sets it.
        /// </summary>
        public TaskStatus Status;
        /// <summary>
        /// Textul care va fi afisat in TaskPanelForm.
        /// </summary>
        public String Text;
        /// <summary>
        /// Stilul barei de progres din TaskPanelForm.
        /// </summary>
        public ProgressBarStyle ProgressStyle;

        public DirectionStatus Direction;

        public clsFisier Fisier;
        public lorsadexFileTransfer lorsadexFTR;

        /// <summary>
        /// Initializeaza TaskPanelOperation.
        /// </summary>
        /// <param name="Text">Textul care va fi afisat in TaskPanelForm.</param>
        /// <param name="ProgressStyle">Stilul barei de progres din TaskPanelForm.</param>
        public TaskPanelOperation(
            clsFisier xFisier,
            String Text,
            ProgressBarStyle ProgressStyle,
            DirectionStatus Direction,
            lorsadexFileTransfer lorsadexFT)
        {
            // Parameters share the field names, so "this." is required here; without it each value
            // would be assigned back to the parameter and the field would stay null.
            this.Text = Text;
            this.ProgressStyle = ProgressStyle;
            this.Direction = Direction;
            // Fisier and lorsadexFTR are stored as given, with no null check.
            Fisier = xFisier;
            lorsadexFTR = lorsadexFT;
        }
    }

    /// <summary>
    /// Contine informatiile necesare pentru a porni o operatiune.
    /// </summary>
    public class TaskPanelOperationStartedEventArgs : System.EventArgs
    {
        /// <summary>
        /// The Added event carries the whole operation; the Started, ProgressChanged, Ended and
        /// status events carry only this string, so it is the key that ties them to that operation.
        /// </summary>
        public String Guid;

        /// <summary>
        /// Initializeaza TaskPanelOperationStartedEventArgs.
        /// </summary>
        public TaskPanelOperationStartedEventArgs(String Guid)
        {
            this.Guid = Guid;
        }
    }

    /// <summary>
    /// Contine informatiile necesare pentru a anunta adaugarea unei noi operatiuni.
    /// </summary>
    public class TaskPanelOperationAddedEventArgs : System.EventArgs
    {
        public TaskPanelOperation op;

        /// <summary>
        /// Initializeaza TaskPanelOperationAddedEventArgs.
        /// </summary>
        public TaskPanelOperationAddedEventArgs(TaskPanelOperation op)
        {
            this.op = op;
        }
    }

    /// <summary>
    /// Contine informatiile necesare pentru a anunta terminarea unei operatiuni.
    /// </summary>
    public class TaskPanelOperationEndedEventArgs : System.EventArgs
    {
        public String Guid;
        public Exception Error;

        /// <summary>
        /// Initializeaza TaskPanelOperationEndedEventArgs.
        /// </summary>
        /// <param name="Error">Eroarea care a aparut la terminarea comenzii; null daca aceasta a decurs normal.</param>
        public TaskPanelOperationEndedEventArgs(String Guid, Exception Error)
        {
            this.Guid = Guid;
            this.Error = Error;
        }
    }

    /// <summary>
    /// Contine informatiile necesare pentru a anunta progresul in indeplinirea unei operatiuni.
    /// </summary>
    public class TaskPanelOperationProgressChangedEventArgs : System.EventArgs
    {
        public String Guid;
        /// <summary>
        /// Mesajul de informare pentru utilizator.
        /// </summary>
        public String Message;
        /// <summary>
        /// Stadiul de progres pentru bara de progres din Task Manager, daca este pentru operatiuni sau 
        /// rata de transfer pentru bara de notificari.
        /// </summary>
        public Int32 ProgressPercentage;

        /// <summary>
        /// Initializeaza TaskPanelOperationProgressChangedEventArgs.
        /// </summary>
        public TaskPanelOperationProgressChangedEventArgs(String Guid, Int32 ProgressPercentage, String Message)
        {
            this.Guid = Guid;
            // The value is not range checked; since it may also carry a transfer rate, values
            // outside 0 to 100 can arrive here.
            this.ProgressPercentage = ProgressPercentage;
            this.Message = Message;
        }
    }

    /// <summary>
    /// Contine informatiile necesare pentru a anunta o schimbare in starea unui task
    /// </summary>
    public class TaskPanelStatusUpdate : System.EventArgs
    {
        public String Guid;
        public String Message;

        /// <summary>
        /// Initializeaza TaskPanelStatusUpdate
        /// </summary>
        public TaskPanelStatusUpdate(String Guid, String Message)
        {
            this.Guid = Guid;
            this.Message = Message;
        }
    }
}
