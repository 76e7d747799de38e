using System;
using System.IO;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using MetroFramework.Forms;
using Dranetia.Keep.VideoIntegration.Utils;
using SDK = CPPCli;

namespace Dranetia.Keep.VideoIntegration.VideoXpert
{
    /// <summary>
    /// Follows an export being made on the VideoXpert system and downloads the finished file;
    /// closes itself when the export has completed or failed.
    /// </summary>
    public class ExportProgressForm : MetroForm
    {
        private readonly ProgressBar _progress = new ProgressBar { Dock = DockStyle.Top, Maximum = 100 };
        private readonly Label _status = new Label { Dock = DockStyle.Fill, Text = "Exporting..." };

        public ExportProgressForm()
        {
            Text = "Export";
            ClientSize = new System.Drawing.Size(360, 90);
            Controls.Add(_status);
            Controls.Add(_progress);
        }

        /// <summary>
        /// Starts following the export; once it is ready its file is downloaded to fileName with
        /// the user's login. The success flag and progress passed in are the starting values.
        /// </summary>
        public void CreateAndDownloadExport(SDK.Export export, string fileName, string userName, string password,
            SDK.VXSystem system, bool successful, int progress)
        {
            _progress.Value = Math.Max(0, Math.Min(100, progress));
            // The handle exists before the task starts, so that its BeginInvoke calls reach the
            // window even when the export has already ended.
            if (!IsHandleCreated)
                CreateHandle();
            Task.Run(async () =>
            {
                try
                {
                    while (export.Status == SDK.Export.States.Exporting || export.Status == SDK.Export.States.Pending)
                    {
                        await Task.Delay(500);
                        export.Refresh();
                        int percent = export.Percentage;
                        BeginInvoke((MethodInvoker)(() => _progress.Value = Math.Max(0, Math.Min(100, percent))));
                    }
                    if (export.Status == SDK.Export.States.Successful)
                    {
                        using (var client = new HttpClient())
                        {
                            client.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Basic",
                                Convert.ToBase64String(Encoding.UTF8.GetBytes(userName + ":" + password)));
                            File.WriteAllBytes(fileName, await client.GetByteArrayAsync(export.DataUri));
                        }
                        successful = true;
                    }
                }
                catch (Exception ex)
                {
                    AppLogger.ErrorException(ex);
                }
                AppLogger.Info("CreateAndDownloadExport() : " + (successful ? "exported to " + fileName : "export failed"));
                BeginInvoke((MethodInvoker)Close);
            });
        }
    }
}
