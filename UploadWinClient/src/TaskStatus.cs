/*
 * Enumerations for the state of a transfer operation and for whether it uploads or downloads a
 * file.
 */
namespace UploadWinClient
{
    public enum TaskStatus
    {
        NotStarted,
        Waiting,
        Running,
        Pause,
        Resume,
        Success,
        Failed,
        Cancelled
    }

    public enum DirectionStatus
    {
        Upload,
        Download
    }
}
