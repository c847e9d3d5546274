// Stand-in for SendFileTo.MAPI (a wrapper of Windows' MAPISendMail, which is not to be had here):
// SendMail opens the desktop's mail composer through xdg-email with the file attached and the
// subject filled in, and returns when the composer has taken the message (the caller deletes the
// file afterwards). Without xdg-email the user is told that no mail program could be started.
using System;
using System.Diagnostics;
using System.Windows.Forms;

namespace SendFileTo
{
    public class MAPI
    {
        public static bool SendMail(string filename, string subject)
        {
            try
            {
                var info = new ProcessStartInfo("xdg-email",
                    "--subject \"" + (subject ?? "").Replace("\"", "\\\"") + "\" --attach \"" + filename.Replace("\"", "\\\"") + "\"")
                { UseShellExecute = false };
                using (Process p = Process.Start(info))
                {
                    p.WaitForExit();
                    return p.ExitCode == 0;
                }
            }
            catch (Exception)
            {
                MessageBox.Show("No mail program could be started to send the file.", "Send by email",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
        }
    }
}
