/*
 * Scans one file by running a command-line scanner found at one of two fixed paths. While the
 * scanner runs, the elapsed time is shown on the given label. When it ends, the label shows the
 * outcome as text and colour. ScanFile returns true only when the scanner exits with code 0.
 * Everything runs on the label's UI thread. Setting Cancel while the wait loop is pumping messages
 * kills the scan. A missing scanner, an empty path or any exception shows a message box and
 * returns false.
 */
using System;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using System.IO;

namespace ixvoTra
{
    class clsSecurityEssentials
    {
        LabelX mvarLblRezultat;
        string mvarFilePath;
        public bool Cancel { get; set; }

        /// <summary>
        /// An empty value means no scanner was found. It is filled in on each ScanFile call.
        /// </summary>
        string antivirus = "";

        string MSEx32 = "C:\\\\Program Files (x86)\\\\Microsoft Security Client\\\\MpCmdRun.exe";
        string MSEx64 = "C:\\\\Program Files\\\\Microsoft Security Client\\\\MpCmdRun.exe";

            

        public clsSecurityEssentials(LabelX lblRezultat, string FilePath)
        {
            mvarFilePath = FilePath;
            mvarLblRezultat = lblRezultat;

        }


        private delegate bool ScanFileDelegate();
        public bool ScanFile()
        {
            // The call is re-run on the label's thread, and the boxed bool result is unwrapped.
            if (mvarLblRezultat.InvokeRequired)
            {
                return (bool)mvarLblRezultat.Invoke(new ScanFileDelegate(ScanFile));
            }
            else
            {
                // The 64-bit Program Files path is checked first, so it wins when both exist.
                if (File.Exists(MSEx64))
                {
                    antivirus = MSEx64;
                }
                else if (File.Exists(MSEx32))
                {
                    antivirus = MSEx32;
                }

                if (antivirus != "")
                {
                    mvarLblRezultat.Text = "";

                    if (mvarFilePath != "")
                    {
                        System.Diagnostics.Process proc = null;
                        try
                        {
                            proc = new System.Diagnostics.Process();

                            proc.EnableRaisingEvents = false;
                            // CreateNoWindow only takes effect when UseShellExecute is false.
                            proc.StartInfo.UseShellExecute = false;
                            proc.StartInfo.CreateNoWindow = true;

                            proc.StartInfo.FileName = antivirus;
                            // The path is put in quotes so that spaces in it do not split it into
                            // several arguments.
                            proc.StartInfo.Arguments = "-Scan -ScanType 3 -File \"" + mvarFilePath + "\"";

                            proc.Start();
                            // StartTime is local time, like DateTime.Now, so the two can be
                            // subtracted for the elapsed time.
                            DateTime tstart = proc.StartTime;
                            TimeSpan ts;
                            // DoEvents inside the loop keeps the UI responsive while waiting. It
                            // is also the only point where UI handlers can run and set Cancel.
                            while (!proc.HasExited)
                            {
                                if (this.Cancel)
                                {
                                    // After a cancel the process is killed and closed, and the
                                    // finally block still disposes it.
                                    proc.Kill();
                                    proc.Close();
                                    return false;
                                }

                                ts = DateTime.Now.Subtract(tstart);
                                // After 1.5 seconds this reads "Scanare...00:00:01.500".
                                mvarLblRezultat.Text = "Scanare..." + ts.ToString(@"hh\:mm\:ss\.fff");
                                Application.DoEvents();
                            }

                            // Exit code 0 gives green text and 2 gives red. Any other code gives
                            // yellow, and only 0 makes the method return true.
                            if (proc.ExitCode == 0)
                            {
                                mvarLblRezultat.Text = "Nu s-a gasit niciun virus!";
                                mvarLblRezultat.ForeColor = System.Drawing.Color.Green;
                            }
                            else if (proc.ExitCode == 2)
                            {
                                mvarLblRezultat.ForeColor = System.Drawing.Color.Red;
                                mvarLblRezultat.Text = "Fisier Virusat!!!";
                            }
                            else
                            {
                                mvarLblRezultat.ForeColor = System.Drawing.Color.Yellow;
                                mvarLblRezultat.Text = "Rezultat necunoscut.";
                            }

                            // ExitTime minus StartTime gives the total duration, which is appended
                            // to the result text, for example " Durata scanare : 00:00:12.034".
                            DateTime tstop = proc.ExitTime;
                            TimeSpan tsd = tstop.Subtract(tstart);
                            mvarLblRezultat.Text += " Durata scanare : " + tsd.ToString(@"hh\:mm\:ss\.fff");

                            return proc.ExitCode == 0;
                        }
                        catch (Exception ex)
                        {
                            // Any failure, such as the scanner not starting, is shown and treated
                            // as a failed scan.
                            MessageBoxEx.Show(ex.Message);

                            return false;
                        }
                        finally
                        {
                            // Dispose runs on every exit path after the process object is created,
                            // including the cancel and exception returns.
                            if (proc != null)
                                proc.Dispose();
                        }
                    }
                    else
                    {
                        MessageBoxEx.Show("Selectati un fisier!");
                        return false;
                    }
                }
                else
                {
                    MessageBoxEx.Show("Nu aveti instalat 'Microsoft SelveRa'!");
                    return false;
                }
            }
        }
    }
}
