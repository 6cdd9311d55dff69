/*
 * Turns repainting of a control off and on with the WM_SETREDRAW window message, so batches of
 * changes show at once. Each SuspendDrawing should be followed by a ResumeDrawing.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace UploadWinClient.Drawing
{
   public class DrawingControl
    {
      [DllImport("user32.dll")]
      public static extern int SendMessage(IntPtr hWnd, Int32 wMsg, bool wParam, Int32 lParam);

      private const int WM_SETREDRAW = 11; 

      public static void SuspendDrawing( Control parent)
      {
        SendMessage(parent.Handle, WM_SETREDRAW, false, 0);
      }

      public static void ResumeDrawing(Control parent)
      {
        SendMessage(parent.Handle, WM_SETREDRAW, true, 0);
        // Turning redraw back on does not repaint by itself, so Refresh forces one paint of
        // everything changed while drawing was suspended.
        parent.Refresh();
      }
    }
}
