using System;
using System.Threading;

namespace TelviRexCamera
{
    // Runs the stand-in on its own: TelviRexCamera.exe <port> <model number> [script ...], for
    // example 18080 IXE20C PRESET1 PATTERN2; it answers until the process is stopped.
    internal static class Program
    {
        private static void Main(string[] args)
        {
            using (var camera = new Camera(int.Parse(args[0]), args[1]))
            {
                for (int i = 2; i < args.Length; i++)
                    camera.HeadOf(1).Scripts.Add(args[i]);
                Console.WriteLine("camera {0} answering on http://127.0.0.1:{1}/control/", camera.ModelNumber, camera.Port);
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
