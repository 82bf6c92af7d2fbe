/*
 * Dialog that downloads the update installer into the temp folder, shows its progress, and then
 * launches msiexec with the runas verb to install it into the given folder. The Load handler first
 * installs a synchronization context that posts to the dialog, so the WebClient progress and
 * completion callbacks run on the dialog's thread and may touch its controls. OnDownloadComplete
 * checks the downloaded file, starts the installer, reports any failure and then closes the
 * dialog, which ends the Application.Run loop that hosts it.
 */
using System;
using System.Windows.Forms;
using System.Net;
using System.IO;
using System.ComponentModel;
using System.Diagnostics;
using System.Security.Principal;

namespace Autoupdate_Client.Dialog
{
    public partial class Download : Form
    {
        private string installLocation { get; set; } 
        private string startupExe { get; set; }
        private String downloadUrl { get; set; }

        private String downloadedPath { get; set; }
        private System.Windows.Forms.Timer updateTimer { get; set; }
        private int updateTimeCount { get; set; }
        private Process updateProcess { get; set; }

        private Form msgForm { get; set; }

        /// <summary>
        /// The values are stored before InitializeComponent, so they are already set when the Load
        /// handler reads them.
        /// </summary>
        public Download(String downloadUrl, String installLocation, String startupExe)
        {
            this.installLocation = installLocation;
            this.startupExe = startupExe;
            this.downloadUrl = downloadUrl;

            InitializeComponent();
        }

        private void Download_Load(object sender, EventArgs e)
        {
            String errMessage = "ขออภัยเกิดข้อผิดพลาดขณะทำการดาวน์โหลดไฟล์ กรุณาลองใหม่อีกครั้งในภายหลัง";

            //prepare download
            try
            {
                //Mono would run the WebClient events on the first Windows Forms thread rather than on this dialog's
                System.Threading.SynchronizationContext.SetSynchronizationContext(new DialogSynchronizationContext(this));
                WebClient webClient = new WebClient();
                // The file name comes from Helper.GetFileName, which makes HEAD requests, so
                // network work happens here before the download begins.
                downloadedPath = Path.GetTempPath() + Helper.GetFileName(downloadUrl);
                webClient.DownloadProgressChanged += new DownloadProgressChangedEventHandler(OnDownloadProgressChanged);
                webClient.DownloadFileCompleted += new AsyncCompletedEventHandler(OnDownloadComplete);
                // Starts the download in the background and returns at once; progress and
                // completion arrive through the handlers registered above.
                webClient.DownloadFileAsync(new Uri(downloadUrl), downloadedPath);

                return;
            }
            catch (Exception)
            {
            }

            //show message if have any error
            MessageBox.Show(msgForm, errMessage);
        }

        private void OnDownloadProgressChanged(object sender, DownloadProgressChangedEventArgs e)
        {
            //update progress bar
            try
            {
                // Sizes are shown in whole kilobytes by integer division, so 1,536,000 bytes shows
                // as 1500KB. The try block means a value the controls reject is ignored.
                lblStatus.Text = "กำลังดาวน์โหลด " + (e.TotalBytesToReceive / 1024) + "KB... (" + (e.BytesReceived / 1024) + "KB " + (e.ProgressPercentage) + "%)";
                prgStatus.Value = e.ProgressPercentage;
            }
            catch(Exception)
            {
            }
        }
    
        private void OnDownloadComplete(object sender, AsyncCompletedEventArgs e)
        {
            try
            {
                // The installer runs only when the download finished without error or cancellation
                // and left a non-empty file.
                if (e.Error == null && !e.Cancelled && File.Exists(downloadedPath) && new FileInfo(downloadedPath).Length > 0)
                {
                    lblStatus.Text = "กำลังเตรียมการติดตั้ง...";

                    //execute new msi
                    String arguments = String.Format(@"/i ""{0}"" INSTALLDIR=""{1}""", downloadedPath, installLocation);

                    //triggers UAC
                    updateProcess = new Process();
                    // /i installs the package and INSTALLDIR passes the target folder. The runas
                    // verb starts the process through the shell, which asks the user for
                    // elevation; a refusal arrives as a Win32Exception in the catch below.
                    updateProcess.StartInfo = new ProcessStartInfo()
                    {
                        Verb = "runas",
                        CreateNoWindow = true,
                        WindowStyle = ProcessWindowStyle.Hidden,
                        FileName = "msiexec.exe",
                        Arguments = arguments,
                    };

                    // Start does not wait for msiexec to finish; the finally block closes the
                    // dialog right after the launch.
                    updateProcess.Start();
                }
                else
                {
                    MessageBox.Show(msgForm, "ดาวน์โหลดไฟล์อัปเดตไม่สำเร็จ กรุณาลองใหม่อีกครั้งในภายหลัง (ErrorCode: 404)");
                }
            }
            catch (Exception exc)
            {
                // Only an exception whose type is exactly Win32Exception gets the native-code
                // message; every other exception, subclasses included, gets the generic message.
                if (exc.GetType() == typeof(Win32Exception))
                {
                    Win32Exception win32Exc = exc as Win32Exception;
                    if (win32Exc.NativeErrorCode == 1223)//The operation was canceled by the user
                    {
                        MessageBox.Show(msgForm, "การอัปเดตถูกยกเลิก");
                    }
                    else
                    {
                        MessageBox.Show(msgForm, "เกิดข้อผิดพลาดในการอัปเดต (ErrorCode: " + win32Exc.NativeErrorCode + ")");
                    }
                }
                else
                {
                    String errMessage = "เกิดข้อผิดพลาดขณะทำการติดตั้งไฟล์อัปเดต กรุณาลองใหม่อีกครั้งในภายหลัง (ErrorCode: 500)";
                    MessageBox.Show(msgForm, errMessage);
                }
            }
            finally
            {
                // Because Close runs in finally, the dialog and its thread's message loop end
                // after every success or failure path.
                Close();
            }
        }

        /// <summary>
        /// Only Post is overridden. BeginInvoke queues the callback onto the thread that owns the
        /// dialog's handle and returns without waiting.
        /// </summary>
        private class DialogSynchronizationContext : System.Threading.SynchronizationContext
        {
            private Control dialog;

            public DialogSynchronizationContext(Control dialog)
            {
                this.dialog = dialog;
            }

            public override void Post(System.Threading.SendOrPostCallback d, object state)
            {
                dialog.BeginInvoke(d, state);
            }
        }
    }
}
