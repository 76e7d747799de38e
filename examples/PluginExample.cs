using System;
using System.ComponentModel.Composition.Hosting;
using System.IO;
using System.Threading;
using System.Windows.Forms.Integration;
using Feenics.Keep.Windows.Contracts.VideoPlayer;
using Newtonsoft.Json;
using Zenvito.Client.Sources;

namespace Examples
{
    // 013: the host side of the video plug-in. It composes Plugin through MEF, hands it the saved
    // credentials (a JSON file, argument 1) and a WindowsFormsHost, imports cameras through the
    // plug-in's login form, and shows the first one live in a window. The plug-in needs WPF
    // (Application.Current), so this runs on Windows only.
    internal static class PluginExample
    {
        public static int Run(string[] args)
        {
            int result = 1;
            var thread = new Thread(() => result = Show(args.Length > 0 ? File.ReadAllText(args[0]) : null));
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            return result;
        }

        private static int Show(string credentials)
        {
            // The recorder stand-in keeps its cameras in memory: set up the one at this address, with
            // the login the credentials hold, and give it a camera.
            SystemFactory.SetUpRecorder("127.0.0.1", 18772, "admin", "admin").Cameras.Add(new RecorderCamera(1, "Lobby", new PTZControl()));
            var application = new System.Windows.Application();
            var catalog = new AssemblyCatalog(typeof(Dranetia.AccessXpertVideoIntegration.Common.Plugin).Assembly);
            using (var container = new CompositionContainer(catalog))
            {
                var plugin = container.GetExportedValue<IVideoPlayerPlugin>();
                plugin.SaveUserCredentials += (sender, e) => Console.WriteLine("save credentials: " + JsonConvert.SerializeObject(e.UserCredentials));
                plugin.SetUserCredentials(credentials);
                var host = new WindowsFormsHost();
                plugin.ShowVideoPlayer(host);

                var cameras = plugin.ImportCamerasAsync()?.Result;
                if (cameras == null || cameras.Length == 0)
                {
                    Console.Error.WriteLine("no cameras imported");
                    return 1;
                }
                foreach (var camera in cameras)
                    Console.WriteLine(camera.Id + "  " + camera.CommonName + "  " + camera.Metadata);
                plugin.SetCameraAsync(cameras[0]).Wait();
                plugin.Live();
                application.Run(new System.Windows.Window { Title = cameras[0].CommonName, Content = host, Width = 640, Height = 480 });
                plugin.Disconnect();
            }
            return 0;
        }
    }
}
