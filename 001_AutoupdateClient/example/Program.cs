/*
 * Reads the check URL and install location from app settings, passes them with the running
 * executable's path to AutoUpdateHelper.CheckUpdate, and prints whether an update started.
 */
using System;
using System.Configuration;
using System.Windows.Forms;

using Autoupdate_Client;

namespace Launcher
{
    static class Program
    {
        //usage: Launcher.exe [-update | -forceupdate]
        [STAThread]
        static void Main()
        {
            bool updateStarted = AutoUpdateHelper.CheckUpdate(ConfigurationManager.AppSettings["checkUrl"], ConfigurationManager.AppSettings["installLocation"], Application.ExecutablePath);
            Console.WriteLine(updateStarted ? "Update started." : "No update started.");
        }
    }
}
