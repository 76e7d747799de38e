using System;
using TelviRex.Services.DranetiaConfiguration;
using TelviRex.Services.ScriptControl;
using TelviRex.Stream;

namespace Examples
{
    // 002: connects to the camera at the host and port given (and channel 1) and prints its model
    // number and its presets.
    internal static class TelviRexExample
    {
        public static int Run(string[] args)
        {
            string host = args[0];
            int port = int.Parse(args[1]);
            var ptz = new TelviRexPTZConnection(host, 1, port, "admin", "admin");
            if (!ptz.Connected)
            {
                Console.Error.WriteLine("no camera at " + host + ":" + port);
                return 1;
            }
            Console.WriteLine("model: " + new DranetiaConfiguration(host, port, 1).GetModelNumber());
            foreach (Script script in new ScriptControl(host, port, 1).QueryScripts(new ScriptQuery()).scripts)
            {
                if (script.name.StartsWith("PRESET"))
                    Console.WriteLine("preset: " + script.name.Substring("PRESET".Length));
            }
            return 0;
        }
    }
}
