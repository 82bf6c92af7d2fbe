/*
 * Decides at startup whether to offer an update and, if the user agrees, runs the download dialog
 * on its own thread. CheckUpdate reads the saved skip record from Helper.DataConfig, lets one
 * command-line flag override the once-a-day skip, and asks Helper.CheckNewVersion whether the
 * server has a newer build. It then either starts the update thread or records that today's offer
 * was declined. The static properties carry the URL, install folder and startup exe from
 * CheckUpdate to the update thread, so they must be set before that thread starts.
 */
using System;

using Autoupdate_Client.Dialog;

namespace Autoupdate_Client
{
    public class AutoUpdateHelper
    {
        private static String DownloadUrl { get; set; }
        private static String InstallLocation { get; set; }
        private static String StartupExe { get; set; }

        public static bool CheckUpdate(String checkUrl, String installLocation, String startupExe)
        {
            bool skipUpdate = false;
            bool forceUpdate = false;

            //read from config
            String executedVersion = ""; 
            DateTime lastSkipUpdate = DateTime.MinValue;
            Helper.DataConfig.ReadDataConfig(out executedVersion, out lastSkipUpdate);
            // The skip holds only for the same installed version on the same calendar day; if it
            // was skipped yesterday, or the program has been upgraded since, the check runs again.
            if (executedVersion == Helper.GetInstalledVersion() && lastSkipUpdate.Date == DateTime.Today)
            {
                skipUpdate = true;
            }

            //commandline -update [force update]
            //usage main.exe -update
            String[] cmdArgs = Environment.GetCommandLineArgs();
            // Only exactly one argument is looked at; any other count or value leaves the saved
            // skip in effect.
            if (cmdArgs.Length == 2)
            {
                if (cmdArgs[1] == "-update")
                {
                    skipUpdate = false;
                }
                else if (cmdArgs[1] == "-forceupdate")
                {
                    skipUpdate = false;
                    // Forced mode makes CheckNewVersion report an update even when the server
                    // version is not newer.
                    forceUpdate = true;
                }
            }

            if (!skipUpdate)
            {
                try
                {
                    string downloadUrl = "";
                    string downloadVersion = "";
                    if (Helper.CheckNewVersion(checkUrl, out downloadUrl, out downloadVersion, forceUpdate))
                    {
                        var result = System.Windows.Forms.MessageBox.Show("ตรวจพบโปรแกรมรุ่นใหม่ " + downloadVersion + " ท่านต้องการจะอัปเดตในขณะนี้หรือไม่?", "อัปเดตโปรแกรม", System.Windows.Forms.MessageBoxButtons.YesNo);
                        if(System.Windows.Forms.DialogResult.Yes == result)
                        {
                            InstallLocation = installLocation;
                            StartupExe = startupExe;

                            DownloadUrl = downloadUrl;
                            // A Windows Forms message loop needs a single-threaded apartment, so
                            // the apartment state is set before Start.
                            System.Threading.Thread thread = new System.Threading.Thread(update);
                            thread.SetApartmentState(System.Threading.ApartmentState.STA);
                            thread.Start();
                            // True tells the caller an update thread is running; any exception
                            // from the check is swallowed below and ends in false.
                            return true;
                        }
                        else
                        {
                            executedVersion = Helper.GetInstalledVersion();
                            // Saving the installed version with the current time suppresses the
                            // prompt until tomorrow or until the version changes.
                            lastSkipUpdate = DateTime.Now;
                            Helper.DataConfig.WriteDataConfig(executedVersion, lastSkipUpdate);
                        }
                    }
                }
                catch (Exception)
                {
                }
            }
            return false;
        }

        private static void update()
        {
            System.Windows.Forms.Application.Run(new Download(DownloadUrl, InstallLocation, StartupExe));
        }
    }
}
